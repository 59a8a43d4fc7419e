' Stand-in for the screen recorder program (Utility\ScreenRecord\SuperCapture.exe) that the tool
' panel starts before it shows its recorder panels. It records nothing: it starts and ends at once.

Module SuperCapture

  Sub Main()
  End Sub

End Module
