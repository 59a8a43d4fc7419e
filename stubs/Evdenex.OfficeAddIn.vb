' Stand-in for the PowerPoint add-in (Evdenex.OfficeAddIn.PPT): only the members this program calls.
' It cannot drive PowerPoint: it counts the slides of a .pptx package, keeps the current slide and
' raises the slide show events where stepping through the show would raise them.

Imports System.IO.Compression

Namespace Evdenex.OfficeAddIn.PPT

  Public Delegate Sub SlideShowNextSlideEventHandler(ByVal page_no As Integer)
  Public Delegate Sub SlideShowEndEventHandler(ByVal sender As Object)

  Public Class SlideShowHelper
    Public Event SlideShowNextSlide As SlideShowNextSlideEventHandler
    Public Event SlideShowEnd As SlideShowEndEventHandler
    Public ReadOnly Property PPT As PPTSlideShow

    ''' <summary>
    ''' Opens the show at its first slide and returns how many slides the file holds.
    ''' </summary>
    Public Function OpenPPT(ByVal fileName As String) As Integer
      Using zip = ZipFile.OpenRead(fileName)
        _PPT = New PPTSlideShow(Me, zip.Entries.Where(Function(e) e.FullName Like "ppt/slides/slide*.xml").Count())
      End Using
      Return PPT.PPT_Count
    End Function

    ''' <summary>
    ''' Places an annotation picture on a slide; there is no PowerPoint slide to place it on.
    ''' </summary>
    Public Sub AddImage(ByVal indexOfPage As Integer, ByVal fileName As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
    End Sub

    Friend Sub OnNextSlide(ByVal page_no As Integer)
      RaiseEvent SlideShowNextSlide(page_no)
    End Sub

    Friend Sub OnEnd()
      RaiseEvent SlideShowEnd(Me)
    End Sub
  End Class

  ''' <summary>
  ''' The running show: its slide count and current slide (1-based). Stepping past the last slide, or
  ''' exiting, ends the show once.
  ''' </summary>
  Public Class PPTSlideShow
    Private ReadOnly _helper As SlideShowHelper
    Private _current As Integer = 1
    Private _running As Boolean = True
    Public ReadOnly Property PPT_Count As Integer

    Friend Sub New(ByVal helper As SlideShowHelper, ByVal count As Integer)
      _helper = helper
      _PPT_Count = count
    End Sub

    Public Sub NextSlide()
      If _current < PPT_Count Then
        _current += 1
        _helper.OnNextSlide(_current)
      Else
        ExitSlideShow()
      End If
    End Sub

    Public Sub PreviousSlide()
      If _current > 1 Then
        _current -= 1
        _helper.OnNextSlide(_current)
      End If
    End Sub

    Public Sub ExitSlideShow()
      If _running Then
        _running = False
        _helper.OnEnd()
      End If
    End Sub

    Public Sub ExitPPT()
      ExitSlideShow()
    End Sub

    ''' <summary>
    ''' Saves the annotated presentation; there is no PowerPoint file to save into.
    ''' </summary>
    Public Sub SaveAnnotation()
    End Sub
  End Class

End Namespace
