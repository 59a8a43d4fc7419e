' Opens classroom utilities for the main panel and manages its drawing pages, all centred on the
' shared AppState.ActiveDrawingWindow. OpenUtilities dispatches a key either to ShowUtilityWindow
' or to inline code. ShowUtilityWindow wraps most tools in a full-screen transparent window from
' NewUtilityWindow and tags that window with the key, which lets a repeat request find and close
' the previous instance. LoadOutsideTools resolves the install path from the registry into
' strFramesPath before it builds the external-tool menu from an XML catalog; the catalog's paths
' and ShowFrameWindow depend on that path. ScreenCapture fills bgImageUri, which InitFirstPaper
' and AddPaper then use as the page background.
Imports Evdenex.Utilities.ScreenRecord
Imports SmartStudio
Imports Evdenex.Utilities.WebCam
Imports Evdenex.Utilities.Magnifier
Imports Evdenex.Utilities.ScreenRecord.ControlPanel
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Collections.Generic
Imports Evdenex.Utilities.ImageCropper
Imports Evdenex.Utilities.Translation.Helper
Imports System.Windows.Interop
Imports System.Diagnostics
Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports ZaltaRo.DrawingSharedResource
Imports System.Threading
Imports System.Windows.Threading
Imports System.Security.Permissions
Imports Evdenex.Interface
Imports Evdenex.Res.FileLocationHelper
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Navigation
Imports Evdenex.Utilities.Constants
Imports Evdenex.Resources
Imports Evdenex.Utilities
Imports Evdenex.Utilities.JSInterop
Imports ZaltaRo.PageEnums
Imports Evdenex.DrawingInterface
Imports Evdenex.Controls
Imports Evdenex.Res.LoadLabdig.Models
Imports Evdenex.Utilities.Notify
Imports System.Drawing.Imaging
Imports Evdenex.DrawingLib

Partial Public Class MainPanel
    Inherits System.Windows.Window

    ''' <summary>
    ''' spSR hosts ccSR, and iniSrControl fills ccSR with the record control panel and makes spSR
    ''' visible.
    ''' </summary>
    Friend WithEvents spSR As System.Windows.Controls.StackPanel
    Friend WithEvents ccSR As System.Windows.Controls.ContentControl
    ''' <summary>
    ''' OpenUtilities closes this button's popup after every request unless the user has pinned it.
    ''' </summary>
    Friend WithEvents custombtnUtilities As CustomButton
    ''' <summary>
    ''' LoadOutsideToolsList adds catalog buttons and frame radio buttons to this panel.
    ''' </summary>
    Friend WithEvents spUtilitiesPopupPanel As System.Windows.Controls.StackPanel
    ''' <summary>
    ''' PageBinding binds this list to the drawing papers and binds its selected index to the
    ''' current page index.
    ''' </summary>
    Friend WithEvents lstbxPages As System.Windows.Controls.ListBox

    ''' <summary>
    ''' Created lazily once by iniSrControl and then reused, so its ImageClicked handler is attached
    ''' only one time.
    ''' </summary>
    Private RecordControlPanel As ScreenRecord.ControlPanel.ScreenRecordControlPanel
    ''' <summary>
    ''' Rebuilt by OpenUtilities whenever it is Nothing or no longer loaded, and its handlers are
    ''' attached only to the new instance.
    ''' </summary>
    Private winRecorder As ScreenRecord.ControlPanel.ScreenRecorderMainPanel
    ''' <summary>
    ''' ScreenCapture fills both values; InitFirstPaper and AddPaper read only bgImageUri, as the
    ''' image background of a paper.
    ''' </summary>
    Private bgImageBytes As Byte()
    Private bgImageUri As String
    ''' <summary>
    ''' Page_Prev and Page_Next queue slide navigation only when this is not Nothing; nothing in
    ''' this class assigns it.
    ''' </summary>
    Dim helper As Evdenex.OfficeAddIn.PPT.SlideShowHelper

    ''' <summary>
    ''' Resets the drawing tool to the mouse first and then dispatches on strKey. Most keys go to
    ''' ShowUtilityWindow with single-instance replacement. Keyboard, Calculator, ScreenRecorder,
    ''' WebCam and the two literal keys are built here. An unmatched key opens nothing but still
    ''' resets the tool and closes the popup.
    ''' </summary>
    Public Sub OpenUtilities(ByVal strKey As String)
        SetDrawingTool(ReginConst.DrawingToolMouse)
        Select Case strKey
            Case Dictionary.FunctionName.MaskLayer
                ShowUtilityWindow(strKey, True)
                Exit Select
            Case Dictionary.FunctionName.Keyboard
                ' The keyboard is shown through its host, because ShowUtilityWindow returns at
                ' once for this key.
                BoardController.KeyBoardHost.GetCurrent().ShowKeyboard(AppState.ActiveDrawingWindow)
            Case Dictionary.FunctionName.Searchlight
                ShowUtilityWindow(strKey, True)
            Case Dictionary.FunctionName.TimeDevice
                ShowUtilityWindow(strKey, True)
            Case Dictionary.FunctionName.ImageCropper
                ShowUtilityWindow(strKey, True)
            Case Dictionary.FunctionName.ZoomPanel
                ShowUtilityWindow(strKey, True)
                Exit Select
            Case Dictionary.FunctionName.Calculator
                Try
                    ' Calculator is started from the Windows system folder as a single topmost
                    ' instance; any failure, such as a missing executable, is swallowed and
                    ' nothing opens.
                    Dim strCalc As String = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\calc.exe"
                    Dim pCalc As System.Diagnostics.Process = SmartStudio.WPFComponent.FavoriteClasses.ProcessEx.StartOneInstance(strCalc)
                    SmartStudio.WPFComponent.FavoriteClasses.ProcessEx.SetProcessTopmost(pCalc)
                Catch ex As Exception
                End Try
                Exit Select
            Case Dictionary.FunctionName.Protractor
                ShowUtilityWindow(strKey, True)
            Case Dictionary.FunctionName.RulerFor30
                ShowUtilityWindow(strKey, True)
            Case Dictionary.FunctionName.RulerFor0_45_Refrigeration
                ShowUtilityWindow(strKey, True)
            Case Dictionary.FunctionName.RulerFor60_90_Protection
                ShowUtilityWindow(strKey, True)
            Case Dictionary.FunctionName.ScreenRecorder
                ' Starts the bundled capture executable under Utility\ScreenRecord relative to the
                ' application base directory, then blocks the calling thread for one second before
                ' showing the control panel and recorder window.
                System.Diagnostics.Process.Start(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Utility\ScreenRecord\SuperCapture.exe"))

                Thread.Sleep(1000)
                iniSrControl()
                ' A closed recorder window reports IsLoaded False, so the next request creates and
                ' wires a fresh one instead of reusing it.
                If winRecorder Is Nothing OrElse winRecorder.IsLoaded = False Then
                    winRecorder = ScreenRecorderMainPanel.getScreenRecorderMain()
                    winRecorder.Owner = AppState.ActiveDrawingWindow
                    AddHandler winRecorder.ImageClicked, AddressOf OnRecordStatusChanged
                    AddHandler winRecorder.HotKeyClicked, AddressOf OnRecordStatusCode
                End If
                winRecorder.ScreenRecordMainShow()
            Case Dictionary.FunctionName.WebCam
                ' No single-instance check applies here, so each request opens a new camera
                ' window; captured images go to OnScreenShotCaptured.
                Dim webcam = New Camera()
                AddHandler webcam.WebcamGetImage, AddressOf OnScreenShotCaptured
                webcam.Owner = AppState.ActiveDrawingWindow
                webcam.Show()
            ' The box starts from the folder stored in XmlSettings, and any later change to its
            ' Folder property is written back, so the choice persists between openings.
            Case "Ran0mBox"
                Dim RandomBox = New RandomBoxControl()
                Dim win = New Window()
                win.ShowInTaskbar = False
                win.WindowState = WindowState.Normal
                win.Width = 300
                win.Height = 300
                RandomBox.Setting.Folder = XmlSettings.GetInstance().GetValue(XmlSettings.RandomBoxFolderKey)
                AddHandler RandomBox.Setting.PropertyChanged, Sub(s, One)
                                                                  If One.PropertyName = "Folder" Then
                                                                      XmlSettings.GetInstance().SetValue(XmlSettings.RandomBoxFolderKey, RandomBox.Setting.Folder)
                                                                  End If
                                                              End Sub
                RandomBox.Setting.RandomPeriod = 3
                win.Content = RandomBox
                win.Title = "Ran0mBox"
                win.Tag = "Ran0mBox"
                win.Owner = AppState.ActiveDrawingWindow
                win.WindowStartupLocation = WindowStartupLocation.CenterOwner
                win.WindowStyle = WindowStyle.ToolWindow
                win.Show()
            Case "Ran0mNum"
                ' No previous instance is closed for either literal key, so repeated requests
                ' stack windows tagged with the same string.
                Dim Lottery = New LotteryControl()
                Dim win = New Window()
                win.ShowInTaskbar = False
                win.WindowState = WindowState.Normal
                win.Width = 400
                win.Height = 150
                ' Text comes from settings, and the font size falls back to 50 when the stored
                ' value is missing or not an integer: "72" gives 72, "abc" gives 50.
                Lottery.TextList = XmlSettings.GetInstance().GetValue(XmlSettings.LotteryTextKey)
                Dim intVal As Integer
                If Integer.TryParse(XmlSettings.GetInstance().GetValue(XmlSettings.LotteryFontSizeKey), intVal) Then
                Else
                    intVal = 50
                End If
                Lottery.FontEmSize = intVal
                AddHandler Lottery.Unloaded, Sub(s, one)
                                             End Sub
                win.Content = Lottery
                win.Title = "Ran0mNum"
                win.Tag = "Ran0mNum"
                win.Owner = AppState.ActiveDrawingWindow
                win.WindowStartupLocation = WindowStartupLocation.CenterOwner
                win.WindowStyle = WindowStyle.ToolWindow
                win.Show()
        End Select
        ' Runs after every case, including the ones that open nothing.
        If Not custombtnUtilities.IsPinned Then
            custombtnUtilities.IsPopupOpened = False
        End If
    End Sub

    ''' <summary>
    ''' Each call reattaches the same control panel to ccSR and shows spSR; only the first call
    ''' creates the panel and subscribes to it.
    ''' </summary>
    Private Sub iniSrControl()
        If RecordControlPanel Is Nothing Then
            RecordControlPanel = ScreenRecordControlPanel.getScreenRecordControlPanel()
            AddHandler RecordControlPanel.ImageClicked, AddressOf OnRecorderMessage
        End If

        ccSR.Content = RecordControlPanel
        spSR.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' With OneInstanceOnly set, the first window owned by the active drawing window whose Tag
    ''' equals UtilityType is closed before a new one is made, so reopening a tool replaces it. Any
    ''' error during that search, such as a missing drawing window, is swallowed and creation still
    ''' proceeds.
    ''' </summary>
    Private Sub ShowUtilityWindow(ByVal UtilityType As String, ByVal OneInstanceOnly As Boolean)

        If OneInstanceOnly Then

            Try


                ' The search only covers windows owned by AppState.ActiveDrawingWindow, so a tool
                ' owned by another window is not closed.
                For Each win As Window In AppState.ActiveDrawingWindow.OwnedWindows
                    If win.Tag = UtilityType Then
                        win.Close()
                        Exit For
                    End If
                Next
            Catch
            End Try
        End If

        ' Tools with a margin of 300,300 sit 300 units right of and below the top-left corner of
        ' the full-screen host window.
        Dim utilities As UserControl = Nothing
        Select Case UtilityType
            ' The mask layer and the searchlight are made topmost; the other full-screen tools
            ' stay in normal z-order above their owner.
            Case Dictionary.FunctionName.MaskLayer
                utilities = New MaskLayer()
                Dim win As Window = NewUtilityWindow(utilities, UtilityType)
                win.Owner = AppState.ActiveDrawingWindow
                win.Topmost = True
                win.Show()
                Return
            ' The keyboard, calculator and screen recorder are opened in OpenUtilities, so these
            ' cases return without creating a window.
            Case Dictionary.FunctionName.Keyboard
                Return
            Case Dictionary.FunctionName.Searchlight
                utilities = New Searchlight()
                Dim win As Window = NewUtilityWindow(utilities, UtilityType)
                win.Owner = AppState.ActiveDrawingWindow
                win.Topmost = True
                win.Show()
            Case Dictionary.FunctionName.TimeDevice
                utilities = New TimeDevice()
                utilities.Margin = New Thickness(300, 300, 0, 0)
                Dim win As Window = NewUtilityWindow(utilities, UtilityType)
                win.Owner = AppState.ActiveDrawingWindow
                win.Show()
                Exit Select
            Case Dictionary.FunctionName.ImageCropper
                ' The cropper starts from a full-screen screenshot saved to a temp JPEG, and it
                ' takes a fresh one whenever the panel raises RequireNewBitmapImage.
                Dim CropPanel As New ImageCropperControlPanel()
                AddHandler CropPanel.RequireNewBitmapImage, Sub(sender)
                                                                CropPanel.Imgsrc = SmartStudio.WPFComponent.FavoriteClasses.ScreenShot.GetFullScreenBitmapImage("Utility\Screenshot\ScreenShotTemp.jpg")
                                                            End Sub
                AddHandler CropPanel.ImageCropped, AddressOf OnImageCropped
                AddHandler CropPanel.CustomEvent, AddressOf OnCropperEvent

                CropPanel.Imgsrc = SmartStudio.WPFComponent.FavoriteClasses.ScreenShot.GetFullScreenBitmapImage("Utility\Screenshot\ScreenShotTemp.jpg")
                Dim win As Window = NewUtilityWindow(CropPanel, UtilityType)
                ' Placed 200 units left of the main panel and clamped at the screen's left edge: a
                ' panel at Left 150 gives -50, which becomes 0.
                win.Left = Left - 200
                If win.Left < 0 Then win.Left = 0
                win.Top = Top

                win.WindowStartupLocation = WindowStartupLocation.Manual
                win.ResizeMode = ResizeMode.NoResize
                win.SizeToContent = SizeToContent.WidthAndHeight
                win.Background = Brushes.White
                ' The full-screen transparent defaults from NewUtilityWindow are undone here
                ' because WPF does not allow a transparent window with any style other than None,
                ' such as the ToolWindow style set next.
                win.AllowsTransparency = False
                win.WindowStyle = WindowStyle.ToolWindow
                win.ShowInTaskbar = False
                win.Topmost = True
                win.Owner = AppState.ActiveDrawingWindow
                ' The title comes from a resource reference, so it follows later changes to that
                ' resource.
                win.SetResourceReference(Window.TitleProperty, "strWindowTitleImageCropper")
                win.Show()
            Case Dictionary.FunctionName.Calculator
                Return
            Case Dictionary.FunctionName.ZoomPanel
                ' The VisualBrush mirrors the current paper live. The zoom panel also gets the
                ' paper's translation and the drawing window's size, read once when it opens.
                Dim vb As VisualBrush = New VisualBrush()
                vb.Visual = AppState.DrawingBoard.DrawingPapers.CurrentPaper
                Dim controlPanel = New ZoomPanel()
                controlPanel.VsX = AppState.DrawingBoard.DrawingPapers.CurrentPaper.Translate.X
                controlPanel.VsY = AppState.DrawingBoard.DrawingPapers.CurrentPaper.Translate.Y
                controlPanel.VsW = AppState.ActiveDrawingWindow.ActualWidth
                controlPanel.VsH = AppState.ActiveDrawingWindow.ActualHeight
                controlPanel.Zoomvb = vb
                Dim win As Window = NewUtilityWindow(controlPanel, UtilityType)
                win.Owner = AppState.ActiveDrawingWindow
                win.Show()
            Case Dictionary.FunctionName.ScreenRecorder
                Return
            Case Dictionary.FunctionName.Protractor
                ' Each drawing tool forwards its finished result to a different handler: the
                ' protractor to OnGeometryDrawn, the 30 ruler to OnLineDrawn, the 45 ruler to
                ' OnLineDrawnAtAngle and Compasses to OnPathShapeDrawn.
                Dim controlPanel = New Protractor()
                AddHandler controlPanel.DrawingComplete, AddressOf OnGeometryDrawn
                utilities = controlPanel
                utilities.Margin = New Thickness(300, 300, 0, 0)
                Dim win As Window = NewUtilityWindow(utilities, UtilityType)
                win.Owner = AppState.ActiveDrawingWindow
                win.Show()
            Case Dictionary.FunctionName.RulerFor30
                Dim control = New RulerAndTriangle()
                control.Shape = ShapeEnum.RulerFor30
                AddHandler control.DrawingCompleted, AddressOf OnLineDrawn
                utilities = control
                utilities.Margin = New Thickness(300, 300, 0, 0)
                Dim win As Window = NewUtilityWindow(utilities, UtilityType)
                win.Owner = AppState.ActiveDrawingWindow
                win.Show()
            ' This key builds the ShapeEnum.RulerFor45 variant.
            Case Dictionary.FunctionName.RulerFor0_45_Refrigeration
                Dim control = New RulerAndTriangle()
                control.Shape = ShapeEnum.RulerFor45
                AddHandler control.DrawingCompleted, AddressOf OnLineDrawnAtAngle
                utilities = control
                utilities.Margin = New Thickness(300, 300, 0, 0)
                Dim win As Window = NewUtilityWindow(utilities, UtilityType)
                win.Owner = AppState.ActiveDrawingWindow
                win.Show()
            ' This key opens Compasses, not a RulerAndTriangle.
            Case Dictionary.FunctionName.RulerFor60_90_Protection
                Dim control = New Compasses()
                AddHandler control.DrawingComplete, AddressOf OnPathShapeDrawn
                utilities = control
                utilities.Margin = New Thickness(300, 300, 0, 0)
                Dim win As Window = NewUtilityWindow(utilities, UtilityType)
                win.Owner = AppState.ActiveDrawingWindow
                win.Show()
        End Select


    End Sub
    ''' <summary>
    ''' Builds a borderless transparent window at 0,0 the size of the primary screen, with the
    ''' control as its content and tagString as its Tag. The caller sets the owner and shows it.
    ''' Because the window covers the whole primary screen, the control's margin fixes where it
    ''' appears on screen.
    ''' </summary>
    Private Function NewUtilityWindow(ByVal uc As UserControl, ByVal tagString As String) As Window


        Dim win As New Window
        win.WindowStyle = WindowStyle.None
        win.AllowsTransparency = True
        win.Background = Brushes.Transparent
        win.ShowInTaskbar = False
        win.WindowState = WindowState.Normal

        win.Left = 0
        win.Top = 0

        win.Width = SystemParameters.PrimaryScreenWidth
        win.Height = SystemParameters.PrimaryScreenHeight

        win.Content = uc
        win.Tag = tagString
        Return win
    End Function
    ''' <summary>
    ''' Unlike ShowUtilityWindow, this searches windows owned by the main panel itself; Exit Try
    ''' leaves the loop and the Try after closing the first match.
    ''' </summary>
    Private Sub ClosePrevWindow(ByVal tag As String)
        Try
            For Each win As Window In OwnedWindows
                If win.Tag = tag Then
                    win.Close()
                    Exit Try
                End If
            Next
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Reads the install path from a key under HKLM\SOFTWARE. If the key or value is absent, the
    ''' exception is swallowed and strFramesPath keeps its previous value.
    ''' </summary>
    Private Sub getFramesPathFromRegistry()
        Try

            Dim subKey As RegistryKey
            Dim keyHKLM As RegistryKey = Registry.LocalMachine
            subKey = keyHKLM.OpenSubKey("SOFTWARE\Evdenex")
            Me.strFramesPath = subKey.GetValue("strInstallPath").ToString()
        Catch
        End Try
    End Sub

    Private Sub LoadOutsideTools()
        Me.getFramesPathFromRegistry()
        ' The catalog is Frame\Utilities.xml under the install path; a missing file or a Nothing
        ' catalog adds no menu entries.
        Dim strComplexXMLPath = Path.Combine(strFramesPath, "Frame\Utilities.xml")
        If File.Exists(strComplexXMLPath) Then
            Dim catalog As Catalog = LoadFiles.LoadXML(strComplexXMLPath)
            If catalog IsNot Nothing Then
                LoadOutsideToolsList(catalog, spUtilitiesPopupPanel)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the catalog recursively. Each sub-catalog becomes a CustomButton whose popup holds a
    ''' new StackPanel filled by the recursive call. Each frame definition whose file exists becomes
    ''' a radio button. The return value is parentPanel's total child count, so a sub-catalog button
    ''' is added only when its own panel got children: a branch whose frames are all missing returns
    ''' 0 and is dropped.
    ''' </summary>
    Private Function LoadOutsideToolsList(ctl As Catalog, parentPanel As StackPanel) As Integer

        'Load sub-catalogs
        If ctl.CatalogList IsNot Nothing Then
            For Each cata As Catalog In ctl.CatalogList
                Dim btn As New CustomButton()
                btn.Text = cata.Text

                'Set catalog icon
                If cata.Icon <> String.Empty Then
                    Dim strImagePath As String = RelativePathToFullPath(strFramesPath, cata.Icon)
                    If File.Exists(strImagePath) Then
                        Dim bmpImage As New BitmapImage(New Uri(strImagePath))
                        ' Freezing makes the bitmap immutable, so it can be shared without further
                        ' change tracking.
                        bmpImage.Freeze()
                        btn.Icon = bmpImage
                    End If
                End If

                btn.PopupContent.Add(New StackPanel())
                ' The helper runs before the recursion, so the button is configured even when it
                ' is later dropped for being empty.
                CustomButtonPlacementBindingHelper(btn)
                Dim num As Integer = LoadOutsideToolsList(cata, btn.PopupContent(0))
                If num > 0 Then
                    parentPanel.Children.Add(btn)
                End If
                SmartStudio.WPFComponent.FavoriteClasses.DispatcherHelper.DoEvents()
            Next cata
        End If

        'Load frame definitions
        If ctl.FrameDefinitionList IsNot Nothing Then
            For Each fd As FrameDefinition In ctl.FrameDefinitionList
                Dim fullUri As String = RelativePathToFullPath(strFramesPath, fd.Uri)
                ' Definitions whose target file is missing get no menu entry at all.
                If (File.Exists(fullUri)) Then

                    Dim rb As New CustomRadioButton
                    ' The Tag carries the FrameDefinition itself, so the click handler receives
                    ' the whole definition and not just its title.
                    rb.Tag = fd
                    rb.Text = fd.Title

                    'Set frame icon
                    If fd.Icon <> String.Empty Then
                        Dim imageUri As String = RelativePathToFullPath(strFramesPath, fd.Icon)
                        If File.Exists(imageUri) Then
                            Dim bmpImage As New BitmapImage(New Uri(imageUri))
                            bmpImage.Freeze()
                            rb.Icon = bmpImage
                        End If
                    End If

                    AddHandler rb.Click, AddressOf OnUtilityFrameClick

                    parentPanel.Children.Add(rb)
                    SmartStudio.WPFComponent.FavoriteClasses.DispatcherHelper.DoEvents()
                End If
            Next fd
        End If
        Return parentPanel.Children.Count
    End Function

    ''' <summary>
    ''' Hosts the definition's file in a Frame with navigation chrome hidden. The file is checked
    ''' again because it may have gone since the menu was built; in that case a localized message is
    ''' shown and no window opens. Each size limit is applied only when the definition's value is
    ''' not NaN, so unspecified sizes keep the WPF defaults.
    ''' </summary>
    Private Sub ShowFrameWindow(ByVal fd As FrameDefinition, owner As Window)

        Dim fr As New Frame()
        fr.NavigationUIVisibility = NavigationUIVisibility.Hidden
        Dim fullUri As String = RelativePathToFullPath(strFramesPath, fd.Uri)
        If Not System.IO.File.Exists(fullUri) Then
            MessageBox.Show(CStr(Application.Current.Resources("Utility_Missing")))
            Return
        End If
        fr.Source = New Uri(fullUri)
        Dim win As New Window
        If Not Double.IsNaN(fd.Width) Then win.Width = ConverterHelper.ConvertDoubleFromString(fd.Width)
        If Not Double.IsNaN(fd.Height) Then win.Height = ConverterHelper.ConvertDoubleFromString(fd.Height)
        If Not Double.IsNaN(fd.MinWidth) Then win.MinWidth = ConverterHelper.ConvertDoubleFromString(fd.MinWidth)
        If Not Double.IsNaN(fd.MinHeight) Then win.MinHeight = ConverterHelper.ConvertDoubleFromString(fd.MinHeight)
        If Not Double.IsNaN(fd.MaxWidth) Then win.MaxWidth = ConverterHelper.ConvertDoubleFromString(fd.MaxWidth)
        If Not Double.IsNaN(fd.MaxHeight) Then win.MaxHeight = ConverterHelper.ConvertDoubleFromString(fd.MaxHeight)
        win.Title = fd.Title
        win.Content = fr
        AddHandler win.Closed, AddressOf OnFrameWindowClosed

        win.ShowInTaskbar = False
        win.Owner = owner
        win.Show()
        ' Activate and Focus after Show bring the new window to the front of its owner.
        win.Activate()
        win.Focus()
    End Sub

#Region "Page Manager"


    ''' <summary>
    ''' The list shows the papers. SelectedIndex binds two-way by default in WPF, so picking an item
    ''' updates CurrentPageIndex and page changes move the selection. The window DataContext is set
    ''' to the paper that is current at call time and is not rebound here.
    ''' </summary>
    Private Sub PageBinding()
        lstbxPages.ItemsSource = AppState.DrawingBoard.DrawingPapers
        Dim bindingselecteditem As New Binding("CurrentPageIndex")
        bindingselecteditem.Source = AppState.DrawingBoard.DrawingPapers
        lstbxPages.SetBinding(ListBox.SelectedIndexProperty, bindingselecteditem)
        AppState.ActiveDrawingWindow.DataContext = AppState.DrawingBoard.DrawingPapers.CurrentPaper
        AddHandler lstbxPages.SelectionChanged, AddressOf OnPaperSelectionChanged
        AddHandler SmartStudio.WPFComponent.FavoriteClasses.DragAndDrop.MoveItem, AddressOf OnPaperMoved
    End Sub

    Private Sub btnPageAdd_Click(sender As Object, e As RoutedEventArgs)
        AddBlankPaper()
    End Sub

    ''' <summary>
    ''' Captures the whole screen in the user's configured image format and saves it to the cache
    ''' folder under a hash-based name; the saved path becomes bgImageUri.
    ''' </summary>
    Public Sub ScreenCapture()
        bgImageBytes = SmartStudio.WPFComponent.FavoriteClasses.ScreenShot.GetFullScreenBitmapImageeBytesArray(UserSettings.GetInstance().GetImageFormat())
        bgImageUri = SmartStudio.WPFComponent.FileHelper.CacheFilesManager.SaveFileWithHashName(bgImageBytes, AppState.CacheManager.CacheFolder, UserSettings.GetInstance().GetImageFormat())
    End Sub

    ''' <summary>
    ''' ScreenCapture must run first, otherwise the background gets whatever bgImageUri last held.
    ''' The first paper gets a centred image background at primary screen size. The drawing window
    ''' is shown and made the panel's owner, and the method ends with the brush tool active.
    ''' </summary>
    Public Sub InitFirstPaper()

        Dim bg = New PaperBackground()
        bg.Type = BgType.Image
        bg.PicturePosition = PicturePositionEnum.Center
        bg.ImageURIString = bgImageUri
        AppState.DrawingBoard.DrawingPapers.CurrentPaper.BG = bg

        AppState.DrawingBoard.DrawingPapers.CurrentPaper.PaperWidth = SystemParameters.PrimaryScreenWidth
        AppState.DrawingBoard.DrawingPapers.CurrentPaper.PaperHeight = SystemParameters.PrimaryScreenHeight

        AppState.ActiveDrawingWindow.Show()
        Me.Owner = AppState.ActiveDrawingWindow
        SetDrawingTool(ReginConst.DrawingToolMouse)
        SetDrawingTool(ReginConst.DrawingToolBrush)

    End Sub

    Public Sub AddPaper()

        ' The panel is hidden before the capture so it does not appear in the screenshot; this
        ' method does not show it again.
        Me.Hide()
        ScreenCapture()

        Dim bg = New PaperBackground()
        bg.Type = BgType.Image
        bg.PicturePosition = PicturePositionEnum.Center
        bg.ImageURIString = bgImageUri
        ' The new paper takes the primary screen size and uses the fresh screenshot as a centred
        ' image background.
        AppState.DrawingBoard.DrawingPapers.AddPaper(SystemParameters.PrimaryScreenWidth, SystemParameters.PrimaryScreenHeight, bg)
    End Sub

    Public Sub AddBlankPaper()
        ' A blank white paper is added only while no slide show runs. Otherwise this call does
        ' nothing.
        If AppState.IsSlideShowRunning Then
        Else
            Dim bg = New PaperBackground()
            bg.Type = BgType.Color
            bg.ColorString = System.Windows.Media.Colors.White.ToString()
            AppState.DrawingBoard.DrawingPapers.AddPaper(SystemParameters.PrimaryScreenWidth, SystemParameters.PrimaryScreenHeight, bg)

            AppState.ActiveDrawingWindow.Show()
        End If

    End Sub

    Public Sub Page_Prev()
        ' While a slide show runs, paging moves between slides through helper, queued on the
        ' current thread's dispatcher. If helper is Nothing, nothing happens.
        If AppState.IsSlideShowRunning = True Then
            If helper IsNot Nothing Then
                System.Windows.Threading.Dispatcher.CurrentDispatcher.BeginInvoke(New Callback(AddressOf GoToPreviousSlide))
            End If
        Else
            AppState.DrawingBoard.DrawingPapers.GoPrev()
        End If

    End Sub

    ''' <summary>
    ''' Same as Page_Prev but forward: GoToNextSlide during a slide show, GoNext otherwise.
    ''' </summary>
    Public Sub Page_Next()
        If AppState.IsSlideShowRunning = True Then
            If helper IsNot Nothing Then
                System.Windows.Threading.Dispatcher.CurrentDispatcher.BeginInvoke(New Callback(AddressOf GoToNextSlide))
            End If
        Else
            AppState.DrawingBoard.DrawingPapers.GoNext()
        End If
    End Sub

    Private Sub btnPagePre_Click(sender As Object, e As RoutedEventArgs)
        Page_Prev()
    End Sub

    Private Sub btnPageNext_Click(sender As Object, e As RoutedEventArgs)
        Page_Next()
    End Sub

    Private Sub btnDeletePagen_Click(sender As Object, e As RoutedEventArgs)
        ' The delete button's Tag holds the paper index; CInt throws if it is not numeric.
        Dim b = CType(sender, Button)
        Dim num As Integer = CInt(b.Tag)
        AppState.DrawingBoard.DrawingPapers.RemovePaperAt(num)
        ' Removing the last paper leaves zero, so a default paper is added: with one paper,
        ' deleting index 0 leaves a count of 0 and a new paper follows.
        If AppState.DrawingBoard.DrawingPapers.PaperCount = 0 Then
            AppState.DrawingBoard.DrawingPapers.AddPaper()
        End If
    End Sub

#End Region


#Region "bgSwitch"

    ''' <summary>
    ''' The radio button's Tag string names the background that is passed to
    ''' SetCurrentPaperBackground.
    ''' </summary>
    Private Sub BgRadioButton_Click(sender As Object, e As RoutedEventArgs)
        Dim rb As CustomRadioButton = CType(sender, CustomRadioButton)
        Dim tagString As String = rb.Tag.ToString()
        SetCurrentPaperBackground(tagString)
    End Sub

#End Region

End Class
