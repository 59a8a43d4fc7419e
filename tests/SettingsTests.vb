Imports System.IO
Imports Xunit

''' <summary>
''' The settings file shipped with the program, read through AppConfig.
''' </summary>
Public Class AppConfigTests
  <Fact>
  Public Sub ReadsTheShippedSettingsFile()
    Dim config As New AppConfig()
    Assert.Equal("ZaltaRo", config.ProductName)
    Assert.Equal(0, CInt(config.SupportedFeatures))
    Assert.True(config.IsShowSplash)
    Assert.Equal("", config.GetLabdigURL())
  End Sub

  <Fact>
  Public Sub SavesTheUrlAndReadsItBack()
    ' GetTempFileName has already created an empty file, so the copy below needs overwrite set to
    ' True; the test then edits this copy and leaves the shipped settings file as it was.
    Dim ini = Path.GetTempFileName()
    File.Copy(Path.Combine(AppContext.BaseDirectory, StringResolver.ResolveString(-138119231)), ini, True)
    Call New AppConfig(ini).SetLabdigURL("http://localhost/res")
    Assert.Equal("http://localhost/res", New AppConfig(ini).GetLabdigURL())
    File.Delete(ini)
  End Sub

  <Fact>
  Public Sub SavesTheUrlInANewLineWhenTheFileHasNone()
    Dim ini = Path.GetTempFileName()
    ' The file holds no URL line at all, so SetLabdigURL has to add one; the IsShowSplash assert
    ' then checks that the existing line survives the save.
    File.WriteAllText(ini, "[Settings]" & Environment.NewLine & "IsShowSplash=False")
    Call New AppConfig(ini).SetLabdigURL("http://localhost/res")
    Dim config As New AppConfig(ini)
    Assert.Equal("http://localhost/res", config.GetLabdigURL())
    Assert.False(config.IsShowSplash)
    File.Delete(ini)
  End Sub

  <Fact>
  Public Sub MissingFileThrows()
    ' A fresh Guid name gives a path that cannot already exist, so the constructor is expected to
    ' fail rather than start with empty settings.
    Assert.Throws(Of FileNotFoundException)(Function() New AppConfig(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())))
  End Sub
End Class

Public Class XmlSettingsTests
  <Fact>
  Public Sub ValueIsWrittenToItsFileAndReadBackFromIt()
    Dim cfg = Path.Combine(AppContext.BaseDirectory, "Core\cfg.xml")
    XmlSettings.GetInstance().SetValue(XmlSettings.LotteryFontSizeKey, "42")
    ' Rewriting the file behind the singleton's back, then reloading, shows that GetValue reads
    ' what LoadConfigFile parsed rather than what SetValue kept in memory. Replace changes every
    ' "42" in the file, not just this key's value.
    File.WriteAllText(cfg, File.ReadAllText(cfg).Replace("42", "43"))
    XmlSettings.GetInstance().LoadConfigFile()
    Assert.Equal("43", XmlSettings.GetInstance().GetValue(XmlSettings.LotteryFontSizeKey))
  End Sub
End Class

Public Class UserSettingsTests
  <Fact>
  Public Sub ImageFormatAndPackageLocation()
    Assert.Equal(StringResolver.ResolveString(-138120881), UserSettings.GetInstance().GetImageFormat())
    Assert.Equal(Path.GetTempPath(), UserSettings.GetInstance().GetPackageLocation())
  End Sub
End Class

Public Class SessionStoreTests
  <Fact>
  Public Sub ReadsTheRecordsOfTheFeatureIndex()
    Dim dir = Directory.CreateTempSubdirectory().FullName
    ' Each line is tab-separated as kind, id, name and two more fields. One DMT line and one FZ
    ' line mean each list should hold exactly one record.
    File.WriteAllLines(Path.Combine(dir, "3.dat"), {"DMT" & vbTab & "1" & vbTab & "Chem" & vbTab & "c" & vbTab & "x", "FZ" & vbTab & "2" & vbTab & "Phys" & vbTab & "p" & vbTab & "y"})
    Dim store As New SessionStore(dir)
    store.Get_XKM_DMT_Array_Info(3)
    Assert.Equal("Chem", Assert.Single(store.recvDMTInfo()).Name)
    Assert.Equal(2, Assert.Single(store.recvFZInfo()).Id)
    Directory.Delete(dir, True)
  End Sub

  <Fact>
  Public Sub NoFileGivesNoRecords()
    ' The folder does not exist, so this expects empty results instead of an exception.
    Dim store As New SessionStore(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()))
    store.Get_XKM_DMT_Array_Info(0)
    Assert.Empty(store.recvDMTInfo())
  End Sub
End Class

Public Class RegistrationCheckerTests
  <Fact>
  Public Sub RefusesAStoredCode()
    Dim reg As New RegistrationChecker()
    ' The number picks the stored file, so 901 here matches uinfo901.dat below.
    reg.DeserialUInfo(901)
    Assert.True(reg.SerialUInfo("ABCD-1234"))
    Dim stored = Path.Combine(AppContext.BaseDirectory, "uinfo901.dat")
    Assert.Equal("ABCD-1234", File.ReadAllText(stored))
    Assert.False(reg.CheckZcm("ABCD-1234"))
    reg.Load(901)
    Assert.False(reg.CheckResult)
    File.Delete(stored)
  End Sub

  <Fact>
  Public Sub EncodeHardwareGivesThisMachinesCode()
    Dim first As New RegistrationChecker()
    Dim second As New RegistrationChecker()
    ' Both instances get the same number, so equal codes show the result depends on the machine,
    ' not on the instance.
    first.DeserialUInfo(902)
    second.DeserialUInfo(902)
    Assert.Matches("^[0-9A-F]{20}$", first.EncodeHardware())
    Assert.Equal(first.EncodeHardware(), second.EncodeHardware())
  End Sub
End Class

Public Class CommandRouterTests
  <Fact>
  Public Sub LoadDoesNotYieldPermitted()
    CommandRouter.Load()
    Assert.NotEqual(CommandId.Permitted, CommandRouter.ProcessingModel)
    ' CType(Nothing, CommandId) is the enum's zero value, so a field left at its default never
    ' reads as Permitted.
    Assert.NotEqual(CommandId.Permitted, CType(Nothing, CommandId))
  End Sub
End Class
