' One-way binding converter that turns a paper background into the brush shown behind it.
Imports System.Windows
Imports System.Windows.Data
Imports System.Globalization
Imports System.Windows.Media
Imports Evdenex.DrawingInterface

Public NotInheritable Class TransparentBackgroundConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' The value must be a PaperBackground; any other type makes CType throw.
        Dim bg As PaperBackground = CType(value, PaperBackground)
        ' Transparent backgrounds get the brush from UiHelpers.CreateBackgroundBrush(16); every
        ' other type shows plain white.
        If bg.Type = BgType.Transparent Then
            Return UiHelpers.CreateBackgroundBrush(16)
        Else
            Return Brushes.White
        End If
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Conversion back is not supported; it always yields Nothing.
        Return Nothing
    End Function
End Class
