Imports System.IO

Partial Public NotInheritable Class XmlSettings
    Private Sub New()
        ' configFile must be set before InitConfig runs; the path resolves from the application
        ' base directory, not the working directory.
        configFile = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Core\cfg.xml")
        InitConfig()
    End Sub


    Public ReadOnly Shared RandomBoxFolderKey As String = "PenStyles"
    Public ReadOnly Shared LotteryTextKey As String = "AssiStyles"
    Public ReadOnly Shared LotteryFontSizeKey As String = "LineStyles"
    Public ReadOnly Shared AppDockItemsKey As String = "FontStyles"

    Private configFile As String 'configuration file
    Private _xmlConfig As SmartStudio.WPFComponent.XML.XmlConfig = Nothing
    Private Shared _instance As XmlSettings

    ''' <summary>
    ''' The one shared instance, created on first call.
    ''' </summary>
    Public Shared Function GetInstance() As XmlSettings
        If _instance Is Nothing Then
            _instance = New XmlSettings()
        End If
        Return _instance
    End Function

    ''' <summary>
    ''' Opens the XML file configFile names.
    ''' </summary>
    Public Sub InitConfig()
        _xmlConfig = New SmartStudio.WPFComponent.XML.XmlConfig(configFile)
    End Sub

    Public Sub LoadConfigFile()
        _xmlConfig.Load()
    End Sub

    Public Sub WriteConfigFile()
        _xmlConfig.Save()
    End Sub

    Public Function GetValue(ByVal key As String) As String
        Return _xmlConfig.GetValue(key)
    End Function

    ''' <summary>
    ''' Every change is written to the file at once.
    ''' </summary>
    Public Sub SetValue(ByVal key As String, ByVal value As String)
        _xmlConfig.SetValue(key, value)
        WriteConfigFile()
    End Sub

    ''' <summary>
    ''' The user's dock items, as the XML-serialized list stored under key.
    ''' </summary>
    Public Function GetAppDockItemList(ByVal key As String) As String
        Return GetValue(key)
    End Function

End Class
