Imports System.IO
Imports System.IO.Compression

Public NotInheritable Class UpdateForm
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Runs the whole update on the UI thread. It picks and checks the updater executable, then
    ''' clears the program, download and leftover files. It then downloads four zip archives from
    ''' My.Settings.UrlApp and unpacks or copies each one into place. Any failure shows a message
    ''' and ends the run. The Finally block re-enables RunButton on every exit, including the Exit
    ''' Sub returns and the Me.Close path.
    ''' </summary>
    Private Sub RunButton_Click(sender As Object, e As EventArgs) Handles RunButton.Click
        Try
            ' Disabling the button keeps a second click from starting another run while the
            ' DoEvents calls below pump the message queue.
            RunButton.Enabled = False
            ' lsCurrentFolder is where the updater archive is extracted at the first download.
            ' lsDownloadFolder holds every archive downloaded below.
            Dim lsCurrentFolder As String = FileTools.CombinePaths(Application.StartupPath, cGlobals.ProgramName)
            Dim lsDownloadFolder As String = FileTools.CombinePaths(Application.StartupPath, cGlobals.DownloadFolder)
            Dim lsZipFile As String
            Dim lsExeFileBak As String
            Dim lsAppFolder As String = FileTools.CombinePaths(Application.StartupPath, "AppFolder")
            Dim lsExeFile As String
            Dim lsCopyZipToDir As String
            ' The updater file is preferred. When it is absent the AppRun file is tried, and when
            ' neither exists the form closes without changing anything.
            lsExeFile = FileTools.CombinePaths(Application.StartupPath, cGlobals.MyAppUpdateFile)
            If File.Exists(lsExeFile) = True Then
                lsExeFile = FileTools.CombinePaths(Application.StartupPath, cGlobals.MyAppUpdateFile)
            Else
                lsExeFile = FileTools.CombinePaths(Application.StartupPath, cGlobals.AppRunFile)
            End If
            If (File.Exists(lsExeFile) = False) Then
                MsgBox("File Not Found: " & lsExeFile & vbCrLf & vbCrLf & "Run The MyAppUpdate Program", MsgBoxStyle.Critical, cGlobals.MyTitle)
                Me.Close()
                Exit Sub
            End If
            LogBox.Items.Add("File: " & lsExeFile)
            ' Process.ProcessName carries no ".exe", so the name is passed without its extension
            ' to match a running copy of the chosen executable.
            Call ProcessKiller(Path.GetFileNameWithoutExtension(lsExeFile))
            LogBox.Items.Add("LoadExeVersion: " & lsExeFile)
            Dim lsMsg As String = FileVersionInfo.GetVersionInfo(lsExeFile).ProductName & " " & FileTools.GetFileVersion(lsExeFile)
            If lsMsg.StartsWith("MyAppUpdate") = False Then
                MsgBox("MyAppUpdate Executable: " & lsExeFile & vbCrLf & "MyAppUpdateFile.exe is: " & lsMsg, MsgBoxStyle.Critical, cGlobals.MyTitle)
                Me.Close()
                Exit Sub
            End If
            ' If the folder exists it is deleted and not recreated here. If it is missing it is
            ' created, but the delete list below removes it again. Either way it is absent when
            ' ZipFile.ExtractToDirectory recreates it.
            If (Directory.Exists(lsCurrentFolder) = False) Then
                Directory.CreateDirectory(lsCurrentFolder)
                LogBox.Items.Add("Directory.CreateDirectory(lsString): " & lsCurrentFolder)
            Else
                Directory.Delete(lsCurrentFolder, True)
                LogBox.Items.Add("Directory.Delete  Startup: " & lsCurrentFolder)
            End If
            ' Unlike the program folder, the download folder always ends up present and empty,
            ' because DownloadFile writes the archives into it.
            If (Directory.Exists(lsDownloadFolder) = False) Then
                Directory.CreateDirectory(lsDownloadFolder)
                LogBox.Items.Add("Directory.CreateDirectory(lsString): " & lsDownloadFolder)
            Else
                Directory.Delete(lsDownloadFolder, True)
                LogBox.Items.Add("Directory.Delete  Startup: " & lsDownloadFolder)
                Directory.CreateDirectory(lsDownloadFolder)
                LogBox.Items.Add("Directory.CreateDirectory(lsString): " & lsDownloadFolder)
            End If
            ' DoEvents lets the LogBox and progress controls repaint between the long synchronous
            ' file steps.
            System.Windows.Forms.Application.DoEvents()
            lsExeFileBak = FileTools.CombinePaths(Application.StartupPath, cGlobals.MyAppUpdateFile & ".bak")
            If (File.Exists(lsExeFileBak) = True) Then
                My.Computer.FileSystem.DeleteFile(lsExeFileBak)
                LogBox.Items.Add("fs.DeleteFile(lsExeFileBak): " & lsExeFileBak)
            End If
            ' Entries are names relative to StartupPath. Each one is deleted as a file if such a
            ' file exists, otherwise as a directory tree. A missing name is only logged.
            Dim lsDeleteList As List(Of String) = New List(Of String)
            lsDeleteList.Add("Release.zip")
            lsDeleteList.Add(cGlobals.ProgramName) 'delete appname folder in startup
            lsDeleteList.Add(cGlobals.MyAppUpdateFile) 'delete MyAppUpdateFile in startup
            lsDeleteList.Add(cGlobals.AppRunFile) 'delete AppRun in startup
            lsDeleteList.Add(".git")
            lsDeleteList.Add(".vs")

            For i As Integer = 0 To lsDeleteList.Count - 1
                System.Windows.Forms.Application.DoEvents()
                Refresh()
                lsExeFileBak = FileTools.CombinePaths(Application.StartupPath, lsDeleteList(i))
                If (File.Exists(lsExeFileBak) = True) Then
                    My.Computer.FileSystem.DeleteFile(lsExeFileBak)
                    LogBox.Items.Add("fs.DeleteFile(lsExeFileBak): " & lsExeFileBak)
                ElseIf (Directory.Exists(lsExeFileBak) = True) Then
                    Directory.Delete(lsExeFileBak, True)
                    LogBox.Items.Add("Directory.Delete: " & lsExeFileBak)
                Else
                    LogBox.Items.Add("Info: Could NOT Find lsFileList: " & lsExeFileBak & " Skipping Delete")
                End If
            Next
            ' DirInfo is kept for the AppRun*.* cleanup near the end. The empty Catch means an
            ' error on one zip silently ends this loop, and the update carries on.
            Dim DirInfo As New DirectoryInfo(Application.StartupPath)
            Try
                For Each fiFile As FileInfo In DirInfo.GetFiles("*.zip")
                    System.Windows.Forms.Application.DoEvents()
                    Refresh()
                    ' Each file is re-checked because the GetFiles array is a snapshot and the
                    ' file may have gone since it was taken.
                    If (File.Exists(fiFile.FullName) = True) Then
                        My.Computer.FileSystem.DeleteFile(fiFile.FullName)
                        LogBox.Items.Add("FileSystem.DeleteFile(file.FullName): " & fiFile.FullName)
                    End If
                Next
            Catch
            End Try
            ' The download URL is UrlApp, a slash, and the archive's file name. For a hypothetical
            ' updater name "U.exe" that gives UrlApp & "/U.exe.zip", saved into the download
            ' folder.
            lsZipFile = FileTools.CombinePaths(lsDownloadFolder, cGlobals.MyAppUpdateFile & ".zip")
            If (FileTools.DownloadFile(My.Settings.UrlApp & "/" & Path.GetFileName(lsZipFile), lsZipFile, ProgressBar, StatusLabel, HintLabel, False, False) = True) Then
                LogBox.Items.Add("mmDownload: " & lsZipFile)
                ' ExtractToDirectory creates the target folder when it is missing, and throws if
                ' any extracted file already exists there.
                ZipFile.ExtractToDirectory(lsZipFile, lsCurrentFolder)
                LogBox.Items.Add("ZipFile.ExtractDirectory: " & lsZipFile)
            Else
                ' On a failed download the run stops here. Files already deleted stay deleted, and
                ' the form stays open.
                MsgBox("Could NOT Extract:" & lsZipFile & vbCrLf & vbCrLf & "Closing Program", vbOKOnly + vbCritical, cGlobals.MyTitle)
                Exit Sub
            End If
            System.Windows.Forms.Application.DoEvents()

            lsZipFile = FileTools.CombinePaths(lsDownloadFolder, cGlobals.ProgramName & ".zip")
            If (FileTools.DownloadFile(My.Settings.UrlApp & "/" & Path.GetFileName(lsZipFile), lsZipFile, ProgressBar, StatusLabel, HintLabel, False, False) = True) Then
                LogBox.Items.Add("mmDownload: " & lsZipFile)
                ' This archive unpacks straight into StartupPath, so its entries land beside the
                ' running executable.
                ZipFile.ExtractToDirectory(lsZipFile, Application.StartupPath)
            Else
                MsgBox("Could NOT Extract:" & lsZipFile & vbCrLf & vbCrLf & "Closing Program", vbOKOnly + vbCritical, cGlobals.MyTitle)
                Exit Sub
            End If
            System.Windows.Forms.Application.DoEvents()
            Me.Refresh()
            lsZipFile = FileTools.CombinePaths(lsDownloadFolder, cGlobals.AppRunFile & ".zip")
            ' This destination is a relative path, so it resolves against the process's current
            ' directory, which can differ from StartupPath.
            lsCopyZipToDir = "AppRun.exe"
            If (FileTools.DownloadFile(My.Settings.UrlApp & "/" & Path.GetFileName(lsZipFile), lsZipFile, ProgressBar, StatusLabel, HintLabel, False, False) = True) Then

                LogBox.Items.Add("mmDownload: " & lsZipFile)
                ' Only the Boolean result is used. True is logged, and False shows a message and
                ' stops the run.
                If (FileTools.mmCopyZipCompressedFileFromZipToFile(lsZipFile, lsCopyZipToDir)) = True Then
                    LogBox.Items.Add("ZipFile.ExtractDirectory: " & lsCopyZipToDir)
                Else
                    LogBox.Items.Add("Error mmCopyZipfile:(else)  " & lsCopyZipToDir)
                    MsgBox("Could NOT Copy: ", MsgBoxStyle.Critical, cGlobals.MyTitle)
                    Exit Sub
                End If
            Else
                MsgBox("Could NOT Extract:" & lsZipFile & vbCrLf & vbCrLf & "Closing Program", vbOKOnly + vbCritical, cGlobals.MyTitle)
                Exit Sub
            End If
            System.Windows.Forms.Application.DoEvents()
            Me.Refresh()
            ' AppFolder\AppRun.exe is removed before the same AppRun archive is fetched again and
            ' written to that folder.
            lsExeFileBak = FileTools.CombinePaths(lsAppFolder, "AppRun.exe")
            If (File.Exists(lsExeFileBak) = True) Then
                My.Computer.FileSystem.DeleteFile(lsExeFileBak)
                LogBox.Items.Add("fs.DeleteFile(lsExeFileBak): " & lsExeFileBak)
            Else
                LogBox.Items.Add("Info: Could NOT Find lsFileList: " & lsExeFileBak & " Skipping Delete")
            End If
            ' The same archive path as the previous download is reused, so this download writes
            ' over the file already in the download folder.
            lsZipFile = FileTools.CombinePaths(lsDownloadFolder, cGlobals.AppRunFile & ".zip")
            lsCopyZipToDir = FileTools.CombinePaths(lsAppFolder, "AppRun.exe")

            If (FileTools.DownloadFile(My.Settings.UrlApp & "/" & Path.GetFileName(lsZipFile), lsZipFile, ProgressBar, StatusLabel, HintLabel, False, False) = True) Then

                LogBox.Items.Add("mmDownload: " & lsZipFile)
                If (FileTools.mmCopyZipCompressedFileFromZipToFile(lsZipFile, lsCopyZipToDir)) = True Then
                    LogBox.Items.Add("ZipFile.ExtractDirectory: " & lsCopyZipToDir)
                Else
                    LogBox.Items.Add("Error mmCopyZipfile:(else)  " & lsCopyZipToDir)
                    MsgBox("Could NOT Copy: ", MsgBoxStyle.Critical, cGlobals.MyTitle)
                    Exit Sub
                End If
            Else
                MsgBox("Could NOT Extract:" & lsZipFile & vbCrLf & vbCrLf & "Closing Program", vbOKOnly + vbCritical, cGlobals.MyTitle)
                Exit Sub
            End If
            System.Windows.Forms.Application.DoEvents()
            Me.Refresh()
            ' The settings XML archive follows the same pattern. It is downloaded, then its
            ' content is written to the settings file name directly under StartupPath.
            lsZipFile = FileTools.CombinePaths(lsDownloadFolder, cGlobals.mmAppUpdateAppSettingsXMLFile & ".zip")
            lsCopyZipToDir = FileTools.CombinePaths(Application.StartupPath, cGlobals.mmAppUpdateAppSettingsXMLFile)

            If (FileTools.DownloadFile(My.Settings.UrlApp & "/" & Path.GetFileName(lsZipFile), lsZipFile, ProgressBar, StatusLabel, HintLabel, False, False) = True) Then
                LogBox.Items.Add("mmDownload: " & lsZipFile)
                If (FileTools.mmCopyZipCompressedFileFromZipToFile(lsZipFile, lsCopyZipToDir)) = True Then
                    LogBox.Items.Add("ZipFile.ExtractDirectory: " & lsCopyZipToDir)
                Else
                    LogBox.Items.Add("Error mmCopyZipfile:(else)  " & lsCopyZipToDir)
                    MsgBox("Could NOT Copy: ", MsgBoxStyle.Critical, cGlobals.MyTitle)
                    Exit Sub
                End If
            Else
                MsgBox("Could NOT Extract:" & lsZipFile & vbCrLf & vbCrLf & "Closing Program", vbOKOnly + vbCritical, cGlobals.MyTitle)
                Exit Sub
            End If

            System.Windows.Forms.Application.DoEvents()
            Try
                ' The pattern matches any file in StartupPath whose name begins with AppRun. As
                ' with the zip cleanup, the Catch sits outside the loop, so the first failure
                ' quietly ends it.
                For Each fiFile As FileInfo In DirInfo.GetFiles("AppRun*.*")
                    System.Windows.Forms.Application.DoEvents()
                    Me.Refresh()
                    My.Computer.FileSystem.DeleteFile(fiFile.FullName)
                    LogBox.Items.Add("FileSystem.DeleteFile(file.FullName): " & fiFile.FullName)
                Next
            Catch
            End Try
            LogBox.Items.Add("Update Completed")
            MsgBox("Update Completed", MsgBoxStyle.Exclamation, cGlobals.MyTitle)
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, cGlobals.MyTitle)
        Finally
            RunButton.Enabled = True
        End Try

    End Sub
    ''' <summary>
    ''' CloseMainWindow only posts a close request to the process's main window and returns without
    ''' waiting. A process without a window, or one that ignores the request, keeps running. Errors
    ''' while enumerating are swallowed.
    ''' </summary>
    Private Sub ProcessKiller(lsProcessName As String)
        Try
            For Each p As Process In Process.GetProcesses()
                If p.ProcessName = lsProcessName Then
                    p.CloseMainWindow()
                End If
            Next
        Catch
        End Try
    End Sub


    Private Sub UpdateForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Each top-level file in the chosen folder goes to CompressFile with a destination of its full
    ''' name plus ".bak", so "report.txt" gets "report.txt.bak". The file list is taken before the
    ''' loop, so new .bak files are not revisited in the same run. A later run would still produce
    ''' names such as "report.txt.bak.bak".
    ''' </summary>
    Private Sub CompressFilesButton_Click(sender As Object, e As EventArgs) Handles CompressFilesButton.Click
        Try
            Dim lsDir As String
            lsDir = FileTools.BrowseForFolder("Select Folder")
            ' BrowseForFolder returning an empty string is treated as a cancelled selection.
            If lsDir = String.Empty Then
                MsgBox("lsDir Nothing Selected", vbCritical, cGlobals.MyTitle)
                Exit Sub
            End If
            Dim DirInfo As New DirectoryInfo(lsDir)
            For Each file As FileInfo In DirInfo.GetFiles("*.*")
                Dim lsDest As String = file.FullName + ".bak"
                FileTools.CompressFile(file.FullName, lsDest)
            Next
            MsgBox("Copy Completed", MsgBoxStyle.Exclamation, cGlobals.MyTitle)
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, cGlobals.MyTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Passes StartupPath\AppRun.exe as the source to mmCopyZipCompressedFileFromZipToFile and
    ''' ignores its Boolean result. Only exceptions are reported.
    ''' </summary>
    Private Sub CopyButton_Click(sender As Object, e As EventArgs) Handles CopyButton.Click
        Try
            Dim lsFile As String = FileTools.CombinePaths(Application.StartupPath, "AppRun.exe")
            Dim lsDest As String = FileTools.CombinePaths(Application.StartupPath, "AppRunZipParameterTest.exe")
            FileTools.mmCopyZipCompressedFileFromZipToFile(lsFile, lsDest)
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, cGlobals.MyTitle)
        End Try
    End Sub
    ''' <summary>
    ''' The output file sits beside the source, with the last extension removed, so "report.doc.gz"
    ''' becomes "report.doc". Disposing the GZipStream also closes inFile, and outFile is flushed
    ''' when its Using block ends.
    ''' </summary>
    Public Shared Sub DecompressGzip(ByVal fi As FileInfo)
        ' Get the stream of the source file.
        Using inFile As FileStream = fi.OpenRead()
            ' Get original file extension, for example
            ' "doc" from report.doc.gz.
            Dim curFile As String = fi.FullName
            ''---in the current folder in which you work and the
            ''---file name has the extension GZ
            Using outFile As FileStream = File.Create(curFile.Remove(curFile.Length - fi.Extension.Length))
                ''---Create GZipStream to Decompress the GZip file
                Using Decompress As New GZipStream(inFile, CompressionMode.Decompress)
                    ''---Copy the GZip decompressed file to a
                    ''---new file from the source file
                    Decompress.CopyTo(outFile)
                    Console.WriteLine(String.Format("Decompressed: {0}", fi.Name))
                End Using
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' The selected folder is passed to CompressDirectory both as the DirectoryInfo to read and as
    ''' the path string.
    ''' </summary>
    Private Sub CompressDirectoryButton_Click(sender As Object, e As EventArgs) Handles CompressDirectoryButton.Click
        Try
            Dim lsDir As String
            lsDir = FileTools.BrowseForFolder("Select Folder")
            If lsDir = String.Empty Then
                MsgBox("lsDir Nothing Selected", vbCritical, cGlobals.MyTitle)
                Exit Sub
            End If
            Dim DirInfo As New DirectoryInfo(lsDir)
            FileTools.CompressDirectory(DirInfo, lsDir)
            MsgBox("Copy Completed", MsgBoxStyle.Exclamation, cGlobals.MyTitle)
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, cGlobals.MyTitle)
        End Try
    End Sub

    Private Sub CompressButton_Click(sender As Object, e As EventArgs) Handles CompressButton.Click
        Try
            Dim lsDir As String
            lsDir = FileTools.BrowseForFolder("Select Folder")
            If lsDir = String.Empty Then
                MsgBox("lsDir Nothing Selected", vbCritical, cGlobals.MyTitle)
                Exit Sub
            End If
            ' "TestUpdate.zip" is relative, so it is written to the current directory. Passing
            ' False keeps the chosen folder's own name out of the entry paths. CreateFromDirectory
            ' throws IOException if the zip already exists, and that error is shown by the Catch
            ' below.
            ZipFile.CreateFromDirectory(lsDir, "TestUpdate.zip", CompressionLevel.Optimal, False)
            MsgBox("Copy Completed", MsgBoxStyle.Exclamation, cGlobals.MyTitle)
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, cGlobals.MyTitle)
        End Try

    End Sub

    Private Sub ExtractButton_Click(sender As Object, e As EventArgs) Handles ExtractButton.Click
        Try
            ' Both paths are relative to the current directory. The call throws if any entry's
            ' file already exists under TestUpdate, so a second run fails until that folder is
            ' cleared.
            System.IO.Compression.ZipFile.ExtractToDirectory("TestUpdate.zip", "TestUpdate")
            MsgBox("Copy Completed", MsgBoxStyle.Exclamation, cGlobals.MyTitle)
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, cGlobals.MyTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Adds four fixed lines to LogBox, exercising the log list without touching any files.
    ''' </summary>
    Private Sub DiagnoseButton_Click(sender As Object, e As EventArgs) Handles DiagnoseButton.Click
        Try
            LogBox.Items.Add("Sample Text")
            LogBox.Items.Add("Sample Text")
            LogBox.Items.Add("Sample Text")
            LogBox.Items.Add("Sample Text")
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, cGlobals.MyTitle)
        End Try

    End Sub
    Private Sub CreateConfiguration()
        ' FileMode.Create truncates any existing MyConfiguration.cfg. That leaves Update mode an
        ' empty read/write stream, in which it starts a new archive.
        Using fs = New FileStream("MyConfiguration.cfg", FileMode.Create)
            Using zip = New ZipArchive(fs, ZipArchiveMode.Update)
                Dim zipEntry As ZipArchiveEntry = zip.CreateEntry("txtFile.txt")
                ' Closing the writer closes the entry stream before the archive is disposed. The
                ' archive's central directory is written to the file when the archive is disposed.
                Using sw = New StreamWriter(zipEntry.Open())
                    sw.WriteLine("Sample file content. Text written into file.")
                    sw.WriteLine("UrlApp:http://www.app-site.example")
                End Using
            End Using
        End Using
    End Sub

End Class
