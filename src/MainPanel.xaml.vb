' Code-behind for the main floating tool window of a drawing app. The constructor wires click
' handlers for the utility and background-preset buttons, hooks the drawing layer's Flick event,
' binds pages and installs a mouse hook. The Loaded handler then runs Initial, which positions the
' window, creates the first paper and sets a blue stroke of thickness 4. It fills the brush, stamp
' and background popups from image files under strExtraPath, and starts a ten-second app-dock
' refresh timer. Tool choices reach the drawing through the shared AppState.DrawingBoard.
#Region "Imports"
Imports Evdenex.Utilities.ScreenRecord.ControlPanel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Controls.Primitives
Imports SmartStudio.WPFComponent.FolderTree
Imports SmartStudio.WPFComponent.FileToIcon
Imports EvdenexCommon.Win32
Imports SmartStudio.WPFComponent.SplitButtonWithPopupList
Imports System.Timers
Imports SmartStudio.WPFComponent.FavoriteClasses
Imports EvdenexCommon.CommonFunctions
Imports Microsoft.Win32
Imports Evdenex.Res.LoadLabdig
Imports Evdenex.Resources
Imports Evdenex.Utilities
Imports System.Windows.Media.Imaging
Imports Evdenex.DrawingInterface
Imports Evdenex.OfficeAddIn.PPT
Imports System.Management
Imports System.Windows.Media.Animation
Imports System.Threading
Imports System.Windows.Threading
Imports System.Windows.Media
Imports System.Resources
#End Region

Partial Public Class MainPanel
    Inherits System.Windows.Window

#Region "Fields"
    Private _noneBorderResizer As NoneBorderWinResizer


    Private strDrawingPath As String = String.Empty

    Private strFramesPath As String = String.Empty
    ''' <summary>
    ''' Default root folder for extra resources, next to the executable; fillCustomRadioButtons
    ''' calls getExtraPath before reading it, and appends "\Brushes", "\Stamps" and "\Backgrounds"
    ''' to it.
    ''' </summary>
    Private strExtraPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tools\Extra")

    Private winLabdigShower As Window
    Private LabdigLoader As ComboLabdigLoader

    Private arrayDMT() As Record
    Const KeyOfSimulation As String = "SOFTWARE\Evdenex\Simulation\"
    Private arrayFZ() As Record = Nothing
    Private KeyOfExtApps As String = "SOFTWARE\Evdenex\ExtraApps\"
    Private strTk_ExeFile As String = String.Empty
    Private strTk_BaseDataPath As String = String.Empty

    Private isWindowNarrowed As Boolean = False

    Private enuOperaForSlideShowEnd As SlideShowEndOperation = SlideShowEndOperation.NoOpera

    Private PreShowerControl As Object
    Private timerAfterSlideShow As New DispatcherTimer
    Private m_MouseHookManager As MouseKeyboardActivityMonitor.MouseHookListener
    Private firstPoint As System.Windows.Point
    Private uptime As Integer
    Private _contentLoaded As Boolean

#End Region

#Region "Controls"
    Friend WithEvents WinMainPanel As MainPanel
    Friend WithEvents brdWin As Border
    Friend WithEvents mainGrid As Grid
    Friend WithEvents DockPanel1 As DockPanel
    Friend WithEvents StackPanel1 As StackPanel
    Friend WithEvents dckpnlTitle As DockPanel
    Friend WithEvents btnClose As Button
    Friend WithEvents lblTitle As Label
    Friend WithEvents btnPageAdd As Button
    Friend WithEvents btnPagePre As Button
    Friend WithEvents btnPageNext As Button
    Friend WithEvents btnSelectedTool As RadioButton
    Friend WithEvents btnUndo As Button
    Friend WithEvents btnRedo As Button
    Friend WithEvents btnBrush As RadioButton
    Friend WithEvents btnHand As RadioButton
    Friend WithEvents splbtnEraser As SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList
    Friend WithEvents sp1 As StackPanel
    Friend WithEvents custombtnStroke As CustomButton
    Friend WithEvents btnTextureBrush As CustomButton
    Friend WithEvents spTextureBrush As StackPanel
    Friend WithEvents btnTextureBrushMore As Button
    Friend WithEvents custombtnDraw As CustomButton
    Friend WithEvents spDraw As StackPanel
    Friend WithEvents btnStamp As CustomButton
    Friend WithEvents spStamp As StackPanel
    Friend WithEvents btnStampMore As Button
    Friend WithEvents custombtnBG As CustomButton
    Friend WithEvents btnBgStudy As CustomButton
    Friend WithEvents spStudyBG As StackPanel
    Friend WithEvents btnBgCustom As CustomButton
    Friend WithEvents spCustomBG As StackPanel
    Friend WithEvents btnBGMore As Button
    Friend WithEvents customBtnPages As CustomButton
    Friend WithEvents filetree1 As ThreadedFolderTree
    Friend WithEvents customBtnResources As CustomButton
    Friend WithEvents tbResourcesTip As TextBlock
    Friend WithEvents tvLab As TreeView
    Friend WithEvents btnLinkToURL As Button
    Friend WithEvents customBtnLab As CustomButton
    Friend WithEvents tbLabTip As TextBlock
    Friend WithEvents appDock As AppDock
    Friend WithEvents btnAppDock_Add As Button
    Friend WithEvents customBtnTK As CustomButton
    Friend WithEvents spTK As StackPanel
    Friend WithEvents splbtnStrokeColor As SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList
    Friend WithEvents splbtnStrokeThiness As SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList
    Friend WithEvents splbtnStrokeStyle As SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList
    Friend WithEvents splbtnOpacity As SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList
    Friend WithEvents popOpacity As Popup
    Friend WithEvents sldOpacity As Slider
    Friend WithEvents splbtnClearPaper As SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList
    Friend WithEvents btnOpenPPT As SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList
    Friend WithEvents Grid1 As Grid
    Friend WithEvents btnMenu As Button
    Friend WithEvents MainMenu As ContextMenu
    Friend WithEvents mnu_File As MenuItem
    Friend WithEvents mnu_File_New As MenuItem
    Friend WithEvents mnu_File_Open As MenuItem
    Friend WithEvents mnu_File_Close As MenuItem
    Friend WithEvents mnu_File_Save As MenuItem
    Friend WithEvents mnu_File_SaveAs As MenuItem
    Friend WithEvents mnu_File_Import As MenuItem
    Friend WithEvents mnu_File_Export As MenuItem
    Friend WithEvents mnu_File_Print As MenuItem
    Friend WithEvents mnu_File_Info As MenuItem
    Friend WithEvents mnu_File_Exit As MenuItem
    Friend WithEvents mnu_Edit As MenuItem
    Friend WithEvents mnu_Edit_Undo As MenuItem
    Friend WithEvents mnu_Edit_Redo As MenuItem
    Friend WithEvents mnu_Edit_Copy As MenuItem
    Friend WithEvents mnu_Edit_Cut As MenuItem
    Friend WithEvents mnu_Edit_Paste As MenuItem
    Friend WithEvents mnu_Edit_Clone As MenuItem
#End Region

#Region "Event"
    Public Event WinModeChanged As WinModeChangedHandler
#End Region

#Region "Constructor"
    ''' <summary>
    ''' InitializeComponent must run first, because every handler below attaches to a control it
    ''' creates.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler filetree1.Loaded, AddressOf tabMaterial_Loaded
        ' The loop variable is typed CustomRadioButton, so each child of spUtilitiesPopupPanel is
        ' converted on the way in, and a child of another type throws InvalidCastException.
        For Each utility As CustomRadioButton In spUtilitiesPopupPanel.Children
            AddHandler utility.Click, AddressOf UtilitiesButton_Click
        Next
        ' Unlike the loop above, OfType filters instead of casting, so only CustomRadioButton
        ' children of the first popup panel get the handler. That first popup item must be a
        ' StackPanel or the CType throws.
        For Each preset In CType(custombtnBG.PopupContent(0), StackPanel).Children.OfType(Of CustomRadioButton)()
            AddHandler preset.Click, AddressOf BgRadioButton_Click
        Next
        ' CType throws InvalidCastException if the shared drawing layer is not an
        ' InputAndShowLayer, so the constructor fails before PageBinding and AddMouseHook run.
        AddHandler CType(AppState.DrawingLayer, Evdenex.DrawingLib.Controls.InputAndShowLayer).Flick, AddressOf OnFlick
        PageBinding()
        AddMouseHook()
    End Sub
#End Region

#Region "Property Definition"
    ''' <summary>
    ''' Stored through the WPF property system so it can be bound or styled; its default is
    ''' PlacementMode.Right.
    ''' </summary>
    Public Shared ReadOnly PopupPlacementProperty As System.Windows.DependencyProperty = _
        System.Windows.DependencyProperty.Register( _
        "PopupPlacement", _
        GetType(PlacementMode), _
        GetType(MainPanel), _
        New PropertyMetadata(PlacementMode.Right))

    Public Property PopupPlacement() As PlacementMode
        Get
            Return CType(Me.GetValue(PopupPlacementProperty), PlacementMode)
        End Get
        Set(ByVal value As PlacementMode)
            Me.SetValue(PopupPlacementProperty, value)
        End Set
    End Property
#End Region

#Region "Private Methods"

#Region "Preparation Method"

    ''' <summary>
    ''' Runs once the window is loaded. The language menu is built before Initial, and
    ''' RunAfterWindowLoaded runs only after Initial has created the first paper and filled the
    ''' popups.
    ''' </summary>
    Private Sub MainPanel_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        UiHelpers.BlockAltF4(Me)
        GenLanguageMenuItems()
        Initial()
        RunAfterWindowLoaded()
        QQ.Header = StringResolver.ResolveString(-138123333)
        AddHandler QQ.Click, AddressOf OnHelpClick
    End Sub

    Private Sub Initial()
        setWindowStartUpLocation()
        InitFirstPaper()
        AppState.DrawingBoard.StrokeColor = Colors.Blue
        AppState.DrawingBoard.StrokeThickness = 4
        fillCustomRadioButtons()
        CustomButtonPlacementBindingHelper(btnTextureBrush)
        CustomButtonPlacementBindingHelper(btnStamp)
        CustomButtonPlacementBindingHelper(btnBgStudy)
        CustomButtonPlacementBindingHelper(btnBgCustom)
        AddButtonsToPropertiesPanel()

        ' Only this local variable holds the timer, but the dispatcher keeps a running
        ' DispatcherTimer alive, so timer_UpdateAppDock_Tick keeps firing on the UI thread every
        ' 10 seconds for the life of the window.
        Dim timer As New DispatcherTimer
        AddHandler timer.Tick, AddressOf timer_UpdateAppDock_Tick
        timer.Interval = New TimeSpan(0, 0, 10)
        timer.Start()
    End Sub

    ''' <summary>
    ''' Builds the quick-pick buttons in three popups from image files on disk, then adds one
    ''' built-in study-sheet background for each EnumStudySheets name.
    ''' </summary>
    Private Sub fillCustomRadioButtons()
        getExtraPath()
        'in order to distingush different kind of brushes
        Dim strCandidateExtNames() As String = New String(3) {".jpg", ".jpeg", ".bmp", ".png"}

        ' Extensions are compared in lower case, so ".PNG" and ".JPG" are listed too.
        Dim arrBrushPics As New ArrayList(strCandidateExtNames)
        AddHandler btnTextureBrushMore.Click, AddressOf PickTextureFile

        Dim diTextureBrush As New DirectoryInfo(strExtraPath + "\Brushes")
        If diTextureBrush.Exists Then
            Dim intTextureBrushCounter As Integer = 0
            For Each fi As FileInfo In diTextureBrush.GetFiles()
                If intTextureBrushCounter >= 5 Then
                    Exit For
                End If
                ' ArrayList.Contains matches exact strings, so the extension is lower-cased first.
                ' For example, "Leaf.PNG" gives ".png" and is accepted, while "Leaf.gif" is
                ' skipped.
                If arrBrushPics.Contains(fi.Extension.ToLower()) Then
                    addTextureBrushIconButton(fi.FullName)
                    ' Only accepted images advance the counter, so other files do not use up any
                    ' of the five slots. Each add inserts at index 0, so files read as A, B, C end
                    ' up shown as C, B, A.
                    intTextureBrushCounter += 1
                End If
            Next
        End If

        AddHandler btnStampMore.Click, AddressOf PickStampFile

        Dim diStamp As New DirectoryInfo(strExtraPath + "\Stamps")
        If diStamp.Exists Then
            Dim intStampCounter As Integer = 0
            For Each fi As FileInfo In diStamp.GetFiles()
                If intStampCounter >= 5 Then
                    Exit For
                End If
                If arrBrushPics.Contains(fi.Extension.ToLower()) Then
                    addStampIconButton(fi.FullName)
                    intStampCounter += 1
                End If
            Next
        End If

        '初使化背景列表
        AddHandler btnBGMore.Click, AddressOf ShowBackgroundSettings

        Dim dirBackground As New DirectoryInfo(strExtraPath + "\Backgrounds")
        If dirBackground.Exists Then
            Dim intBackgroundCounter As Integer = 0
            For Each fi As FileInfo In dirBackground.GetFiles()
                If intBackgroundCounter >= 5 Then
                    Exit For
                End If
                If arrBrushPics.Contains(fi.Extension.ToLower()) Then
                    ' Each background file becomes an image-type PaperBackground at full opacity,
                    ' stretched to the full page, and addBgIconButton turns it into a preset
                    ' button.
                    Dim pbBackground As New Evdenex.DrawingInterface.PaperBackground
                    pbBackground.Type = Evdenex.DrawingInterface.BgType.IMAGE
                    pbBackground.Opacity = 1
                    pbBackground.ImageURIString = fi.FullName
                    pbBackground.PicturePosition = Evdenex.DrawingInterface.PicturePositionEnum.FullPage
                    addBgIconButton(pbBackground)
                    intBackgroundCounter += 1
                End If
            Next
        End If

        ' One button per enum member name. A member named X gives the image path
        ' "images/background/X.JPG" and a pack URI into the Evdenex.Resources assembly's "study
        ' sheet" image folder.
        Dim str() As String = [Enum].GetNames(GetType(EnumStudySheets))
        For Each strItem As String In str
            addStudyBgButton(String.Format("images/background/{0}.JPG", strItem), "pack://application:,,,/Evdenex.Resources;component/Images/study sheet/" & strItem)
        Next

    End Sub

#End Region

#Region "CleanPage Initiation"
    ''' <summary>
    ''' Creates a texture-brush button whose Tag holds the file path. That Tag is what the removal
    ''' loop matches against, and the button is returned so callers can use it, for example to check
    ''' it.
    ''' </summary>
    Private Function addTextureBrushIconButton(ByVal filename As String) As CustomRadioButton
        Dim rb As CustomRadioButton
        Dim img As Image

        '删除原有的同名按钮
        ' Removes any earlier button for the same file, so adding a file again moves it to the
        ' front instead of duplicating it. Children that are not CustomRadioButton throw on the
        ' cast, and the Catch skips them.
        For i As Integer = 0 To spTextureBrush.Children.Count
            Try
                ' Assigning a UIElement to a CustomRadioButton variable relies on implicit
                ' narrowing, and the Tag-to-string comparison below is late-bound.
                rb = spTextureBrush.Children(i)
                If rb.Tag = filename Then
                    spTextureBrush.Children.RemoveAt(i)
                    Exit For
                End If
            Catch

            End Try
        Next

        '创建新的图形选择按钮
        rb = New CustomRadioButton
        ' A resource reference rather than a one-time lookup, so the button picks up the style
        ' even if "CustomRadioButtonStyle" is defined or replaced later.
        rb.SetResourceReference(FrameworkElement.StyleProperty, "CustomRadioButtonStyle")
        ' Texture-brush and stamp buttons share this group name, so checking either kind unchecks
        ' any checked button of the other kind.
        rb.GroupName = "BrushesType"
        rb.Tag = filename
        img = New Image
        ' The file path is used directly as the URI; a full path such as one from
        ' fillCustomRadioButtons parses as an absolute file URI.
        img.Source = New BitmapImage(New Uri(filename, UriKind.RelativeOrAbsolute))

        img.Width = 36
        img.Height = 36
        rb.Content = img
        AddHandler rb.Click, AddressOf SelectTextureBrush
        ' Inserting at index 0 puts the newest button first, next to the popup's "more" button
        ' handled by PickTextureFile.
        spTextureBrush.Children.Insert(0, rb)
        Return rb

    End Function

    ''' <summary>
    ''' Stamp counterpart of addTextureBrushIconButton: same de-duplication by Tag, same style,
    ''' group and 36-pixel image. Clicking it selects the stamp file instead of calling a shared
    ''' handler.
    ''' </summary>
    Private Function addStampIconButton(ByVal filename As String) As CustomRadioButton
        Dim rb As CustomRadioButton
        Dim img As Image

        '删除原有的同名按钮
        ' Same de-duplication as for texture brushes: a re-added stamp file replaces its old
        ' button and moves to the front.
        For i As Integer = 0 To spStamp.Children.Count
            Try
                rb = spStamp.Children(i)
                If rb.Tag = filename Then
                    spStamp.Children.RemoveAt(i)
                    Exit For
                End If
            Catch

            End Try
        Next

        '创建新的图形选择按钮
        rb = New CustomRadioButton
        rb.SetResourceReference(FrameworkElement.StyleProperty, "CustomRadioButtonStyle")
        rb.GroupName = "BrushesType"
        rb.Tag = filename
        img = New Image
        img.Source = New BitmapImage(New Uri(filename, UriKind.RelativeOrAbsolute))

        img.Width = 36
        img.Height = 36
        rb.Content = img
        ' The lambda captures this call's filename, so each stamp button sends its own file to
        ' ChooseStamp and needs no Tag lookup.
        AddHandler rb.Click, Sub(sender As Object, e As RoutedEventArgs)
                                 ChooseStamp(filename)
                             End Sub
        spStamp.Children.Insert(0, rb)
        Return rb

    End Function

    ''' <summary>
    ''' Stores the stamp image path on the shared drawing board first, then switches the active tool
    ''' to Stamp.
    ''' </summary>
    Private Sub ChooseStamp(ByVal filename As String)
        AppState.DrawingBoard.StampURI = filename
        SetDrawingTool(ToolType.Stamp)
    End Sub

#End Region

#End Region

End Class
