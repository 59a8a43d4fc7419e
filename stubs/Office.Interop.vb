' Stand-in for the Office host programs (Microsoft.Office.Interop.Word, Microsoft.Office.Interop.PowerPoint,
' Microsoft.Office.Core): only the members this program calls. No Office program is driven: the
' documents keep what callers read back and the pictures added to them, and SaveAs writes the
' document in its plainest form, a text file of the pictures' file names in order, one a line.

Namespace Microsoft.Office.Core

  ''' <summary>
  ''' In this stub these are 0, 1 and 2 in order, unlike Office, where msoTrue is -1, msoFalse is 0
  ''' and msoTriStateMixed is -2.
  ''' </summary>
  Public Enum MsoTriState
    msoTrue
    msoFalse
    msoTriStateMixed
  End Enum

End Namespace

Namespace Microsoft.Office.Interop.Word

  Public Enum WdOrientation
    wdOrientLandscape
  End Enum

  Public Enum WdGoToItem
    wdGoToObject
  End Enum

  Public Enum WdSaveFormat
    wdFormatDocument
    wdFormatDocumentDefault
  End Enum

  Public Class Application
    Public ReadOnly Property Documents As New Documents
    Public ReadOnly Property Selection As New Selection

    Public Sub Quit()
    End Sub
  End Class

  Public Class Documents
    Public Function Add() As Document
      Return New Document
    End Function
  End Class

  Public Class Document
    Public ReadOnly Property PageSetup As New PageSetup
    Public ReadOnly Property InlineShapes As New InlineShapes

    ''' <summary>
    ''' Ignores fileFormat and writes one picture file name a line, unlike Word, which saves the
    ''' document in that format.
    ''' </summary>
    Public Sub SaveAs(ByVal fileName As String, ByVal fileFormat As WdSaveFormat)
      IO.File.WriteAllLines(fileName, InlineShapes.FileNames)
    End Sub

    Public Sub Close(ByVal saveChanges As Boolean)
    End Sub
  End Class

  Public Class PageSetup
    Public Property Orientation As WdOrientation
    Public Property PageWidth As Single
    Public Property PageHeight As Single
  End Class

  Public Class InlineShapes
    Friend ReadOnly FileNames As New List(Of String)

    Public Function AddPicture(ByVal fileName As String) As InlineShape
      FileNames.Add(fileName)
      Return New InlineShape
    End Function
  End Class

  Public Class InlineShape
  End Class

  Public Class Selection
    Public Sub GoToNext(ByVal what As WdGoToItem)
    End Sub

    Public Sub InsertParagraph()
    End Sub
  End Class

End Namespace

Namespace Microsoft.Office.Interop.PowerPoint

  Public Enum PpSaveAsFileType
    ppSaveAsPresentation
    ppSaveAsShow
    ppSaveAsOpenXMLPresentation
    ppSaveAsOpenXMLShow
  End Enum

  Public Class Application
    Public ReadOnly Property Presentations As New Presentations

    Public Sub Quit()
    End Sub
  End Class

  Public Class Presentations
    Public Function Add(ByVal withWindow As Microsoft.Office.Core.MsoTriState) As Presentation
      Return New Presentation
    End Function
  End Class

  Public Class Presentation
    Public ReadOnly Property PageSetup As New PageSetup
    Public ReadOnly Property Slides As New Slides
    Public ReadOnly Property SlideMaster As New Master

    ''' <summary>
    ''' Ignores fileFormat and embedTrueTypeFonts, unlike PowerPoint, which saves a presentation;
    ''' this lists each slide's picture names, slide by slide.
    ''' </summary>
    Public Sub SaveAs(ByVal fileName As String, ByVal fileFormat As PpSaveAsFileType, ByVal embedTrueTypeFonts As Microsoft.Office.Core.MsoTriState)
      IO.File.WriteAllLines(fileName, Slides.FileNames)
    End Sub

    Public Sub Close()
    End Sub
  End Class

  Public Class PageSetup
    Public Property SlideWidth As Single
    Public Property SlideHeight As Single
  End Class

  Public Class Master
    Public ReadOnly Property CustomLayouts As New CustomLayouts
  End Class

  Public Class CustomLayouts
    Public Function Add(ByVal index As Integer) As CustomLayout
      Return New CustomLayout
    End Function
  End Class

  Public Class CustomLayout
  End Class

  ''' <summary>
  ''' The presentation's slides; Count grows with each slide added.
  ''' </summary>
  Public Class Slides
    Private ReadOnly _slides As New List(Of Slide)

    Friend ReadOnly Property FileNames As IEnumerable(Of String)
      Get
        Return _slides.SelectMany(Function(slide) slide.Shapes.FileNames)
      End Get
    End Property

    Public ReadOnly Property Count As Integer
      Get
        Return _slides.Count
      End Get
    End Property

    Public Function AddSlide(ByVal index As Integer, ByVal customLayout As CustomLayout) As Slide
      Dim slide As New Slide
      _slides.Insert(index - 1, slide)
      Return slide
    End Function
  End Class

  Public Class Slide
    Public ReadOnly Property Shapes As New Shapes
  End Class

  Public Class Shapes
    Friend ReadOnly FileNames As New List(Of String)

    Public Sub AddPicture(ByVal fileName As String, ByVal linkToFile As Microsoft.Office.Core.MsoTriState, ByVal saveWithDocument As Microsoft.Office.Core.MsoTriState, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
      FileNames.Add(fileName)
    End Sub
  End Class

End Namespace
