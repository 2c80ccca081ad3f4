''' <summary>
''' Tests the FileTools helpers: joining paths, reading a file's version, copying out of a zip, and
''' downloading over HTTP. For downloads, Reply starts a one-shot local TCP server that sends back a
''' raw HTTP response, so each response shape can be written byte for byte. Answering from Ui runs
''' each call while closing any message box and collecting its text. An empty list therefore means
''' no box appeared.
''' </summary>
Public Class FileToolsTests

    <Fact>
    Public Sub CombinePathsJoinsWithOneBackslash()
        ' An empty side yields the other side unchanged, and a backslash doubled across the join
        ' collapses to one, so "a\" and "\b" give "a\b".
        Assert.Equal("b", FileTools.CombinePaths("", "b"))
        Assert.Equal("a", FileTools.CombinePaths("a", ""))
        Assert.Equal("a\b", FileTools.CombinePaths("a\", "\b"))
        Assert.Equal("a\b", FileTools.CombinePaths("a", "b"))
        Assert.Equal("a\b", FileTools.CombinePaths("a\", "b"))
        ' A Nothing first part gives the empty string rather than "b", unlike an empty first part.
        Assert.Equal("", FileTools.CombinePaths(Nothing, "b"))
    End Sub

    <Fact>
    Public Sub GetFileVersionThrowsOnAFileWithNoVersion()
        ' GetTempFileName creates an empty file, which has no version resource, so any exception
        ' type from GetFileVersion is accepted.
        Dim file As String = Path.GetTempFileName()
        Try
            Assert.ThrowsAny(Of Exception)(Function() FileTools.GetFileVersion(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub CopyFromZipReturnsFalseAndSaysWhyOnAFileThatIsNoZip()
        Dim file As String = Path.GetTempFileName()
        ' Starts True so the assertion proves the call itself returned False.
        Dim copied As Boolean = True
        Try
            IO.File.WriteAllText(file, "no zip")
            ' One message box must explain the failure, and no target file may be created.
            Dim messages As List(Of String) = Answering(Sub() copied = FileTools.mmCopyZipCompressedFileFromZipToFile(file, file & ".copy"))
            Assert.False(copied)
            Assert.Single(messages)
            Assert.False(IO.File.Exists(file & ".copy"))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub DownloadFileSavesABodyOfUnknownOrNoLengthAndFreesTheFileOnAReadError()
        Dim file As String = Path.GetTempFileName()
        Dim downloaded As Boolean
        Try
            Using bar As New ProgressBar()
                ' This reply has no Content-Length, so the body runs until the server closes the
                ' connection. A progress bar is passed here, while the later calls pass Nothing.
                Assert.Empty(Answering(Sub() FileTools.DownloadFile(Reply("HTTP/1.0 200 OK" & vbCrLf & vbCrLf & "abc"), file, bar, Nothing, Nothing, False, False)))
                Assert.Equal("abc", IO.File.ReadAllText(file))
            End Using
            ' A Content-Length of 0 must still overwrite the earlier "abc" with an empty file.
            Assert.Empty(Answering(Sub() FileTools.DownloadFile(Reply("HTTP/1.0 200 OK" & vbCrLf & "Content-Length: 0" & vbCrLf & vbCrLf), file, Nothing, Nothing, Nothing, False, False)))
            Assert.Equal("", IO.File.ReadAllText(file))
            ' The chunked body gives a size of 3 and "abc", but then "zz", which is not a hex
            ' chunk size, so reading fails and DownloadFile must return False.
            Answering(Sub() downloaded = FileTools.DownloadFile(Reply("HTTP/1.1 200 OK" & vbCrLf & "Transfer-Encoding: chunked" & vbCrLf & vbCrLf & "3" & vbCrLf & "abc" & vbCrLf & "zz" & vbCrLf), file, Nothing, Nothing, Nothing, False, False))
            Assert.False(downloaded)
            ' Opening with FileShare.None throws an IOException unless DownloadFile released its
            ' handle after the failed read.
            Using New FileStream(file, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            End Using
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ' Answers one request with the raw reply and returns the address to ask.
    Private Shared Function Reply(ByVal answer As String) As String
        ' Port 0 lets the system pick a free port, which is read back from LocalEndpoint for the
        ' returned address.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        ' The task serves exactly one connection: it reads up to 4096 bytes of the request without
        ' parsing them, writes the answer, then closes. Stopping the listener means every request
        ' needs a fresh Reply.
        Threading.Tasks.Task.Run(Sub()
                                     Using client As TcpClient = listener.AcceptTcpClient()
                                         Dim request(4095) As Byte
                                         client.GetStream().Read(request, 0, request.Length)
                                         Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes(answer)
                                         client.GetStream().Write(bytes, 0, bytes.Length)
                                     End Using
                                     listener.Stop()
                                 End Sub)
        ' The port is known as soon as Start returns, so the address can be returned before the
        ' task accepts anything.
        Return "http://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port & "/file"
    End Function

End Class
