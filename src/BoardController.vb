' Acts as a lazily created single controller that switches the board among three display modes:
' Tool, Flow and FullScreen. Initialize must run first, because it fills the shared AppState with
' the cache manager, drawing layer, board, first paper and drawing window before it shows the main
' panel, the recogniser and the tray icon. Mode requests come from the panel's WinModeChanged
' event, the tray menu and the floating window, and all pass through SetDisplayMode. That path
' remembers where the floating icon stood, so the panel and the float swap at the same spot. The
' drawing window is rebuilt whenever it must move between Note and FullScreen, and its owned
' windows are carried across. Recognised shapes are inserted at once, while recognised words are
' placed as text or glyph shapes after a two-second pause.
Imports Evdenex.Utilities.KeyBoard
Imports System.Windows.Threading
Imports System.Windows.Ink
Imports IAExtender
Imports System.Windows
Imports Evdenex.DrawingLib
Imports Evdenex.DrawingInterface
Imports Microsoft.Win32
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports System.Runtime.InteropServices
Imports System.Globalization
Imports Evdenex.Utilities.WebCam
Imports Evdenex.Utilities.ScreenRecord.ControlPanel

''' <summary>
''' Most members read and write the shared AppState, so Initialize must have run before
''' UpdateWindowState, the mode changes or the recogniser are used.
''' </summary>
Public NotInheritable Class BoardController

#Region "成员变量"

    ''' <summary>
    ''' Built on the first GetInstance call; the private constructor allows no other instance.
    ''' </summary>
    Private Shared _instance As BoardController
    Private _mainPanel As MainPanel
    Private _flowWin As FlowWin
    ''' <summary>
    ''' Starts as Tool, so a first SetDisplayMode(Tool) does nothing.
    ''' </summary>
    Private _mainPanelState As BoardArgs = BoardArgs.Tool
    ''' <summary>
    ''' Written when leaving Tool (from the panel) or Flow (from the floating window), and read when
    ''' entering the other mode, so both windows appear at the same place.
    ''' </summary>
    Private _flowIconLocation As Point
    ''' <summary>
    ''' When True, returning from Flow neither adds a paper nor re-selects drawing tools.
    ''' </summary>
    Private _isSuspended As Boolean = False
    Private _ShapeRecognition As IAExtender.ShapeRecognition
    ''' <summary>
    ''' Only one pending timer is kept, and a new word result stops the previous one, so only the
    ''' latest words are placed.
    ''' </summary>
    Private _showShapeTimer As DispatcherTimer
    Private _notifyIcon As System.Windows.Forms.NotifyIcon

#End Region

    Private Sub New()
        ' Hooks the dispatcher that is current at the first GetInstance call, so the tray icon is
        ' hidden and disposed when that dispatcher shuts down.
        AddHandler Dispatcher.CurrentDispatcher.ShutdownStarted, AddressOf OnApplicationShutDownStarted
    End Sub

#Region "属性"

    Public Function IsSuspended() As Boolean
        Return _isSuspended
    End Function

    Public Sub SetSuspended(ByVal value As Boolean)
        _isSuspended = value
    End Sub

    Private Sub OnApplicationShutDownStarted(sender As Object, e As EventArgs)
        DisposeNotifyIcon()
    End Sub

    Public Shared Function GetInstance() As BoardController
        ' The first call creates the instance and, through the constructor, registers the shutdown
        ' handler.
        If _instance Is Nothing Then
            _instance = New BoardController
        End If
        Return _instance
    End Function

    Public Function GetShapeRecognizer() As ShapeRecognition
        Return _ShapeRecognition
    End Function

    Public Sub SetShapeRecognizer(value As ShapeRecognition)
        _ShapeRecognition = value
    End Sub

    Public Sub InitializeShapeRecognizer()
        ' Needs AppState.DrawingLayer, so this must come after Initialize has created the layer.
        _ShapeRecognition = New ShapeRecognition(AppState.DrawingLayer.InkCanvas)
        AddHandler _ShapeRecognition.ShapeRecognized, AddressOf ShapeRecognized
        AddHandler _ShapeRecognition.WordsRecognized,
            Sub(sender As Object, words As String)
                ' Empty results are ignored, so they do not cancel a pending timer either.
                If words.Length > 0 Then
                    If _showShapeTimer IsNot Nothing Then
                        _showShapeTimer.Stop()
                    End If
                    ' Each new result restarts a two-second wait. For example, results at 0 s and
                    ' 1.5 s give a single placement at 3.5 s, using the second result.
                    _showShapeTimer = New DispatcherTimer()
                    _showShapeTimer.Interval = TimeSpan.FromSeconds(2)
                    AddHandler _showShapeTimer.Tick,
                        Sub()
                            ' Stopped first so each timer ticks only once.
                            _showShapeTimer.Stop()
                            Select Case AppState.DrawingBoard.CurrentTool
                                Case ToolType.Text
                                    Dim textBox As RichTextBox = TextEditorWindow.GetInstance().GetMainTextBox()
                                    If textBox IsNot Nothing Then
                                        ' With the Text tool, the words captured by this closure
                                        ' go in at the end of the editor's current selection.
                                        textBox.Selection.End.InsertTextInRun(words)
                                    End If
                                Case ToolType.Pen
                                    ' With the Pen tool, each character is paired by index with a
                                    ' BoundsList entry, and the shorter of the two sets the count.
                                    ' For example, 5 characters and 3 bounds place only the first
                                    ' 3 characters.
                                    Dim count As Integer = Math.Min(_ShapeRecognition.RecognizedString.Length, _ShapeRecognition.BoundsList.Count)
                                    For i As Integer = 0 To count - 1
                                        ' The font size is the smaller side of that character's
                                        ' bounds, so a 40 by 60 box gives size 40.
                                        Dim fontSize As Double = Math.Min(_ShapeRecognition.BoundsList(i).Width, _ShapeRecognition.BoundsList(i).Height)
                                        Dim typeface As New Typeface(New FontFamily(""), FontStyles.Normal, FontWeights.Normal, FontStretches.Normal)
                                        Dim formattedText As New FormattedText(_ShapeRecognition.RecognizedString.Substring(i, 1), CultureInfo.CurrentCulture, FlowDirection.LeftToRight, typeface, fontSize, Brushes.Black)
                                        ' The outline is built at the origin; its placement comes
                                        ' from the bounds passed to InsertShape.
                                        Dim geometry As Geometry = formattedText.BuildGeometry(New Point(0, 0))
                                        Dim glyphPath As New System.Windows.Shapes.Path()
                                        glyphPath.Stroke = New SolidColorBrush(AppState.DrawingBoard.StrokeColor)
                                        glyphPath.Fill = New SolidColorBrush(AppState.DrawingBoard.StrokeColor)
                                        glyphPath.StrokeDashCap = PenLineCap.Round
                                        glyphPath.StrokeEndLineCap = PenLineCap.Round
                                        glyphPath.StrokeStartLineCap = PenLineCap.Round
                                        glyphPath.Data = geometry
                                        ' The Tag keeps the character that the glyph was built
                                        ' from.
                                        glyphPath.Tag = _ShapeRecognition.RecognizedString.Substring(i, 1)
                                        AppState.DrawingBoard.DrawingPapers.CurrentPaper.InsertShape(glyphPath, _ShapeRecognition.BoundsList(i), 0, False)
                                    Next
                            End Select
                            ' Runs for every tool, so strokes are cleared even when neither Text
                            ' nor Pen is active and nothing was inserted.
                            _ShapeRecognition.ClearStrokes()
                        End Sub
                    _showShapeTimer.Start()
                End If
            End Sub
        _ShapeRecognition.RecognitionType = RecognitionTypeEnum.All
        _ShapeRecognition.IsEnabled = True

    End Sub

#End Region

#Region "方法"

    ''' <summary>
    ''' Opens the board once the licence check has passed: the cache, the drawing layer with a first
    ''' paper, the drawing window, the panel, the start-up capture, the recogniser and the tray icon.
    ''' </summary>
    Public Sub Initialize()
        ' Everything after this reads these AppState values, so the cache, layer, board and first
        ' paper are set up first.
        AppState.CacheManager = New SmartStudio.WPFComponent.FileHelper.CacheFilesManager()
        AppState.DrawingLayer = New Evdenex.DrawingLib.Controls.InputAndShowLayer()
        AppState.DrawingBoard = AppState.DrawingLayer.Canvas
        AppState.DrawingBoard.DrawingPapers.AddPaper()
        ' The first paper shows the captured screen, so the window opens as FullScreen.
        GetDrawingWindow().WinState = DrawingWindow.WinStateEnum.FullScreen
        _mainPanel = New MainPanel
        AppState.MainPanelView = _mainPanel
        ' Panel requests go through SetDisplayMode, which ignores a request for the mode already
        ' active.
        AddHandler _mainPanel.WinModeChanged, Sub(sender As Object, e As BoardArgs) SetDisplayMode(e)
        _mainPanel.ScreenCapture()
        InitializeShapeRecognizer()
        InitNotifyIcon()
        _mainPanel.Show()
        _mainPanel.IsOpenSetLocationPopupWindow(True)
        ' The splash screen closes with no fade, and only after the panel has been shown.
        If Application._splashScreen IsNot Nothing Then
            Application._splashScreen.Close(New TimeSpan(0))
        End If
    End Sub

    Private Function GetDrawingWindow() As DrawingWindow
        ' Each call builds a new DrawingWindow and stores it in AppState.ActiveDrawingWindow
        ' before returning it; ChangeWinState relies on this to replace the window.
        AppState.ActiveDrawingWindow = New DrawingWindow
        AppState.ActiveDrawingWindow.Content = AppState.DrawingLayer
        ' Owned windows follow the drawing window's visibility, so hiding it hides every window it
        ' owns.
        AddHandler AppState.ActiveDrawingWindow.IsVisibleChanged, Sub()
                                                                      For Each win As Window In AppState.ActiveDrawingWindow.OwnedWindows
                                                                          win.Visibility = AppState.ActiveDrawingWindow.Visibility
                                                                      Next
                                                                  End Sub
        ' Ending text editing closes the editor window, which also clears its singleton, so the
        ' next edit gets a fresh window.
        AddHandler AppState.DrawingBoard.EndUpTextEditing, Sub(sender As Object) TextEditorWindow.GetInstance().Close()
        AddHandler AppState.DrawingBoard.CurrentElementLocationChanged,
            Sub(sender As Object, location As Point)
                ' The sender must be a RichTextBox, or DirectCast throws. The editor is shown
                ' before it is positioned, and its bottom is placed 10 units above the element's
                ' location using the height it has after being shown.
                TextEditorWindow.GetInstance().SetMainTextBox(DirectCast(sender, RichTextBox))
                TextEditorWindow.GetInstance().Owner = AppState.ActiveDrawingWindow
                TextEditorWindow.GetInstance().Show()
                TextEditorWindow.GetInstance().Left = location.X
                TextEditorWindow.GetInstance().Top = location.Y - TextEditorWindow.GetInstance().ActualHeight - 10
                TextEditorWindow.GetInstance().GetMainTextBox().Focus()
                TextEditorWindow.GetInstance().SetHandWritingEnabled(AppState.DrawingBoard.IsHandWriting)
            End Sub
        AppState.ActiveDrawingWindow.DataContext = DrawingWindowModel.Current
        Return AppState.ActiveDrawingWindow
    End Function

    ' 
    ' 根据Papers中的BG类型隐藏功能区
    ' 
    Public Sub UpdateWindowState()
        ' With no current paper, the window state is left unchanged.
        If AppState.DrawingBoard.DrawingPapers.CurrentPaper Is Nothing Then
            Return
        End If
        ' Or does not short-circuit here, so both comparisons always run; a paper with no
        ' background or a plain board background gets Note, and any other background gets
        ' FullScreen.
        If (AppState.DrawingBoard.DrawingPapers.CurrentPaper.BG.Type = BgType.NoBg Or AppState.DrawingBoard.DrawingPapers.CurrentPaper.BG.Type = BgType.DrawingBoard) Then
            ' The window is rebuilt only when its state really differs, because ChangeWinState
            ' closes and recreates it.
            If AppState.ActiveDrawingWindow.WinState <> DrawingWindow.WinStateEnum.Note Then
                ChangeWinState(DrawingWindow.WinStateEnum.Note)
            End If
        Else
            If AppState.ActiveDrawingWindow.WinState <> DrawingWindow.WinStateEnum.FullScreen Then
                ChangeWinState(DrawingWindow.WinStateEnum.FullScreen)
            End If
        End If
    End Sub

    Private Sub ChangeWinState(newWinState As DrawingWindow.WinStateEnum)
        ' Owned windows are detached before Close so they are not closed along with their owner,
        ' and they are reattached to the new window afterwards.
        Dim list = New List(Of Window)()

        For Each win As Window In AppState.ActiveDrawingWindow.OwnedWindows
            list.Add(win)
            win.Owner = Nothing
        Next win
        ' Content is cleared so the shared drawing layer can become the content of the new window,
        ' since a WPF element has only one parent.
        AppState.ActiveDrawingWindow.Content = Nothing
        AppState.ActiveDrawingWindow.Close()

        ' Builds the replacement window and makes it the active one, which is why the old one had
        ' to be closed first.
        AppState.ActiveDrawingWindow = GetInstance.GetDrawingWindow
        AppState.ActiveDrawingWindow.WinState = newWinState
        AppState.ActiveDrawingWindow.Show()
        AppState.ActiveDrawingWindow.Activate()

        For Each win As Window In list
            win.Owner = AppState.ActiveDrawingWindow
            win.Activate()
        Next win
    End Sub

    Private Function GetFlowWin() As FlowWin
        Dim w = New FlowWin
        ' The floating window is created with 70% opacity and reports its actions to
        ' OnFlowWinEvent.
        w.Opacity = 0.7
        AddHandler w.FlowWinEvent, AddressOf OnFlowWinEvent
        Return w
    End Function

    Private Sub InitNotifyIcon()
        _notifyIcon = New System.Windows.Forms.NotifyIcon

        _notifyIcon.Icon = New System.Drawing.Icon(System.Windows.Application.GetResourceStream(New Uri("Res/logo.ico", UriKind.Relative)).Stream)
        '赋值icon对象
        _notifyIcon.Text = CStr(Application.Current.Resources("GiftNotable"))
        '气泡（其实是tooltip）名称
        Dim newContextMenu As System.Windows.Forms.ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip()
        ' There are three menu entries, with labels taken from application resources: show the
        ' panel (Tool mode), a separator, then sticky notes and exit.
        newContextMenu.Items.Add(CStr(Application.Current.Resources("FlowIcon")), Nothing, Sub() SetDisplayMode(BoardArgs.Tool))
        newContextMenu.Items.Add("-")

        newContextMenu.Items.Add(CStr(Application.Current.Resources("WriteStickyNotes")), Nothing, Sub() CommandRouter.WriteStickyNotes())

        newContextMenu.Items.Add(CStr(Application.Current.Resources("ExitDonNote")), Nothing, Sub() DrawingWindowModel.Current.FileExitCommand.Execute(Nothing))
        '图标的上下文菜单，类似于右键
        _notifyIcon.ContextMenuStrip = newContextMenu

        ' Double-clicking the icon does the same as the first menu entry.
        AddHandler _notifyIcon.DoubleClick, Sub() SetDisplayMode(BoardArgs.Tool)

        _notifyIcon.Visible = True

    End Sub

    Private Sub DisposeNotifyIcon()
        ' A second call, or a call before InitNotifyIcon, returns at once.
        If _notifyIcon Is Nothing Then
            Return
        End If
        _notifyIcon.Visible = False
        _notifyIcon.Dispose()
        _notifyIcon = Nothing
    End Sub
#End Region

#Region "事件"

    Public Function GetDisplayMode() As BoardArgs
        Return _mainPanelState
    End Function

    Public Sub SetDisplayMode(ByVal value As BoardArgs)
        ' Requesting the current mode does nothing, so ChangeMainPanelState only sees real
        ' transitions.
        If value = _mainPanelState Then
            Return
        End If
        ' The field is updated after the transition, so ChangeMainPanelState still receives the
        ' old mode.
        ChangeMainPanelState(_mainPanelState, value)
        _mainPanelState = value
    End Sub

    Private Sub ChangeMainPanelState(ByVal oldState As BoardArgs, ByVal newState As BoardArgs)

        ' Leaving Tool records the panel's icon position, which Flow then uses to place the
        ' floating window.
        If oldState = BoardArgs.Tool AndAlso _mainPanel IsNot Nothing Then
            _flowIconLocation = _mainPanel.getFlowIconPosition()
        End If

        Select Case newState
            Case BoardArgs.Tool

                If _flowWin IsNot Nothing Then
                    ' Coming from Flow, the floating window's current position is kept, so the
                    ' panel reopens where the float was.
                    If oldState = BoardArgs.Flow Then
                        _flowIconLocation = _flowWin.Position
                    End If
                    _flowWin.Hide()
                End If

                If oldState = BoardArgs.Flow Then
                    For Each win As Window In AppState.ActiveDrawingWindow.OwnedWindows
                        ' Only the first owned window tagged QuickAccessBar is hidden; entering
                        ' Flow shows it again.
                        If win.Tag = "QuickAccessBar" Then
                            win.Hide()
                            Exit For
                        End If
                    Next win
                    ' A paper is added only while the controller is not suspended and no slide
                    ' show runs.
                    If Not _isSuspended AndAlso Not AppState.IsSlideShowRunning AndAlso _mainPanel IsNot Nothing Then _
                       _mainPanel.AddPaper()
                End If

                If AppState.ActiveDrawingWindow IsNot Nothing Then AppState.ActiveDrawingWindow.Show()

                If _mainPanel IsNot Nothing Then
                    If oldState = BoardArgs.Flow Then
                        _mainPanel.setWindowPositionByFlowIconPoint(_flowIconLocation)
                        If Not _isSuspended Then
                            ' The panel is switched to RadiationTool and then straight back to
                            ' ToolbarViewModel.SelectedTool.
                            _mainPanel.SetDrawingTool(ToolbarViewModel.RadiationTool)
                            _mainPanel.SetDrawingTool(ToolbarViewModel.SelectedTool)
                        End If
                    End If
                    _mainPanel.Show()
                    _mainPanel.IsOpenSetLocationPopupWindow(True)
                    _mainPanel.Activate()
                End If
                Exit Select
            Case BoardArgs.Flow
                If AppState.ActiveDrawingWindow IsNot Nothing Then AppState.ActiveDrawingWindow.Hide()

                If _mainPanel IsNot Nothing Then
                    _mainPanel.HideAllPopup()
                    _mainPanel.Hide()
                    _mainPanel.IsOpenSetLocationPopupWindow(False)
                End If

                ' The floating window is created once and then reused; both branches place it at
                ' the stored icon position before showing it.
                If _flowWin Is Nothing Then
                    _flowWin = GetFlowWin()
                    _flowWin.Position = _flowIconLocation
                    _flowWin.Show()
                Else
                    _flowWin.Position = _flowIconLocation
                    _flowWin.Show()
                End If

                ' Hiding the drawing window just above also hid its owned windows through the
                ' IsVisibleChanged handler, so the QuickAccessBar is made visible again here.
                For Each win As Window In AppState.ActiveDrawingWindow.OwnedWindows
                    If win.Tag = "QuickAccessBar" Then
                        win.Visibility = Visibility.Visible
                        Exit For
                    End If
                Next win

                Exit Select
            ' FullScreen hides the drawing window, the panel with its popups, and the floating
            ' window.
            Case BoardArgs.FullScreen
                If AppState.ActiveDrawingWindow IsNot Nothing Then AppState.ActiveDrawingWindow.Hide()

                If _mainPanel IsNot Nothing Then
                    _mainPanel.HideAllPopup()
                    _mainPanel.Hide()
                    _mainPanel.IsOpenSetLocationPopupWindow(False)
                End If

                If _flowWin IsNot Nothing Then
                    _flowWin.Hide()
                End If

                Exit Select
        End Select

        ' Forces a full garbage collection after every mode change.
        GC.Collect()
    End Sub

    ''' <summary>
    ''' A recognised shape takes the board's current stroke color, thickness and dash style before
    ''' it is inserted.
    ''' </summary>
    Private Shared Sub ShapeRecognized(shape As Shape, bounds As Rect)
        If shape IsNot Nothing Then
            shape.Stroke = New SolidColorBrush(AppState.DrawingBoard.StrokeColor)
            shape.StrokeThickness = AppState.DrawingBoard.StrokeThickness
            shape.StrokeDashArray = AppState.DrawingBoard.StrokeStyle
            ' The shape goes into the current paper at the recognised bounds, with the same extra
            ' arguments as the recognised glyphs.
            AppState.DrawingBoard.DrawingPapers.CurrentPaper.InsertShape(shape, bounds, 0, False)
        End If
    End Sub

    Private Sub OnFlowWinEvent(ByVal sender As Object, ByVal e As FlowWin.FlowWinAction)
        ' The sender must be a FlowWin, or DirectCast throws.
        Dim window = DirectCast(sender, FlowWin)
        Select Case e
            Case FlowWin.FlowWinAction.ZoomIn
                SetDisplayMode(BoardArgs.Tool)

            Case FlowWin.FlowWinAction.ZoomOut
                ' This hides only the floating window and leaves the mode as Flow. A later
                ' SetDisplayMode(Flow) is therefore ignored, and the float stays hidden until Tool
                ' is chosen.
                window.Hide()

            Case FlowWin.FlowWinAction.Close
                DrawingWindowModel.Current.FileExitCommand.Execute(Nothing)

            Case FlowWin.FlowWinAction.ROLLCALL
                _mainPanel.OpenUtilities("Ran0mNum")

        End Select


    End Sub

#End Region

    ''' <summary>
    ''' Single holder for the on-screen keyboard, shared by every caller of GetCurrent.
    ''' </summary>
    Public NotInheritable Class KeyBoardHost

        Private Shared _host As KeyBoardHost
        Private _keyBoard As MainKeyBoard

        Private Sub New()

        End Sub

        Public Shared Function GetCurrent() As KeyBoardHost
            If _host Is Nothing Then
                _host = New KeyBoardHost
            End If
            Return _host
        End Function

        ''' <summary>
        ''' Shows the on-screen keyboard, owned by owner; a new one is made once the last one has closed.
        ''' </summary>
        Public Sub ShowKeyboard(ByVal owner As Window)
            ' A closed keyboard reports IsLoaded as False, so a new one is built; an open keyboard
            ' is reused and only given a new owner.
            If _keyBoard Is Nothing OrElse _keyBoard.IsLoaded = False Then
                _keyBoard = New MainKeyBoard
            End If
            _keyBoard.Owner = owner
            _keyBoard.Show()
        End Sub

        ''' <summary>
        ''' Keeps an open keyboard on the board window and above the file dialog that follows, so a
        ''' file name can still be typed.
        ''' </summary>
        Public Sub LockDrawingBoardPage(ByVal window As Window)
            If _keyBoard IsNot Nothing Then
                _keyBoard.Owner = window
                _keyBoard.Topmost = True
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Single editor window that wraps a RichTextEditor and is pointed at whichever board text box
    ''' is being edited.
    ''' </summary>
    Public NotInheritable Class TextEditorWindow
        Inherits Window

        Private Shared _editorWindow As TextEditorWindow
        Private _editor As Evdenex.Controls.TextEditor.RichTextEditor

        Private Sub New()
            _editor = New Evdenex.Controls.TextEditor.RichTextEditor
            Content = _editor
        End Sub

        Public Shared Function GetInstance() As TextEditorWindow
            If _editorWindow Is Nothing Then
                _editorWindow = New TextEditorWindow()
                ' Closing clears the singleton, so the next GetInstance builds a new window, since
                ' a closed WPF window cannot be shown again.
                AddHandler _editorWindow.Closed, Sub() _editorWindow = Nothing
            End If
            Return _editorWindow
        End Function

        Public Function GetMainTextBox() As RichTextBox
            Return _editor.MainRTB
        End Function

        Public Sub SetMainTextBox(value As RichTextBox)
            ' Points the editor at the board's own RichTextBox, so editing acts directly on the
            ' element placed on the paper.
            _editor.MainRTB = value
        End Sub

        Public Function IsHandWritingEnabled() As Boolean
            Return _editor.IsHandWritingEnabled
        End Function

        Public Sub SetHandWritingEnabled(value As Boolean)
            _editor.IsHandWritingEnabled = value
        End Sub

    End Class

End Class
