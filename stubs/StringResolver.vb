' Stand-in for the string resolver the program hides its own strings behind: decodes nothing and
' holds no strings.

''' <summary>
''' Gives back the number's own digits as text, so callers that parse the result still parse.
''' </summary>
Public NotInheritable Class StringResolver
  Public Shared Function ResolveString(ByVal number As Integer) As String
    Return CStr(number)
  End Function
End Class
