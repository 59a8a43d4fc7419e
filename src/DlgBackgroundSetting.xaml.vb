' Modal window that edits a paper background and shows it on a preview canvas. A caller assigns
' Bg, which copies the fields that matter for its type into a PaperBackground owned by the dialog
' and renders the preview; after OK the caller reads the same object back from Bg. Picking a
' standard color, a picture position or a browsed image file writes into that object and calls
' InitBackground again.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Evdenex.DrawingInterface
Imports Microsoft.Win32
Imports SmartStudio.WPFComponent
Imports SmartStudio.WPFComponent.ColorPicker
Imports SmartStudio.WPFComponent.FavoriteClasses
Imports SmartStudio.WPFComponent.FileHelper

''' <summary>
''' DlgBackgroundSetting.xaml 的交互逻辑
''' </summary>
Partial Public Class DlgBackgroundSetting
    Inherits Window

    Private _filename As String
    Private _color As Color
    Private _initialDirectory As String


    ''' <summary>
    ''' Bg copies into this instance instead of keeping the caller's object, and its getter returns
    ''' this instance.
    ''' </summary>
    Private _bgPaperSetting As PaperBackground = New PaperBackground

    Public Sub New()
        InitializeComponent()
    End Sub


    Public Property Bg As PaperBackground
        Get
            Return _bgPaperSetting
        End Get
        Set(ByVal value As PaperBackground)
            ' Color-like types copy the color and clear the embedded image string. Image types
            ' copy the URI and the picture position. Fields of the other group keep whatever this
            ' instance already held.
            Select Case value.Type
                Case BgType.Color, BgType.Grid, BgType.Line
                    _bgPaperSetting.ColorString = value.ColorString
                    _bgPaperSetting.ImageBase64String = String.Empty

                Case BgType.Image, BgType.Picture
                    _bgPaperSetting.ImageURIString = value.ImageURIString
                    _bgPaperSetting.PicturePosition = value.PicturePosition

            End Select
            _bgPaperSetting.Opacity = value.Opacity

            _bgPaperSetting.Type = value.Type

            InitBackground()
        End Set
    End Property


    Public Property InitialDirectory As String
        Get
            Return _initialDirectory
        End Get
        Set(ByVal value As String)
            _initialDirectory = value
        End Set
    End Property

    Private Sub InitCtrls(ByVal sender As Object, ByVal e As RoutedEventArgs)
        InitComboBox()
        If _bgPaperSetting.Type = BgType.Picture Then
            ' The index equals the enum value only while PicturePositionEnum's values run 0, 1,
            ' 2... in order, because items were added in Enum.GetNames order, which sorts by
            ' value. The handler is attached by now, so this selection also writes the position
            ' back and redraws the preview.
            SetPicturePositionComboBox.SelectedIndex = _bgPaperSetting.PicturePosition
        End If
    End Sub


#Region "初始化背景设置 InitBackground()"
    ''' <summary>
    ''' 刷新背景设置
    ''' </summary>
    Private Sub InitBackground()
        Select Case _bgPaperSetting.Type
            Case BgType.Line, BgType.Color
                ' Line backgrounds preview as a plain color here. A ColorString that
                ' ColorConverter cannot parse throws out of this method.
                SetPreviewCanvas.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString(_bgPaperSetting.ColorString), Color))
            Case BgType.Image, BgType.Picture
                ''渲染正常的时候
                Try
                    ' Any failure to load or decode the image is swallowed, and the preview keeps
                    ' its previous background.
                    Dim bmpImg = New BitmapImage
                    bmpImg.BeginInit()
                    bmpImg.UriSource = New Uri(_bgPaperSetting.ImageURIString, UriKind.RelativeOrAbsolute)
                    bmpImg.EndInit()
                    bmpImg.Freeze()
                    SetPreviewCanvas.Background = BgImageSetting(bmpImg, _bgPaperSetting.PicturePosition)
                Catch
                End Try
            Case BgType.Grid
                SetPreviewCanvas.Background = UiHelpers.CreateBackgroundBrush(48)
        End Select
    End Sub
#End Region


#Region "初始化标准色颜色库InitComboBox()"
    Private Sub InitComboBox()
        Dim pp() As String = [Enum].GetNames(GetType(PicturePositionEnum))
        ' Adds items and attaches handlers every time it runs, so it must run only once per
        ' dialog.
        For i = 0 To pp.Count - 1
            Dim bi = New BitmapImage(New Uri(String.Format("pack://application:,,,/Assets/PicPosImages/{0}.png", pp(i)), UriKind.RelativeOrAbsolute))
            bi.Freeze()
            Dim img = New Image
            img.Source = bi
            img.Width = 70

            Dim llb = New Label
            llb.Content = pp(i)
            Dim pos = CType([Enum].Parse(GetType(PicturePositionEnum), pp(i)), PicturePositionEnum)
            ' The label first shows the raw enum name. For the five known positions, a resource
            ' reference replaces it with the text stored under the matching resource key.
            Select Case pos
                Case PicturePositionEnum.Lay
                    llb.SetResourceReference(Label.ContentProperty, "Lay")
                Case PicturePositionEnum.Within
                    llb.SetResourceReference(Label.ContentProperty, "Within")
                Case PicturePositionEnum.Stretch
                    llb.SetResourceReference(Label.ContentProperty, "Stretch")
                Case PicturePositionEnum.Texture
                    llb.SetResourceReference(Label.ContentProperty, "Texture")
                Case PicturePositionEnum.Center
                    llb.SetResourceReference(Label.ContentProperty, "Center")
            End Select
            llb.VerticalAlignment = VerticalAlignment.Center

            Dim sp = New StackPanel

            sp.Orientation = System.Windows.Controls.Orientation.Horizontal
            sp.Children.Add(img)
            sp.Children.Add(llb)

            Dim lbxItem = New ComboBoxItem
            lbxItem.Content = sp
            lbxItem.Tag = pos
            SetPicturePositionComboBox.Items.Add(lbxItem)
        Next
        ' Index 0 is selected before the handler is attached, so the position that Bg stored
        ' stays until InitCtrls selects it.
        SetPicturePositionComboBox.SelectedIndex = 0
        AddHandler SetPicturePositionComboBox.SelectionChanged, AddressOf PictPositionChanged

        AddHandler SetBrowseButton.Click, AddressOf DoBrowse

        For Each clr In ColorHelper.GenStandardColors(32)
            SetStandardColorListBox.Items.Add(clr)
        Next
        AddHandler SetStandardColorListBox.SelectionChanged, AddressOf SelectChanged

        SetStandardColorListBox.Width = SystemParameters.PrimaryScreenWidth
        SetStandardColorListBox.Height = SystemParameters.PrimaryScreenHeight
        SetPreviewCanvas.Width = SystemParameters.PrimaryScreenWidth
        SetPreviewCanvas.Height = SystemParameters.PrimaryScreenHeight
    End Sub
#End Region

    Private Sub PictPositionChanged()
        Try

            Dim pos As PicturePositionEnum
            ' If nothing is selected, reading Tag fails and the exception is ignored, so the
            ' setting is left unchanged.
            Dim cmbItem As ComboBoxItem = SetPicturePositionComboBox.SelectedItem
            pos = cmbItem.Tag
            ' Only the position changes and Type stays the same, so with a color background the
            ' new position is stored but the preview still shows the color.
            _bgPaperSetting.PicturePosition = pos
            InitBackground()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DoBrowse()
        Dim ad = New OpenFileDialog
        ad.Filter = "Image files(*.jpg;*.png)|*.jpg;*.gif;*.jpeg;*.png;*.bmp;*.tif;*.tiff;*.pgm;*pbm|All files(*.*)|*.*"  '设定文件格式
        ad.InitialDirectory = System.IO.Path.Combine(InitialDirectory, "Assets\PaperBg")
        If ad.ShowDialog() Then
            ' A file that is no image leaves the background as it was.
            Try
                _filename = ad.FileName
                Dim imgBitmap = New BitmapImage
                imgBitmap.BeginInit()
                imgBitmap.UriSource = New Uri(_filename)
                imgBitmap.EndInit()
                imgBitmap.Freeze()
                ' The image is standardized, re-encoded as JPEG and saved into the cache folder.
                ' The value SaveFileWithHashName returns, not the path of the picked file, becomes
                ' ImageURIString.
                _bgPaperSetting.ImageURIString = CacheFilesManager.SaveFileWithHashName(ScreenShot.BitmapSourceToByteArray(ScreenShot.StandardizeBitmapImage(imgBitmap), ".jpg"), AppState.CacheManager.CacheFolder, ".jpg")
                ' Browsing switches the type to Picture and keeps the current PicturePosition.
                _bgPaperSetting.Type = BgType.Picture
                InitBackground()
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 按图片位置生成图片画刷
    ''' </summary>
    Private Function BgImageSetting(ByVal bis As BitmapImage, ByVal pos As PicturePositionEnum) As ImageBrush
        Dim bis2 = New ImageBrush(bis)

        ' Lay fills the area keeping the aspect ratio and crops the overflow. Within shows the
        ' whole image keeping the aspect ratio. Stretch fills the area and distorts the image.
        ' Center draws the image at natural size in the middle.
        Select Case pos
            Case PicturePositionEnum.Lay
                bis2.Stretch = Stretch.UniformToFill
                bis2.TileMode = TileMode.None
            Case PicturePositionEnum.Within
                bis2.Stretch = Stretch.Uniform
                bis2.TileMode = TileMode.None
            Case PicturePositionEnum.Stretch
                bis2.Stretch = Stretch.Fill
                bis2.TileMode = TileMode.None
            Case PicturePositionEnum.Texture
                bis2.Stretch = Stretch.Fill
                ' Texture tiles at the image's pixel size in absolute units from the top-left
                ' corner. For example, a 100 by 50 pixel image repeats every 100 by 50 units
                ' across the canvas.
                bis2.Viewport = New Rect(0, 0, bis.PixelWidth, bis.PixelHeight)
                bis2.ViewportUnits = BrushMappingMode.Absolute
                bis2.AlignmentX = AlignmentX.Left
                bis2.AlignmentY = AlignmentY.Top


                bis2.TileMode = TileMode.Tile
            Case PicturePositionEnum.Center
                bis2.Stretch = Stretch.None
                bis2.AlignmentX = AlignmentX.Center
                bis2.AlignmentY = AlignmentY.Center
                bis2.TileMode = TileMode.None
        End Select
        bis2.Freeze()
        Return bis2
    End Function
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles SetOkButton.Click
        ' DialogResult may only be set on a window opened with ShowDialog. True tells the caller
        ' to read Bg.
        DialogResult = True
        Close()
    End Sub

    Private Sub SelectChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        Dim selectedColor As Color
        Dim src = CType(e.Source, ListBox)
        If src Is Nothing Then
            Return
        End If

        ' SelectedValue is Nothing when the selection is cleared, and the setting is then left
        ' alone.
        If src.SelectedValue Is Nothing Then
            Return
        End If
        selectedColor = src.SelectedValue
        ' Color.ToString gives the #AARRGGBB form that InitBackground parses back; for example,
        ' Colors.Red becomes #FFFF0000.
        _bgPaperSetting.ColorString = selectedColor.ToString
        _bgPaperSetting.Type = BgType.Color
        InitBackground()
    End Sub
End Class
