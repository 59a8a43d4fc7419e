Imports System.IO

Partial Public NotInheritable Class XmlSettings
    Private Sub New()
        ' configFile must be set before InitConfig runs; the path resolves from the application
        ' base directory, not the working directory.
        configFile = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Core\cfg.xml")
        InitConfig()
    End Sub


    Public ReadOnly Shared KeyOne As String = "PenStyles"
    Public ReadOnly Shared KeyTwo As String = "AssiStyles"
    Public ReadOnly Shared KeyThree As String = "LineStyles"
    Public ReadOnly Shared KeyFour As String = "FontStyles"

    Private configFile As String 'configuration file
    Private _xmlConfig As SmartStudio.WPFComponent.XML.XmlConfig = Nothing
    Private Shared _registryManager As XmlSettings

End Class
