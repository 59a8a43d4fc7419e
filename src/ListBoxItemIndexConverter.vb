' Turns a zero-based list position into a one-based display label for one-way binding.
Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Data

Public NotInheritable Class ListBoxItemIndexConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Example: index 0 becomes the string "1", and index 4 becomes "5".
        Dim index As Integer = CInt(value)
        Return CStr(index + 1)
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' There is no reverse mapping, so binding back yields Nothing.
        Return Nothing
    End Function
End Class
