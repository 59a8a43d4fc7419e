Partial Public NotInheritable Class AppConfig

    Private configPath As String
    Private configContent As String

    ''' <summary>
    ''' Fields start empty, not Nothing, before LoadConfig runs; the default file lies under the
    ''' base directory.
    ''' </summary>
    Public Sub New()
        configPath = String.Empty
        configContent = String.Empty
        LoadConfig(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, StringResolver.ResolveString(-138119231)))
    End Sub

    Public Sub New(ByVal configFile As String)
        configPath = String.Empty
        configContent = String.Empty
        LoadConfig(configFile)
    End Sub
End Class
