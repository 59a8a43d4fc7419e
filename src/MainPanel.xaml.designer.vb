Partial Public Class MainPanel
    Inherits System.Windows.Window
    Implements System.Windows.Markup.IComponentConnector, System.Windows.Markup.IStyleConnector
    
    '''<summary>
    '''mnu_Edit_SelectAll 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Edit_SelectAll As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Edit_RevSelected 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Edit_RevSelected As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Edit_UnSelected 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Edit_UnSelected As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Edit_Delete 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Edit_Delete As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Edit_Group 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Edit_Group As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Edit_UnGroup 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Edit_UnGroup As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Edit_Lock 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Edit_Lock As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Edit_UnLock 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Edit_UnLock As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Edit_BringToFront 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Edit_BringToFront As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Edit_SendToBack 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Edit_SendToBack As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Edit_BringToTop 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Edit_BringToTop As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Edit_SendToBottom 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Edit_SendToBottom As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Edit_SaveAsImageFile 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Edit_SaveAsImageFile As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_View 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_View As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_View_ToolBar 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_View_ToolBar As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_View_Lib 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_View_Lib As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Insert 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Insert As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Insert_Element 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Insert_Element As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Insert_Image 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Insert_Image As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Insert_Audio 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Insert_Audio As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Insert_Video 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Insert_Video As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Character 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Character As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Character_Font 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Character_Font As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Character_Color 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Character_Color As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Character_BorderWidth 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Character_BorderWidth As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Option 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Option As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Option_Customization 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Option_Customization As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''menuLanguage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents menuLanguage As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Help 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Help As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Help_Content 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Help_Content As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Help_BBS 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Help_BBS As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Help_Contact 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Help_Contact As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''QQ 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents QQ As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''mnu_Help_About 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents mnu_Help_About As Global.System.Windows.Controls.MenuItem
    
    '''<summary>
    '''FlowIcon 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents FlowIcon As Global.System.Windows.Controls.Image
    
    '''<summary>
    '''btnUpDown 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents btnUpDown As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''rotateUp 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents rotateUp As Global.System.Windows.Media.RotateTransform
    
    '''<summary>
    '''popsetLocation 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents popsetLocation As Global.System.Windows.Controls.Primitives.Popup
    
    '''<summary>
    '''rotateLocation 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents rotateLocation As Global.System.Windows.Media.ScaleTransform
    
    '''<summary>
    '''MouseLeave_BeginStoryboard 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Friend WithEvents MouseLeave_BeginStoryboard As Global.System.Windows.Media.Animation.BeginStoryboard
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent() Implements Global.System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri(Global.StringResolver.ResolveString(-138122947), System.UriKind.Relative)
        
        Global.System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Function _CreateDelegate(ByVal delegateType As Global.System.Type, ByVal handler As String) As Global.System.Delegate
        Return Global.System.Delegate.CreateDelegate(delegateType, Me, handler)
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements Global.System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.WinMainPanel = CType(target,MainPanel)
            
            AddHandler Me.WinMainPanel.LocationChanged, New Global.System.EventHandler(AddressOf Me.WinMainPanel_LocationChanged)
            
            Return
        End If
        If (connectionId = 2) Then
            Me.brdWin = CType(target,System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 3) Then
            Me.mainGrid = CType(target,System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 4) Then
            Me.DockPanel1 = CType(target,System.Windows.Controls.DockPanel)
            Return
        End If
        If (connectionId = 5) Then
            Me.StackPanel1 = CType(target,System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 6) Then
            Me.dckpnlTitle = CType(target,System.Windows.Controls.DockPanel)
            Return
        End If
        If (connectionId = 7) Then
            Me.btnClose = CType(target,System.Windows.Controls.Button)
            
            AddHandler Me.btnClose.Click, New System.Windows.RoutedEventHandler(AddressOf Me.btnClose_Click)
            
            Return
        End If
        If (connectionId = 8) Then
            Me.lblTitle = CType(target,System.Windows.Controls.Label)
            
            AddHandler Me.lblTitle.MouseLeftButtonDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.dckpnlTitle_MouseLeftButtonDown)
            
            Return
        End If
        If (connectionId = 9) Then
            Me.btnPageAdd = CType(target,System.Windows.Controls.Button)
            
            AddHandler Me.btnPageAdd.Click, New System.Windows.RoutedEventHandler(AddressOf Me.btnPageAdd_Click)
            
            Return
        End If
        If (connectionId = 10) Then
            Me.btnPagePre = CType(target,System.Windows.Controls.Button)
            
            AddHandler Me.btnPagePre.Click, New System.Windows.RoutedEventHandler(AddressOf Me.btnPagePre_Click)
            
            Return
        End If
        If (connectionId = 11) Then
            Me.btnPageNext = CType(target,System.Windows.Controls.Button)
            
            AddHandler Me.btnPageNext.Click, New System.Windows.RoutedEventHandler(AddressOf Me.btnPageNext_Click)
            
            Return
        End If
        If (connectionId = 12) Then
            Me.btnSelectedTool = CType(target,System.Windows.Controls.RadioButton)
            
            AddHandler Me.btnSelectedTool.Click, New System.Windows.RoutedEventHandler(AddressOf Me.ToolType_Clicked)
            
            Return
        End If
        If (connectionId = 13) Then
            Me.btnUndo = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 14) Then
            Me.btnRedo = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 15) Then
            Me.btnBrush = CType(target,System.Windows.Controls.RadioButton)
            
            AddHandler Me.btnBrush.Click, New System.Windows.RoutedEventHandler(AddressOf Me.ToolType_Clicked)
            
            Return
        End If
        If (connectionId = 16) Then
            Me.btnHand = CType(target,System.Windows.Controls.RadioButton)
            
            AddHandler Me.btnHand.Click, New System.Windows.RoutedEventHandler(AddressOf Me.ToolType_Clicked)
            
            Return
        End If
        If (connectionId = 17) Then
            Me.splbtnEraser = CType(target,SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList)
            Return
        End If
        If (connectionId = 18) Then
            Me.spSR = CType(target,System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 19) Then
            Me.ccSR = CType(target,System.Windows.Controls.ContentControl)
            Return
        End If
        If (connectionId = 20) Then
            Me.sp1 = CType(target,System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 21) Then
            Me.custombtnStroke = CType(target,ZaltaRo.CustomButton)
            Return
        End If
        If (connectionId = 22) Then
            Me.btnTextureBrush = CType(target,ZaltaRo.CustomButton)
            Return
        End If
        If (connectionId = 23) Then
            Me.spTextureBrush = CType(target,System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 24) Then
            Me.btnTextureBrushMore = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 25) Then
            Me.custombtnDraw = CType(target,ZaltaRo.CustomButton)
            Return
        End If
        If (connectionId = 26) Then
            Me.spDraw = CType(target,System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 27) Then
            Me.btnStamp = CType(target,ZaltaRo.CustomButton)
            Return
        End If
        If (connectionId = 28) Then
            Me.spStamp = CType(target,System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 29) Then
            Me.btnStampMore = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 30) Then
            Me.custombtnUtilities = CType(target,ZaltaRo.CustomButton)
            Return
        End If
        If (connectionId = 31) Then
            Me.spUtilitiesPopupPanel = CType(target,System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 32) Then
            Me.custombtnBG = CType(target,ZaltaRo.CustomButton)
            Return
        End If
        If (connectionId = 33) Then
            Me.btnBgStudy = CType(target,ZaltaRo.CustomButton)
            Return
        End If
        If (connectionId = 34) Then
            Me.spStudyBG = CType(target,System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 35) Then
            Me.btnBgCustom = CType(target,ZaltaRo.CustomButton)
            Return
        End If
        If (connectionId = 36) Then
            Me.spCustomBG = CType(target,System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 37) Then
            Me.btnBGMore = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 38) Then
            Me.customBtnPages = CType(target,ZaltaRo.CustomButton)
            Return
        End If
        If (connectionId = 39) Then
            Me.lstbxPages = CType(target,System.Windows.Controls.ListBox)
            Return
        End If
        If (connectionId = 41) Then
            Me.filetree1 = CType(target,SmartStudio.WPFComponent.FolderTree.ThreadedFolderTree)
            
            AddHandler Me.filetree1.FolderSelected, New SmartStudio.WPFComponent.FolderTree.ThreadedFolderTree.DEL_FolderSelected(AddressOf Me.filetree1_FolderSelected)
            
            Return
        End If
        If (connectionId = 42) Then
            Me.customBtnResources = CType(target,ZaltaRo.CustomButton)
            Return
        End If
        If (connectionId = 43) Then
            Me.tbResourcesTip = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 44) Then
            Me.tvLab = CType(target,System.Windows.Controls.TreeView)
            Return
        End If
        If (connectionId = 45) Then
            Me.btnLinkToURL = CType(target,System.Windows.Controls.Button)
            
            AddHandler Me.btnLinkToURL.Click, New System.Windows.RoutedEventHandler(AddressOf Me.btnLinkToURL_Click)
            
            Return
        End If
        If (connectionId = 46) Then
            
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.Modify_LabdigURL)
            Return
        End If
        If (connectionId = 47) Then
            Me.customBtnLab = CType(target,ZaltaRo.CustomButton)
            Return
        End If
        If (connectionId = 48) Then
            Me.tbLabTip = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 49) Then
            Me.appDock = CType(target,SmartStudio.WPFComponent.FavoriteClasses.AppDock)
            
            AddHandler CType(Me.appDock,System.Windows.UIElement).KeyDown, New System.Windows.Input.KeyEventHandler(AddressOf Me.AppDock_KeyDown)
            
            AddHandler Me.appDock.ItemDoubleClick, New SmartStudio.WPFComponent.FavoriteClasses.AppDock.DEL_ItemDoubleClick(AddressOf Me.appDock_ItemDoubleClick)
            
            Return
        End If
        If (connectionId = 50) Then
            
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.favClass_RenameItem)
            Return
        End If
        If (connectionId = 51) Then
            
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.favClass_RemoveItem)
            Return
        End If
        If (connectionId = 52) Then
            Me.btnAppDock_Add = CType(target,System.Windows.Controls.Button)
            
            AddHandler Me.btnAppDock_Add.Click, New System.Windows.RoutedEventHandler(AddressOf Me.btnAppDock_Add_Click)
            
            Return
        End If
        If (connectionId = 53) Then
            Me.customBtnTK = CType(target,ZaltaRo.CustomButton)
            Return
        End If
        If (connectionId = 54) Then
            Me.spTK = CType(target,System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 55) Then
            Me.splbtnStrokeColor = CType(target,SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList)
            Return
        End If
        If (connectionId = 56) Then
            Me.splbtnStrokeThiness = CType(target,SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList)
            Return
        End If
        If (connectionId = 57) Then
            Me.splbtnStrokeStyle = CType(target,SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList)
            Return
        End If
        If (connectionId = 58) Then
            Me.splbtnOpacity = CType(target,SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList)
            Return
        End If
        If (connectionId = 59) Then
            Me.popOpacity = CType(target,System.Windows.Controls.Primitives.Popup)
            Return
        End If
        If (connectionId = 60) Then
            Me.sldOpacity = CType(target,System.Windows.Controls.Slider)
            Return
        End If
        If (connectionId = 61) Then
            Me.splbtnClearPaper = CType(target,SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList)
            Return
        End If
        If (connectionId = 62) Then
            Me.btnOpenPPT = CType(target,SmartStudio.WPFComponent.SplitButtonWithPopupList.SplitButtonWithPopupList)
            
            AddHandler CType(Me.btnOpenPPT,System.Windows.Controls.Primitives.ButtonBase).Click, New System.Windows.RoutedEventHandler(AddressOf Me.mnu_File_PPtSlideShow_Click)
            
            Return
        End If
        If (connectionId = 63) Then
            Me.Grid1 = CType(target,System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 64) Then
            Me.btnMenu = CType(target,System.Windows.Controls.Button)
            
            AddHandler Me.btnMenu.Click, New System.Windows.RoutedEventHandler(AddressOf Me.btnMenu_Click)
            
            Return
        End If
        If (connectionId = 65) Then
            Me.MainMenu = CType(target,System.Windows.Controls.ContextMenu)
            Return
        End If
        If (connectionId = 66) Then
            Me.mnu_File = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 67) Then
            Me.mnu_File_New = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 68) Then
            Me.mnu_File_Open = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 69) Then
            Me.mnu_File_Close = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 70) Then
            Me.mnu_File_Save = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 71) Then
            Me.mnu_File_SaveAs = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 72) Then
            Me.mnu_File_Import = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 73) Then
            Me.mnu_File_Export = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 74) Then
            Me.mnu_File_Print = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 75) Then
            Me.mnu_File_Info = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 76) Then
            Me.mnu_File_Exit = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 77) Then
            Me.mnu_Edit = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 78) Then
            Me.mnu_Edit_Undo = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 79) Then
            Me.mnu_Edit_Redo = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 80) Then
            Me.mnu_Edit_Copy = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 81) Then
            Me.mnu_Edit_Cut = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 82) Then
            Me.mnu_Edit_Paste = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 83) Then
            Me.mnu_Edit_Clone = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 84) Then
            Me.mnu_Edit_SelectAll = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 85) Then
            Me.mnu_Edit_RevSelected = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 86) Then
            Me.mnu_Edit_UnSelected = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 87) Then
            Me.mnu_Edit_Delete = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 88) Then
            Me.mnu_Edit_Group = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 89) Then
            Me.mnu_Edit_UnGroup = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 90) Then
            Me.mnu_Edit_Lock = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 91) Then
            Me.mnu_Edit_UnLock = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 92) Then
            Me.mnu_Edit_BringToFront = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 93) Then
            Me.mnu_Edit_SendToBack = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 94) Then
            Me.mnu_Edit_BringToTop = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 95) Then
            Me.mnu_Edit_SendToBottom = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 96) Then
            Me.mnu_Edit_SaveAsImageFile = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 97) Then
            Me.mnu_View = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 98) Then
            Me.mnu_View_ToolBar = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 99) Then
            Me.mnu_View_Lib = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 100) Then
            Me.mnu_Insert = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 101) Then
            Me.mnu_Insert_Element = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 102) Then
            Me.mnu_Insert_Image = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 103) Then
            Me.mnu_Insert_Audio = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 104) Then
            Me.mnu_Insert_Video = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 105) Then
            Me.mnu_Character = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 106) Then
            Me.mnu_Character_Font = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 107) Then
            Me.mnu_Character_Color = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 108) Then
            Me.mnu_Character_BorderWidth = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 109) Then
            Me.mnu_Option = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 110) Then
            Me.mnu_Option_Customization = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 111) Then
            Me.menuLanguage = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 112) Then
            Me.mnu_Help = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 113) Then
            Me.mnu_Help_Content = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 114) Then
            Me.mnu_Help_BBS = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 115) Then
            Me.mnu_Help_Contact = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 116) Then
            Me.QQ = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 117) Then
            Me.mnu_Help_About = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 118) Then
            Me.FlowIcon = CType(target,System.Windows.Controls.Image)
            
            AddHandler Me.FlowIcon.MouseLeftButtonUp, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.FlowIcon_MouseLeftButtonUp)
            
            Return
        End If
        If (connectionId = 119) Then
            
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.btnClose_Click)
            Return
        End If
        If (connectionId = 120) Then
            
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.OnExitClick)
            Return
        End If
        If (connectionId = 121) Then
            Me.btnUpDown = CType(target,System.Windows.Controls.Button)
            
            AddHandler Me.btnUpDown.Click, New System.Windows.RoutedEventHandler(AddressOf Me.btnUpDown_Click)
            
            Return
        End If
        If (connectionId = 122) Then
            Me.rotateUp = CType(target,System.Windows.Media.RotateTransform)
            Return
        End If
        If (connectionId = 123) Then
            Me.popsetLocation = CType(target,System.Windows.Controls.Primitives.Popup)
            Return
        End If
        If (connectionId = 124) Then
            
            AddHandler CType(target,System.Windows.Controls.Image).MouseLeftButtonDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.Image_MouseLeftButtonDown)
            Return
        End If
        If (connectionId = 125) Then
            Me.rotateLocation = CType(target,System.Windows.Media.ScaleTransform)
            Return
        End If
        If (connectionId = 126) Then
            Me.MouseLeave_BeginStoryboard = CType(target,System.Windows.Media.Animation.BeginStoryboard)
            Return
        End If
        Me._contentLoaded = true
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>  _
    Sub System_Windows_Markup_IStyleConnector_Connect(ByVal connectionId As Integer, ByVal target As Object) Implements Global.System.Windows.Markup.IStyleConnector.Connect
        If (connectionId = 40) Then
            
            AddHandler CType(target,System.Windows.Controls.Button).Click, New System.Windows.RoutedEventHandler(AddressOf Me.btnDeletePagen_Click)
        End If
    End Sub
End Class
