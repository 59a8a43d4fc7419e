' Stand-in for the controls library (Evdenex.Controls): only the members this program calls.

Imports System.Windows.Controls

Namespace Evdenex.Controls.TextEditor

  ''' <summary>
  ''' A text editor showing its rich text box; handwriting input is only a flag here.
  ''' </summary>
  Public Class RichTextEditor
    Inherits UserControl
    Public Property IsHandWritingEnabled As Boolean

    Public Sub New()
      MainRTB = New RichTextBox
    End Sub

    Public Property MainRTB As RichTextBox
      Get
        Return Content
      End Get
      Set(ByVal value As RichTextBox)
        Content = value
      End Set
    End Property
  End Class

End Namespace
