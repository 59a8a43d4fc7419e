' Stand-in for the drawing engine's interface library (Evdenex.DrawingInterface): only the members
' this program calls; keeps state, draws no ink.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports Evdenex.DrawingLib

Namespace Evdenex.DrawingInterface

  Public Enum ToolType
    None
    Selection
    Hand
    Eraser
    EraseSmall
    EraseStroke
    Laser
    Brush
    Pen
    Marker
    Highlighter
    Sign
    Dash
    ShortLine
    Line
    CurveLine
    Arc
    Arrow
    CrossArrow
    TripleArrow
    Rectangle
    Ellipse
    Polygon
    Tangle
    CubeRect
    Cuboid
    Cylinder
    Sphere
    Cone
    Fill
    ImageFillTool
    Stamp
    GifAnimation
    Text
    TextInput
    TextRecognition
    Recognition
    Picture
    AddImageFile
    CaptureStillImage
    CaptureVideoImage
    BalckBoard
    Interactive
    Idle
  End Enum

  Public Enum EraserMode
    Stroke
  End Enum

  ''' <summary>
  ''' How the slide-show layer scales its papers.
  ''' </summary>
  Public Enum ScaleType
    None
  End Enum

  ''' <summary>
  ''' NoBg comes first, so a new PaperBackground has no background.
  ''' </summary>
  Public Enum BgType
    NoBg
    DrawingBoard
    Transparent
    Color
    SolidColor
    Grid
    Line
    Image
    Picture
    ImageBrush
    CustomImageBrush
    MsftOffice
    MagicPhotoShowBG
  End Enum

  ''' <summary>
  ''' Values run from 0 in order, so a member's value is its index in Enum.GetNames.
  ''' </summary>
  Public Enum PicturePositionEnum
    Lay
    Within
    Stretch
    Texture
    Center
    PicturePosition_Stretch
    FullPage
  End Enum

  ''' <summary>
  ''' A paper's background settings.
  ''' </summary>
  Public Class PaperBackground
    Public Property Type As BgType
    Public Property ColorString As String
    Public Property ImageBase64String As String
    Public Property ImageURIString As String
    Public Property PicturePosition As PicturePositionEnum
    Public Property Opacity As Double
  End Class

  ''' <summary>
  ''' Receives one page's annotation image when annotations are handed to a slide show.
  ''' </summary>
  Public Delegate Sub AnnotationToPPFCallback(currentProgress As Integer, totalProgress As Integer, indexOfPage As Integer, location As Point, width As Double, height As Double, fileName As String)

  Public Interface IDrawingPaper
    Property BG As PaperBackground
    Property PaperWidth As Double
    Property PaperHeight As Double
    ReadOnly Property Translate As TranslateTransform
    Function CountElements() As Integer
    Function CountSelections() As Integer
    Sub InsertShape(shape As Shape, bounds As Rect, angle As Double, isSelected As Boolean)
    Sub InsertImage(source As Uri, bounds As Rect)
    Sub InsertVideo(source As Uri, bounds As Rect)
    Function NormalizeRect(bounds As Rect) As Rect
  End Interface

  Public Interface IDrawingBoard
    Event EndUpTextEditing(sender As Object)
    Event CurrentElementLocationChanged(sender As Object, location As Point)
    ReadOnly Property DrawingPapers As DrawingPaperCollection
    Property CurrentTool As ToolType
    ReadOnly Property PrevTool As ToolType
    Property CurrentEraserMode As EraserMode
    Property StrokeColor As Color
    Property FillColor As Color
    Property StrokeThickness As Double
    Property StrokeStyle As DoubleCollection
    Property ElementOpacity As Double
    Property EraseSize As Integer
    Property TextureBrushURI As String
    Property StampURI As String
    Property XamlFileURI As String
    Property LanuchPath As String
    ReadOnly Property IsHandWriting As Boolean
    ReadOnly Property CanUndo As Boolean
    ReadOnly Property CanRedo As Boolean
    ReadOnly Property CanCopy As Boolean
    ReadOnly Property CanCut As Boolean
    ReadOnly Property CanPaste As Boolean
    Sub Undo()
    Sub Redo()
    Sub Copy()
    Sub Cut()
    Sub Paste()
    Sub Clone()
    Sub SelectAll()
    Sub DeSelectAll()
    Sub Inverse()
    Sub Del()
    Sub Group()
    Sub Ungroup()
    Sub Lock()
    Sub Unlock()
    Sub BringToFront()
    Sub SendToBack()
    Sub BringToTop()
    Sub SendToBottom()
    Sub Clear()
    Sub FileNew()
    Sub FileOpenPackage(fileName As String)
    Sub FileSavePackage(fileName As String)
    Sub FileSaveAs(fileName As String)
    Sub ExportPage(index As Integer, extension As String, fileName As String)
    Sub ExportSelectedElements(extension As String, fileName As String)
    Sub ProcessAnnotationToPPF(callback As AnnotationToPPFCallback)
  End Interface

End Namespace
