<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Plays the user for the form's handlers: presses a button, hidden or not, answers the folder
' dialog with a chosen folder and closes each message box, keeping its text.
Friend Module Ui

    Public Sub Click(ByVal button As Button)
        ' OnClick is protected, so reflection is needed; raising it directly skips the visibility
        ' and enabled checks that PerformClick makes.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, {EventArgs.Empty})
    End Sub

    Public Function Answering(ByVal action As Action, Optional ByVal folder As String = Nothing) As List(Of String)
        Dim messages As New List(Of String)
        ' A modal box runs its own message loop on this thread, which still dispatches the timer,
        ' so Answer runs every 200 ms while action is blocked. Disposing the timer stops it.
        Using ticker As New Timer With {.Interval = 200}
            AddHandler ticker.Tick, Sub() Answer(folder, messages)
            ticker.Start()
            action()
        End Using
        Return messages
    End Function

    Private Sub Answer(ByVal folder As String, ByVal messages As List(Of String))
        ' The list is copied first because closing a form changes OpenForms during the loop.
        For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
            If open.GetType().Name = "MessageBoxForm" Then
                messages.Add(CStr(open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(open)))
                open.Close()
            ElseIf open.GetType().Name = "DialogForm" Then
                ' The chosen folder is joined with the "select this directory" entry, so reaching
                ' a dialog with folder Nothing makes Path.Combine throw.
                open.Controls.OfType(Of ComboBox)().First(Function(c) c.Text = "select this directory").Text = Path.Combine(folder, "select this directory")
                open.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
            End If
        Next
    End Sub

    Public Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Public Function Gunzip(ByVal file As String) As String
        Using reader As New StreamReader(New IO.Compression.GZipStream(IO.File.OpenRead(file), IO.Compression.CompressionMode.Decompress))
            Return reader.ReadToEnd()
        End Using
    End Function

End Module
