' Stand-in for the WPF component library (SmartStudio.WPFComponent, with SmartStudio.ConverterHelper):
' only the members this program calls. Commands, the XML settings file and the cache files work for
' real; the controls are plain WPF controls.

Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media

Namespace SmartStudio

  Public NotInheritable Class ConverterHelper
    ''' <summary>
    ''' The number the text gives in the current culture.
    ''' </summary>
    Public Shared Function ConvertDoubleFromString(ByVal value As String) As Double
      Return CDbl(value)
    End Function
  End Class

End Namespace

Namespace SmartStudio.WPFComponent

  ''' <summary>
  ''' The direction of a pen or touch flick.
  ''' </summary>
  Public Enum FlicksEnum
    Left
    Right
    Up
    Down
  End Enum

End Namespace

Namespace SmartStudio.WPFComponent.Commands

  ''' <summary>
  ''' An ICommand that runs an Action. CanExecute asks the optional Func (True without one) and is
  ''' asked again whenever WPF requeries its commands.
  ''' </summary>
  Public Class DelegateCommand
    Implements ICommand

    Private ReadOnly _execute As Action
    Private ReadOnly _canExecute As Func(Of Boolean)

    Public Sub New(ByVal execute As Action, Optional ByVal canExecute As Func(Of Boolean) = Nothing)
      _execute = execute
      _canExecute = canExecute
    End Sub

    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
      AddHandler(ByVal value As EventHandler)
        AddHandler CommandManager.RequerySuggested, value
      End AddHandler
      RemoveHandler(ByVal value As EventHandler)
        RemoveHandler CommandManager.RequerySuggested, value
      End RemoveHandler
      RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
      End RaiseEvent
    End Event

    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
      Return _canExecute Is Nothing OrElse _canExecute()
    End Function

    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
      _execute()
    End Sub
  End Class

End Namespace

Namespace SmartStudio.WPFComponent.XML

  ''' <summary>
  ''' A key/value XML file: &lt;config&gt;&lt;item key="..."&gt;value&lt;/item&gt;...&lt;/config&gt;.
  ''' Values are held in memory; Save writes them to the file.
  ''' </summary>
  Public Class XmlConfig
    Private ReadOnly _fileName As String
    Private _doc As XDocument

    ''' <summary>
    ''' Opens the file and reads it (an empty set when it does not exist yet).
    ''' </summary>
    Public Sub New(ByVal fileName As String)
      _fileName = fileName
      Load()
    End Sub

    ''' <summary>
    ''' Reads the file again; a missing file gives an empty set.
    ''' </summary>
    Public Sub Load()
      _doc = If(File.Exists(_fileName), XDocument.Load(_fileName), New XDocument(New XElement("config")))
    End Sub

    ''' <summary>
    ''' Writes every value to the file, creating its folder when needed.
    ''' </summary>
    Public Sub Save()
      Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(_fileName)))
      _doc.Save(_fileName)
    End Sub

    ''' <summary>
    ''' The value stored under key; String.Empty when there is none.
    ''' </summary>
    Public Function GetValue(ByVal key As String) As String
      Dim item = FindItem(key)
      Return If(item Is Nothing, String.Empty, item.Value)
    End Function

    Public Sub SetValue(ByVal key As String, ByVal value As String)
      Dim item = FindItem(key)
      If item Is Nothing Then
        item = New XElement("item", New XAttribute("key", key))
        _doc.Root.Add(item)
      End If
      item.Value = If(value, String.Empty)
    End Sub

    Private Function FindItem(ByVal key As String) As XElement
      Return _doc.Root.Elements("item").FirstOrDefault(Function(x) CStr(x.Attribute("key")) = key)
    End Function
  End Class

End Namespace

Namespace SmartStudio.WPFComponent.FileHelper

  ''' <summary>
  ''' A cache folder of files named by the MD5 of their content, so equal content is stored once.
  ''' Each instance has its own new folder under the temp path.
  ''' </summary>
  Public Class CacheFilesManager
    Public ReadOnly Property CacheFolder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New()
      Directory.CreateDirectory(CacheFolder)
    End Sub

    ''' <summary>
    ''' Writes data into folder as (MD5 hex of data) &amp; extension and returns that file's path.
    ''' </summary>
    Public Shared Function SaveFileWithHashName(ByVal data As Byte(), ByVal folder As String, ByVal extension As String) As String
      Dim fileName = Path.Combine(folder, Convert.ToHexString(MD5.HashData(data)) & extension)
      If Not File.Exists(fileName) Then
        File.WriteAllBytes(fileName, data)
      End If
      Return fileName
    End Function

    ''' <summary>
    ''' Copies the file sourceFile into folder under its content's hash name; returns the copy's path.
    ''' </summary>
    Public Shared Function SaveFileWithHashName(ByVal sourceFile As String, ByVal folder As String, ByVal extension As String) As String
      ' A background with no picture (a colour) names no file: it has nothing to cache.
      If String.IsNullOrEmpty(sourceFile) Then Return sourceFile
      Return SaveFileWithHashName(File.ReadAllBytes(sourceFile), folder, extension)
    End Function

    ''' <summary>
    ''' The cached copy of fileName (same extension) in CacheFolder.
    ''' </summary>
    Public Function GetCacheFile(ByVal fileName As String) As String
      Return SaveFileWithHashName(fileName, CacheFolder, Path.GetExtension(fileName))
    End Function
  End Class

End Namespace

Namespace SmartStudio.WPFComponent.ColorPicker

  ''' <summary>
  ''' Opens a palette of standard colours under a button when it is clicked; picking one sets
  ''' SelectedColor.
  ''' </summary>
  Public Class AttachColorPickerOnButton
    Private _selectedColor As Color

    Public Event SelectedColorChanged(ByVal prevColor As Color, ByVal currColor As Color)

    Public Sub New(ByVal button As ButtonBase)
      Dim panel As New WrapPanel With {.Width = 8 * 24}
      Dim popup As New Popup With {.Child = New Border With {.Child = panel, .Background = Brushes.White},
                                   .PlacementTarget = button, .StaysOpen = False}
      For Each clr In FavoriteClasses.ColorHelper.GenStandardColors(32)
        Dim swatch As New Button With {.Width = 24, .Height = 24, .Background = New SolidColorBrush(clr)}
        AddHandler swatch.Click, Sub()
                                   SelectedColor = clr
                                   popup.IsOpen = False
                                 End Sub
        panel.Children.Add(swatch)
      Next
      AddHandler button.Click, Sub() popup.IsOpen = True
    End Sub

    ''' <summary>
    ''' Raises SelectedColorChanged when the colour changes.
    ''' </summary>
    Public Property SelectedColor As Color
      Get
        Return _selectedColor
      End Get
      Set(ByVal value As Color)
        If value = _selectedColor Then Return
        Dim prevColor = _selectedColor
        _selectedColor = value
        RaiseEvent SelectedColorChanged(prevColor, value)
      End Set
    End Property
  End Class

End Namespace

Namespace SmartStudio.WPFComponent.FolderTree

  ''' <summary>
  ''' A tree of folders whose subfolders are listed on a background thread when a node is
  ''' expanded. Selecting a folder raises FolderSelected with its path.
  ''' </summary>
  Public Class ThreadedFolderTree
    Inherits TreeView

    Public Delegate Sub DEL_FolderSelected(ByVal folderName As String)
    Public Event FolderSelected As DEL_FolderSelected

    Public Sub New()
      [AddHandler](TreeViewItem.ExpandedEvent, New RoutedEventHandler(AddressOf OnNodeExpanded))
    End Sub

    ''' <summary>
    ''' Adds a root node titled title that holds the ready drives.
    ''' </summary>
    Public Sub AddMyComputer(ByVal title As String, ByVal expanded As Boolean)
      Dim node = NewNode(title, Nothing)
      For Each drive In DriveInfo.GetDrives().Where(Function(d) d.IsReady)
        node.Items.Add(NewNode(drive.Name, drive.RootDirectory.FullName))
      Next
      node.IsExpanded = expanded
      Items.Add(node)
    End Sub

    ''' <summary>
    ''' Adds a root node titled title for the folder path.
    ''' </summary>
    Public Sub AddSepcialPath(ByVal path As String, ByVal title As String, ByVal expanded As Boolean)
      Dim node = NewNode(title, path)
      Items.Add(node)
      node.IsExpanded = expanded
    End Sub

    ''' <summary>
    ''' A folder node holds one String.Empty placeholder until it is first expanded.
    ''' </summary>
    Private Shared Function NewNode(ByVal title As String, ByVal path As String) As TreeViewItem
      Dim node As New TreeViewItem With {.Header = title, .Tag = path}
      If path IsNot Nothing Then node.Items.Add(String.Empty)
      Return node
    End Function

    Private Async Sub OnNodeExpanded(ByVal sender As Object, ByVal e As RoutedEventArgs)
      Dim node = CType(e.OriginalSource, TreeViewItem)
      If node.Items.Count <> 1 OrElse TypeOf node.Items(0) IsNot String Then Return
      node.Items.Clear()
      Dim folder = CStr(node.Tag)
      Dim subFolders = Await Task.Run(Function() Directory.GetDirectories(folder, "*", New EnumerationOptions()))
      For Each subFolder In subFolders
        node.Items.Add(NewNode(Path.GetFileName(subFolder), subFolder))
      Next
    End Sub

    Protected Overrides Sub OnSelectedItemChanged(ByVal e As RoutedPropertyChangedEventArgs(Of Object))
      MyBase.OnSelectedItemChanged(e)
      Dim node = TryCast(e.NewValue, TreeViewItem)
      If node IsNot Nothing AndAlso node.Tag IsNot Nothing Then
        RaiseEvent FolderSelected(CStr(node.Tag))
      End If
    End Sub
  End Class

End Namespace

Namespace SmartStudio.WPFComponent.SplitButtonWithPopupList

  ''' <summary>
  ''' An entry of a SplitButtonWithPopupList: what it shows, its key and the value it carries.
  ''' </summary>
  Public Class ButtonInfo
    Public Property Content As Object
    Public Property Key As String
    Public Property Tag As Object
  End Class

  ''' <summary>
  ''' A toggle button that, when it has Items, lists them under itself on a click; picking one
  ''' makes it the SelectedIndex and raises SendCommand with it.
  ''' </summary>
  Public Class SplitButtonWithPopupList
    Inherits ToggleButton

    Private ReadOnly _menu As New ContextMenu With {.Placement = PlacementMode.Bottom}

    Public Event SendCommand(ByVal sender As Object, ByVal e As ButtonInfo)

    Public ReadOnly Property Items As New ObservableCollection(Of ButtonInfo)
    Public Property SelectedIndex As Integer = -1

    Public ReadOnly Property ListItemsCount As Integer
      Get
        Return Items.Count
      End Get
    End Property

    Protected Overrides Sub OnClick()
      MyBase.OnClick()
      ' The old menu items let go of their contents first, so each content can be shown again.
      For Each old As MenuItem In _menu.Items
        old.Header = Nothing
      Next
      _menu.Items.Clear()
      For Each info In Items
        Dim item As New MenuItem With {.Header = info.Content, .Tag = info}
        AddHandler item.Click, AddressOf OnItemClick
        _menu.Items.Add(item)
      Next
      _menu.PlacementTarget = Me
      _menu.IsOpen = Items.Count > 0
    End Sub

    Private Sub OnItemClick(ByVal sender As Object, ByVal e As RoutedEventArgs)
      Dim info = CType(CType(sender, MenuItem).Tag, ButtonInfo)
      SelectedIndex = Items.IndexOf(info)
      RaiseEvent SendCommand(Me, info)
    End Sub
  End Class

End Namespace
