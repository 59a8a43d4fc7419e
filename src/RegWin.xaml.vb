' Registration dialog: it shows an encoded hardware code for the user to copy and accepts a
' registration code, which is checked and, if valid, stored before the dialog closes with a True
' result.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls

Partial Public Class RegWin

    Private Sub RegWin_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Dim reg = New RegistrationChecker()
        ' User info is loaded for AppState.PageIndex before the hardware code is encoded.
        reg.DeserialUInfo(AppState.PageIndex)
        Me.txtTZM.Text = reg.EncodeHardware()
        Me.txtTZM.Focus()
        Me.txtTZM.SelectAll()
        Me.Title = String.Format(CType(Application.Current.Resources("lanReg"), String), AppState.ProductName, AppState.ProductVersion)
    End Sub

    Private Sub BtnReg_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnReg.Click
        Dim reg = New RegistrationChecker()
        reg.DeserialUInfo(AppState.PageIndex)

        ' Input is trimmed; on a failed check a message appears and the window stays open.
        If reg.CheckZcm(Me.txtZCM.Text.Trim()) Then
            If reg.SerialUInfo(Me.txtZCM.Text.Trim()) Then
                MessageBox.Show(Application.Current.Resources("lanSetSuccess").ToString())
            End If

            ' Closes with True once the code passes the check, even if storing it returned False
            ' and no success message was shown.
            Me.DialogResult = True
            Me.Close()
        Else
            MessageBox.Show(Application.Current.Resources("lanRegFailed").ToString())
        End If

    End Sub

    Private Sub BtnExit_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub GotoWebSite(ByVal sender As Object, ByVal e As Input.MouseButtonEventArgs)
        Try
            ' Opens the shown address through the shell; any exception is ignored.
            System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(Me.website.Text) With {.UseShellExecute = True})
        Catch ex As Exception

        End Try
    End Sub
End Class
