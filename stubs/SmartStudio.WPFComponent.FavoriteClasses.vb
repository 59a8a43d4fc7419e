' Stand-in for the helper classes of the WPF component library (SmartStudio.WPFComponent.FavoriteClasses):
' only the members this program calls. Processes, screen shots, serialising, colours and the file
' list work for real; the dock and the explorer are plain WPF controls.

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Threading
Imports System.Xml.Serialization

Namespace SmartStudio.WPFComponent.FavoriteClasses

  Public NotInheritable Class ProcessEx
    Private Declare Function ShowWindowAsync Lib "user32" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As IntPtr) As Boolean
    Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Boolean

    ''' <summary>
    ''' Another running process with this process's name, or Nothing.
    ''' </summary>
    Public Shared Function GetCurrentRunningInstance() As Process
      Return FindOther(Process.GetCurrentProcess().ProcessName)
    End Function

    ''' <summary>
    ''' Restores the process's main window and brings it to the front.
    ''' </summary>
    Public Shared Sub HandleRunningInstance(ByVal instance As Process)
      ShowWindowAsync(instance.MainWindowHandle, 9) ' SW_RESTORE
      SetForegroundWindow(instance.MainWindowHandle)
    End Sub

    ''' <summary>
    ''' The running process of fileName's name, or a new one started for fileName (through the
    ''' shell, so documents open in their program; Nothing when no new process results).
    ''' </summary>
    Public Shared Function StartOneInstance(ByVal fileName As String) As Process
      Return If(FindOther(Path.GetFileNameWithoutExtension(fileName)),
                Process.Start(New ProcessStartInfo(fileName) With {.UseShellExecute = True}))
    End Function

    ''' <summary>
    ''' Puts the process's main window above all others once it waits for input.
    ''' </summary>
    Public Shared Sub SetProcessTopmost(ByVal target As Process)
      If target Is Nothing Then Return
      target.WaitForInputIdle(5000)
      target.Refresh()
      SetWindowPos(target.MainWindowHandle, New IntPtr(-1), 0, 0, 0, 0, &H3) ' HWND_TOPMOST, SWP_NOSIZE Or SWP_NOMOVE
    End Sub

    Private Shared Function FindOther(ByVal processName As String) As Process
      Dim currentId = Environment.ProcessId
      Return Process.GetProcessesByName(processName).FirstOrDefault(Function(p) p.Id <> currentId)
    End Function
  End Class

  Public NotInheritable Class ScreenShot
    Private Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer

    ''' <summary>
    ''' Takes the primary screen, saves it to fileName (encoded by its extension; a relative name is
    ''' under the program's folder) and returns it.
    ''' </summary>
    Public Shared Function GetFullScreenBitmapImage(ByVal fileName As String) As BitmapImage
      Dim fullName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName)
      Directory.CreateDirectory(Path.GetDirectoryName(fullName))
      File.WriteAllBytes(fullName, GetFullScreenBitmapImageeBytesArray(Path.GetExtension(fullName)))
      Dim image As New BitmapImage
      image.BeginInit()
      image.CacheOption = BitmapCacheOption.OnLoad
      image.UriSource = New Uri(fullName)
      image.EndInit()
      Return image
    End Function

    ''' <summary>
    ''' The primary screen encoded in format (see BitmapSourceToByteArray).
    ''' </summary>
    Public Shared Function GetFullScreenBitmapImageeBytesArray(ByVal format As String) As Byte()
      Using bmp As New System.Drawing.Bitmap(GetSystemMetrics(0), GetSystemMetrics(1)) ' SM_CXSCREEN, SM_CYSCREEN
        Using g = System.Drawing.Graphics.FromImage(bmp)
          g.CopyFromScreen(0, 0, 0, 0, bmp.Size)
        End Using
        Using ms As New MemoryStream
          bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
          ms.Position = 0
          Return BitmapSourceToByteArray(BitmapFrame.Create(ms, BitmapCreateOptions.None, BitmapCacheOption.OnLoad), format)
        End Using
      End Using
    End Function

    ''' <summary>
    ''' Encodes source by format, an extension with or without its dot: jpg/jpeg, bmp, gif, else PNG.
    ''' </summary>
    Public Shared Function BitmapSourceToByteArray(ByVal source As BitmapSource, ByVal format As String) As Byte()
      Dim encoder As BitmapEncoder
      Select Case format.TrimStart("."c).ToLowerInvariant()
        Case "jpg", "jpeg"
          encoder = New JpegBitmapEncoder
        Case "bmp"
          encoder = New BmpBitmapEncoder
        Case "gif"
          encoder = New GifBitmapEncoder
        Case Else
          encoder = New PngBitmapEncoder
      End Select
      encoder.Frames.Add(BitmapFrame.Create(source))
      Using ms As New MemoryStream
        encoder.Save(ms)
        Return ms.ToArray()
      End Using
    End Function

    ''' <summary>
    ''' The image as 32-bit BGRA pixels at 96 dpi, so it shows at its pixel size.
    ''' </summary>
    Public Shared Function StandardizeBitmapImage(ByVal image As BitmapSource) As BitmapSource
      Dim converted As New FormatConvertedBitmap(image, PixelFormats.Bgra32, Nothing, 0)
      Dim stride = converted.PixelWidth * 4
      Dim pixels(stride * converted.PixelHeight - 1) As Byte
      converted.CopyPixels(pixels, stride, 0)
      Return BitmapSource.Create(converted.PixelWidth, converted.PixelHeight, 96, 96, PixelFormats.Bgra32, Nothing, pixels, stride)
    End Function
  End Class

  Public NotInheritable Class Serialization
    Public Shared Function XmlSerialize(Of T)(ByVal value As T) As String
      Using writer As New StringWriter
        Dim serializer As New XmlSerializer(GetType(T))
        serializer.Serialize(writer, value)
        Return writer.ToString()
      End Using
    End Function

    Public Shared Function XmlDeserialize(Of T)(ByVal xml As String) As T
      Using reader As New StringReader(xml)
        Dim serializer As New XmlSerializer(GetType(T))
        Return CType(serializer.Deserialize(reader), T)
      End Using
    End Function
  End Class

  Public NotInheritable Class DispatcherHelper
    ''' <summary>
    ''' Runs the dispatcher until the work queued above Background priority is done.
    ''' </summary>
    Public Shared Sub DoEvents()
      Dim frame As New DispatcherFrame
      Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background, New Action(Sub() frame.Continue = False))
      Dispatcher.PushFrame(frame)
    End Sub
  End Class

  ''' <summary>
  ''' Reordering the items of a ListBox by drag and drop: set DragAndDrop.IsEnabled="True" on it.
  ''' Dropping an item on another raises MoveItem with both indices; the owner of the items moves them.
  ''' </summary>
  Public NotInheritable Class DragAndDrop
    Private Shared _dragStart As Point

    Public Shared Event MoveItem(ByVal oldIndex As Integer, ByVal newIndex As Integer)

    Public Shared ReadOnly IsEnabledProperty As DependencyProperty =
      DependencyProperty.RegisterAttached("IsEnabled", GetType(Boolean), GetType(DragAndDrop), New PropertyMetadata(False, AddressOf OnIsEnabledChanged))

    Public Shared Function GetIsEnabled(ByVal element As DependencyObject) As Boolean
      Return CBool(element.GetValue(IsEnabledProperty))
    End Function

    Public Shared Sub SetIsEnabled(ByVal element As DependencyObject, ByVal value As Boolean)
      element.SetValue(IsEnabledProperty, value)
    End Sub

    Private Shared Sub OnIsEnabledChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
      Dim list = CType(d, ListBox)
      list.AllowDrop = True
      AddHandler list.PreviewMouseLeftButtonDown, Sub(s, args) _dragStart = args.GetPosition(list)
      AddHandler list.PreviewMouseMove, AddressOf OnMouseMove
      AddHandler list.Drop, AddressOf OnDrop
    End Sub

    Private Shared Sub OnMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
      Dim list = CType(sender, ListBox)
      Dim moved = e.GetPosition(list) - _dragStart
      If e.LeftButton <> MouseButtonState.Pressed OrElse
         (Math.Abs(moved.X) < SystemParameters.MinimumHorizontalDragDistance AndAlso Math.Abs(moved.Y) < SystemParameters.MinimumVerticalDragDistance) Then Return
      Dim item = ItemsControl.ContainerFromElement(list, CType(e.OriginalSource, DependencyObject))
      If item IsNot Nothing Then
        DragDrop.DoDragDrop(item, list.ItemContainerGenerator.IndexFromContainer(item), DragDropEffects.Move)
      End If
    End Sub

    Private Shared Sub OnDrop(ByVal sender As Object, ByVal e As DragEventArgs)
      Dim list = CType(sender, ListBox)
      Dim target = ItemsControl.ContainerFromElement(list, CType(e.OriginalSource, DependencyObject))
      If target Is Nothing OrElse Not e.Data.GetDataPresent(GetType(Integer)) Then Return
      Dim oldIndex = CInt(e.Data.GetData(GetType(Integer)))
      Dim newIndex = list.ItemContainerGenerator.IndexFromContainer(target)
      If oldIndex <> newIndex Then RaiseEvent MoveItem(oldIndex, newIndex)
    End Sub
  End Class

  ''' <summary>
  ''' A program docked in an AppDock; saved with XmlSerialize.
  ''' </summary>
  Public Class AppDockItemInfo
    Public Property Title As String
    Public Property FileName As String
    Public Property Arguments As String
    Public Property WorkingDirectory As String
    Public Property DockByUser As Boolean
  End Class

  ''' <summary>
  ''' A list of program links: ListBoxItems whose Tag is an AppDockItemInfo. Double-clicking one
  ''' raises ItemDoubleClick with that ListBoxItem as the Source.
  ''' </summary>
  Public Class AppDock
    Inherits ListBox

    Public Delegate Sub DEL_ItemDoubleClick(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
    Public Event ItemDoubleClick As DEL_ItemDoubleClick

    ''' <summary>
    ''' Docks fileName under its file name.
    ''' </summary>
    Public Sub AddLinkAppItem(ByVal fileName As String, ByVal dockByUser As Boolean)
      AddLinkAppItem(fileName, Path.GetFileNameWithoutExtension(fileName), dockByUser)
    End Sub

    ''' <summary>
    ''' Docks fileName under title, run in its own folder; a file already docked is not added again.
    ''' </summary>
    Public Sub AddLinkAppItem(ByVal fileName As String, ByVal title As String, ByVal dockByUser As Boolean)
      If Items.Cast(Of ListBoxItem)().Any(Function(i) CType(i.Tag, AppDockItemInfo).FileName = fileName) Then Return
      Dim info As New AppDockItemInfo With {.Title = title, .FileName = fileName, .Arguments = String.Empty,
                                            .WorkingDirectory = Path.GetDirectoryName(fileName), .DockByUser = dockByUser}
      Items.Add(New ListBoxItem With {.Content = title, .Tag = info, .ToolTip = fileName})
    End Sub

    ''' <summary>
    ''' Lets the user retype the item's title in place; Enter or leaving the box keeps the text.
    ''' </summary>
    Public Sub SetItemEditable(ByVal item As ListBoxItem)
      If item Is Nothing Then Return
      Dim info = CType(item.Tag, AppDockItemInfo)
      Dim box As New TextBox With {.Text = info.Title}
      Dim commit = Sub()
                     info.Title = box.Text
                     item.Content = info.Title
                   End Sub
      AddHandler box.Loaded, Sub()
                               box.Focus()
                               box.SelectAll()
                             End Sub
      AddHandler box.LostFocus, Sub() commit()
      AddHandler box.KeyDown, Sub(s, e)
                                If e.Key = Key.Enter Then commit()
                              End Sub
      item.Content = box
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseButtonEventArgs)
      MyBase.OnMouseDoubleClick(e)
      Dim item = ContainerFromElement(CType(e.OriginalSource, DependencyObject))
      If item Is Nothing Then Return
      Dim args As New MouseButtonEventArgs(e.MouseDevice, e.Timestamp, e.ChangedButton) With {.RoutedEvent = MouseDoubleClickEvent, .Source = item}
      RaiseEvent ItemDoubleClick(Me, args)
      e.Handled = args.Handled
    End Sub
  End Class

  ''' <summary>
  ''' A window listing the folders and then the files of Path; with Filters ("text|*.a;*.b"
  ''' entries) only the files their patterns match. Double-clicking an entry raises
  ''' ItemDoubleClick with its full path.
  ''' </summary>
  Public Class WinFileExplorer
    Inherits Window

    Private ReadOnly _pathBox As New TextBox With {.IsReadOnly = True}
    Private ReadOnly _list As New ListBox
    Private _path As String

    Public Event ItemDoubleClick(ByVal fileName As String)

    Public Property Filters As String()

    Public Sub New()
      Dim panel As New DockPanel
      DockPanel.SetDock(_pathBox, Dock.Top)
      panel.Children.Add(_pathBox)
      panel.Children.Add(_list)
      Content = panel
      AddHandler _list.MouseDoubleClick, Sub()
                                           Dim item = TryCast(_list.SelectedItem, ListBoxItem)
                                           If item IsNot Nothing Then RaiseEvent ItemDoubleClick(CStr(item.Tag))
                                         End Sub
    End Sub

    Public Property Path As String
      Get
        Return _path
      End Get
      Set(ByVal value As String)
        _path = value
        _pathBox.Text = value
        _list.Items.Clear()
        Dim patterns = If(Filters Is Nothing, {"*"}, Filters.SelectMany(Function(f) f.Split("|"c)(1).Split(";"c)).ToArray())
        Dim options As New EnumerationOptions
        Dim entries = Directory.GetDirectories(value, "*", options).Concat(
          patterns.SelectMany(Function(p) Directory.GetFiles(value, p, options)).Distinct().OrderBy(Function(f) f))
        For Each entry In entries
          _list.Items.Add(New ListBoxItem With {.Content = IO.Path.GetFileName(entry), .Tag = entry})
        Next
      End Set
    End Property

    ''' <summary>
    ''' Hides (True) or shows the path bar.
    ''' </summary>
    Public Sub HiddenControls(ByVal hide As Boolean)
      _pathBox.Visibility = If(hide, Visibility.Collapsed, Visibility.Visible)
    End Sub
  End Class

  Public NotInheritable Class ColorHelper
    Private Shared ReadOnly StandardColorNames As String() =
      ("Black White Red Green Blue Yellow Cyan Magenta Gray Silver Maroon Olive Lime Teal Navy Purple " &
       "Orange Pink Brown Gold Violet Indigo Crimson Coral Khaki Salmon Turquoise SkyBlue DarkGreen DarkBlue DarkRed DarkOrange").Split(" "c)

    ''' <summary>
    ''' The first count of the standard colours (32 at most).
    ''' </summary>
    Public Shared Function GenStandardColors(ByVal count As Integer) As List(Of Color)
      Return StandardColorNames.Take(count).Select(Function(n) CType(ColorConverter.ConvertFromString(n), Color)).ToList()
    End Function
  End Class

End Namespace
