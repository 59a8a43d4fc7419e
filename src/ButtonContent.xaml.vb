' A user control whose Text and Icon are dependency properties. The CLR properties only forward to
' GetValue and SetValue, so XAML bindings, styles and code all share one stored value.
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Partial Public Class ButtonContent
  Inherits UserControl
  ''' <summary>
  ''' Registered without metadata, so both properties default to Nothing until set.
  ''' </summary>
  Public Shared TextProperty As DependencyProperty = DependencyProperty.Register("Text", GetType(String), GetType(ZaltaRo.ButtonContent))
  Public Shared IconProperty As DependencyProperty = DependencyProperty.Register("Icon", GetType(ImageSource), GetType(ZaltaRo.ButtonContent))

  Public Sub New()
    MyBase.New()
    ' Builds the control's visual tree from its XAML.
    Me.InitializeComponent()
  End Sub

  Public Property Text() As String
    Get
      Return CStr(GetValue(ButtonContent.TextProperty))
    End Get
    Set(ByVal value As String)
      SetValue(ButtonContent.TextProperty, value)
    End Set
  End Property

  Public Property Icon() As ImageSource
    Get
      Return CType(GetValue(ButtonContent.IconProperty), ImageSource)
    End Get
    Set(ByVal value As ImageSource)
      SetValue(ButtonContent.IconProperty, value)
    End Set
  End Property

End Class
