Imports System.Reflection
Imports Xunit

''' <summary>
''' LocalizationManager's culture table and culture choice, as far as they run without WPF.
''' </summary>
Public Class LocalizationTests
  <Fact>
  Public Sub CultureTableBuildsFromItsBlankEntries()
    Dim map = LocalizationManager.GetInstance().GetCultureMap()
    Assert.Equal(1, map.Count)
    Assert.Equal("", CStr(map("")))
  End Sub

  <Fact>
  Public Sub CultureChoiceFallsBackWithoutFailing()
    Dim findCulture = GetType(LocalizationManager).GetMethod("FindCulture", BindingFlags.NonPublic Or BindingFlags.Instance)
    Assert.Null(findCulture.Invoke(LocalizationManager.GetInstance(), {"en-us"}))
  End Sub
End Class
