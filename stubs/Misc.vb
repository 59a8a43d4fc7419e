' Stand-in for the mouse hook library (MouseKeyboardActivityMonitor) and the common helpers
' (EvdenexCommon.Win32): only the types this program names; they hook and resize nothing.

Namespace MouseKeyboardActivityMonitor
  Public Class MouseHookListener
  End Class
End Namespace

Namespace EvdenexCommon.Win32
  Public Class NoneBorderWinResizer
  End Class
End Namespace
