' Fills the about window: a version text built from values read under HKEY_LOCAL_MACHINE, and one
' clickable label per change-log file found in the common application data folder. Loading the
' window, or clicking a label, reads that file into tbHistory through ShowChangeLog, which takes
' the path from the label's Tag. Following the website link opens it and closes the window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.IO
Imports Microsoft.Win32

Partial Public Class WindowAbout
    ''' <summary>
    ''' Empty text skips the launch, but the click is marked handled and the window closes either
    ''' way.
    ''' </summary>
    Private Sub GotoWebSite(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        Dim s As String = website.Text
        If (s.Length > 0) Then
            System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(s) With {.UseShellExecute = True})
        End If
        e.Handled = True
        Close()
    End Sub
    Private Sub LoadTxtFile(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        txtVerionInfo.Text = String.Format(My.Resources.lanAbout, My.Application.Resources("lanProductName"), getVersionInfo())
        ' Change logs are looked for only in a fixed subfolder of the machine-wide application
        ' data folder.
        Dim appDataPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Evdenex")
        Dim hasSelect As Boolean = False

        ' Paired by index with list_version_str: file i gets its label text from resource key i,
        ' so both arrays must keep the same length and order.
        Dim list_version_file() As String = {"Software_change_logs_unblock.txt", _
                                             "EvdenexAir_change_logs.txt", _
                                             "ScreenRecorder_change_logs.txt", _
                                             "IA_newfeatures_changelogs_v2.0.txt", _
                                             "IAMini_change_logs_v2.0.txt", _
                                             "ClientOCX_change_logs.txt"}

        Dim list_version_str() As String = {"lanSoft", _
                                            "lanRemote_draw", _
                                            "lanRecording", _
                                            "lan20IA", _
                                            "lanIAMini", _
                                            "lanOCX"}
        For i = 0 To list_version_file.Length - 1
            Dim filepath As String = Path.Combine(appDataPath, list_version_file(i))
            ' Missing files get no label.
            If File.Exists(filepath) Then
                Dim lab = New System.Windows.Controls.Label()
                lab.Content = String.Format(My.Resources.newfeatures, My.Application.Resources(list_version_str(i)))
                lab.Tag = filepath
                lab.Cursor = Input.Cursors.Hand
                lab.Foreground = Brushes.Blue
                AddHandler lab.MouseLeftButtonDown, AddressOf ShowChangeLog
                sp.Children.Add(lab)

                ' Only the first file found is shown at start; later ones wait for a click.
                If hasSelect = False Then
                    ShowChangeLog(lab, Nothing)
                    hasSelect = True
                End If

            End If
        Next
    End Sub

    Private Function getVersionInfo() As String

        Dim verionInfo = PadVersion(GetVersonInfoFromRegistry("Software\Evdenex\EvdenexIA", "Major"))
        Dim buildVersion = PadVersion(GetVersonInfoFromRegistry("Software\Evdenex\EvdenexIA", "Build"))
        Dim revisionVersion = PadVersion(GetVersonInfoFromRegistry("Software\Evdenex\EvdenexIA", "Revision"))
        Dim airVersion = PadVersion(GetVersonInfoFromRegistry("Software\Evdenex\ZaltaRo", "Version"))
        Dim recordVersion = PadVersion(GetVersonInfoFromRegistry("Software\Evdenex\EvdenexRecord", "Version"))
        Dim miniVersion = PadVersion(GetVersonInfoFromRegistry("Software\Evdenex\EvdenexIAControlMini", "Version"))

        ' Placeholders 1 to 3 form a dotted three-part number from Major, Build and Revision, each
        ' already cut to two characters.
        Return String.Format("<VERSION_INFO><SOFTWARE>{0}</SOFTWARE><BAK_VERSION><EvdenexAir>{4}</EvdenexAir><EvdenexOCX>{1}.{2}.{3}</EvdenexOCX><EvdenexRecord>{5}</EvdenexRecord><EvdenexIAMini>{6}</EvdenexIAMini></BAK_VERSION></VERSION_INFO>",
                             AppState.ProductVersion, verionInfo, buildVersion, revisionVersion, airVersion, recordVersion, miniVersion)
    End Function

    ''' <summary>
    ''' Removes the two-character text \$, then forces exactly two characters: "5" gives "05", "123"
    ''' gives "12", and an empty value gives "00".
    ''' </summary>
    Private Function PadVersion(ByVal version As String) As String
        Return version.Replace("\$", String.Empty).PadLeft(2, "0"c).Substring(0, 2)
    End Function

    ''' <summary>
    ''' Returns an empty string when the key or value is missing, since the resulting null reference
    ''' is caught, so PadVersion then yields "00".
    ''' </summary>
    Private Function GetVersonInfoFromRegistry(ByVal scheme As String, ByVal key As String) As String
        Dim versionInfo As RegistryKey
        Dim reg As RegistryKey
        Dim version As String
        Try
            reg = Registry.LocalMachine
            versionInfo = reg.OpenSubKey(scheme)
            version = versionInfo.GetValue(key).ToString()
        Catch
            Return String.Empty
        End Try
        Return version
    End Function

    Private Sub ShowChangeLog(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        Try
            Dim lab = CType(sender, Label)
            ' The label's Tag holds the full file path set in LoadTxtFile; read errors leave
            ' tbHistory unchanged.
            Dim s As New StreamReader(CStr(lab.Tag))
            Me.tbHistory.Text = s.ReadToEnd()
            s.Close()
        Catch ex As Exception

        End Try
    End Sub
End Class
