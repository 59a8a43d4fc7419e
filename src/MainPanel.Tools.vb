' Partial MainPanel window code that builds and drives the board's tool interface. It fills the
' background and drawing-catalog button panels, wires property-panel controls to their handlers,
' and maps tool buttons onto the shared AppState.DrawingBoard. A tool click passes a ToolType name
' from the button's Tag to SetDrawingTool, which updates the board and its default stroke
' settings. AfterSetTool then re-syncs the checked states, the shape recognizer and focus. After
' load, LoadXamlDrawing reads a folder path from the registry into strDrawingPath, and
' LoadDrawingFiles turns that folder's Drawing.xml catalog into nested popup buttons. Window
' position sets PopupPlacement, which drawing sub-buttons follow through a binding, and mode
' changes go through RaiseWinModeChanged so a running slide show is offered a save first.
Imports System.Windows
Imports System.Windows.Condition
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes
Imports System.Windows.Threading
Imports SmartStudio.WPFComponent
Imports Evdenex.DrawingInterface.DrawingElements
Imports Evdenex.DrawingInterface

Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Windows.Interop
Imports SmartStudio.WPFComponent.SplitButtonWithPopupList
Imports Microsoft.Win32


Partial Public Class MainPanel
    Inherits System.Windows.Window

#Region "MainPanelController 接口实现"
    ''' <summary>
    ''' Adds a background icon to the front of spCustomBG. Any existing icon for the same background
    ''' is removed first, so re-adding a background moves it to the front instead of duplicating it.
    ''' </summary>
    Private Function addBgIconButton(ByVal bg As PaperBackground) As CustomRadioButton

        Dim tempColor As System.Windows.Media.Color
        'Remove Icon if it exists

        For i = 0 To spCustomBG.Children.Count
            ' Any exception raised while reading a child, for example a Tag that is not a
            ' PaperBackground, is swallowed, and the scan moves on to the next index.
            Try
                Dim Icon As CustomRadioButton = spCustomBG.Children.Item(i)
                Dim iconBg As PaperBackground = Icon.Tag
                ' Image and Picture backgrounds count as duplicates when their ImageURIString
                ' matches. Color backgrounds count as duplicates when their ColorString matches.
                ' Other types are never removed.
                Select Case bg.Type
                    Case BgType.Image, BgType.Picture
                        If bg.ImageURIString = iconBg.ImageURIString Then
                            spCustomBG.Children.RemoveAt(i)

                            ' The loop stops right after RemoveAt, so the shifted indexes are
                            ' never visited again.
                            Exit For
                        End If
                    Case BgType.Color
                        If bg.ColorString = iconBg.ColorString Then
                            spCustomBG.Children.RemoveAt(i)

                            Exit For
                        End If
                End Select
            Catch
            End Try
        Next

        Dim iconButton As New CustomRadioButton
        iconButton.SetResourceReference(FrameworkElement.StyleProperty, "AppBarRadioButtonStyle")
        ' addStudyBgButton uses the same StringResolver argument, so custom and study background
        ' buttons share one radio group and only one can be checked at a time.
        iconButton.GroupName = StringResolver.ResolveString(-138123613)
        ' SelectPaperBackground can read the PaperBackground back from the Tag, and the duplicate
        ' scan above compares against it.
        iconButton.Tag = bg

        Select Case bg.Type
            Case BgType.Color
                Dim convertedColor = ColorConverter.ConvertFromString(bg.ColorString)
                ' If the converter yields Nothing, the fill falls back to the uninitialized
                ' tempColor instead of failing.
                Dim fillColor As System.Windows.Media.Color = If(convertedColor Is Nothing, tempColor, CType(convertedColor, System.Windows.Media.Color))
                Dim rect As New Rectangle
                rect.Fill = New SolidColorBrush(fillColor)
                rect.Width = 48
                rect.Height = 36
                iconButton.Content = rect
            Case BgType.Image, BgType.Picture

                Dim img As New System.Windows.Controls.Image()
                ' The URI is built straight from ImageURIString, so that string must be an
                ' absolute URI.
                img.Source = New BitmapImage(New Uri(bg.ImageURIString))
                img.Width = 48
                img.Height = 36

                iconButton.Content = img
        End Select
        AddHandler iconButton.Click, AddressOf SelectPaperBackground

        ' Inserting at index 0 puts the newest background first.
        spCustomBG.Children.Insert(0, iconButton)

        Return iconButton
    End Function
    ''' <summary>
    ''' Appends a study background button whose Tag holds the file name for
    ''' SelectResourceBackground. The text argument is a resource key, not display text, because it
    ''' is applied with SetResourceReference.
    ''' </summary>
    Private Function addStudyBgButton(ByVal filename As String, ByVal text As String) As CustomRadioButton

        Dim iconButton As New CustomRadioButton
        iconButton.GroupName = StringResolver.ResolveString(-138123613)
        iconButton.Tag = filename
        iconButton.SetResourceReference(CustomRadioButton.IconProperty, "IconStudyBackground")
        iconButton.SetResourceReference(CustomRadioButton.TextProperty, text)

        AddHandler iconButton.Click, AddressOf SelectResourceBackground

        spStudyBG.Children.Add(iconButton)

        Return iconButton
    End Function
    Private Sub fillSplitButtons()
    End Sub
    ''' <summary>
    ''' Keeps a most-recently-used list of image files on a split button. A known file moves to the
    ''' front. A new file is inserted at the front, and the list is first trimmed when it already
    ''' holds more than four entries.
    ''' </summary>
    Private Sub addItemToSplitButtonWithPopupList(ByVal splitbuttion As SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList, ByVal filename As String)
        Dim Added As Boolean = False

        For Each item In splitbuttion.Items
            If item.Key = filename Then
                ' Exit For follows the Move immediately, so the For Each never continues over the
                ' reordered collection.
                splitbuttion.Items.Move(splitbuttion.Items.IndexOf(item), 0)
                Added = True
                Exit For
            End If
        Next
        If Added = False Then
            ' Example: with ListItemsCount 5, the entry at index 4 is removed and the new entry is
            ' inserted at 0, so the count stays at 5.
            If splitbuttion.ListItemsCount > 4 Then
                splitbuttion.Items.RemoveAt(splitbuttion.ListItemsCount - 1)
            End If
            Dim img As New System.Windows.Controls.Image
            img.Height = 36
            img.Width = 36
            img.Margin = New Thickness(10, 4, 10, 2)
            ' filename must be an absolute path or URI, because it is passed to the Uri
            ' constructor and is also used as the match Key.
            img.Source = New BitmapImage(New Uri(filename))
            Dim btnInfo As New SmartStudio.WPFComponent.SplitButtonWithPopupList.ButtonInfo()
            btnInfo.Content = img
            btnInfo.Key = filename
            splitbuttion.Items.Insert(0, btnInfo)
        End If
        ' In both branches the chosen file now sits at index 0, so selecting 0 and checking the
        ' button marks it as current.
        splitbuttion.SelectedIndex = 0
        splitbuttion.IsChecked = True
    End Sub
    Private Sub AddButtonsToPropertiesPanel()
        AddHandler splbtnStrokeColor.Click, AddressOf HandleNoOp
        ' The color picker is attached to splbtnStrokeColor, and the button's own Click goes to
        ' HandleNoOp.
        Dim attachColorPickerOnButton As New SmartStudio.WPFComponent.ColorPicker.AttachColorPickerOnButton(splbtnStrokeColor)
        AddHandler attachColorPickerOnButton.SelectedColorChanged, AddressOf OnColorChanged
        ' The handler is attached before the initial Blue is set, so if this assignment raises
        ' SelectedColorChanged, OnColorChanged already receives it.
        attachColorPickerOnButton.SelectedColor = Colors.Blue

        AddHandler splbtnStrokeThiness.SendCommand, AddressOf OnStrokeThicknessSelected

        AddHandler splbtnStrokeStyle.SendCommand, AddressOf OnStrokeStyleSelected

        AddHandler splbtnOpacity.Click, AddressOf OnOpacityButtonClick

        AddHandler sldOpacity.ValueChanged, AddressOf OnOpacityChanged

        AddHandler splbtnClearPaper.Click, AddressOf OnClearClick

        AddHandler splbtnEraser.SendCommand, AddressOf OnEraseSizeSelected
    End Sub
    ''' <summary>
    ''' Runs the loaders in a fixed order, with the XAML drawing catalog built last.
    ''' </summary>
    Private Sub AfterWindowLoaded()
        LoadTK()
        InitExtender()
        InitLabdig()
        LoadOutsideTools()

        LoadXamlDrawing()

    End Sub
    Private Sub WinMainPanel_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The threshold is half of the free horizontal space. Example: with a 1920 screen and a
        ' 400 window, a Left above 760 counts as the right side, and popups then open to the left.
        If Me.Left > (SystemParameters.PrimaryScreenWidth - Me.ActualWidth) / 2 Then
            Me.PopupPlacement = Primitives.PlacementMode.Left
            ' rotateLocation is flipped with ScaleX in the other branch, mirroring it to match the
            ' side the window sits on.
            rotateLocation.ScaleX = 1
            popsetLocation.HorizontalOffset = 0
            popsetLocation.VerticalOffset = SystemParameters.PrimaryScreenHeight / 2

        Else
            Me.PopupPlacement = Primitives.PlacementMode.Right
            rotateLocation.ScaleX = -1
            ' Setting the offset to the screen width minus the popup's own width pins
            ' popsetLocation to the right edge. Both branches centre it vertically.
            popsetLocation.HorizontalOffset = SystemParameters.PrimaryScreenWidth - popsetLocation.ActualWidth
            popsetLocation.VerticalOffset = SystemParameters.PrimaryScreenHeight / 2
        End If
    End Sub
    ''' <summary>
    ''' Places the window near the bottom-right of the primary screen. Example: on a 1920x1080
    ''' screen with a 400x600 window, Left is 1520 × 0.99 = 1504.8 and Top is 480 × 0.8 = 384.
    ''' </summary>
    Private Sub setWindowStartUpLocation()
        Dim workingHeight As Double = SystemParameters.PrimaryScreenHeight
        Dim workingWidth As Double = SystemParameters.PrimaryScreenWidth
        Me.WindowStartupLocation = WindowStartupLocation.Manual

        ' ActualWidth and ActualHeight are zero until WPF has laid out the window, so the result
        ' depends on when this method runs.
        Me.Left = (workingWidth - Me.ActualWidth) * 0.99
        Me.Top = (workingHeight - Me.ActualHeight) * 0.8

    End Sub
    Private Sub dckpnlTitle_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' WPF's DragMove requires the left mouse button to be down, which this handler's event
        ' guarantees.
        DragMove()

    End Sub
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' The change is routed through RaiseWinModeChanged, so a running slide show gets the save
        ' prompt instead of an immediate mode switch.
        RaiseWinModeChanged(BoardArgs.FlowBar)
    End Sub
    Private Sub RaiseWinModeChanged(ByVal mode As BoardArgs)
        ' While a slide show runs, the save prompt takes the place of the mode change. Cancel
        ' leaves the board as it is, and neither No nor Yes raises WinModeChanged from this
        ' branch.
        If AppState.IsSlideShowRunning Then
            ' No is the default button. The "白板" argument fills the placeholder in the SavePrompt
            ' resource.
            Select Case MsgBox(String.Format(Application.Current.Resources.Item("SavePrompt").ToString, "白板"), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton2, Application.Current.Resources.Item("Title").ToString)
                Case MsgBoxResult.Cancel

                Case MsgBoxResult.No
                    ' The chosen end-of-show operation is stored before EndSlideShow is called, so
                    ' it is already in place for whatever reads it while the show ends.
                    Me.enuOperaForSlideShowEnd = SlideShowEndOperation.CloseBoard
                    Me.EndSlideShow()
                Case MsgBoxResult.Yes
                    Me.enuOperaForSlideShowEnd = SlideShowEndOperation.SaveAndCloseBoard
                    Me.EndSlideShow()
            End Select
        Else
            RaiseEvent WinModeChanged(Me, mode)
        End If
    End Sub
    Private Sub ExitApp()
        ' The FileExitCommand on the current DrawingWindowModel is executed with no parameter.
        DrawingWindowModel.Current.FileExitCommand.Execute(Nothing)
    End Sub
    Private Sub OnExitClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ExitApp()
    End Sub
    Private Sub CustomButtonPlacementBindingHelper(ByVal btn As CustomButton)
        ' Binds to PopupPlacement on this window, so each drawing sub-button follows that
        ' property when it changes.
        Dim bind As New Binding("PopupPlacement")
        ' PopupPlacement is switched by WinMainPanel_LocationChanged, so bound sub-buttons flip
        ' their popup side whenever the window crosses the screen midpoint.
        bind.Source = Me
        btn.SetBinding(CustomButton.PlacementProperty, bind)

    End Sub

    ''' <summary>
    ''' Returns FlowIcon's top-left corner in screen coordinates. setWindowPositionByFlowIconPoint
    ''' takes such a point and reverses the mapping.
    ''' </summary>
    Public Function getFlowIconPosition() As Point
        Return FlowIcon.PointToScreen(New Point(0, 0))
    End Function
    ''' <summary>
    ''' Moves the window so that FlowIcon lands on point p. Example: if FlowIcon sits at (20, 30)
    ''' inside the window and p is (500, 400), the window goes to Left 480, Top 370.
    ''' </summary>
    Public Sub setWindowPositionByFlowIconPoint(ByVal p As Point)
        Dim oldp = UiHelpers.GetPositionRelativeTo(FlowIcon, Me)
        ' Point is a structure, so Offset changes this local copy and leaves p untouched.
        Dim newp = p
        newp.Offset(-oldp.X, -oldp.Y)
        Me.Left = newp.X
        Me.Top = newp.Y
    End Sub
    Private Sub FlowIcon_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' Clicking the flow icon requests FlowIcon mode through the same path as the close button.
        RaiseWinModeChanged(BoardArgs.FlowIcon)
    End Sub

    Private Sub ToolType_Clicked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim item As System.Windows.Controls.RadioButton = sender
        If item IsNot Nothing Then
            ' The Tag must hold a ToolType member name, which SetDrawingTool(String) parses.
            Dim strCategryID As String = item.Tag.ToString()
            SetDrawingTool(strCategryID)
        End If


        ' Each of the three tool popups is closed after a selection unless the user has pinned it
        ' open.
        If Me.custombtnStroke.IsPinned Then
        Else
            Me.custombtnStroke.IsPopupOpened = False
        End If
        If Me.custombtnDraw.IsPinned Then
        Else
            Me.custombtnDraw.IsPopupOpened = False
        End If
        If Me.custombtnUtilities.IsPinned Then
        Else
            Me.custombtnUtilities.IsPopupOpened = False
        End If
    End Sub
    ''' <summary>
    ''' Enum.Parse is case-sensitive and also accepts numeric strings. A name that is not a ToolType
    ''' member raises an exception that propagates to the caller.
    ''' </summary>
    Public Sub SetDrawingTool(ByVal strKey As String)
        Try
            Dim st As ToolType = CType([Enum].Parse(GetType(ToolType), strKey), ToolType)
            SetDrawingTool(st)
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Sets the board's tool. For pen-like tools it also resets stroke color and thickness to
    ''' per-tool defaults when the tool changes. Every path ends in AfterSetTool, including values
    ''' that match no case.
    ''' </summary>
    Public Sub SetDrawingTool(ByVal tool As Evdenex.DrawingInterface.ToolType)
        Select Case tool
            Case ToolType.Selection
                AppState.DrawingBoard.CurrentTool = ToolType.Selection
            Case ToolType.Hand
                AppState.DrawingBoard.CurrentTool = ToolType.Hand
            Case ToolType.Eraser
                ' Eraser only switches the board's eraser mode to Stroke and leaves CurrentTool
                ' unchanged.
                AppState.DrawingBoard.CurrentEraserMode = EraserMode.Stroke
            Case ToolType.Laser
                AppState.DrawingBoard.CurrentTool = ToolType.Laser
            Case ToolType.Brush
                AppState.DrawingBoard.CurrentTool = ToolType.Brush
                ' Defaults apply only when the new tool differs from PrevTool as DrawingBoard
                ' keeps it. Choosing Brush again therefore keeps the user's color and thickness.
                If AppState.DrawingBoard.CurrentTool <> AppState.DrawingBoard.PrevTool Then
                    ' The reset is skipped only when the previous tool was Eraser in Stroke mode.
                    ' Example: Highlighter followed by Brush gives blue at 4, while Eraser in
                    ' Stroke mode followed by Brush keeps the current stroke.
                    If AppState.DrawingBoard.PrevTool <> ToolType.Eraser OrElse AppState.DrawingBoard.CurrentEraserMode <> EraserMode.Stroke Then
                        AppState.DrawingBoard.StrokeColor = Colors.Blue
                        AppState.DrawingBoard.StrokeThickness = 4
                    End If

                End If
            Case ToolType.Highlighter
                AppState.DrawingBoard.CurrentTool = ToolType.Highlighter
                If AppState.DrawingBoard.CurrentTool <> AppState.DrawingBoard.PrevTool Then
                    If AppState.DrawingBoard.PrevTool <> ToolType.Eraser OrElse AppState.DrawingBoard.CurrentEraserMode <> EraserMode.Stroke Then
                        AppState.DrawingBoard.StrokeColor = Colors.Yellow
                        AppState.DrawingBoard.StrokeThickness = 10
                    End If

                End If
            Case ToolType.ShortLine
                AppState.DrawingBoard.CurrentTool = ToolType.ShortLine
                If AppState.DrawingBoard.CurrentTool <> AppState.DrawingBoard.PrevTool Then
                    If AppState.DrawingBoard.PrevTool <> ToolType.Eraser OrElse AppState.DrawingBoard.CurrentEraserMode <> EraserMode.Stroke Then
                        AppState.DrawingBoard.StrokeColor = Colors.Black
                        AppState.DrawingBoard.StrokeThickness = 10
                    End If

                End If
            Case ToolType.Sign
                AppState.DrawingBoard.CurrentTool = ToolType.Sign
                If AppState.DrawingBoard.CurrentTool <> AppState.DrawingBoard.PrevTool Then
                    If AppState.DrawingBoard.PrevTool <> ToolType.Eraser OrElse AppState.DrawingBoard.CurrentEraserMode <> EraserMode.Stroke Then
                        AppState.DrawingBoard.StrokeColor = Colors.Black
                        AppState.DrawingBoard.StrokeThickness = 7
                    End If

                End If
            Case ToolType.Marker
                AppState.DrawingBoard.CurrentTool = ToolType.Marker
                If AppState.DrawingBoard.CurrentTool <> AppState.DrawingBoard.PrevTool Then
                    If AppState.DrawingBoard.PrevTool <> ToolType.Eraser OrElse AppState.DrawingBoard.CurrentEraserMode <> EraserMode.Stroke Then
                        AppState.DrawingBoard.StrokeColor = Colors.Black
                        AppState.DrawingBoard.StrokeThickness = 7
                    End If

                End If
            Case ToolType.BalckBoard
                AppState.DrawingBoard.CurrentTool = ToolType.BalckBoard
            ' These four tools are stored as passed in, with no stroke defaults.
            Case ToolType.Stamp, ToolType.ImageFillTool, ToolType.EraseSmall, ToolType.EraseStroke
                AppState.DrawingBoard.CurrentTool = tool
            Case ToolType.Dash
                AppState.DrawingBoard.CurrentTool = ToolType.Dash
                If AppState.DrawingBoard.CurrentTool <> AppState.DrawingBoard.PrevTool Then
                    If AppState.DrawingBoard.PrevTool <> ToolType.Eraser OrElse AppState.DrawingBoard.CurrentEraserMode <> EraserMode.Stroke Then
                        AppState.DrawingBoard.StrokeColor = Colors.Gray
                        AppState.DrawingBoard.StrokeThickness = 2
                    End If

                End If
            Case ToolType.Rectangle
                AppState.DrawingBoard.CurrentTool = ToolType.Rectangle
                If AppState.DrawingBoard.CurrentTool <> AppState.DrawingBoard.PrevTool Then
                    If AppState.DrawingBoard.PrevTool <> ToolType.Eraser OrElse AppState.DrawingBoard.CurrentEraserMode <> EraserMode.Stroke Then
                        AppState.DrawingBoard.StrokeColor = Colors.Black
                        AppState.DrawingBoard.StrokeThickness = 2
                    End If
                End If
            Case ToolType.Arrow
                AppState.DrawingBoard.CurrentTool = ToolType.Arrow
            Case ToolType.CrossArrow
                AppState.DrawingBoard.CurrentTool = ToolType.CrossArrow
            Case ToolType.TripleArrow
                AppState.DrawingBoard.CurrentTool = ToolType.TripleArrow
            Case ToolType.Ellipse
                AppState.DrawingBoard.CurrentTool = ToolType.Ellipse
            Case ToolType.CurveLine
                AppState.DrawingBoard.CurrentTool = ToolType.CurveLine
            Case ToolType.Polygon
                AppState.DrawingBoard.CurrentTool = ToolType.Polygon
            Case ToolType.CubeRect
                AppState.DrawingBoard.CurrentTool = ToolType.CubeRect
            Case ToolType.Line
                AppState.DrawingBoard.CurrentTool = ToolType.Line
            Case ToolType.Arc
                AppState.DrawingBoard.CurrentTool = ToolType.Arc
            Case ToolType.Cylinder
                AppState.DrawingBoard.CurrentTool = ToolType.Cylinder
            Case ToolType.Cuboid
                AppState.DrawingBoard.CurrentTool = ToolType.Cuboid
            Case ToolType.Sphere
                AppState.DrawingBoard.CurrentTool = ToolType.Sphere
            Case ToolType.Tangle
                AppState.DrawingBoard.CurrentTool = ToolType.Tangle
            Case ToolType.Cone
                AppState.DrawingBoard.CurrentTool = ToolType.Cone

            Case ToolType.TextInput
                AppState.DrawingBoard.CurrentTool = ToolType.TextInput
            Case ToolType.Picture
                AppState.DrawingBoard.CurrentTool = ToolType.Picture
            Case ToolType.AddImageFile
                AppState.DrawingBoard.CurrentTool = ToolType.AddImageFile
                ' The recognition type is set to Text here, but AfterSetTool enables the
                ' recognizer only for TextRecognition and Recognition, so it stays disabled for
                ' this tool.
                BoardController.GetInstance().GetShapeRecognizer().RecognitionType = IAExtender.RecognitionTypeEnum.Text

            Case ToolType.TextRecognition
                AppState.DrawingBoard.CurrentTool = ToolType.TextRecognition
                BoardController.GetInstance().GetShapeRecognizer().RecognitionType = IAExtender.RecognitionTypeEnum.Text
            Case ToolType.Recognition
                AppState.DrawingBoard.CurrentTool = ToolType.Recognition
                ' Recognition is the only case that switches the recognizer to Shape mode.
                BoardController.GetInstance().GetShapeRecognizer().RecognitionType = IAExtender.RecognitionTypeEnum.Shape
            Case ToolType.CaptureStillImage
                AppState.DrawingBoard.CurrentTool = ToolType.CaptureStillImage
            Case ToolType.CaptureVideoImage
                AppState.DrawingBoard.CurrentTool = ToolType.CaptureVideoImage
        End Select

        AfterSetTool()
    End Sub
    ''' <summary>
    ''' Re-derives the UI from board state after every tool change, so button checks always follow
    ''' CurrentTool rather than whichever button was clicked.
    ''' </summary>
    Private Sub AfterSetTool()
        Me.btnSelectedTool.IsChecked = (AppState.DrawingBoard.CurrentTool = ToolType.Selection)

        Me.btnBrush.IsChecked = (AppState.DrawingBoard.CurrentTool = ToolType.Brush)

        Me.btnHand.IsChecked = (AppState.DrawingBoard.CurrentTool = ToolType.Hand)

        Dim eraserButtonChecked As Boolean = False
        ' The eraser split button shows as checked for Eraser in Stroke mode and also for Laser.
        If AppState.DrawingBoard.CurrentTool = ToolType.Eraser Then
            If AppState.DrawingBoard.CurrentEraserMode = EraserMode.Stroke Then
                eraserButtonChecked = True
            End If
        ElseIf AppState.DrawingBoard.CurrentTool = ToolType.Laser Then
            eraserButtonChecked = True
        End If
        Me.splbtnEraser.IsChecked = eraserButtonChecked

        Select Case AppState.DrawingBoard.CurrentTool
            Case ToolType.TextRecognition, ToolType.Recognition
                ' The shape recognizer runs only while one of the two recognition tools is active
                ' and is switched off for every other tool.
                BoardController.GetInstance().GetShapeRecognizer().IsEnabled = True
            Case Else
                BoardController.GetInstance().GetShapeRecognizer().IsEnabled = False
        End Select

        ' Focus goes back to the active drawing window after a toolbar click.
        AppState.ActiveDrawingWindow.Focus()
    End Sub

    ''' <summary>
    ''' Load the directory information of Xaml drawing of each board.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getDrawingPathFromRegistry()
        Try

            Dim helpkey As RegistryKey
            Dim hkml As RegistryKey = Registry.LocalMachine
            ' OpenSubKey opens the key read-only and returns Nothing when the key is missing. The
            ' resulting exception on GetValue is caught, and strDrawingPath keeps whatever it held
            ' before.
            helpkey = hkml.OpenSubKey("Software\Evdenex\Smart Board\Board Tools")
            strDrawingPath = helpkey.GetValue("DrawingPath").ToString
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds the drawing catalog buttons under custombtnDraw from Drawing.xml in the registry
    ''' folder. It does nothing when no folder is known, the file is missing or the catalog fails to
    ''' load.
    ''' </summary>
    Private Sub LoadXamlDrawing()
        getDrawingPathFromRegistry()
        If strDrawingPath Is Nothing Then
            Return
        End If

        Dim strFilename As String = System.IO.Path.Combine(strDrawingPath, "Drawing.xml")
        If File.Exists(strFilename) Then
            Dim xmlCatalog = Evdenex.Res.FileLocationHelper.LoadFiles.LoadXML(strFilename)
            If xmlCatalog IsNot Nothing Then
                LoadDrawingFiles(xmlCatalog, spDraw, custombtnDraw)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Recursively turns a catalog into buttons in parentPanel. Each sub-catalog becomes a pinnable
    ''' CustomButton with its own popup panel, and each frame definition whose file exists becomes a
    ''' radio button. Returns parentPanel's child count, which also counts any children the panel
    ''' already held.
    ''' </summary>
    Private Function LoadDrawingFiles(ByVal ctl As Evdenex.Res.FileLocationHelper.Catalog, ByVal parentPanel As StackPanel, ByVal parentCustomButton As CustomButton) As Integer
        If ctl.CatalogList IsNot Nothing Then
            For Each subCatalog In ctl.CatalogList
                Dim subButton As New CustomButton
                ' The new button is linked to its parent and given a popup panel and a placement
                ' binding before recursion, even though it is added to parentPanel only if its
                ' subtree turns out non-empty.
                subButton.ParentCustomButton = parentCustomButton
                subButton.IsShowPin = True
                subButton.Text = subCatalog.Text
                If subCatalog.Icon <> String.Empty Then
                    Dim fullname As String = RelativePathToFullPath(strDrawingPath, subCatalog.Icon)
                    If File.Exists(fullname) Then
                        Dim bmpIcon As BitmapImage = New BitmapImage(New Uri(fullname))
                        ' Freezing makes the bitmap read-only and cheaper for WPF to share across
                        ' the many buttons.
                        bmpIcon.Freeze()
                        subButton.Icon = bmpIcon
                    End If
                End If

                Dim splitbuttonPopup As New StackPanel
                subButton.PopupContent.Add(splitbuttonPopup)
                CustomButtonPlacementBindingHelper(subButton)

                ' Example: a sub-catalog whose only entries point to missing files returns 0, so
                ' its button is dropped and empty folders never appear in the menu.
                Dim itemCount As Integer = LoadDrawingFiles(subCatalog, splitbuttonPopup, subButton)
                If itemCount > 0 Then
                    parentPanel.Children.Add(subButton)
                End If

                ' Pumps the dispatcher between buttons, so the window keeps processing input and
                ' rendering while a large catalog loads.
                SmartStudio.WPFComponent.FavoriteClasses.DispatcherHelper.DoEvents()
            Next
        End If


        If ctl.FrameDefinitionList IsNot Nothing Then
            For Each fd In ctl.FrameDefinitionList
                ' Frame files are resolved against strDrawingPath, and entries whose file does not
                ' exist are skipped without a button.
                Dim filename As String = RelativePathToFullPath(strDrawingPath, fd.Uri)
                If File.Exists(filename) Then
                    Dim btn As New CustomRadioButton
                    ' OnXamlFileSelected can read the full file path back from the Tag.
                    btn.Tag = filename
                    btn.Text = fd.Title


                    Dim bIconSetted As Boolean = False
                    If fd.Icon <> String.Empty Then
                        Dim iconFullName As String = RelativePathToFullPath(strDrawingPath, fd.Icon)
                        If File.Exists(iconFullName) Then
                            Dim bmpIcon As BitmapImage = New BitmapImage(New Uri(iconFullName))
                            bmpIcon.Freeze()
                            btn.Icon = bmpIcon
                            bIconSetted = True
                        End If
                    End If
                    ' Without a usable icon file, the button shows a 50x50 rendering of the XAML
                    ' drawing itself.
                    If bIconSetted = False Then
                        Dim img = getXamlThumbnail(filename)
                        img.Freeze()
                        btn.Icon = img
                    End If

                    AddHandler btn.Click, AddressOf OnXamlFileSelected

                    parentPanel.Children.Add(btn)

                    SmartStudio.WPFComponent.FavoriteClasses.DispatcherHelper.DoEvents()
                End If

            Next
        End If

        Return parentPanel.Children.Count

    End Function
    ''' <summary>
    ''' Turns all backslashes into forward slashes, then replaces the %Drawing% token with currPath
    ''' plus a backslash. Example: "%Drawing%\a.xaml" with currPath "C:\D" becomes "C:\D\/a.xaml".
    ''' Paths without the token change only in their slashes.
    ''' </summary>
    Private Shared Function RelativePathToFullPath(ByVal currPath As String, ByVal relativefileName As String) As String

        Dim relativefileName1 = relativefileName.Replace("\"c, "/"c)
        ' The StartsWith check is case-sensitive, so a token spelled with different case is left
        ' in place.
        If relativefileName1.StartsWith("%Drawing%") Then
            relativefileName1 = relativefileName1.Replace("%Drawing%", currPath & "\")
        End If
        Return relativefileName1
    End Function

    Private Function getXamlThumbnail(ByVal filename As String) As ImageSource
        ' Callers check File.Exists first; FileMode.Open throws when the file is missing. Read
        ' access is enough, so a write-protected install folder still loads.
        Using fs = New FileStream(filename, FileMode.Open, FileAccess.Read)
            Dim bmpWidth = 50
            Dim bmpHeight = 50
            Dim bmpSize = New Size(bmpWidth, bmpHeight)
            Dim vb = New Viewbox()
            ' The XAML root must be a UIElement, or the CType cast throws.
            vb.Child = CType(Markup.XamlReader.Load(fs), UIElement)
            ' The Viewbox is not part of any visual tree, so Measure and Arrange must run by hand,
            ' or it would render with no size. The Viewbox scales the drawing to fit the 50x50
            ' box.
            vb.Measure(bmpSize)
            vb.Arrange(New Rect(bmpSize))
            ' At 96 DPI one device-independent unit equals one pixel, so the bitmap is exactly
            ' 50x50 pixels.
            Dim rtb = New RenderTargetBitmap(bmpWidth, bmpHeight, 96, 96, PixelFormats.Pbgra32)
            rtb.Render(vb)
            Return rtb

        End Using
    End Function

    Private Sub UtilitiesButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim btn As CustomRadioButton = sender
        ' Unchecking at once makes this radio button act like a push button, so it never stays
        ' selected in its group.
        btn.IsChecked = False
        If btn IsNot Nothing Then
            ' The Tag holds the identifier that OpenUtilities receives.
            Dim strCategryID As String = btn.Tag.ToString()
            OpenUtilities(strCategryID)
        End If

    End Sub
#End Region

End Class
