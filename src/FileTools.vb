Imports System.IO
Imports System.Net

Friend Module FileTools

    Public Function CompressFile(ByVal sourcePath As String, ByVal destinationPath As String) As Boolean

        Try
            ' The destination is created or truncated before the source is read, and the whole
            ' source is held in memory.
            Using originalFileStream As New FileStream(destinationPath, FileMode.Create, FileAccess.Write)
                Using compressionStream As New IO.Compression.GZipStream(originalFileStream, IO.Compression.CompressionMode.Compress)
                    Dim buffer As Byte() = IO.File.ReadAllBytes(sourcePath)
                    compressionStream.Write(buffer, 0, buffer.Length)
                    compressionStream.Flush()
                End Using
            End Using
            Return True
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "velmemexTool.vb")
            Return False
        End Try

    End Function

    Public Function mmCopyZipCompressedFileFromZipToFile(ByVal zipFile As String, ByVal destinationPath As String) As Boolean

        Try
            ' The file that the zip holds (its first entry) is written to exactly the destination
            ' path, replacing a file there.
            Using archive As IO.Compression.ZipArchive = IO.Compression.ZipFile.OpenRead(zipFile)
                IO.Compression.ZipFileExtensions.ExtractToFile(archive.Entries(0), destinationPath, True)
            End Using
            Return True
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "velmemexTool.vb")
            Return False
        End Try

    End Function

    Public Function BrowseForFolder(ByVal startDirectory As String) As String

        Dim folderDialog As New OpenFileDialog()
        Try

            Dim returnFullNameResult As String = String.Empty
            folderDialog.Title = "Search input / upgrade location"
            folderDialog.InitialDirectory = startDirectory
            folderDialog.ValidateNames = False
            folderDialog.CheckFileExists = False
            folderDialog.CheckPathExists = True
            ' The dialog only picks files, so this placeholder name lets the user confirm a
            ' folder; CheckFileExists = False lets it through although no such file exists.
            folderDialog.FileName = "select this directory"

            Do
                If folderDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Strips the placeholder and keeps the folder part, e.g. "C:\Updates\select
                    ' this directory" gives "C:\Updates".
                    returnFullNameResult = Path.GetDirectoryName(folderDialog.FileName.Replace("select this directory", String.Empty))
                Else
                    ' Cancel ends the loop and returns an empty string; OK with a missing folder
                    ' shows the dialog again.
                    returnFullNameResult = String.Empty
                    Exit Do
                End If
                'The loop breaks as long as the resulting path is NOT an empty string and exists
            Loop Until returnFullNameResult.Length > 0 And IO.Directory.Exists(returnFullNameResult)
            Return returnFullNameResult
        Catch
            Return String.Empty
        End Try

    End Function

    Public Function CombinePaths(ByVal firstPath As String, ByVal secondPath As String) As String

        Try
            ' Either side empty returns the other unchanged; a Nothing argument throws here and is
            ' caught, giving an empty string.
            If (firstPath.Length = 0) Then
                Return secondPath
            ElseIf (secondPath.Length = 0) Then
                Return firstPath
            ElseIf (firstPath.EndsWith("\") And secondPath.StartsWith("\")) Then
                Return (firstPath.Substring(0, firstPath.Length - 1) + secondPath)
            ElseIf (firstPath.EndsWith("\") = False And secondPath.StartsWith("\") = False) Then
                Return (firstPath + "\" + secondPath)
            Else
                Return (firstPath + secondPath)
            End If
        Catch
            Return String.Empty
        End Try

    End Function

    Public Function DownloadFile(ByVal url As String,
                              ByVal destinationPath As String,
                              ByVal progressBar As ProgressBar,
                              ByVal progressLabel As Label,
                              ByVal sizeLabel As Label,
                              ByVal extractFiles As Boolean,
                              ByVal showSuccessMessage As Boolean) As Boolean

        Dim iRunningByteTotal As Long = 0

        Try

            'Http request to get update
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
            Dim response As HttpWebResponse

            Try

                response = DirectCast(request.GetResponse(), HttpWebResponse)

            Catch
                MsgBox("Failed to reach upgrade location """ + url + """. Please check your internet connection to make sure you have a valid path. You can force the update to continue (not recommended) but no files will be copied.", MsgBoxStyle.Critical, "velmemexTool.vb")
                Return False
            End Try

            Using response
                'Delete the file
                If IO.File.Exists(destinationPath) Then
                    Try
                        ' An existing destination is removed first; if that fails the download stops
                        ' and returns False.
                        My.Computer.FileSystem.DeleteFile(destinationPath)
                    Catch download_Error As System.Exception
                        MsgBox(download_Error.Message.ToString, MsgBoxStyle.Critical, "velmemexTool.vb")
                        Return False

                    End Try
                End If

                ' Size in bytes from the response header, -1 when it gives none; it is also the progress
                ' bar maximum (0 when unknown), because ReportProgress sets Value in bytes.
                Dim iSize As Long = response.ContentLength

                'Display length in KB
                If sizeLabel IsNot Nothing Then sizeLabel.Text = String.Format("{0} KB", Math.Round(iSize / 1024, 2))

                'Create a file stream for the download
                Using streamLocal As New FileStream(destinationPath, FileMode.Create)

                    Dim iBytesRead As Long
                    Dim streamRemote As Stream

                    'Setup Progress Bar
                    If progressBar IsNot Nothing Then
                        progressBar.Step = 10
                        progressBar.Minimum = 0
                        progressBar.Maximum = CInt(Math.Max(iSize, 0))
                        progressBar.Value = 0
                    End If

                    'Download the file and update the progress bar
                    Do

                        'Use a new byte buffer to fill each run of the loop - otherwise on the last loop it contains extra data that is already written to file
                        Dim tempByteBuffer(4095) As Byte

                        'Make sure this instance has the stream
                        streamRemote = response.GetResponseStream()

                        'Read the stream
                        iBytesRead = streamRemote.Read(tempByteBuffer, 0, 4096)

                        'Update the total read
                        iRunningByteTotal = iRunningByteTotal + iBytesRead

                        'Update the current percent complete
                        Dim iPercentDone As Short = CShort(If(iSize > 0, iRunningByteTotal * 100 / iSize, 0))

                        ' A read of zero bytes marks the end of the response, so nothing further is
                        ' written.
                        If iBytesRead = 0 Then Exit Do

                        ' Only the bytes actually read are written, at most 4096 per pass.
                        streamLocal.Write(tempByteBuffer, 0, CInt(iBytesRead))

                        'Update the progress
                        ReportProgress(iSize, iRunningByteTotal, 0R, progressBar, progressLabel)

                        'Let the form handle the mouse events
                        Call Application.DoEvents()

                    Loop

                    'Close the remote stream
                    response.GetResponseStream.Close()

                    'Close the file stream
                    streamLocal.Close()
                End Using
            End Using

            If showSuccessMessage Then
                MsgBox("Download and extraction succeeded. Please review the files in the destination before committing the changes.", MsgBoxStyle.Critical, "velmemexTool.vb")
            End If

            Return True

        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "velmemexTool.vb")
            Return False
        End Try

    End Function

    Public Sub ReportProgress(ByVal totalBytes As Long,
                                ByVal processedBytes As Long,
                                ByVal percentDone As Double,
                                ByVal progressBar As ProgressBar,
                                ByVal progressLabel As Label)

        ' Any display error is ignored so progress reporting never stops the download.
        Try
            'Write the processed / total lengths
            If progressLabel IsNot Nothing Then progressLabel.Text = String.Format("{0} KB / {1} KB", Math.Round(processedBytes / 1024, 2), Math.Round(totalBytes / 1024, 2))

            If progressBar IsNot Nothing Then

                progressBar.Value = CInt(processedBytes)
                progressBar.Update()

            End If

        Catch
        End Try

    End Sub

    Public Function GetFileVersion(ByVal filePath As String) As String

        ' Throws if the file has no version resource or its FileVersion is not a valid version;
        ' there is no catch here.
        Return System.Version.Parse(FileVersionInfo.GetVersionInfo(filePath).FileVersion).ToString()

    End Function

    Public Sub CompressDirectory(ByVal sourceDirectory As DirectoryInfo, ByVal outputDirectory As String)

        ' Only files directly in the folder are compressed; subfolders are not visited.
        For Each dirFile As FileInfo In sourceDirectory.GetFiles() 'For Each file in the directory

            Using originalFileStream As FileStream = dirFile.OpenRead()

                'Ignoring any files with the hidden file attribute and file extension .gz
                If ((File.GetAttributes(dirFile.FullName) And FileAttributes.Hidden) <> FileAttributes.Hidden) And (dirFile.Extension <> ".gz") Then

                    ' The .gz file is written to the output folder and replaces any earlier one.
                    Using zippedStream As Stream = File.Create(outputDirectory + Path.DirectorySeparatorChar + dirFile.Name + ".gz")
                        Using compressionStream As New IO.Compression.GZipStream(zippedStream, IO.Compression.CompressionMode.Compress)
                            originalFileStream.CopyTo(compressionStream)
                        End Using
                    End Using

                    Dim squashed As New FileInfo(outputDirectory + Path.DirectorySeparatorChar + dirFile.Name + ".gz")
                    Console.WriteLine(String.Format("{0}: {1} -> {2}", dirFile.Name, dirFile.Length.ToString(), squashed.Length.ToString()))

                End If

            End Using

        Next

    End Sub

End Module
