' Declares the settings class and adds two My-namespace shortcuts. One returns the running WPF
' application's resource dictionary, and the other returns the shared MySettings.Default instance.
Imports System.Runtime.CompilerServices

Partial Friend NotInheritable Class MySettings

End Class

Namespace My

  ''' <summary>
  ''' The WPF application's resources, read as My.Application.Resources.
  ''' </summary>
  Partial Friend Class MyApplication
    Public ReadOnly Property Resources As System.Windows.ResourceDictionary
      Get
        Return System.Windows.Application.Current.Resources
      End Get
    End Property
  End Class

  <HideModuleName(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
  Friend Module SettingsAccess

    Friend Function GetSettings() As Global.ZaltaRo.MySettings
      ' Returns the shared Default instance rather than creating a new one.
      Return Global.ZaltaRo.MySettings.Default
    End Function
  End Module
End Namespace
