''' <summary>
''' Lets the user tick the pages of the board to export. PageArray holds the ticked page indices
''' after OK and stays Nothing when the dialog is cancelled.
''' </summary>
Partial Public Class DlgExportOption

    Public PageArray As Integer()

    Private Sub DlgExportOption_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' One box per page, all ticked.
        For i As Integer = 0 To AppState.DrawingBoard.DrawingPapers.PaperCount - 1
            Me.spPages.Children.Add(New CheckBox With {.Content = "Page " & (i + 1), .IsChecked = True, .Margin = New Thickness(2)})
        Next
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOK.Click
        Dim pages As New List(Of Integer)
        For i As Integer = 0 To Me.spPages.Children.Count - 1
            If CType(Me.spPages.Children(i), CheckBox).IsChecked Then pages.Add(i)
        Next
        PageArray = pages.ToArray()
        Me.DialogResult = True
    End Sub
End Class
