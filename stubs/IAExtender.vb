' Stand-in for the recogniser library (IAExtender): only the members this program calls. It
' recognises nothing, so it never raises its events.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes

Namespace IAExtender

  Public Enum RecognitionTypeEnum
    All
    Text
    Shape
  End Enum

  ''' <summary>
  ''' Watches the strokes of an InkCanvas for shapes and words.
  ''' </summary>
  Public Class ShapeRecognition
    Private ReadOnly _inkCanvas As InkCanvas

    Public Event ShapeRecognized(shape As Shape, bounds As Rect)
    Public Event WordsRecognized(sender As Object, words As String)

    Public Sub New(inkCanvas As InkCanvas)
      _inkCanvas = inkCanvas
    End Sub

    Public Property RecognitionType As RecognitionTypeEnum
    Public Property IsEnabled As Boolean
    ''' <summary>
    ''' The last words recognised, one character to each entry of BoundsList.
    ''' </summary>
    Public ReadOnly Property RecognizedString As String = String.Empty
    Public ReadOnly Property BoundsList As New List(Of Rect)

    ''' <summary>
    ''' Removes the strokes from the InkCanvas.
    ''' </summary>
    Public Sub ClearStrokes()
      _inkCanvas.Strokes.Clear()
    End Sub
  End Class

End Namespace
