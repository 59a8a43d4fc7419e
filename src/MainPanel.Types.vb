Imports System.Windows

Partial Public Class MainPanel
    Inherits Window

    Public Delegate Sub WinModeChangedHandler(ByVal sender As Object, ByVal e As BoardArgs)

End Class

''' <summary>
''' Display modes of the board. The names the panel raises stand for the mode they ask for, so
''' BoardController switches only Tool, Flow and FullScreen.
''' </summary>
Public Enum BoardArgs
    Tool
    Flow
    FullScreen
    FlowBar = Flow
    FlowIcon = Flow
    Normal = Tool
    Desktop = FullScreen
    Finish = FullScreen
End Enum

''' <summary>
''' What happens to the board when a slide show ends. saveTheAnnotation and SaveAnnotation are one
''' value.
''' </summary>
Public Enum SlideShowEndOperation
    NoOpera
    CloseBoard
    SaveAndCloseBoard
    SaveAnnotation
    saveTheAnnotation = SaveAnnotation
End Enum

''' <summary>
''' ToolType names that SetDrawingTool(String) parses.
''' </summary>
Public NotInheritable Class ReginConst
    Public Const DrawingToolMouse As String = "Selection"
    Public Const DrawingToolBrush As String = "Brush"
End Class

''' <summary>
''' Tools applied again, in this order, when the panel comes back from Flow: the same pair the first
''' page gets.
''' </summary>
Public NotInheritable Class ToolbarViewModel
    Public Shared ReadOnly RadiationTool As String = ReginConst.DrawingToolMouse
    Public Shared ReadOnly SelectedTool As String = ReginConst.DrawingToolBrush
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
