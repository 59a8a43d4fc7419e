Imports System.Windows

Partial Public Class MainPanel
    Inherits Window

    Public Delegate Sub WinModeChangedHandler(ByVal sender As Object, ByVal e As BoardArgs)

End Class

#Region " EnumCommandString "

Public Enum EnumCommandString
    Calibration = 1
    FlowMode
    Page_Add
    Page_Prev
    Page_Next
    Pen_Blue
    Pen_Red
    Pen_Black
    Pen_NeroPen
    Pen_IntelPen
    Pen_Eraser
    Edit_Undo
    ClearPage
    Draw_Text
    ScreenRecorder
    Insert
    ScreenShot
    Bg_Transparent
    File_Export
    WebCam
    ResourceCenter
    SearchLight
    MaskLayer
    Magnifier
    SoftKeyboard
    StraightEdge
    MultiTouch = 100
    HandUp
    Button2_Down = 1087
    Button2_Release = 1081
End Enum

#End Region

Public Enum EnumStudySheets
    Swastika_Alphabet
    Phonetic_Writing
    Pinyin_Alphabet
    Alphabet
    Text
    Writing
    Single_Row
    Double_Row
    Math
    Digital
    Small_Grid
    Middle_Grid
    Big_Grid
    Read_Music
End Enum

<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
Public Structure COPYDATASTRUCT
    Public dwData As IntPtr
    Public cbData As Integer
    Public lpData As IntPtr
End Structure
