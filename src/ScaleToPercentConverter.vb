' Binding converter between a scale factor and a whole-number percentage.
Imports System.Windows
Imports System.Windows.Data
Imports System.Globalization
Public NotInheritable Class ScaleToPercentConverter
    Implements IValueConverter
    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        Dim scale As Double = CDbl(value)
        ' Math.Round uses banker's rounding: 1.254 gives 125, 0.125 gives 12 (from 12.5); the
        ' result is a Double.
        Return Math.Round(scale * 100)
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' No rounding back: 125 becomes 1.25.
        Dim percent As Double = CDbl(value)
        Return percent / 100
    End Function
End Class
