' Previews the board's papers for printing: on load, each paper is painted through a VisualBrush
' onto a page sized to the print dialog's printable area, and the pages are shown in the document
' viewer.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Markup
Imports System.Windows.Media

Partial Public Class PrintPreview
    Dim printDlg As PrintDialog

    Private Sub Window_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Created first because generatePage and GenerateDocument read the printable size from it.
        printDlg = New PrintDialog()
        GenerateDocument()

    End Sub

    Private Sub PrintPreview_Activated(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Function generatePage(ByVal child As UIElement) As PageContent
        Dim page As New FixedPage()

        page.Width = printDlg.PrintableAreaWidth
        page.Height = printDlg.PrintableAreaHeight
        page.Children.Add(child)

        Dim content As New PageContent()
        ' PageContent takes its FixedPage through IAddChild.
        CType(content, IAddChild).AddChild(page)

        Return content
    End Function

    Private Sub GenerateDocument()
        Dim document As New FixedDocument()
        ' One page per paper; with no papers the viewer gets an empty document.
        For j As Integer = 0 To AppState.DrawingBoard.DrawingPapers.PaperCount - 1
            Dim brush As New VisualBrush(AppState.DrawingBoard.DrawingPapers.GetPaper(j))
            brush.AlignmentX = AlignmentX.Center
            brush.AlignmentY = AlignmentY.Center
            ' Uniform stretch, centered, keeps each paper's aspect ratio inside the page.
            brush.Stretch = Stretch.Uniform
            brush.TileMode = TileMode.None

            Dim g As New Grid()
            g.Background = brush
            g.Width = printDlg.PrintableAreaWidth
            g.Height = printDlg.PrintableAreaHeight
            document.Pages.Add(generatePage(g))
        Next
        docviewer.Document = document
        docviewer.ShowPageBorders = True
    End Sub
End Class
