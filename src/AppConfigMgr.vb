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

    ''' <summary>
    ''' Reads the whole INI file; a missing or unreadable file throws, which aborts startup.
    ''' </summary>
    Public Sub LoadConfig(ByVal path As String)
        configContent = System.IO.File.ReadAllText(path)
        configPath = path
    End Sub

    ''' <summary>
    ''' The product name shown in the registration dialog's title.
    ''' </summary>
    Public ReadOnly Property ProductName As String
        Get
            Return GetValue("IsHasMultiTouch")
        End Get
    End Property

    ''' <summary>
    ''' The feature index, as text: the caller reads it as an Integer.
    ''' </summary>
    Public ReadOnly Property SupportedFeatures As String
        Get
            Return GetValue("SupportedFeatures")
        End Get
    End Property

    Public ReadOnly Property IsShowSplash As Boolean
        Get
            Return CBool(GetValue("IsShowSplash"))
        End Get
    End Property

    ''' <summary>
    ''' The resource-centre URL; empty when none is stored.
    ''' </summary>
    Public Function GetLabdigURL() As String
        Return GetValue("LabdigURL")
    End Function

    ''' <summary>
    ''' Stores the resource-centre URL in its line, or in a new line when the file has none, and
    ''' writes the file back.
    ''' </summary>
    Public Sub SetLabdigURL(ByVal url As String)
        Dim lines As New List(Of String)(configContent.Replace(vbCr, "").Split(ControlChars.Lf))
        Dim i As Integer = lines.FindIndex(Function(l) l.StartsWith("LabdigURL="))
        If i < 0 Then
            lines.Add("LabdigURL=" & url)
        Else
            lines(i) = "LabdigURL=" & url
        End If
        configContent = String.Join(Environment.NewLine, lines)
        System.IO.File.WriteAllText(configPath, configContent)
    End Sub

    ''' <summary>
    ''' The text after "key=" on the key's line; empty when the key is missing.
    ''' </summary>
    Private Function GetValue(ByVal key As String) As String
        For Each line In configContent.Replace(vbCr, "").Split(ControlChars.Lf)
            If line.StartsWith(key & "=") Then
                Return line.Substring(key.Length + 1).Trim()
            End If
        Next
        Return String.Empty
    End Function
End Class
