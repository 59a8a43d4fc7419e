' Shrinks a bound width by a fixed 40 units, never going below 30, for sizing list content.
Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Data

Public NotInheritable Class ListBoxWidthConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim width As Double = CDbl(value)
        ' Example: 100 becomes 60, while 50 would drop to 10 and is raised to the 30 floor.
        width -= 40
        Dim min As Double = 30
        If width < min Then
            width = min
        End If
        Return width
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
