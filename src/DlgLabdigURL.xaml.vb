''' <summary>
''' Asks for the resource-centre URL. URL is shown on open and read back after OK.
''' </summary>
Partial Public Class DlgLabdigURL

    Public Property URL As String
        Get
            Return Me.txtURL.Text
        End Get
        Set(ByVal value As String)
            Me.txtURL.Text = value
        End Set
    End Property

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOK.Click
        Me.DialogResult = True
    End Sub
End Class
