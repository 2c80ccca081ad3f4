''' <summary>
''' Holds fixed names that the update code and its tests share: the program name, the download
''' folder, the updater and runner executables, the updater's config file and a title.
''' </summary>
Friend NotInheritable Class cGlobals

    Public Const ProgramName As String = "appName"
    Public Const DownloadFolder As String = "Download"
    Public Const MyAppUpdateFile As String = "MyAppUpdateFile.exe"
    Public Const AppRunFile As String = "AppRun.exe"
    Public Const MyTitle As String = "MyAppUpdate"
    Public Const mmAppUpdateAppSettingsXMLFile As String = "MyAppUpdateFile.exe.config"

End Class
