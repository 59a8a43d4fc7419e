' A lazy singleton that resolves a culture name against an ordered culture table. It then swaps
' the matching resource dictionary into the first merged dictionary of the application resources.
' Startup calls ApplyCurrentCulture, and the current culture changes only when a dictionary
' actually loads.
Imports System.Windows

Public NotInheritable Class LocalizationManager
  ''' <summary>
  ''' Created on first GetInstance call; the check is not synchronised.
  ''' </summary>
  Private Shared _instance As LocalizationManager
  Private _cultureMap As IDictionary
  Private _currentCulture As String

  Private Sub New()
    ' Lower-cased name of the thread's culture at the time of first use.
    _currentCulture = System.Globalization.CultureInfo.CurrentCulture.Name.ToLower()
  End Sub

  Public Function GetCultureMap() As IDictionary
    If _cultureMap Is Nothing Then
      ' Built once and reused by every later lookup.
      _cultureMap = CreateCultureMap()
    End If
    Return _cultureMap
  End Function

  Public Function GetCurrentCulture() As String
    Return _currentCulture
  End Function

  Public Shared Function GetInstance() As LocalizationManager
    If _instance Is Nothing Then
      _instance = New LocalizationManager()
    End If
    Return _instance
  End Function

  Public Sub ApplyCurrentCulture()
    SetCulture(_currentCulture)
  End Sub

  Private Function FindCulture(ByVal name As String) As String
    Dim result As String = String.Empty
    If GetCultureMap().Contains(name) Then
      result = name
    Else
      ' When the name is not a key, the part before the separator is used as a prefix.
      Dim separatorIndex As Integer = name.IndexOf("")
      If separatorIndex > 0 Then
        result = name.Substring(0, separatorIndex)
        ' Keys are scanned in table order, and the first key starting with the prefix wins; with
        ' no prefix, result stays empty and the fallback below applies.
        For index As Integer = 0 To GetCultureMap().Count - 1
          Dim key As String = GetCultureMap().Keys.Cast(Of Object)().ElementAtOrDefault(index).ToString()
          If key.StartsWith(result) Then
            result = key
            Exit For
          End If
        Next
      End If
    End If
    If result = String.Empty Then
      ' If nothing matched, fall back to the value of the second entry (position 1), or to
      ' Nothing when the table has no second entry.
      result = CStr(GetCultureMap().Values.Cast(Of Object)().ElementAtOrDefault(1))
    End If
    Return result
  End Function

  Public Sub SetCulture(ByVal culture As String)
    Dim resolved As String = FindCulture(culture)
    ' _currentCulture is kept as before if the dictionary fails to load.
    If LoadDictionary("" & resolved & "") Then
      _currentCulture = resolved
    End If
  End Sub

  Private Function LoadDictionary(ByVal path As String) As Boolean
    Dim loaded As Boolean = False
    Dim dictionary As ResourceDictionary = Nothing
    Try
      ' Any load or cast failure leaves dictionary as Nothing, which is reported as False.
      dictionary = CType(Application.LoadComponent(New Uri(path, UriKind.RelativeOrAbsolute)), ResourceDictionary)
    Catch ex As Exception
    End Try
    If dictionary IsNot Nothing Then
      ' Replaces slot 0 rather than adding a new one, so a merged dictionary must already be in
      ' that slot.
      Application.Current.Resources.MergedDictionaries(0) = dictionary
      loaded = True
    End If
    Return loaded
  End Function

  Private Function CreateCultureMap() As IDictionary
    ' The indexer adds a key or overwrites an existing one, and order of first insertion drives
    ' the prefix scan and fallback in FindCulture.
    Dim map As New System.Collections.Specialized.OrderedDictionary()
    map("") = ""
    map("") = ""
    map("") = ""
    map("") = ""
    map("") = ""
    map("") = ""
    map("") = ""
    map("") = ""
    map("") = ""
    map("") = ""
    Return map
  End Function
End Class
