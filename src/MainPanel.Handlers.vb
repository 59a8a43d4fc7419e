' Event handlers and helpers for the main board window. The picker, tool and style handlers write
' their choices into the shared AppState.DrawingBoard and its current paper, then close the owning
' toolbar popup unless it is pinned. Captured images, drawn geometry and ruler lines all follow
' one path: they get a placement rectangle, pass it through the current paper's NormalizeRect,
' then go to InsertImage or InsertShape. The rest keeps the screen-recording panel visible or
' hidden by status code, refreshes the view when the paper changes, saves dock items, and handles
' slide-show annotations. Display-mode changes go through the BoardController singleton or the
' WinModeChanged event.
Imports SmartStudio.WPFComponent.FavoriteClasses.ColorPickerControlPanel
Imports SmartStudio.WPFComponent.CustomGestureDelegate
Imports SmartStudio.WPFComponent.CustomControlDelegate
Imports Evdenex.DrawingInterface
Imports Evdenex.Utilities.WebCam
Imports SmartStudio.DrawingLib
Imports SmartStudio.WPFComponent.SplitButtonWithPopupList
Imports Microsoft.Win32
Imports System.Windows.Xps.Serialization
Imports System.Management
Imports System.IO
Imports SmartStudio.WPFComponent.FavoriteClasses
Imports Evdenex.Utilities.ImageCropper
Imports SmartStudio.DrawingLib.Elements
Imports SmartStudio.WPFComponent.FileHelper
Imports ZaltaRo.Types
Imports SmartStudio.WPFComponent.FavoriteClasses.MarkMode
Imports System.Windows.Threading
Imports SmartStudio.WPFComponent.Animation
Imports IAExtender
Imports Evdenex.OfficeAddIn.PPT
Imports SmartStudio.WPFComponent
Imports Evdenex.Res.FileLocationHelper
Imports SmartStudio.WPFComponent.FavoriteClasses.LanguageManager
Imports Windows7.Multitouch
Imports Windows7.Multitouch.WPF
Imports SmartStudio.WPFComponent.HostedCmd.HostedCmdManager
Imports Evdenex.Utilities.ScreenRecord.ControlPanel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Partial Public Class MainPanel
    Inherits System.Windows.Window

    Private Shared Sub OnHelpClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        LaunchHelpSite()
    End Sub

    ''' <summary>
    ''' Opens the resolved help address through the shell, then puts the board into Desktop display
    ''' mode through the BoardController singleton.
    ''' </summary>
    Private Shared Sub LaunchHelpSite()
        Process.Start(New ProcessStartInfo(StringResolver.ResolveString(-138123040)) With {.UseShellExecute = True})
        BoardController.GetInstance().SetDisplayMode(BoardArgs.Desktop)
    End Sub

    Private Sub RunAfterWindowLoaded()
        AfterWindowLoaded()
    End Sub

#Region "自定义按钮的点击事件"

    ''' <summary>
    ''' Lets the user pick a texture image. On OK, it adds an icon button for the file, checks it,
    ''' stores the path as the board's TextureBrushURI and switches to the image-fill tool. If
    ''' addTextureBrushIconButton throws, neither the URI nor the tool changes and the full
    ''' exception text is shown.
    ''' </summary>
    Private Sub PickTextureFile(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim ofd As New OpenFileDialog()
        ofd.Title = CType(Application.Current.Resources(StringResolver.ResolveString(-138123102)), String)
        ofd.Filter = StringResolver.ResolveString(-138118363)
        ofd.InitialDirectory = strExtraPath + StringResolver.ResolveString(-138123376)

        If ofd.ShowDialog() = True Then
            Try

                Dim radiobutton As CustomRadioButton = addTextureBrushIconButton(ofd.FileName)
                ' The new button is checked before the URI and tool are set, so the popup's
                ' selection matches the active texture.
                radiobutton.IsChecked = True
                AppState.DrawingBoard.TextureBrushURI = ofd.FileName
                SetDrawingTool(ToolType.ImageFillTool)

            Catch ex As Exception
                MsgBox(ex.ToString())
            End Try
        End If

        ' This runs whether the dialog was accepted or cancelled, so an unpinned stroke popup
        ' always closes after picking.
        If Not Me.custombtnStroke.IsPinned Then

            Me.custombtnStroke.IsPopupOpened = False

        End If
    End Sub

    ''' <summary>
    ''' Same flow as PickTextureFile, but for stamps. It stores the path as StampURI, selects the
    ''' Stamp tool and closes the draw popup rather than the stroke popup.
    ''' </summary>
    Private Sub PickStampFile(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim ofd As New OpenFileDialog()
        ofd.Title = CType(Application.Current.Resources(StringResolver.ResolveString(-138123123)), String)
        ofd.Filter = StringResolver.ResolveString(-138118363)
        ofd.InitialDirectory = strExtraPath + StringResolver.ResolveString(-138123409)


        If ofd.ShowDialog() = True Then
            Try

                Dim radiobutton As CustomRadioButton = addStampIconButton(ofd.FileName)
                radiobutton.IsChecked = True
                AppState.DrawingBoard.StampURI = ofd.FileName
                SetDrawingTool(ToolType.Stamp)

            Catch ex As Exception
                MsgBox(ex.ToString())
            End Try
        End If

        If Not Me.custombtnDraw.IsPinned Then

            Me.custombtnDraw.IsPopupOpened = False

        End If
    End Sub

    ''' <summary>
    ''' 背景图片的设定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ShowBackgroundSettings(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' The dialog is owned by this window and seeded with the current paper's background, so it
        ' opens showing the settings already in effect.
        Dim bgDialog As New ZaltaRo.DlgBackgroundSetting()
        bgDialog.Owner = Me
        bgDialog.InitialDirectory = strExtraPath


        '给新添加的背景设置里面的BACKGROUND赋值为当前背景的值
        bgDialog.Bg = AppState.DrawingBoard.DrawingPapers.CurrentPaper.BG

        If bgDialog.ShowDialog() = True Then
            Try

                ' The icon button is added before the background is applied. An exception from
                ' either step is reported, and the paper keeps its old background if the add
                ' fails.
                addBgIconButton(bgDialog.Bg)
                AppState.DrawingBoard.DrawingPapers.CurrentPaper.BG = bgDialog.Bg

            Catch ex As Exception
                MsgBox(ex.ToString())
            End Try
        End If

        If Not Me.custombtnBG.IsPinned Then

            Me.custombtnBG.IsPopupOpened = False

        End If
    End Sub

    ''' <summary>
    ''' 选择画笔材质
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SelectTextureBrush(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' The sender's Tag is expected to hold the texture file path that was attached when the
        ' button was created. The cast fails if the sender is not a CustomRadioButton.
        Dim radiobutton As CustomRadioButton = CType(sender, CustomRadioButton)
        AppState.DrawingBoard.TextureBrushURI = CStr(radiobutton.Tag)

        SetDrawingTool(ToolType.ImageFillTool)

        If Not Me.custombtnStroke.IsPinned Then

            Me.custombtnStroke.IsPopupOpened = False

        End If
    End Sub


    ''' <summary>
    ''' 将背景参数赋给当前纸张
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SelectPaperBackground(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' The Tag holds a PaperBackground shared with the button. ImageURIString is swapped for a
        ' hash-named copy in the cache folder only while it is assigned to the current paper. It
        ' is then restored, so the button keeps pointing at the source file for later clicks.
        Dim radiobutton As CustomRadioButton = CType(sender, CustomRadioButton)
        Dim bg As PaperBackground = CType(radiobutton.Tag, PaperBackground)

        Dim ImageFileName As String = bg.ImageURIString
        ' SaveFileWithHashName receives the source path, the cache folder and the source file's
        ' extension, and returns the cached file's path.
        bg.ImageURIString = FileHelper.CacheFilesManager.SaveFileWithHashName(bg.ImageURIString, AppState.CacheManager.CacheFolder, System.IO.Path.GetExtension(bg.ImageURIString))
        AppState.DrawingBoard.DrawingPapers.CurrentPaper.BG = bg
        bg.ImageURIString = ImageFileName

        If Not Me.custombtnBG.IsPinned Then

            Me.custombtnBG.IsPopupOpened = False

        End If
    End Sub

    ''' <summary>
    ''' 将项目资源中的图片变成背景资源
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SelectResourceBackground(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Reads a packaged resource named by the Tag (a relative URI) into memory and writes it to
        ' the cache under a hash name. It then builds a stretched image background from it and
        ' applies that to the current paper before refreshing the window state.
        Dim radiobutton As CustomRadioButton = CType(sender, CustomRadioButton)
        Dim strm As Stream = Application.GetResourceStream(New Uri(CStr(radiobutton.Tag), UriKind.Relative)).Stream()

        ' The upper bound is Length - 1, so the array holds exactly Length bytes, one per byte of
        ' the resource.
        Dim bgdata(CInt(strm.Length) - 1) As Byte

        strm.Read(bgdata, 0, bgdata.Length)
        strm.Close()
        strm.Dispose()

        Dim pbg As New PaperBackground
        pbg.PicturePosition = PicturePositionEnum.PicturePosition_Stretch
        pbg.Type = BgType.Image
        ' The cached file keeps the resource's extension. A Tag ending in ".png", for example,
        ' yields a cached ".png" file.
        pbg.ImageURIString = FileHelper.CacheFilesManager.SaveFileWithHashName(bgdata, AppState.CacheManager.CacheFolder, System.IO.Path.GetExtension(CStr(radiobutton.Tag)))

        AppState.DrawingBoard.DrawingPapers.CurrentPaper.BG = pbg

        If Not Me.custombtnBG.IsPinned Then

            Me.custombtnBG.IsPopupOpened = False

        End If

        ' UpdateWindowState runs after the background is set, so the refresh sees the new paper
        ' background.
        BoardController.GetInstance().UpdateWindowState()


    End Sub

    ''' <summary>
    ''' Handler with an empty body; attaching it to an event causes no action.
    ''' </summary>
    Private Shared Sub HandleNoOp(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' Routes the picked color to FillColor only while the Fill tool is active. With every other
    ''' tool it becomes the stroke color. The previous color is not used.
    ''' </summary>
    Private Shared Sub OnColorChanged(ByVal PrevColor As System.Windows.Media.Color, ByVal currColor As System.Windows.Media.Color)

        If AppState.DrawingBoard.CurrentTool = ToolType.Fill Then
            AppState.DrawingBoard.FillColor = currColor
        Else
            AppState.DrawingBoard.StrokeColor = currColor
        End If

    End Sub

    ''' <summary>
    ''' 设定线宽
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Shared Sub OnStrokeThicknessSelected(ByVal sender As System.Object, ByVal e As SmartStudio.WPFComponent.SplitButtonWithPopupList.ButtonInfo)
        ' A null Tag is ignored. A Tag that CDbl cannot convert raises an error that is swallowed,
        ' so the thickness stays unchanged; a Tag of "4", for example, sets a thickness of 4.0.
        If Not e.Tag Is Nothing Then
            Try
                Dim thickness As Double = CDbl(e.Tag)
                AppState.DrawingBoard.StrokeThickness = thickness
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 设定形状虚实
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Shared Sub OnStrokeStyleSelected(ByVal sender As System.Object, ByVal e As SmartStudio.WPFComponent.SplitButtonWithPopupList.ButtonInfo)
        If Not e.Tag Is Nothing Then
            Try
                ' The Tag is a dash pattern in DoubleCollection text form: "2 2", for example,
                ' gives alternating 2-unit dashes and gaps. A pattern that cannot be parsed is
                ' silently ignored.
                Dim strStyle As String = CType(e.Tag, String)
                AppState.DrawingBoard.StrokeStyle = DoubleCollection.Parse(strStyle)
            Catch
            End Try

        End If
    End Sub

    ''' <summary>
    ''' 设置透明度
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnOpacityButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Only opens the popup; the slider inside it reports changes through OnOpacityChanged.
        popOpacity.IsOpen = True
    End Sub

    ''' <summary>
    ''' 设定透明度的回调事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Shared Sub OnOpacityChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double))
        ' The slider value is copied straight to ElementOpacity with no clamping, so its range is
        ' whatever the slider allows.
        AppState.DrawingBoard.ElementOpacity = e.NewValue
    End Sub

    ''' <summary>
    ''' 清除所有内容，包括背景
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnClearClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

        ' The current tool is saved, and Interactive is selected through SetDrawingTool before
        ' Clear runs. Afterwards the saved tool is restored by assigning CurrentTool directly, so
        ' SetDrawingTool is not called again for the restore.
        Dim Tool As ToolType = AppState.DrawingBoard.CurrentTool
        SetDrawingTool(ToolType.Interactive)

        AppState.DrawingBoard.Clear()
        AppState.DrawingBoard.CurrentTool = Tool

    End Sub


    ''' <summary>
    ''' 橡皮大小
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnEraseSizeSelected(ByVal sender As Object, ByVal e As SmartStudio.WPFComponent.SplitButtonWithPopupList.ButtonInfo)
        ' A Tag that parses as an integer, such as "20", sets EraseSize to 20 and selects the
        ' small-area eraser. Any other text selects the whole-stroke eraser and leaves EraseSize
        ' unchanged. Conversion errors are swallowed.
        If Not e.Tag Is Nothing Then
            Try
                Dim EraserSize As Integer = 0

                If Integer.TryParse(CType(e.Tag, String), EraserSize) Then
                    AppState.DrawingBoard.EraseSize = EraserSize
                    SetDrawingTool(ToolType.EraseSmall)
                Else
                    SetDrawingTool(ToolType.EraseStroke)
                End If
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 播放动画
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnXamlFileSelected(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Reads the button from e.Source rather than sender, so it also works when the handler is
        ' attached on a container. The tool is set through CurrentTool directly, not
        ' SetDrawingTool.
        Dim radiobutton As CustomRadioButton = CType(e.Source, CustomRadioButton)
        AppState.DrawingBoard.XamlFileURI = radiobutton.Tag.ToString()
        AppState.DrawingBoard.CurrentTool = ToolType.GifAnimation
        If Not Me.custombtnDraw.IsPinned Then

            Me.custombtnDraw.IsPopupOpened = False

        End If
    End Sub

#End Region


    ''' <summary>
    ''' 激发屏幕录制的事件
    ''' </summary>
    ''' <param name="sender1"></param>
    ''' <param name="e1"></param>
    ''' <remarks></remarks>
    Private Sub OnRecordStatusChanged(ByVal sender1 As Object, ByVal e1 As String)
        ' The panel is shown and given the parsed status first. If the status text equals the
        ' resolved stop value, the panel is hidden again and detached. A non-numeric status makes
        ' Integer.Parse throw before any of this happens.
        Me.ccSR.Content = RecordControlPanel
        Me.spSR.Visibility = System.Windows.Visibility.Visible
        RecordControlPanel.ChangeStatus(Integer.Parse(e1))

        If e1 = StringResolver.ResolveString(-138123114) Then

            Me.spSR.Visibility = System.Windows.Visibility.Collapsed
            Me.ccSR.Content = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Numeric variant of the status handler. The panel is shown only for the two resolved status
    ''' codes; any other code hides it and clears its content.
    ''' </summary>
    Private Sub OnRecordStatusCode(ByVal e1 As Integer)
        RecordControlPanel.ChangeStatus(e1)
        If e1 = Integer.Parse(StringResolver.ResolveString(-138123153)) OrElse e1 = Integer.Parse(StringResolver.ResolveString(-138123161)) Then
            Me.ccSR.Content = RecordControlPanel
            Me.spSR.Visibility = System.Windows.Visibility.Visible
        Else
            Me.spSR.Visibility = System.Windows.Visibility.Collapsed
            Me.ccSR.Content = Nothing
        End If
    End Sub

    ''' <summary>
    ''' 放大镜在截屏过后，将值赋给MainWindow，然后在这里处理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="source"></param>
    ''' <param name="rect"></param>
    ''' <remarks></remarks>
    Private Sub OnScreenShotCaptured(ByVal sender As Object, ByVal source As System.Windows.Media.Imaging.BitmapSource, ByVal rect As Rect, ByVal isCloseSender As Boolean)
        ' Encodes the capture with the resolved image format and stores it in the cache under a
        ' hash name using the same format key. It then inserts the image through
        ' DrawingWindowModel.Current rather than the current paper.
        Dim bytesRet As Byte() = ScreenShot.BitmapSourceToByteArray(source, StringResolver.ResolveString(-138120881))
        Dim cachedFile As String = FileHelper.CacheFilesManager.SaveFileWithHashName(bytesRet, AppState.CacheManager.CacheFolder, StringResolver.ResolveString(-138120881))

        ' The rectangle is shifted 50 units on each axis, so a capture at (100, 80) is placed at
        ' (150, 130) with its size unchanged.
        rect.X += 50
        rect.Y += 50
        DrawingWindowModel.Current.Insert(cachedFile, rect)

        ' Only when the sender is closing does the board switch to the Selection tool; otherwise
        ' the current tool stays.
        If isCloseSender = True Then
            Me.SetDrawingTool(ToolType.Selection)
        End If
    End Sub


    ''' <summary>
    ''' 激发屏幕录制的事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnRecorderMessage(ByVal sender As Object, ByVal e As String)
        ' Stores the parsed code in the shared PanelHelper.Message_Code, then calls
        ' winRecorder.setCopyData. On the stop value, it also hides and detaches the panel and
        ' calls VisibleByCode on the recorder window.
        PanelHelper.Message_Code = Integer.Parse(e)
        winRecorder.setCopyData()
        If e = StringResolver.ResolveString(-138123114) Then

            Me.spSR.Visibility = System.Windows.Visibility.Collapsed
            Me.ccSR.Content = Nothing
            winRecorder.VisibleByCode()

        End If
    End Sub


    ''' <summary>
    ''' 拷贝新图片到纸张中
    ''' </summary>
    ''' <param name="bitmap"></param>
    ''' <param name="int32rect"></param>
    ''' <remarks></remarks>
    Private Shared Sub OnImageCropped(ByVal bitmap As System.Windows.Media.Imaging.BitmapSource, ByVal int32rect As Int32Rect, ByVal cropperType As Evdenex.Utilities.ImageCropper.CropperTypeEnum)
        '将Int32Rect变成Rect
        Dim pageRect As New Rect(New Point(int32rect.X + 10, int32rect.Y + 10), New Size(int32rect.Width, int32rect.Height))

        ' Magnifier crops use a different resolved format key from other crops. The same key is
        ' used both to encode the bitmap and as the cache file's extension argument.
        Dim imgprovider As String = StringResolver.ResolveString(-138120881)

        If cropperType = CropperTypeEnum.Maguinifier Then

            imgprovider = StringResolver.ResolveString(-138117434)

        End If

        Dim bytesRet As Byte() = ScreenShot.BitmapSourceToByteArray(bitmap, imgprovider)
        Dim cachedFile As String = FileHelper.CacheFilesManager.SaveFileWithHashName(bytesRet, AppState.CacheManager.CacheFolder, imgprovider)

        ' The pixel rectangle was shifted by 10 when converted, so a crop at (100, 40) sized
        ' 300x200 lands at (110, 50) with the same size before NormalizeRect maps it to paper
        ' coordinates.
        Dim pageRectNew = AppState.DrawingBoard.DrawingPapers.CurrentPaper.NormalizeRect(pageRect)
        AppState.DrawingBoard.DrawingPapers.CurrentPaper.InsertImage(New System.Uri(cachedFile), pageRectNew)

        ' When the board is not in Normal mode, it switches to Normal between SetSuspended(True)
        ' and SetSuspended(False), so the inserted image becomes visible. The switch happens while
        ' the board is suspended.
        If BoardController.GetInstance().GetDisplayMode() <> BoardArgs.Normal Then
            BoardController.GetInstance().SetSuspended(True)
            BoardController.GetInstance().SetDisplayMode(BoardArgs.Normal)
            BoardController.GetInstance().SetSuspended(False)
        End If
    End Sub

    Private Sub OnCropperEvent(ByVal sender As System.Object, ByVal enum1 As Evdenex.Utilities.ImageCropper.CustomEventEnum)
        ' Only ConvertToNormal is acted on, and it raises WinModeChanged with BoardArgs.Desktop;
        ' every other cropper event is ignored.
        Select Case enum1
            Case CustomEventEnum.ConvertToNormal
                RaiseEvent WinModeChanged(Me, BoardArgs.Desktop)
        End Select
    End Sub


    ''' <summary>
    ''' 输入画笔路径
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="offset"></param>
    ''' <param name="geo"></param>
    ''' <remarks></remarks>
    Private Shared Sub OnGeometryDrawn(ByVal sender As Object, ByVal offset As Point, ByVal geo As Media.Geometry)
        ' The geometry's bounds are moved by the offset, so bounds (0, 0, 50, 30) with offset
        ' (200, 100) become (200, 100, 50, 30). The path itself keeps its geometry, is drawn black
        ' at width 2, and is inserted with angle 0.
        Dim rect As Rect = geo.Bounds
        rect.Offset(offset.X, offset.Y)

        Dim path As New System.Windows.Shapes.Path
        path.Stroke = Brushes.Black
        path.StrokeThickness = 2
        path.Data = geo

        Dim pageRectNew = AppState.DrawingBoard.DrawingPapers.CurrentPaper.NormalizeRect(rect)
        AppState.DrawingBoard.DrawingPapers.CurrentPaper.InsertShape(path, pageRectNew, 0, True)

    End Sub

#Region ""
    ''' <summary>
    ''' 输入直尺
    ''' </summary>
    ''' <param name="angle"></param>
    ''' <param name="points"></param>
    ''' <remarks></remarks>
    Private Shared Sub OnLineDrawn(ByVal angle As Double, ByVal points As PointCollection)


        'remark.2013.09.16.00:59  变换直尺的生成方法 ,便于控制勾选状态

        Dim vec As Vector = Point.Subtract(points(1), points(0))

        'remark. 转换为矩形，保持其原来的宽度不变，适应其角度

        Dim rect As New Rect(points(0), New Size(vec.Length, AppState.DrawingBoard.StrokeThickness))

        ' Two points give the segment, and at least two are required. From (10, 10) to (40, 50)
        ' the vector length is 50, so the rectangle starts at the first point, is 50 wide and is
        ' one stroke thick. The line is drawn horizontally from (0, 0) to (50, 0), and InsertShape
        ' receives the angle to rotate it into place. Stroke color and thickness come from the
        ' board's current settings.
        Dim path As New Shapes.Line
        path.Stroke = New SolidColorBrush(AppState.DrawingBoard.StrokeColor)
        path.StrokeThickness = AppState.DrawingBoard.StrokeThickness

        path.X1 = 0
        path.Y1 = 0

        path.X2 = vec.Length
        path.Y2 = 0

        '使用第二种参数方式
        Dim pageRectNew = AppState.DrawingBoard.DrawingPapers.CurrentPaper.NormalizeRect(rect)
        AppState.DrawingBoard.DrawingPapers.CurrentPaper.InsertShape(path, pageRectNew, angle, True)

    End Sub

    ''' <summary>
    ''' 输入卷尺
    ''' </summary>
    ''' <param name="angle"></param>
    ''' <param name="points"></param>
    ''' <remarks></remarks>
    Private Shared Sub OnLineDrawnAtAngle(ByVal angle As Double, ByVal points As PointCollection)
        ' Body matches OnLineDrawn step for step. Both build a horizontal line whose length equals
        ' the point distance and let the angle passed to InsertShape orient it.
        Dim vec As Vector = Point.Subtract(points(1), points(0))

        'remark. 转换为矩形，保持其原来的宽度不变，适应其角度

        Dim rect As New Rect(points(0), New Size(vec.Length, AppState.DrawingBoard.StrokeThickness))

        Dim path As New Shapes.Line

        path.Stroke = New SolidColorBrush(AppState.DrawingBoard.StrokeColor)
        path.StrokeThickness = AppState.DrawingBoard.StrokeThickness

        path.X1 = 0
        path.Y1 = 0

        path.X2 = vec.Length
        path.Y2 = 0

        Dim pageRectNew = AppState.DrawingBoard.DrawingPapers.CurrentPaper.NormalizeRect(rect)
        AppState.DrawingBoard.DrawingPapers.CurrentPaper.InsertShape(path, pageRectNew, angle, True)
    End Sub

    ''' <summary>
    ''' 输入圆规
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="offset"></param>
    ''' <param name="geo"></param>
    ''' <remarks></remarks>
    Private Shared Sub OnPathShapeDrawn(ByVal sender As Object, ByVal offset As Point, ByVal geo As Media.Geometry)
        ' Same insertion as OnGeometryDrawn: the bounds are offset by the given point, and a black
        ' 2-unit path is inserted at angle 0.
        Dim rect As Rect = geo.Bounds
        rect.Offset(offset.X, offset.Y)

        Dim path As New System.Windows.Shapes.Path
        path.Stroke = Brushes.Black
        path.StrokeThickness = 2
        path.Data = geo

        Dim pageRectNew = AppState.DrawingBoard.DrawingPapers.CurrentPaper.NormalizeRect(rect)
        AppState.DrawingBoard.DrawingPapers.CurrentPaper.InsertShape(path, pageRectNew, 0, True)
    End Sub
#End Region

#Region "拍照、录音、录像、截图、直尺、电子胸卡、计算器"

    ''' <summary>
    ''' 增加小工具
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnUtilityFrameClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' The popup is closed before the frame window opens, so it closes even if ShowFrameWindow
        ' fails. The button's Tag must be a FrameDefinition, and failures are shown as a message
        ' only.
        If Not Me.custombtnUtilities.IsPinned Then

            Me.custombtnUtilities.IsPopupOpened = False

        End If
        Dim radiobutton As CustomRadioButton = CType(e.Source, CustomRadioButton)
        Try
            ShowFrameWindow(CType(radiobutton.Tag, FrameDefinition), AppState.ActiveDrawingWindow)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Shared Sub OnFrameWindowClosed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Clears the frame's Source and navigates it to empty string content when its window
        ' closes, so the frame no longer holds the page it showed.
        Dim dlg As Window = CType(sender, Window)
        Dim mFrame As System.Windows.Controls.Frame = CType(dlg.Content, System.Windows.Controls.Frame)
        If Not mFrame Is Nothing Then
            mFrame.Source = Nothing
            mFrame.Navigate(CObj(String.Empty))
        End If
    End Sub
#End Region

    Private Sub OnPaperSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        RefreshPaperView()
    End Sub

    ''' <summary>
    ''' The order matters: the window state is refreshed first, the current tool is reapplied
    ''' through SetDrawingTool, and then the active drawing window is rebound to whichever paper is
    ''' now current.
    ''' </summary>
    Private Sub RefreshPaperView()
        BoardController.GetInstance().UpdateWindowState()
        SetDrawingTool(AppState.DrawingBoard.CurrentTool)
        AppState.ActiveDrawingWindow.DataContext = AppState.DrawingBoard.DrawingPapers.CurrentPaper
    End Sub

    Private Shared Sub OnPaperMoved(ByVal oldindex As Integer, ByVal newindex As Integer)
        ' Passes both indices unchanged to MovePaper, which performs the reorder.
        AppState.DrawingBoard.DrawingPapers.MovePaper(oldindex, newindex)
    End Sub

    Private Sub GoToPreviousSlide()
        ' Both slide commands go through helper.PPT, so helper must already be set by the
        ' slide-show setup.
        helper.PPT.PreviousSlide()
    End Sub

    Private Sub GoToNextSlide()
        helper.PPT.NextSlide()
    End Sub

    ''' <summary>
    ''' 保持窗口在屏幕范围内
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Shared Sub KeepWindowOnScreen(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only windows in the Normal state are clamped to the primary screen. The right and bottom
        ' checks run after the zero checks, so for a window wider than the screen they win: a
        ' width of 2000 on a 1920 screen leaves Left at -80.
        Dim win As Window = CType(sender, Window)
        If win.WindowState = WindowState.Normal Then
            If win.Left < 0 Then
                win.Left = 0
            End If
            If win.Top < 0 Then
                win.Top = 0
            End If
            If win.Left > SystemParameters.PrimaryScreenWidth - win.ActualWidth Then
                win.Left = SystemParameters.PrimaryScreenWidth - win.ActualWidth
            End If
            If win.Top > SystemParameters.PrimaryScreenHeight - win.ActualHeight Then
                win.Top = SystemParameters.PrimaryScreenHeight - win.ActualHeight
            End If
        End If
    End Sub

    Private Sub OnDockItemsChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SaveDockItems()
    End Sub

    ''' <summary>
    ''' 保存用户停靠的程序
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveDockItems()
        ' Keeps only items the user docked (DockByUser), serializes the list to XML and stores it
        ' under AppDockItemsKey. An empty list is still written and replaces the saved value. Each
        ' ListBoxItem's Tag must be an AppDockItemInfo.
        Dim items As New List(Of AppDockItemInfo)
        Dim info As AppDockItemInfo
        For Each item As System.Windows.Controls.ListBoxItem In appDock.Items
            info = CType(item.Tag, AppDockItemInfo)
            If info.DockByUser Then
                items.Add(info)
            End If
        Next
        XmlSettings.GetInstance().SetValue(XmlSettings.AppDockItemsKey, SmartStudio.WPFComponent.FavoriteClasses.Serialization.XmlSerialize(Of List(Of AppDockItemInfo))(items))
    End Sub

    Private Sub OnLaunchToolkitClick(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Launches the toolkit executable only if the file exists, with an argument formed by
            ' inserting the button's Tag into the resolved format string, and then switches the
            ' board to Desktop mode. Otherwise a localized message is shown. Any exception is
            ' swallowed without notice.
            If File.Exists(strTk_ExeFile) Then
                Dim radiobutton As CustomRadioButton = CType(sender, CustomRadioButton)
                Process.Start(strTk_ExeFile, String.Format(StringResolver.ResolveString(-138123152), CStr(radiobutton.Tag)))
                RaiseEvent WinModeChanged(Me, BoardArgs.Desktop)
            Else
                MessageBox.Show(CStr(Application.Current.Resources(StringResolver.ResolveString(-138123198))))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnPanelLayoutChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ResetPanelHeight()
    End Sub

    Private Sub ResetPanelHeight()
        ' Clearing the local Height lets sp1 return to the height its layout computes, instead of
        ' a value set earlier.
        sp1.ClearValue(FrameworkElement.HeightProperty)
    End Sub

    ''' <summary>
    ''' 切换界面语言
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnLanguageSelected(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Every other language item is unchecked; the clicked item's check state is left as the
        ' menu set it. Its Tag is passed to SetCulture as the culture name.
        Dim selected As System.Windows.Controls.MenuItem = CType(sender, System.Windows.Controls.MenuItem)
        For Each item As System.Windows.Controls.MenuItem In menuLanguage.Items
            If item IsNot selected Then
                item.IsChecked = False
            End If
        Next
        LocalizationManager.GetInstance().SetCulture(CStr(selected.Tag))
    End Sub

    Private Sub OnFlick(ByVal sender As Object, ByVal e As FlicksEnum)
        ' A right flick goes to the previous page and a left flick to the next page; other flick
        ' directions do nothing.
        If e = FlicksEnum.Right Then
            Page_Prev()
        ElseIf e = FlicksEnum.Left Then
            Page_Next()
        End If
    End Sub

    ''' <summary>
    ''' 幻灯片放映结束后的处理
    ''' </summary>
    ''' <param name="sender1"></param>
    ''' <param name="e1"></param>
    ''' <remarks></remarks>
    Private Sub OnSlideShowEnded(ByVal sender1 As Object, ByVal e1 As System.EventArgs)
        ' The timer is stopped first so it does not fire again while the show is torn down.
        ' Annotations are converted and saved only for the two save operations, and the slide show
        ' is then exited, the helper disposed and the window state reset. An exception skips the
        ' remaining steps and is shown in full.
        timerAfterSlideShow.Stop()
        Try
            If enuOperaForSlideShowEnd = SlideShowEndOperation.SaveAnnotation OrElse enuOperaForSlideShowEnd = SlideShowEndOperation.SaveAndCloseBoard Then
                Dim callback As New AnnotationToPPFCallback(AddressOf AddAnnotationImage)
                AppState.DrawingBoard.ProcessAnnotationToPPF(callback)
                helper.PPT.SaveAnnotation()
            End If
            If helper IsNot Nothing Then
                helper.PPT.ExitSlideShow()
            End If
            DisposeSlideShowHelper()
            whileSlideOpenOrEnd(False)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Callback used by ProcessAnnotationToPPF. The progress counters are ignored, and the page
    ''' index, file name, position and size are passed to helper.AddImage, with the coordinates and
    ''' size narrowed to Single.
    ''' </summary>
    Private Sub AddAnnotationImage(ByVal currentProgress As Integer, ByVal totalProgress As Integer, ByVal indexOfPage As Integer, ByVal location As Point, ByVal width As Double, ByVal heigth As Double, ByVal fileName As String)
        helper.AddImage(indexOfPage, fileName, CSng(location.X), CSng(location.Y), CSng(width), CSng(heigth))
    End Sub


End Class
