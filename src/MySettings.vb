Imports System.Runtime.CompilerServices

Partial Friend NotInheritable Class MySettings

End Class

Namespace My

  <HideModuleName(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
  Friend Module SettingsAccess

    ''' <summary>
    ''' Every caller gets the same synchronized settings instance.
    ''' </summary>
    Friend Function GetSettings() As Global.ZaltaRo.MySettings
      Return Global.ZaltaRo.MySettings.Default
    End Function
  End Module
End Namespace
