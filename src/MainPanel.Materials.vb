' Gives the main panel its material, resource and tool sources: it sets the current paper's
' background from a preset key, fills the folder tree and the docks from keys under the local
' machine registry, opens reusable explorer and resource viewer windows, and collapses or
' relocates the panel. The registry readers share one shape: open a key, enumerate its subkeys or
' values, add an entry only when the path it names exists, and swallow failures so a missing key
' just leaves the list unchanged. InitLabdig fills arrayDMT before adding resource roots, because
' ValidateXKM checks items against that array when the loader raises Loading. Child windows are
' kept in fields, reused while still loaded, and owned by the active drawing window.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports Evdenex.DrawingInterface
Imports SmartStudio.WPFComponent.FavoriteClasses
Imports SmartStudio.WPFComponent.FileToIcon
Imports SmartStudio.WPFComponent.FileHelper
Imports System.Windows.Media.Animation
Imports Evdenex.Res.LoadLabdig
Imports Microsoft.Win32
Imports System.Windows.Media.Imaging

Partial Class MainPanel
    Inherits Window

    ''' <summary>
    ''' Builds a fresh PaperBackground for the key and assigns it to the current paper. An unknown
    ''' key assigns nothing, but the window state is still refreshed at the end. The three BGOption
    ''' keys share the MsftOffice type and differ only in ColorString; for example BGOption2 stores
    ''' the string form of Colors.Black.
    ''' </summary>
    Public Sub SetCurrentPaperBackground(ByVal strKey As String)
        Dim preset As New PaperBackground
        Select Case strKey
            Case "BGTK"
                preset.Type = BgType.ImageBrush
                preset.ImageURIString = bgImageUri
                preset.PicturePosition = PicturePositionEnum.Stretch
                AppState.DrawingBoard.DrawingPapers.CurrentPaper.BG = preset
            Case "BGTransparent"
                preset.Type = BgType.SolidColor
                preset.ColorString = Colors.Transparent.ToString()
                AppState.DrawingBoard.DrawingPapers.CurrentPaper.BG = preset
            Case "CustomImage"
                Dim openImageDialog As New OpenFileDialog
                openImageDialog.Title = CStr(Application.Current.Resources("mnuSetBGCustomImage"))
                openImageDialog.Filter = "JPG|*.jpg;*.jpeg|PNG|*.png|BMP|*.bmp|GIF|*.gif"
                ' ShowDialog returns a nullable Boolean, so comparing to True treats both False
                ' (cancel) and Nothing as no choice.
                Dim dr = openImageDialog.ShowDialog
                If dr = True Then
                    Try
                        preset.Type = BgType.CustomImageBrush

                        ' The chosen image is copied into the cache folder under a hash-based name
                        ' that keeps its extension, and the paper points at that copy rather than
                        ' the user's file. BG is assigned only after the copy succeeds, so if the
                        ' copy throws, the empty Catch leaves the previous background in place.
                        preset.ImageURIString = CacheFilesManager.SaveFileWithHashName(openImageDialog.FileName, AppState.CacheManager.CacheFolder, IO.Path.GetExtension(openImageDialog.FileName))
                        preset.PicturePosition = PicturePositionEnum.Stretch
                        AppState.DrawingBoard.DrawingPapers.CurrentPaper.BG = preset
                    Catch ex As Exception
                    End Try
                End If
            Case "BGOption"
                preset.Type = BgType.MsftOffice
                preset.ColorString = Colors.White.ToString()
                AppState.DrawingBoard.DrawingPapers.CurrentPaper.BG = preset
            Case "BGOption2"
                preset.Type = BgType.MsftOffice
                preset.ColorString = Colors.Black.ToString()
                AppState.DrawingBoard.DrawingPapers.CurrentPaper.BG = preset
            Case "BGOption3"
                preset.Type = BgType.MsftOffice
                ' Unlike the other presets, this one stores a color name instead of the string
                ' form of a Colors value.
                preset.ColorString = "LightGoldenrodYellow"
                AppState.DrawingBoard.DrawingPapers.CurrentPaper.BG = preset
        End Select
        ' Runs for every key, including a cancelled dialog or an unknown key, so the window always
        ' reflects whichever background is now current.
        BoardController.GetInstance().UpdateWindowState()
    End Sub

#Region "文件浏览器与材料盒"


#Region "Ini file explorer"
    ''' <summary>
    ''' Stores the registry's material path in strExtraPath only when that directory exists. If the
    ''' key is missing, OpenSubKey returns Nothing, the GetValue call throws, and the empty Catch
    ''' leaves strExtraPath at its prior value.
    ''' </summary>
    Private Sub getExtraPath()
        Try
            Dim regk1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
            Dim regkLabList As Microsoft.Win32.RegistryKey = regk1.OpenSubKey("Software\Evdenex\Tk\Config\path")
            Dim strLabInstallPath As String = regkLabList.GetValue("material").ToString
            If System.IO.Directory.Exists(strLabInstallPath) = True Then
                strExtraPath = strLabInstallPath
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' WithEvents ties _fileExplorer_ItemDoubleClick to whichever instance this field holds, so
    ''' assigning a new window moves the handler to it.
    ''' </summary>
    Private WithEvents _fileExplorer As WinFileExplorer
#End Region
    Private Sub tabMaterial_Loaded(ByVal sender As Object, _
    ByVal e As System.Windows.RoutedEventArgs)
        ' The tree sits in a popup, which loads it again on every open: the roots are added once.
        RemoveHandler filetree1.Loaded, AddressOf tabMaterial_Loaded
        filetree1_AddNodes()
    End Sub

    ''' <summary>
    ''' getExtraPath must run first because DirLeft is built from strExtraPath. The machine root is
    ''' always added; the special nodes follow only when the fixed subfolder of the extra path
    ''' exists.
    ''' </summary>
    Private Sub filetree1_AddNodes()
        'Get registry to find out if there is any installed special file explorer

        getExtraPath()

        filetree1.AddMyComputer(System.Environment.MachineName, False)
        Try

            Dim DirLeft As String
            DirLeft = (strExtraPath & "\Toughkey")
            If System.IO.Directory.Exists(DirLeft) = True Then
                Dim rootDir As New System.IO.DirectoryInfo(DirLeft)
                ' GetDirectories is not recursive, so each node is one immediate child folder,
                ' labelled with its folder name; files in that folder are ignored.
                For Each di As System.IO.DirectoryInfo In rootDir.GetDirectories()
                    filetree1.AddSepcialPath(di.FullName, di.Name, True)
                Next
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Shows a folder in the shared explorer window. A window that is still loaded is just
    ''' navigated to the folder; a closed or never-created one is replaced by a newly configured
    ''' window stored in _fileExplorer.
    ''' </summary>
    Private Sub filetree1_FolderSelected(ByVal foldername As String)
        Dim preFileExplorer = _fileExplorer
        SetDrawingTool("None")
        Try
            ' IsLoaded becomes False once a window is closed, and a closed WPF window cannot be
            ' shown again, so that case falls through to building a new one.
            If preFileExplorer IsNot Nothing AndAlso preFileExplorer.IsLoaded Then
                preFileExplorer.Path = foldername

            Else
                preFileExplorer = New WinFileExplorer()
                preFileExplorer.Owner = AppState.ActiveDrawingWindow
                preFileExplorer.ShowInTaskbar = False
                preFileExplorer.WindowStartupLocation = WindowStartupLocation.CenterScreen

                ' Each filter entry has the form label|patterns, with extensions separated by
                ' semicolons.
                preFileExplorer.Filters = {"image files|*.png;*.jpg;*.jpeg;*.bmp;*.gif",
                                     "text files|*.txt;*.xml;*.ini",
                                     "toughkey files|*.tkwbt;*.t3k;*.tkaz",
                                     "Media Files|*.wmv;*.mpg;*.swf;*.flv;*.avi;*.mkv;*.mp4"}
                preFileExplorer.HiddenControls(True)

                preFileExplorer.Width = 800
                preFileExplorer.Height = 600
                preFileExplorer.SetResourceReference(Window.TitleProperty, "mnuBtnFileExplorer")
                preFileExplorer.Path = foldername
                ' Storing the new window here also moves the WithEvents ItemDoubleClick handler to
                ' it.
                _fileExplorer = preFileExplorer
            End If
            ' Owner is set again on every call because the active drawing window can differ
            ' between calls. Setting WindowState to Normal restores a minimized explorer before
            ' Show.
            _fileExplorer.Owner = AppState.ActiveDrawingWindow
            _fileExplorer.WindowState = WindowState.Normal
            _fileExplorer.Show()
        Catch ex As Exception
            ' Any failure while creating or showing the window is reported to the user with the
            ' exception message instead of propagating.
            System.Windows.MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A double-clicked folder navigates the explorer into it, and a double-clicked file is
    ''' inserted into the current drawing with Rect.Empty. Both checks run, but a path cannot be
    ''' both an existing directory and an existing file, so at most one branch acts.
    ''' </summary>
    Private Sub _fileExplorer_ItemDoubleClick(ByVal filename As String) Handles _fileExplorer.ItemDoubleClick
        Dim di As New System.IO.DirectoryInfo(filename)
        If di.Exists Then
            If _fileExplorer IsNot Nothing Then
                _fileExplorer.Path = filename
            End If

        End If
        Dim fi As New System.IO.FileInfo(filename)
        If fi.Exists Then
            DrawingWindowModel.Current.Insert(filename, Rect.Empty)
        End If
    End Sub
#End Region

#Region "Labdigs"
    Private Sub tabLabdig_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' The loader is created, bound to tvLab and given its handlers before arrayDMT is filled and
    ''' roots are added, so roots added by LoadLabdigPathFromRegistry already have the events wired.
    ''' </summary>
    Private Sub InitLabdig()
        LabdigLoader = New ComboLabdigLoader
        LabdigLoader.TreeView = tvLab
        AddHandler LabdigLoader.ResourcesToBeShowing, AddressOf ShowLabdigWindow
        AddHandler LabdigLoader.Loading, AddressOf ValidateXKM
        getDMTInfoArray()
        LoadLabdigPathFromRegistry()
    End Sub
    ''' <summary>
    ''' Queries the session store with the current page index and keeps the DMT list it returns. On
    ''' failure, arrayDMT keeps its previous value.
    ''' </summary>
    Private Sub getDMTInfoArray()
        Try
            Dim store As New SessionStore
            store.Get_XKM_DMT_Array_Info(AppState.PageIndex)
            arrayDMT = store.recvDMTInfo()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each subkey of the resource set key describes one package through its title and path values.
    ''' A package becomes a root only when its path folder contains labdig.xml.
    ''' </summary>
    Private Sub LoadLabdigPathFromRegistry()
        Try
            Dim regk1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
            Dim regkLabList As Microsoft.Win32.RegistryKey = regk1.OpenSubKey("Software\Evdenex\LabDigResourceSet")
            Dim strLabNames() As String = regkLabList.GetSubKeyNames
            ' The placeholder tip is swapped for the tree and button as soon as any subkey exists,
            ' even if none of them later passes the labdig.xml check.
            If strLabNames.Count > 0 Then
                tbResourcesTip.Visibility = System.Windows.Visibility.Collapsed
                tvLab.Visibility = System.Windows.Visibility.Visible
                customBtnResources.Visibility = System.Windows.Visibility.Visible
            End If


            For index = 0 To strLabNames.Length - 1
                ' The inner Try skips only the failing subkey, for example one without a path
                ' value, and enumeration continues with the rest.
                Try
                    Dim regKeyCurrentLab As Microsoft.Win32.RegistryKey = regkLabList.OpenSubKey(strLabNames(index))
                    Dim strLabTitle As String = CStr(regKeyCurrentLab.GetValue("title"))
                    Dim strLabPath As String = CStr(regKeyCurrentLab.GetValue("path"))
                    If System.IO.File.Exists(strLabPath & "\labdig.xml") Then
                        LabdigLoader.AddRootNode(strLabTitle, strLabPath)
                    End If
                Catch ex As Exception
                End Try
                ' Called once per subkey, whether or not that package was added as a root.
                DispatcherHelper.DoEvents()
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' X扩展工具支持的材料包
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="Tag"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ValidateXKM(ByVal Sender As Object, ByVal Tag As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' The item's Tag text must equal the Name of some entry in arrayDMT. If none matches,
        ' loading is cancelled and the item's tooltip is bound to the not-supported resource
        ' string; an empty arrayDMT therefore rejects every item.
        Dim bValidateResult As Boolean = False
        Dim strXkmName = Tag.ToString
        For Each xkmDMT In arrayDMT
            If xkmDMT.Name = strXkmName Then bValidateResult = True : Exit For
        Next
        If bValidateResult = False Then
            e.Cancel = True
            Dim item As TreeViewItem = CType(Sender, TreeViewItem)
            item.SetResourceReference(ToolTipProperty, "labdigIsNotSupport")
        End If
    End Sub
    ''' <summary>
    ''' Reuses the viewer window while it is loaded. Otherwise it builds a new LabdigShower, hands
    ''' it to the loader so later resources display in it, and wraps it in a plain Window titled
    ''' like this panel; KeepWindowOnScreen is attached once to each new window.
    ''' </summary>
    Private Sub ShowLabdigWindow()
        SetDrawingTool("None")
        If winLabdigShower Is Nothing OrElse winLabdigShower.IsLoaded = False Then
            Dim shower As New LabdigShower
            LabdigLoader.LabdigShower = shower

            winLabdigShower = New Window
            winLabdigShower.Content = shower
            winLabdigShower.Title = Me.Title
            winLabdigShower.Owner = AppState.ActiveDrawingWindow
            winLabdigShower.ShowInTaskbar = False
            winLabdigShower.MinWidth = 400
            winLabdigShower.MinHeight = 300
            AddHandler winLabdigShower.LocationChanged, AddressOf KeepWindowOnScreen
        End If
        winLabdigShower.WindowState = WindowState.Normal
        winLabdigShower.Show()
    End Sub

    Private Sub btnLinkToURL_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        OnResourceCenterButtonClicked()
    End Sub
    ''' <summary>
    ''' An empty stored URL opens the edit dialog instead of launching anything. Otherwise the URL
    ''' is opened through the shell and the board returns to normal display mode; if Process.Start
    ''' throws, the Catch skips the mode change as well.
    ''' </summary>
    Public Sub OnResourceCenterButtonClicked()
        Dim IniFile As New AppConfig
        Dim strLabdigURL As String = IniFile.GetLabdigURL()
        If strLabdigURL.Length = 0 Then
            ModifyLabdigURL()
        Else
            Try
                ' UseShellExecute lets the shell resolve the URL to its registered handler, such
                ' as the default browser, instead of running it as an executable.
                Process.Start(New ProcessStartInfo(strLabdigURL) With {.UseShellExecute = True})
                BoardController.GetInstance().SetDisplayMode(BoardArgs.Normal)
            Catch
            End Try

        End If
    End Sub

    Private Sub Modify_LabdigURL(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ModifyLabdigURL()
    End Sub

    ''' <summary>
    ''' The edit dialog is seeded with the stored URL. The new URL is saved only after Process.Start
    ''' succeeds, so a URL that fails to launch is not persisted; cancelling the dialog changes
    ''' nothing.
    ''' </summary>
    Private Sub ModifyLabdigURL()
        Dim IniFile As New AppConfig
        Dim strLabdigURL As String = IniFile.GetLabdigURL()
        Dim LabdigDLG As New DlgLabdigURL
        LabdigDLG.Owner = AppState.ActiveDrawingWindow
        LabdigDLG.URL = strLabdigURL
        If LabdigDLG.ShowDialog Then
            strLabdigURL = LabdigDLG.URL
            Try
                Process.Start(New ProcessStartInfo(strLabdigURL) With {.UseShellExecute = True})

                IniFile.SetLabdigURL(strLabdigURL)
                BoardController.GetInstance().SetDisplayMode(BoardArgs.Normal)
            Catch
            End Try
        End If
    End Sub
#End Region

#Region "Extender"
    Private Sub tabExtender_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

    End Sub
    ''' <summary>
    ''' Fills appDock in this order: the registry extender set, then the registered external apps,
    ''' then the user's saved list. Registry items are added with False and user items with True.
    ''' </summary>
    Private Sub InitExtender()
        LoadExtender()
        LoadExtApps()
        LoadAppDockByUser()

    End Sub
    ''' <summary>
    ''' Uses the same session store query as getDMTInfoArray but keeps the FZ list in arrayFZ.
    ''' </summary>
    Private Sub getFZInfoArray()
        Try
            Dim store As New SessionStore
            store.Get_XKM_DMT_Array_Info(AppState.PageIndex)
            arrayFZ = store.recvFZInfo()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Each extender subkey names a folder, and its executable is expected at KBFS\Tool.exe below
    ''' that folder. For example, a path value of C:\X gives C:\X\KBFS\Tool.exe, which is docked
    ''' only if that file exists.
    ''' </summary>
    Private Sub LoadExtender()
        Try
            Dim regk1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
            Dim regkExtenderList = regk1.OpenSubKey("Software\Evdenex\LabDigExtenderSet")
            Dim strLabNames() As String = regkExtenderList.GetSubKeyNames
            ' The tip is hidden as soon as any subkey exists, even if no Tool.exe is found
            ' afterwards.
            If strLabNames.Count > 0 Then
                tbLabTip.Visibility = System.Windows.Visibility.Collapsed
                customBtnLab.Visibility = System.Windows.Visibility.Visible
            End If

            For index = 0 To strLabNames.Length - 1
                Try
                    Dim regKeyCurrentLab = regkExtenderList.OpenSubKey(strLabNames(index))
                    Dim strLabTitle As String = CStr(regKeyCurrentLab.GetValue("title"))
                    Dim strLabPath As String = CStr(regKeyCurrentLab.GetValue("path")) & "\KBFS" & "\Tool.exe"
                    If System.IO.File.Exists(strLabPath) Then
                        appDock.AddLinkAppItem(strLabPath, strLabTitle, False)
                    End If
                Catch ex As Exception
                End Try

            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 加载外扩工具
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadExtApps()
        ' Unlike the extender set, this key holds one value per app: the value name becomes the
        ' dock title and the value data is the executable path.
        Try
            Dim regk1 = Microsoft.Win32.Registry.LocalMachine
            Dim regkExtApps = regk1.OpenSubKey(KeyOfExtApps)
            Dim valueNames As String() = regkExtApps.GetValueNames

            For index = 0 To valueNames.Length - 1
                Try
                    Dim appTitle As String = valueNames(index)
                    Dim path As String = CStr(regkExtApps.GetValue(valueNames(index)))
                    If System.IO.File.Exists(path) Then
                        appDock.AddLinkAppItem(path, appTitle, False)
                    End If
                Catch
                End Try

            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Docks extender apps registered while the board runs; docked ones are not added twice.
    ''' </summary>
    Private Sub timer_UpdateAppDock_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Rescans only the two registry sources; the user-defined list is loaded once at start.
        LoadExtender()
        LoadExtApps()
    End Sub
    ''' <summary>
    ''' The saved dock list is an XML-serialized List of AppDockItemInfo. An empty setting or a
    ''' failed deserialization leaves only the registry items in the dock.
    ''' </summary>
    Private Sub LoadAppDockByUser()

        'User Defined Extender Apps
        Try
            Dim strList = XmlSettings.GetInstance().GetAppDockItemList(XmlSettings.AppDockItemsKey)
            If Not String.IsNullOrEmpty(strList) Then
                Dim items = Serialization.XmlDeserialize(Of List(Of AppDockItemInfo))(strList)
                If items IsNot Nothing Then
                    For Each item In items
                        appDock.AddLinkAppItem(item.FileName, item.Title, True)
                    Next
                End If
            End If
        Catch

        End Try

        ' Attached whether or not loading succeeded, so OnDockItemsChanged runs when the panel
        ' closes.
        AddHandler Closed, AddressOf OnDockItemsChanged
    End Sub

    ''' <summary>
    ''' F2 makes the selected dock item editable in place, the same as the rename menu command. The
    ''' cast yields Nothing when nothing is selected.
    ''' </summary>
    Private Sub AppDock_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.F2 Then
            Dim selectedItem = CType(appDock.SelectedItem, ListBoxItem)
            appDock.SetItemEditable(selectedItem)
        End If
    End Sub
    Private Sub favClass_RenameItem(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim selectedItem = CType(appDock.SelectedItem, ListBoxItem)
        appDock.SetItemEditable(selectedItem)
    End Sub
    Private Sub favClass_RemoveItem(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If appDock.SelectedItem IsNot Nothing Then
            appDock.Items.Remove(appDock.SelectedItem)
        End If
    End Sub
    ''' <summary>
    ''' Marking the event handled first stops the double-click from bubbling further. The item's Tag
    ''' holds its AppDockItemInfo, whose file name, arguments and working directory start the
    ''' process through the shell. On success the panel raises WinModeChanged with Normal; any
    ''' failure inside the Try is ignored.
    ''' </summary>
    Private Sub appDock_ItemDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
        Dim item = CType(e.Source, System.Windows.Controls.ListBoxItem)

        If item IsNot Nothing Then
            Try
                Dim itemInfo = CType(item.Tag, AppDockItemInfo)
                Dim psi As New System.Diagnostics.ProcessStartInfo(itemInfo.FileName, itemInfo.Arguments)
                psi.WorkingDirectory = itemInfo.WorkingDirectory
                psi.UseShellExecute = True
                System.Diagnostics.Process.Start(psi)

                RaiseEvent WinModeChanged(Me, BoardArgs.Normal)

            Catch ex As Exception
            End Try
        End If

    End Sub

    Private Sub btnAppDock_Add_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim openExeDlg = New Microsoft.Win32.OpenFileDialog()
        ' The filter label is the literal key text, paired with a pattern that matches every file.
        ' The chosen file is added as a user item.
        openExeDlg.Filter = String.Format("lnkAppToAppDockFilter|{0}", "*.*")
        If openExeDlg.ShowDialog = True Then
            appDock.AddLinkAppItem(openExeDlg.FileName, True)
        End If
    End Sub


#End Region

#Region "Toughkey"

    ''' <summary>
    ''' Reads basedata directly into strTk_BaseDataPath and combines packup with Tough.exe to form
    ''' strTk_ExeFile. If basedata is read but packup then fails, only the first field is updated
    ''' before the empty Catch.
    ''' </summary>
    Private Sub getTKaPathFromRegistry()
        Try
            Dim regk1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
            Dim regkLabList As Microsoft.Win32.RegistryKey = regk1.OpenSubKey("Software\Evdenex\Tk\Config\Path")
            strTk_BaseDataPath = regkLabList.GetValue("basedata").ToString

            Dim strTK_DataPath = regkLabList.GetValue("packup").ToString
            strTk_ExeFile = System.IO.Path.Combine(strTK_DataPath, "Tough.exe")
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Each file directly in the base data folder becomes a radio button labelled with its file
    ''' name without extension, with the full path kept in Tag for OnLaunchToolkitClick. spTK is
    ''' cleared only when files exist, so an empty folder leaves its previous children in place.
    ''' </summary>
    Private Sub LoadTK()
        getTKaPathFromRegistry()
        If System.IO.Directory.Exists(strTk_BaseDataPath) Then
            Dim filesOfTKbase = System.IO.Directory.GetFiles(strTk_BaseDataPath)
            If filesOfTKbase.Length > 0 Then
                spTK.Children.Clear()
                customBtnTK.Visibility = System.Windows.Visibility.Visible
            End If

            For Each toughkeyFile In filesOfTKbase
                Dim item = New CustomRadioButton
                ' Every button shares the same icon resource object.
                Dim toughkeyIcon As BitmapImage = CType(Application.Current.Resources("TKIcon.ico.48"), BitmapImage)
                item.Text = IO.Path.GetFileNameWithoutExtension(toughkeyFile)
                item.Icon = toughkeyIcon
                item.Tag = toughkeyFile
                AddHandler item.Click, AddressOf OnLaunchToolkitClick
                spTK.Children.Add(item)
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Opens the button's own context menu above it on a normal click, so the button must have a
    ''' ContextMenu assigned.
    ''' </summary>
    Private Sub btnMenu_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim btnMenu = CType(sender, Button)
        btnMenu.ContextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Top
        btnMenu.ContextMenu.PlacementTarget = btnMenu
        btnMenu.ContextMenu.IsOpen = True
    End Sub

    ''' <summary>
    ''' Toggles sp1 between collapsed and its pinned height while rotating the arrow. Collapsing
    ''' first writes the current ActualHeight as sp1's local Height, and expanding reads that value
    ''' back as its target; for example, a panel 240 tall animates to 0 and later back to 240.
    ''' Target names are resolved against Me when the storyboard begins.
    ''' </summary>
    Private Sub NarrowWindow()
        'Create Animation
        Dim animationOfGrid1Height As New DoubleAnimation
        Storyboard.SetTargetName(animationOfGrid1Height, sp1.Name)
        Storyboard.SetTargetProperty(animationOfGrid1Height, New PropertyPath(StackPanel.HeightProperty))

        Dim animationOfArrowImage As New DoubleAnimation
        Storyboard.SetTargetName(animationOfArrowImage, "rotateUp")
        Storyboard.SetTargetProperty(animationOfArrowImage, New PropertyPath(System.Windows.Media.RotateTransform.AngleProperty))
        Dim stb As New Storyboard
        stb.Children.Add(animationOfGrid1Height)
        stb.Children.Add(animationOfArrowImage)

        'Begin Animation
        If isWindowNarrowed Then
            ' Back to the height pinned as the local value when the panel was collapsed.
            animationOfGrid1Height.To = CDbl(sp1.ReadLocalValue(StackPanel.HeightProperty))
            ' Expanding uses an explicit half-second duration and calls OnPanelLayoutChanged when
            ' done. Collapsing uses Automatic, which is one second for this kind of animation, and
            ' attaches no completion handler.
            animationOfGrid1Height.Duration = New Duration(TimeSpan.FromSeconds(0.5))
            animationOfGrid1Height.BeginTime = TimeSpan.FromSeconds(0)

            animationOfArrowImage.To = 0
            animationOfArrowImage.Duration = New Duration(TimeSpan.FromSeconds(0.5))
            animationOfArrowImage.BeginTime = TimeSpan.FromSeconds(0)

            AddHandler stb.Completed, AddressOf OnPanelLayoutChanged
            stb.Begin(Me)
            btnUpDown.SetResourceReference(Button.ToolTipProperty, "strInfo_ExpandMainPanel")
        Else
            sp1.SetValue(StackPanel.HeightProperty, sp1.ActualHeight)
            animationOfGrid1Height.To = 0
            animationOfGrid1Height.Duration = Duration.Automatic
            animationOfGrid1Height.BeginTime = TimeSpan.FromSeconds(0)

            ' A 180-degree turn flips the arrow; expanding rotates it back to 0.
            animationOfArrowImage.To = 180
            animationOfArrowImage.Duration = Duration.Automatic
            animationOfArrowImage.BeginTime = TimeSpan.FromSeconds(0)

            stb.Begin(Me)
            btnUpDown.SetResourceReference(Button.ToolTipProperty, "strInfo_NarrowMainPanel")
        End If

        ' The flag flips as soon as the storyboard starts rather than when it completes, so a
        ' second click during the animation takes the other branch.
        isWindowNarrowed = Not isWindowNarrowed
        UpdateLayout()
    End Sub

    Private Sub btnUpDown_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        NarrowWindow()
    End Sub

    ''' <summary>
    ''' 点击中间的图片将主面板移动到最左侧或者右侧
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Image_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        ''将主面板移动到左侧或者右侧
        If PopupPlacement = Primitives.PlacementMode.Right Then
            ' Right placement puts the panel flush against the primary screen's right edge, using
            ' its ActualWidth. Any other placement puts it 10 units from the left edge.
            Me.Left = SystemParameters.PrimaryScreenWidth - ActualWidth
        Else
            Me.Left = 10
        End If
    End Sub

    ''' <summary>
    ''' 调整主面板位于屏幕左侧还是右侧
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub IsOpenSetLocationPopupWindow(ByVal value As Boolean)
        popsetLocation.IsOpen = value
    End Sub

    Private Sub mnu_File_PPtSlideShow_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim openfiledlg As New OpenFileDialog
        openfiledlg.CheckFileExists = True
        openfiledlg.Filter = "Microsoft.Office presentation file|*.pptx;*.ppt;"
        ' ShowDialog(Me) makes the panel the dialog's owner. OpenPPT runs only when OK was pressed
        ' with a non-empty file name.
        If openfiledlg.ShowDialog(Me) Then
            If openfiledlg.FileName.Length > 0 Then
                OpenPPT(openfiledlg.FileName)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Adds one checkable item per entry in the culture map, tagged with the culture key and headed
    ''' by its display value. The current culture is matched ignoring case, and IsChecked is set
    ''' before the Checked handler is attached, so building the menu does not fire
    ''' OnLanguageSelected.
    ''' </summary>
    Private Sub GenLanguageMenuItems()

        Dim total = LocalizationManager.GetInstance().GetCultureMap().Count
        For i As Integer = 0 To total - 1
            Dim language = New MenuItem()

            Dim strKey = LocalizationManager.GetInstance().GetCultureMap().Keys(i).ToString
            language.Tag = strKey
            language.Header = LocalizationManager.GetInstance().GetCultureMap().Values(i).ToString()
            language.IsCheckable = True
            If LocalizationManager.GetInstance().GetCurrentCulture().ToLower() = strKey.ToLower Then
                language.IsChecked = True
            End If
            AddHandler language.Checked, AddressOf OnLanguageSelected
            menuLanguage.Items.Add(language)

        Next

    End Sub
    ''' <summary>
    ''' Only the draw button's pin is cleared here, and only when it is pinned.
    ''' </summary>
    Public Sub HideAllPopup()
        If custombtnDraw.IsPinned Then custombtnDraw.IsPinned = False

    End Sub

End Class
