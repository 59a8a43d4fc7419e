''' <summary>
''' Holds state for an idle auto-saver timer whose period is kept in milliseconds, 600000 by
''' default; only the class itself can create instances.
''' </summary>
Public NotInheritable Class IdleTimer

    Private Shared _ScreenSaverManager As IdleTimer = Nothing
    Private _SaverEnabled As Boolean = False
    Private _AutoSaverPeriod As Double = TimeSpan.FromMinutes(10).TotalMilliseconds 'MUST in milliseconds
    Private _AutoSaverTimer As System.Timers.Timer = Nothing
    Private _ReleaseSaverEventHandler As Callback

    Private Sub New()

    End Sub

End Class
