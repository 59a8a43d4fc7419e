' Stand-in for the drawing engine library (Evdenex.DrawingLib, Evdenex.DrawingLib.Controls): only the
' members this program calls; keeps state, draws no ink.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports Evdenex.DrawingInterface

Namespace Evdenex.DrawingLib

  ''' <summary>
  ''' A page. It keeps what is inserted into it and what is selected, but draws none of it.
  ''' </summary>
  Public Class DrawingPaper
    Inherits System.Windows.Controls.Canvas
    Implements IDrawingPaper

    ''' <summary>
    ''' Inserted shapes, and the URIs of inserted images and videos, in order.
    ''' </summary>
    Friend ReadOnly Elements As New List(Of Object)
    Friend ReadOnly Selection As New List(Of Object)
    Private ReadOnly _undo As New Stack(Of Object())
    Private ReadOnly _redo As New Stack(Of Object())

    Public Property BG As PaperBackground Implements IDrawingPaper.BG
    Public Property PaperWidth As Double Implements IDrawingPaper.PaperWidth
    Public Property PaperHeight As Double Implements IDrawingPaper.PaperHeight
    Public ReadOnly Property Translate As New TranslateTransform Implements IDrawingPaper.Translate

    Public Function CountElements() As Integer Implements IDrawingPaper.CountElements
      Return Elements.Count
    End Function

    Public Function CountSelections() As Integer Implements IDrawingPaper.CountSelections
      Return Selection.Count
    End Function

    ''' <summary>
    ''' With isSelected True the new shape becomes the only selected element.
    ''' </summary>
    Public Sub InsertShape(shape As Shape, bounds As Rect, angle As Double, isSelected As Boolean) Implements IDrawingPaper.InsertShape
      Change()
      Elements.Add(shape)
      If isSelected Then
        Selection.Clear()
        Selection.Add(shape)
      End If
    End Sub

    Public Sub InsertImage(source As Uri, bounds As Rect) Implements IDrawingPaper.InsertImage
      Change()
      Elements.Add(source)
    End Sub

    Public Sub InsertVideo(source As Uri, bounds As Rect) Implements IDrawingPaper.InsertVideo
      Change()
      Elements.Add(source)
    End Sub

    ''' <summary>
    ''' Takes the paper's translation off screen bounds, giving bounds on the page.
    ''' </summary>
    Public Function NormalizeRect(bounds As Rect) As Rect Implements IDrawingPaper.NormalizeRect
      bounds.Offset(-Translate.X, -Translate.Y)
      Return bounds
    End Function

    ''' <summary>
    ''' Records the elements as they are before a change, and drops what could be redone.
    ''' </summary>
    Friend Sub Change()
      _undo.Push(Elements.ToArray())
      _redo.Clear()
    End Sub

    Friend ReadOnly Property CanUndo As Boolean
      Get
        Return _undo.Count > 0
      End Get
    End Property

    Friend ReadOnly Property CanRedo As Boolean
      Get
        Return _redo.Count > 0
      End Get
    End Property

    Friend Sub Undo()
      _redo.Push(Elements.ToArray())
      Restore(_undo.Pop())
    End Sub

    Friend Sub Redo()
      _undo.Push(Elements.ToArray())
      Restore(_redo.Pop())
    End Sub

    Private Sub Restore(items As Object())
      Elements.Clear()
      Elements.AddRange(items)
      Selection.Clear()
    End Sub
  End Class

  ''' <summary>
  ''' The board's papers and which of them is current. CurrentPageIndex is -1 when there is none.
  ''' </summary>
  Public Class DrawingPaperCollection
    Inherits ObservableCollection(Of IDrawingPaper)

    Private _currentPageIndex As Integer = -1

    Public Property CurrentPageIndex As Integer
      Get
        Return _currentPageIndex
      End Get
      Set(value As Integer)
        _currentPageIndex = value
        OnPropertyChanged(New PropertyChangedEventArgs("CurrentPageIndex"))
      End Set
    End Property

    ''' <summary>
    ''' CurrentPageIndex under the name the slide-show code uses.
    ''' </summary>
    Public Property CurrentIndex As Integer
      Get
        Return CurrentPageIndex
      End Get
      Set(value As Integer)
        CurrentPageIndex = value
      End Set
    End Property

    Public ReadOnly Property CurrentPaper As IDrawingPaper
      Get
        Return If(_currentPageIndex >= 0 AndAlso _currentPageIndex < Count, Item(_currentPageIndex), Nothing)
      End Get
    End Property

    Public ReadOnly Property PaperCount As Integer
      Get
        Return Count
      End Get
    End Property

    Public Function GetPaper(index As Integer) As IDrawingPaper
      Return Item(index)
    End Function

    Public Sub AddPaper()
      AddPaper(0, 0, New PaperBackground)
    End Sub

    ''' <summary>
    ''' The new paper goes last and becomes current.
    ''' </summary>
    Public Sub AddPaper(width As Double, height As Double, bg As PaperBackground)
      Add(New DrawingPaper With {.PaperWidth = width, .PaperHeight = height, .BG = bg})
      CurrentPageIndex = Count - 1
    End Sub

    ''' <summary>
    ''' Adds a paper with the current paper's size and background, or a blank one when there is none.
    ''' </summary>
    Public Sub AddNewPageClone()
      Dim current = CurrentPaper
      If current Is Nothing Then
        AddPaper()
      Else
        AddPaper(current.PaperWidth, current.PaperHeight, current.BG)
      End If
    End Sub

    Public Sub GoPrev()
      If _currentPageIndex > 0 Then CurrentPageIndex -= 1
    End Sub

    Public Sub GoNext()
      If _currentPageIndex < Count - 1 Then CurrentPageIndex += 1
    End Sub

    ''' <summary>
    ''' The current paper stays current; if it is the one removed, the paper taking its place (or
    ''' the new last one) becomes current.
    ''' </summary>
    Public Sub RemovePaperAt(index As Integer)
      Dim current = CurrentPaper
      Dim removed = Item(index)
      RemoveAt(index)
      CurrentPageIndex = If(current Is removed, Math.Min(index, Count - 1), IndexOf(current))
    End Sub

    ''' <summary>
    ''' The current paper stays current at its new position.
    ''' </summary>
    Public Sub MovePaper(oldIndex As Integer, newIndex As Integer)
      Dim current = CurrentPaper
      Move(oldIndex, newIndex)
      CurrentPageIndex = IndexOf(current)
    End Sub
  End Class

  ''' <summary>
  ''' The board: tool, pen and file settings, and the edit commands, which act on the current
  ''' paper's elements and selection.
  ''' </summary>
  Public Class DrawingCanvas
    Inherits System.Windows.Controls.Canvas
    Implements IDrawingBoard

    Private _currentTool As ToolType
    Private _eraserMode As EraserMode
    ''' <summary>
    ''' What the last Copy or Cut took, for Paste.
    ''' </summary>
    Private _clipboard As Object() = {}

    Public Event EndUpTextEditing(sender As Object) Implements IDrawingBoard.EndUpTextEditing
    Public Event CurrentElementLocationChanged(sender As Object, location As Point) Implements IDrawingBoard.CurrentElementLocationChanged

    ''' <summary>
    ''' The papers; the slide-show code reaches them under this name.
    ''' </summary>
    Public ReadOnly Property Papers As New DrawingPaperCollection Implements IDrawingBoard.DrawingPapers
    Public ReadOnly Property PrevTool As ToolType Implements IDrawingBoard.PrevTool
    Public Property StrokeColor As Color Implements IDrawingBoard.StrokeColor
    Public Property FillColor As Color Implements IDrawingBoard.FillColor
    Public Property StrokeThickness As Double Implements IDrawingBoard.StrokeThickness
    Public Property StrokeStyle As DoubleCollection Implements IDrawingBoard.StrokeStyle
    Public Property ElementOpacity As Double Implements IDrawingBoard.ElementOpacity
    Public Property EraseSize As Integer Implements IDrawingBoard.EraseSize
    Public Property TextureBrushURI As String Implements IDrawingBoard.TextureBrushURI
    Public Property StampURI As String Implements IDrawingBoard.StampURI
    Public Property XamlFileURI As String Implements IDrawingBoard.XamlFileURI
    Public Property LanuchPath As String Implements IDrawingBoard.LanuchPath
    Public ReadOnly Property IsHandWriting As Boolean Implements IDrawingBoard.IsHandWriting
    Public Property ScaleType As ScaleType

    ''' <summary>
    ''' Setting a tool keeps the one it replaces as PrevTool, also when the same tool is set again.
    ''' </summary>
    Public Property CurrentTool As ToolType Implements IDrawingBoard.CurrentTool
      Get
        Return _currentTool
      End Get
      Set(value As ToolType)
        _PrevTool = _currentTool
        _currentTool = value
      End Set
    End Property

    ''' <summary>
    ''' Choosing an eraser mode switches to the eraser.
    ''' </summary>
    Public Property CurrentEraserMode As EraserMode Implements IDrawingBoard.CurrentEraserMode
      Get
        Return _eraserMode
      End Get
      Set(value As EraserMode)
        _eraserMode = value
        CurrentTool = ToolType.Eraser
      End Set
    End Property

    Private ReadOnly Property Paper As DrawingPaper
      Get
        Return CType(Papers.CurrentPaper, DrawingPaper)
      End Get
    End Property

    Public ReadOnly Property CanUndo As Boolean Implements IDrawingBoard.CanUndo
      Get
        Return Paper.CanUndo
      End Get
    End Property

    Public ReadOnly Property CanRedo As Boolean Implements IDrawingBoard.CanRedo
      Get
        Return Paper.CanRedo
      End Get
    End Property

    Public ReadOnly Property CanCopy As Boolean Implements IDrawingBoard.CanCopy, IDrawingBoard.CanCut
      Get
        Return Paper.Selection.Count > 0
      End Get
    End Property

    Public ReadOnly Property CanPaste As Boolean Implements IDrawingBoard.CanPaste
      Get
        Return _clipboard.Length > 0
      End Get
    End Property

    Public Sub Undo() Implements IDrawingBoard.Undo
      Paper.Undo()
    End Sub

    Public Sub Redo() Implements IDrawingBoard.Redo
      Paper.Redo()
    End Sub

    Public Sub Copy() Implements IDrawingBoard.Copy
      _clipboard = Paper.Selection.ToArray()
    End Sub

    Public Sub Cut() Implements IDrawingBoard.Cut
      Copy()
      Del()
    End Sub

    Public Sub Paste() Implements IDrawingBoard.Paste
      Paper.Change()
      Paper.Elements.AddRange(_clipboard)
    End Sub

    Public Sub Clone() Implements IDrawingBoard.Clone
      Paper.Change()
      Paper.Elements.AddRange(Paper.Selection)
    End Sub

    Public Sub SelectAll() Implements IDrawingBoard.SelectAll
      Paper.Selection.Clear()
      Paper.Selection.AddRange(Paper.Elements)
    End Sub

    Public Sub DeSelectAll() Implements IDrawingBoard.DeSelectAll
      Paper.Selection.Clear()
    End Sub

    Public Sub Inverse() Implements IDrawingBoard.Inverse
      With Paper
        Dim others = .Elements.Where(Function(element) Not .Selection.Contains(element)).ToList()
        .Selection.Clear()
        .Selection.AddRange(others)
      End With
    End Sub

    Public Sub Del() Implements IDrawingBoard.Del
      With Paper
        .Change()
        .Elements.RemoveAll(Function(element) .Selection.Contains(element))
        .Selection.Clear()
      End With
    End Sub

    ''' <summary>
    ''' Grouping, locking and stacking order change nothing the callers read back.
    ''' </summary>
    Public Sub Group() Implements IDrawingBoard.Group
    End Sub

    Public Sub Ungroup() Implements IDrawingBoard.Ungroup
    End Sub

    Public Sub Lock() Implements IDrawingBoard.Lock
    End Sub

    Public Sub Unlock() Implements IDrawingBoard.Unlock
    End Sub

    Public Sub BringToFront() Implements IDrawingBoard.BringToFront
    End Sub

    Public Sub SendToBack() Implements IDrawingBoard.SendToBack
    End Sub

    Public Sub BringToTop() Implements IDrawingBoard.BringToTop
    End Sub

    Public Sub SendToBottom() Implements IDrawingBoard.SendToBottom
    End Sub

    ''' <summary>
    ''' Empties the current paper, background included.
    ''' </summary>
    Public Sub Clear() Implements IDrawingBoard.Clear
      With Paper
        .Change()
        .Elements.Clear()
        .Selection.Clear()
        .BG = New PaperBackground
      End With
    End Sub

    ''' <summary>
    ''' A new document: one blank paper.
    ''' </summary>
    Public Sub FileNew() Implements IDrawingBoard.FileNew
      Papers.Clear()
      Papers.AddPaper()
    End Sub

    ''' <summary>
    ''' The stand-in holds no ink and no package format: opening, saving, exporting and handing
    ''' annotations on read and write nothing.
    ''' </summary>
    Public Sub FileOpenPackage(fileName As String) Implements IDrawingBoard.FileOpenPackage
    End Sub

    Public Sub FileSavePackage(fileName As String) Implements IDrawingBoard.FileSavePackage
    End Sub

    Public Sub FileSaveAs(fileName As String) Implements IDrawingBoard.FileSaveAs
    End Sub

    Public Sub ExportPage(index As Integer, extension As String, fileName As String) Implements IDrawingBoard.ExportPage
    End Sub

    Public Sub ExportSelectedElements(extension As String, fileName As String) Implements IDrawingBoard.ExportSelectedElements
    End Sub

    Public Sub ProcessAnnotationToPPF(callback As AnnotationToPPFCallback) Implements IDrawingBoard.ProcessAnnotationToPPF
    End Sub
  End Class

End Namespace

Namespace Evdenex.DrawingLib.Controls

  ''' <summary>
  ''' The drawing layer: the board (Canvas) with an ink input layer (InkCanvas) over it. It reads
  ''' no touch gestures, so it never raises Flick.
  ''' </summary>
  Public Class InputAndShowLayer
    Inherits System.Windows.Controls.Canvas

    Public Event Flick(sender As Object, e As SmartStudio.WPFComponent.FlicksEnum)

    Public ReadOnly Property Canvas As New DrawingCanvas
    Public ReadOnly Property InkCanvas As New InkCanvas

    Public Sub New()
      Children.Add(Canvas)
      Children.Add(InkCanvas)
    End Sub
  End Class

End Namespace
