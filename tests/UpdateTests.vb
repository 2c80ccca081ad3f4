' The Update button reads and writes beside the program (the test host's folder here) and in the
' working folder; each test takes away all that it or the update leaves there.
Public Class UpdateTests
    Implements IDisposable

    ''' <summary>
    ''' The test host folder stands in for the program folder; before is kept so Dispose can undo
    ''' the change that New makes.
    ''' </summary>
    Private ReadOnly beside As String = Application.StartupPath
    Private ReadOnly work As String = NewFolder()
    Private ReadOnly before As String = Environment.CurrentDirectory
    ''' <summary>
    ''' Set only by Serve; Dispose kills the process if it was started.
    ''' </summary>
    Private server As Process

    Public Sub New()
        ' Set per instance, so each test and the update it triggers use work as the current
        ' directory.
        Environment.CurrentDirectory = work
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = before
        If server IsNot Nothing Then server.Kill()
        ' These are cGlobals.ProgramName, cGlobals.DownloadFolder and the AppFolder that a test
        ' creates.
        For Each folder As String In {"appName", "Download", "AppFolder"}
            If Directory.Exists(Path.Combine(beside, folder)) Then Directory.Delete(Path.Combine(beside, folder), True)
        Next
        File.Delete(Path.Combine(beside, "MyAppUpdateFile.exe"))
        File.Delete(Path.Combine(beside, "appName.exe"))
        File.Delete(Path.Combine(beside, "MyAppUpdateFile.exe.config"))
        Directory.Delete(work, True)
    End Sub

    <Fact>
    Public Sub UpdateUnpacksAndCopiesTheFilesFromTheUpdateLocation()
        ' The update checks the product name in the exe's version resource; MyAppUpdate passes.
        MakeExe("MyAppUpdate")
        Directory.CreateDirectory(Path.Combine(beside, "AppFolder"))
        ' Points the update at the local stub server.
        My.Settings("UrlApp") = Serve()
        Dim log As New List(Of String)
        ' Exactly one message box may appear, and the same text must end the log.
        Assert.Equal({"Update Completed"}, Update(log))
        Assert.Equal("Update Completed", log.Last())
        ' The updater lands in the appName subfolder, the runner in AppFolder, and the app and
        ' config beside the program.
        Assert.Equal("new updater", File.ReadAllText(Path.Combine(beside, "appName", "MyAppUpdateFile.exe")))
        Assert.Equal("new app", File.ReadAllText(Path.Combine(beside, "appName.exe")))
        Assert.Equal("new runner", File.ReadAllText(Path.Combine(beside, "AppFolder", "AppRun.exe")))
        Assert.Equal("<configuration />", File.ReadAllText(Path.Combine(beside, "MyAppUpdateFile.exe.config")))
    End Sub

    <Fact>
    Public Sub UpdateStopsWithItsMessageWhenTheExeOrTheLocationFails()
        ' There is no exe yet, then an exe with the wrong product, then a valid exe with an
        ' address where nothing listens, so the download fails.
        Assert.StartsWith("File Not Found: ", Update().Single())
        MakeExe("OtherApp")
        Assert.StartsWith("MyAppUpdate Executable: ", Update().Single())
        MakeExe("MyAppUpdate")
        My.Settings("UrlApp") = "http://127.0.0.1:" & FreePort()
        Assert.StartsWith("Could NOT Extract:", Update().Last())
    End Sub

    Private Function Update(Optional ByVal log As List(Of String) = Nothing) As List(Of String)
        Using form As New UpdateForm()
            ' The log is read before the form is disposed.
            Dim messages As List(Of String) = Answering(Sub() Click(form.RunButton))
            If log IsNot Nothing Then log.AddRange(form.LogBox.Items.Cast(Of String)())
            Return messages
        End Using
    End Function

    Private Sub MakeExe(ByVal product As String)
        Dim exe As String = Path.Combine(beside, "MyAppUpdateFile.exe")
        ' Deleted first so the second call within a test replaces the earlier exe.
        File.Delete(exe)
        ' Save access with beside as the directory writes the file next to the program, with
        ' version 1.0.0.0.
        Dim builder As AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("Made") With {.Version = New Version(1, 0, 0, 0)}, AssemblyBuilderAccess.Save, beside)
        builder.DefineDynamicModule("Made", "MyAppUpdateFile.exe")
        builder.DefineVersionInfoResource(product, "1.0.0.0", "", "", "")
        builder.Save("MyAppUpdateFile.exe")
    End Sub

    ' Serves the update zips with the stub of the update location and returns its address.
    Private Function Serve() As String
        Dim updates As String = Directory.CreateDirectory(Path.Combine(work, "updates")).FullName
        ' Each zip holds one entry named after the file; the app's zip is named appName.zip, and
        ' the others take the entry name plus ".zip".
        Zip(updates, "MyAppUpdateFile.exe", "new updater")
        Zip(updates, "appName.exe", "new app", "appName.zip")
        Zip(updates, "AppRun.exe", "new runner")
        Zip(updates, "MyAppUpdateFile.exe.config", "<configuration />")
        Dim port As Integer = FreePort()
        ' Climbs four folders from the test output to the stubs folder; the script receives the
        ' zip folder and the port.
        Dim stub As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "serve-updates.sh")
        server = Process.Start(New ProcessStartInfo("bash", String.Format("""{0}"" ""{1}"" {2}", stub, updates, port)) With {.UseShellExecute = False, .RedirectStandardError = True})
        ' Polls up to 100 times at 100 ms, about 10 seconds, until a connection succeeds; if none
        ' does, the address is still returned and the update fails later.
        For attempt As Integer = 1 To 100
            Try
                Using New TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Return "http://127.0.0.1:" & port
    End Function

    Private Shared Sub Zip(ByVal folder As String, ByVal entry As String, ByVal text As String, Optional ByVal zipName As String = Nothing)
        ' If uses zipName unless it is Nothing.
        Using archive As ZipArchive = ZipFile.Open(Path.Combine(folder, If(zipName, entry & ".zip")), ZipArchiveMode.Create)
            Using writer As New StreamWriter(archive.CreateEntry(entry).Open())
                writer.Write(text)
            End Using
        End Using
    End Sub

    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        ' The port is released before returning, so the stub server can bind it, or in the failure
        ' test nothing listens there.
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

End Class
