''' <summary>
''' Small helpers shared by the windows and converters.
''' </summary>
Public NotInheritable Class UiHelpers

    ''' <summary>
    ''' Alt+F4 no longer closes the window.
    ''' </summary>
    Public Shared Sub BlockAltF4(ByVal window As Window)
        AddHandler window.PreviewKeyDown, Sub(sender As Object, e As KeyEventArgs)
                                              If e.Key = Key.System AndAlso e.SystemKey = Key.F4 Then
                                                  e.Handled = True
                                              End If
                                          End Sub
    End Sub

    ''' <summary>
    ''' A tiled checker brush of size x size cells, shown where a background is transparent or a grid.
    ''' </summary>
    Public Shared Function CreateBackgroundBrush(ByVal size As Double) As Brush
        Dim cells As New GeometryGroup
        cells.Children.Add(New RectangleGeometry(New Rect(0, 0, size, size)))
        cells.Children.Add(New RectangleGeometry(New Rect(size, size, size, size)))
        Dim brush As New DrawingBrush(New GeometryDrawing(Brushes.LightGray, Nothing, cells))
        brush.TileMode = TileMode.Tile
        brush.Viewport = New Rect(0, 0, size * 2, size * 2)
        brush.ViewportUnits = BrushMappingMode.Absolute
        Return brush
    End Function

    ''' <summary>
    ''' Top-left corner of element in the coordinates of ancestor.
    ''' </summary>
    Public Shared Function GetPositionRelativeTo(ByVal element As Visual, ByVal ancestor As Visual) As Point
        Return element.TransformToAncestor(ancestor).Transform(New Point(0, 0))
    End Function

End Class
