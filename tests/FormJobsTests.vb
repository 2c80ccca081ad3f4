''' <summary>
''' Drives UpdateForm's buttons the way a user would, through Ui's Click and Answering, and checks
''' the files each handler writes by reading them back. xUnit makes a new instance for each test, so
''' every test gets its own temporary folder and unshown form, and Dispose removes both. Handlers
''' that read or write the current directory run inside InWorkingFolder. One test instead starts the
''' whole application with My.Application.Run and closes its main window from a timer.
''' </summary>
Public Class FormJobsTests
    Implements IDisposable

    Private ReadOnly work As String = NewFolder()
    Private ReadOnly form As New UpdateForm()

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Directory.Delete(work, True)
    End Sub

    <Fact>
    Public Sub StartOpensTheUpdateWindowAndSavesMySettingsOnExit()
        Dim saved As Boolean = False
        ' The handler stays attached to My.Settings, so the flag only proves a save happened
        ' during this Run.
        AddHandler My.Settings.SettingsSaving, Sub() saved = True
        Dim title As String = Nothing
        Dim image As Drawing.Image = Nothing
        ' Run blocks in a message loop on this thread, and a WinForms timer ticks on that same
        ' loop, so the timer can inspect the window. Closing the main form ends Run.
        Using ticker As New Timer With {.Interval = 200}
            AddHandler ticker.Tick, Sub()
                                        ' The field's form was never shown, so OpenForms holds
                                        ' only the window started by Run; Single throws if there
                                        ' are none or several.
                                        Dim main As UpdateForm = Application.OpenForms.OfType(Of UpdateForm)().Single()
                                        title = main.Text
                                        image = main.RunButton.Image
                                        main.Close()
                                    End Sub
            ticker.Start()
            My.Application.Run(New String() {})
        End Using
        ' The title is cGlobals.MyTitle followed by " Update".
        Assert.Equal("MyAppUpdate Update", title)
        ' Only a non-null image is required; its pixels are not checked.
        Assert.NotNull(image)
        Assert.True(saved)
    End Sub

    <Fact>
    Public Sub CopySelectedFileGzipsEachFileToBak()
        File.WriteAllText(Path.Combine(work, "a.txt"), "alpha")
        ' The folder dialog is answered with work; the file is gzipped beside itself with ".bak"
        ' appended, and one message reports it.
        Dim messages As List(Of String) = Answering(Sub() Click(form.CompressFilesButton), work)
        Assert.Equal("alpha", Gunzip(Path.Combine(work, "a.txt.bak")))
        Assert.Equal({"Copy Completed"}, messages)
    End Sub

    <Fact>
    Public Sub GetMyAppUpdateFilesGzipsVisibleFilesButNotGzOnes()
        File.WriteAllText(Path.Combine(work, "a.txt"), "alpha")
        File.WriteAllText(Path.Combine(work, "b.gz"), "beta")
        File.WriteAllText(Path.Combine(work, ".hidden"), "gamma")
        ' Files already ending in .gz and dot-named files are skipped, so neither b.gz.gz nor
        ' .hidden.gz appears.
        Answering(Sub() Click(form.CompressDirectoryButton), work)
        Assert.Equal("alpha", Gunzip(Path.Combine(work, "a.txt.gz")))
        Assert.False(File.Exists(Path.Combine(work, "b.gz.gz")))
        Assert.False(File.Exists(Path.Combine(work, ".hidden.gz")))
        Dim output As String = Directory.CreateDirectory(Path.Combine(work, "output")).FullName
        ' Called directly with an explicit output folder, CompressDirectory writes the .gz there
        ' instead of beside the source.
        FileTools.CompressDirectory(New DirectoryInfo(work), output)
        Assert.Equal("alpha", Gunzip(Path.Combine(output, "a.txt.gz")))
    End Sub

    <Fact>
    Public Sub CopyMyAppZipsTheFolderToTestUpdateZipInTheWorkingFolder()
        Dim source As String = Directory.CreateDirectory(Path.Combine(work, "source")).FullName
        File.WriteAllText(Path.Combine(source, "a.txt"), "alpha")
        ' TestUpdate.zip is written to the current directory, hence InWorkingFolder. Entries are
        ' relative to the chosen folder, so "a.txt" has no folder prefix.
        InWorkingFolder(Sub() Answering(Sub() Click(form.CompressButton), source))
        Using archive As ZipArchive = ZipFile.OpenRead(Path.Combine(work, "TestUpdate.zip"))
            Assert.Equal({"a.txt"}, archive.Entries.Select(Function(entry) entry.FullName))
        End Using
    End Sub

    <Fact>
    Public Sub CreateZipFileUnzipsTestUpdateZip()
        Dim source As String = Directory.CreateDirectory(Path.Combine(work, "source")).FullName
        File.WriteAllText(Path.Combine(source, "a.txt"), "alpha")
        ZipFile.CreateFromDirectory(source, Path.Combine(work, "TestUpdate.zip"))
        ' No folder is supplied: the handler reads TestUpdate.zip from the current directory and
        ' extracts it into a TestUpdate subfolder.
        InWorkingFolder(Sub() Answering(Sub() Click(form.ExtractButton)))
        Assert.Equal("alpha", File.ReadAllText(Path.Combine(work, "TestUpdate", "a.txt")))
    End Sub

    <Fact>
    Public Sub CreateBackupWritesItsSampleLinesToTheLog()
        ' No dialog is expected, so Click runs without Answering; the log must hold four identical
        ' lines.
        Click(form.DiagnoseButton)
        Assert.Equal({"Sample Text", "Sample Text", "Sample Text", "Sample Text"}, form.LogBox.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ZipBackupCopiesTheFileHeldInAppRunExe()
        ' The button reads AppRun.exe beside the program, so both files go into StartupPath, and
        ' the Finally block removes them for later tests.
        Dim zip As String = Path.Combine(Application.StartupPath, "AppRun.exe")
        Dim copy As String = Path.Combine(Application.StartupPath, "AppRunZipParameterTest.exe")
        Try
            File.WriteAllText(Path.Combine(work, "held.exe"), "held")
            ' The ".exe" is really a zip holding only held.exe, and the copy is pre-filled with
            ' "old" to prove that it gets overwritten.
            ZipFile.CreateFromDirectory(work, zip)
            File.WriteAllText(copy, "old")
            Answering(Sub() Click(form.CopyButton))
            Assert.Equal("held", File.ReadAllText(copy))
        Finally
            File.Delete(zip)
            File.Delete(copy)
        End Try
    End Sub

    <Fact>
    Public Sub DecompressGzipWritesReportDocFromReportDocGz()
        Dim report As String = Path.Combine(work, "report.doc")
        File.WriteAllText(report, "report")
        ' CompressFile makes report.doc.gz and the original is deleted, so only DecompressGzip,
        ' which drops the .gz for its output name, can recreate it.
        FileTools.CompressFile(report, report & ".gz")
        File.Delete(report)
        UpdateForm.DecompressGzip(New FileInfo(report & ".gz"))
        Assert.Equal("report", File.ReadAllText(report))
    End Sub

    ''' <summary>
    ''' Restores the directory even if the action throws, because later tests rely on the directory
    ''' they started in.
    ''' </summary>
    Private Sub InWorkingFolder(ByVal action As Action)
        Dim before As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = work
        Try
            action()
        Finally
            Environment.CurrentDirectory = before
        End Try
    End Sub

End Class
