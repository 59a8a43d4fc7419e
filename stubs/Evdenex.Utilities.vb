' Stand-in for the utilities library (Evdenex.Utilities): only the members this program calls. The
' tool controls are plain WPF controls; the keyboard, webcam, screen recorder and image cropper are
' devices this stand-in does not drive, so they raise none of their device events. The mask,
' searchlight and timer draw nothing.

Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Namespace Evdenex.Utilities

  Public Class MaskLayer
    Inherits UserControl
  End Class

  Public Class Searchlight
    Inherits UserControl
  End Class

  Public Class TimeDevice
    Inherits UserControl
  End Class

  ''' <summary>
  ''' Holds the visible part of the paper (offset and size) and the brush that draws it.
  ''' </summary>
  Public Class ZoomPanel
    Inherits UserControl
    Public Property VsX As Double
    Public Property VsY As Double
    Public Property VsW As Double
    Public Property VsH As Double
    Public Property Zoomvb As VisualBrush
  End Class

  ''' <summary>
  ''' Dragging across the protractor draws an angle: two rays from its centre, to where the drag began
  ''' and to where it ended.
  ''' </summary>
  Public Class Protractor
    Inherits UserControl
    Public Event DrawingComplete(ByVal sender As Object, ByVal offset As Point, ByVal geo As Geometry)
    Private _start As Point

    Public Sub New()
      Width = 200
      Height = 100
      Background = Brushes.LightYellow
    End Sub

    Protected Overrides Sub OnMouseLeftButtonDown(ByVal e As MouseButtonEventArgs)
      _start = e.GetPosition(Me)
    End Sub

    Protected Overrides Sub OnMouseLeftButtonUp(ByVal e As MouseButtonEventArgs)
      Dim centre As New Point(ActualWidth / 2, ActualHeight)
      Dim geo As New PathGeometry({New PathFigure(_start, {New PolyLineSegment({centre, e.GetPosition(Me)}, True)}, False)})
      RaiseEvent DrawingComplete(Me, TranslatePoint(New Point(), Window.GetWindow(Me)), geo)
    End Sub
  End Class

  ''' <summary>
  ''' Dragging from the centre draws a circle through the point where the drag ends.
  ''' </summary>
  Public Class Compasses
    Inherits UserControl
    Public Event DrawingComplete(ByVal sender As Object, ByVal offset As Point, ByVal geo As Geometry)
    Private _centre As Point

    Public Sub New()
      Width = 200
      Height = 200
      Background = Brushes.LightYellow
    End Sub

    Protected Overrides Sub OnMouseLeftButtonDown(ByVal e As MouseButtonEventArgs)
      _centre = e.GetPosition(Me)
    End Sub

    Protected Overrides Sub OnMouseLeftButtonUp(ByVal e As MouseButtonEventArgs)
      Dim radius As Double = (e.GetPosition(Me) - _centre).Length
      RaiseEvent DrawingComplete(Me, TranslatePoint(New Point(), Window.GetWindow(Me)), New EllipseGeometry(_centre, radius, radius))
    End Sub
  End Class

  Public Enum ShapeEnum
    RulerFor30
    RulerFor45
  End Enum

  ''' <summary>
  ''' Dragging along the ruler draws a line: its angle in degrees and its two end points in window
  ''' coordinates.
  ''' </summary>
  Public Class RulerAndTriangle
    Inherits UserControl
    Public Event DrawingCompleted(ByVal angle As Double, ByVal points As PointCollection)
    Public Property Shape As ShapeEnum
    Private _start As Point

    Public Sub New()
      Width = 300
      Height = 60
      Background = Brushes.LightYellow
    End Sub

    Protected Overrides Sub OnMouseLeftButtonDown(ByVal e As MouseButtonEventArgs)
      _start = e.GetPosition(Window.GetWindow(Me))
    End Sub

    Protected Overrides Sub OnMouseLeftButtonUp(ByVal e As MouseButtonEventArgs)
      Dim [end] As Point = e.GetPosition(Window.GetWindow(Me))
      RaiseEvent DrawingCompleted(Vector.AngleBetween(New Vector(1, 0), [end] - _start), New PointCollection({_start, [end]}))
    End Sub
  End Class

  ''' <summary>
  ''' The random box's settings: the folder it draws from and how many seconds each draw takes.
  ''' </summary>
  Public Class RandomBoxSetting
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private _folder As String
    Public Property RandomPeriod As Integer

    Public Property Folder As String
      Get
        Return _folder
      End Get
      Set(ByVal value As String)
        _folder = value
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Folder"))
      End Set
    End Property
  End Class

  Public Class RandomBoxControl
    Inherits UserControl
    Public ReadOnly Property Setting As New RandomBoxSetting
  End Class

  ''' <summary>
  ''' Holds the texts to draw from and the font size they are shown in.
  ''' </summary>
  Public Class LotteryControl
    Inherits UserControl
    Public Property TextList As String
    Public Property FontEmSize As Double
  End Class

End Namespace

Namespace Evdenex.Utilities.Constants

  Public NotInheritable Class Dictionary
    ''' <summary>
    ''' The keys the utilities menu sends to MainPanel.OpenUtilities.
    ''' </summary>
    Public NotInheritable Class FunctionName
      Public Const MaskLayer As String = "MaskLayer"
      Public Const Keyboard As String = "Keyboard"
      Public Const Searchlight As String = "Searchlight"
      Public Const TimeDevice As String = "TimeDevice"
      Public Const ImageCropper As String = "ImageCropper"
      Public Const ZoomPanel As String = "ZoomPanel"
      Public Const Calculator As String = "Calculator"
      Public Const Protractor As String = "Protractor"
      Public Const RulerFor30 As String = "RulerFor30"
      Public Const RulerFor0_45_Refrigeration As String = "RulerFor0_45_Refrigeration"
      Public Const RulerFor60_90_Protection As String = "RulerFor60_90_Protection"
      Public Const ScreenRecorder As String = "ScreenRecorder"
      Public Const WebCam As String = "WebCam"
    End Class
  End Class

End Namespace

Namespace Evdenex.Utilities.KeyBoard

  ''' <summary>
  ''' The on-screen keyboard window; it sends no keys.
  ''' </summary>
  Public Class MainKeyBoard
    Inherits Window
  End Class

End Namespace

Namespace Evdenex.Utilities.WebCam

  ''' <summary>
  ''' The webcam window. No camera is driven, so WebcamGetImage is never raised.
  ''' </summary>
  Public Class Camera
    Inherits Window
    Public Event WebcamGetImage(ByVal sender As Object, ByVal source As BitmapSource, ByVal rect As Rect, ByVal isCloseSender As Boolean)
  End Class

End Namespace

Namespace Evdenex.Utilities.ScreenRecord.ControlPanel

  ''' <summary>
  ''' The message code last handed to the screen recorder.
  ''' </summary>
  Public NotInheritable Class PanelHelper
    Public Shared Message_Code As Integer
  End Class

  ''' <summary>
  ''' The recorder's small control panel. No recorder is driven, so ImageClicked is never raised.
  ''' </summary>
  Public Class ScreenRecordControlPanel
    Inherits UserControl
    Public Event ImageClicked(ByVal sender As Object, ByVal e As String)

    Public Shared Function getScreenRecordControlPanel() As ScreenRecordControlPanel
      Return New ScreenRecordControlPanel
    End Function

    ''' <summary>
    ''' Switches the panel to a recorder status; it shows no status.
    ''' </summary>
    Public Sub ChangeStatus(ByVal status As Integer)
    End Sub
  End Class

  ''' <summary>
  ''' The recorder's main window. The recorder process is not driven: setCopyData sends nothing, and
  ''' ImageClicked and HotKeyClicked are never raised.
  ''' </summary>
  Public Class ScreenRecorderMainPanel
    Inherits Window
    Public Event ImageClicked(ByVal sender As Object, ByVal e As String)
    Public Event HotKeyClicked(ByVal e1 As Integer)

    Public Shared Function getScreenRecorderMain() As ScreenRecorderMainPanel
      Return New ScreenRecorderMainPanel
    End Function

    Public Sub ScreenRecordMainShow()
      Show()
    End Sub

    Public Sub VisibleByCode()
      Show()
    End Sub

    Public Sub setCopyData()
    End Sub
  End Class

End Namespace

Namespace Evdenex.Utilities.ImageCropper

  Public Enum CropperTypeEnum
    Normal
    Maguinifier
  End Enum

  Public Enum CustomEventEnum
    ConvertToNormal
  End Enum

  ''' <summary>
  ''' The cropper's control panel holding the screen shot to crop. It crops nothing, so its events are
  ''' never raised.
  ''' </summary>
  Public Class ImageCropperControlPanel
    Inherits UserControl
    Public Event RequireNewBitmapImage(ByVal sender As Object)
    Public Event ImageCropped(ByVal bitmap As BitmapSource, ByVal rect As Int32Rect, ByVal cropperType As CropperTypeEnum)
    Public Event CustomEvent(ByVal sender As Object, ByVal e As CustomEventEnum)
    Public Property Imgsrc As ImageSource
  End Class

End Namespace
