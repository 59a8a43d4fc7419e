' Runs a PowerPoint slide show from the panel and lets the user draw over it. OpenPPT opens the
' file through a SlideShowHelper, wires its slide and end events, and calls
' whileSlideOpenOrEnd(True). That call saves the window's current content in PreShowerControl and
' shows a new layer with one paper per slide. As slides advance, the board's page follows. When
' the show ends, the user is asked about saving annotations and timerAfterSlideShow runs
' OnSlideShowEnded 500 ms later; a later whileSlideOpenOrEnd(False) call puts the saved content
' back.
Imports Evdenex.Utilities.ScreenRecord.ControlPanel
Imports Evdenex.DrawingLib.Controls
Imports System.Windows
Imports Evdenex.DrawingInterface
Imports SmartStudio.WPFComponent.FavoriteClasses
Imports SmartStudio.WPFComponent.FolderTree
Imports Evdenex.OfficeAddIn.PPT
Imports System.Windows.Threading
Imports Evdenex.Controls
Imports Evdenex.DrawingLib

Partial Public Class MainPanel
    Inherits System.Windows.Window

#Region "Office PPT"
    ''' <summary>
    ''' Any earlier helper is disposed first, so only one show's events are wired at a time. A slide
    ''' count of zero or less drops the new helper and shows a resource message. Any exception is
    ''' shown as text, and GC.Collect runs on every path.
    ''' </summary>
    Private Sub OpenPPT(ByVal fileName As String)
        Try
            DisposeSlideShowHelper()
            helper = New SlideShowHelper
            Dim count As Integer = helper.OpenPPT(fileName)
            If (count > 0) Then
                AddHandler helper.SlideShowNextSlide, New SlideShowNextSlideEventHandler(AddressOf helper_SlideShowNextSlide)
                AddHandler helper.SlideShowEnd, New SlideShowEndEventHandler(AddressOf helper_SlideShowEnd)
                SetDrawingTool(ToolType.Idle)
                whileSlideOpenOrEnd(True)
            Else
                helper = Nothing
                System.Windows.MessageBox.Show(Application.Current.Resources("AppResources:o[%=74]%o").ToString)
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' With True, a fresh layer is built and the current content is saved; with False, the saved
    ''' content is restored. If nothing was saved, the call exits early, before the content swap and
    ''' before any timer starts.
    ''' </summary>
    Private Sub whileSlideOpenOrEnd(ByVal isBeforeShow As Boolean)
        Dim colCount As Integer
        Dim keeper As Object = Nothing
        ' Resetting the choice here means the next show end asks the user again.
        enuOperaForSlideShowEnd = SlideShowEndOperation.NoOpera
        ' Paging and closing go to the slide show while it runs.
        AppState.IsSlideShowRunning = isBeforeShow
        If isBeforeShow Then
            keeper = New InputAndShowLayer
            ' Add New Slide Empty Pages
            With keeper.Canvas
                colCount = helper.PPT.PPT_Count
                ' Pads the papers up to the slide count. For example, 1 paper and 10 slides adds 9
                ' clones, with i running from 1 to 9; if there are already at least as many papers
                ' as slides, none are added.
                For i As Integer = .Papers.Count To colCount - 1
                    .Papers.AddNewPageClone()
                Next
                Dim ss As Integer = 0
                ' Only the first colCount papers get the slide-show background.
                For H As Integer = ss To colCount - 1
                    Dim paper As IDrawingPaper = .Papers.Item(H)
                    Dim bg As New PaperBackground
                    bg.Type = BgType.MagicPhotoShowBG
                    paper.BG = bg
                Next
                .ScaleType = UserSettings.GetInstance().GetScaleType()
                .Papers.CurrentIndex = 0
            End With
            ' Saved before the content is replaced below, so a False call can restore it.
            PreShowerControl = AppState.ActiveDrawingWindow.Content
        Else
            If PreShowerControl Is Nothing Then Exit Sub
            keeper = PreShowerControl
            PreShowerControl = Nothing
        End If
        ' The kept layer is the one the window shows and the board draws on.
        AppState.ActiveDrawingWindow.Content = keeper
        AppState.DrawingLayer = keeper
        AppState.DrawingBoard = keeper.Canvas
        ' A new timer is created on each call. Every 500 ms tick runs OnCloseButtonTimerTick.
        timerForHideCloseButtonInSlideShowMode = New System.Windows.Threading.DispatcherTimer
        AddHandler timerForHideCloseButtonInSlideShowMode.Tick, AddressOf OnCloseButtonTimerTick
        timerForHideCloseButtonInSlideShowMode.Interval = TimeSpan.FromMilliseconds(500)
        timerForHideCloseButtonInSlideShowMode.Start()
    End Sub

    Sub helper_SlideShowNextSlide(ByVal page_no As Integer)
        ' Slide numbers start at 1 and page indexes at 0, so slide 3 selects page index 2. Invoke
        ' sets the index on the UI thread and waits until it is done.
        Application.Current.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Normal, New System.Action(Sub()
                                                                                                                    AppState.DrawingBoard.DrawingPapers.CurrentPageIndex = page_no - 1

                                                                                                                    End Sub))
    End Sub

    Sub helper_SlideShowEnd(ByVal sender As Object)
        ProcessSaveAnnotation()
    End Sub
    ''' <summary>
    ''' The prompt appears only while no choice is recorded; OK records saveTheAnnotation and Cancel
    ''' leaves NoOpera.
    ''' </summary>
    Private Sub ProcessSaveAnnotation()
        If enuOperaForSlideShowEnd = SlideShowEndOperation.NoOpera Then
            If MessageBox.Show(Application.Current.Resources("AppResources:o[%=85]%o").ToString, Application.Current.Resources("AppResources:o[%=86]%o").ToString, MessageBoxButton.OKCancel) = MessageBoxResult.OK Then

                enuOperaForSlideShowEnd = SlideShowEndOperation.saveTheAnnotation
            End If
        End If
        If enuOperaForSlideShowEnd = SlideShowEndOperation.saveTheAnnotation Then

        End If

        ' Whatever the choice, OnSlideShowEnded is deferred by 500 ms through timerAfterSlideShow.
        AddHandler timerAfterSlideShow.Tick, AddressOf OnSlideShowEnded
        timerAfterSlideShow.Interval = TimeSpan.FromMilliseconds(500)
        timerAfterSlideShow.Start()

    End Sub
    Private Sub EndSlideShow()
        ' No prompt unless a slide show runs and its helper exists.
        If AppState.IsSlideShowRunning AndAlso Not helper Is Nothing Then
            ProcessSaveAnnotation()
        End If
    End Sub
    ''' <summary>
    ''' The handlers are removed before PowerPoint exits, so no later events reach this panel.
    ''' Clearing helper is also what lets the close-button timer restore the button and stop.
    ''' </summary>
    Private Sub DisposeSlideShowHelper()
        If Not helper Is Nothing Then
            RemoveHandler helper.SlideShowNextSlide, AddressOf helper_SlideShowNextSlide
            RemoveHandler helper.SlideShowEnd, AddressOf helper_SlideShowEnd
            helper.PPT.ExitPPT()
            helper = Nothing
            GC.Collect()
        End If
    End Sub

    ''' <summary>
    ''' Replaced with a new timer on each whileSlideOpenOrEnd call that gets past its early exit.
    ''' </summary>
    Private timerForHideCloseButtonInSlideShowMode As System.Windows.Threading.DispatcherTimer

    ''' <summary>
    ''' Hides the panel's close button while a show runs; once it has ended the button is back and
    ''' the timer stops.
    ''' </summary>
    Private Sub OnCloseButtonTimerTick(ByVal sender As Object, ByVal e As System.EventArgs)
        btnClose.Visibility = If(helper Is Nothing, Visibility.Visible, Visibility.Hidden)
        If helper Is Nothing Then
            ' The sender is the timer that raised this tick, so only that timer stops.
            CType(sender, System.Windows.Threading.DispatcherTimer).Stop()
        End If
    End Sub
#End Region
    Private Sub AddMouseHook()
    End Sub

End Class
