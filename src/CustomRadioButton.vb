' RadioButton that adds Text and Icon dependency properties and, through its static constructor,
' looks up its default style by its own type rather than by RadioButton's.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class CustomRadioButton
    Inherits RadioButton

    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(GetType(CustomRadioButton), New FrameworkPropertyMetadata(GetType(CustomRadioButton)))
    End Sub

    Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register("Text", GetType(String), GetType(CustomRadioButton))
    Public Shared ReadOnly IconProperty As DependencyProperty = DependencyProperty.Register("Icon", GetType(ImageSource), GetType(CustomRadioButton))


    ''' <summary>
    ''' The wrappers only forward to GetValue and SetValue, so bindings and styles that set
    ''' TextProperty or IconProperty directly act the same as setting these properties.
    ''' </summary>
    Public Property Text As String
        Get
            Return GetValue(TextProperty)
        End Get
        Set(v As String)
            SetValue(TextProperty, v)
        End Set
    End Property

    Public Property Icon As ImageSource
        Get
            Return GetValue(IconProperty)
        End Get
        Set(v As ImageSource)
            SetValue(IconProperty, v)
        End Set
    End Property
End Class
