''' <summary>
''' Plain value holder pairing a numeric Id with name, path and value strings.
''' </summary>
Public Structure Record
    Public Id As Integer
    Public Name As String
    Public Path As String
    Public Value As String
End Structure
