' Drives a helper executable in the KM folder through Win32 window messages. A show or hide
' request first makes sure the process is running, starting it only when no process has that exact
' path. It then finds the window by its title and sends it a message. CloseWindow reuses the
' handle from the last lookup.
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports System.IO
Imports SmartStudio.WPFComponent.XML
Imports Microsoft.Win32

Friend Class LegacyAppController

    Private Declare Auto Function FindWindow Lib "user32.dll" Alias "FindWindow" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private Shared ReadOnly s_KMPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "KM\VirtualMouse.exe")
    ''' <summary>
    ''' Zero means no window was found, because FindWindow returns zero on failure.
    ''' </summary>
    Private Shared m_Hwnd As Integer = 0

    Public Shared Sub LaunchAndFindWindow()
        OpenKMProcess(s_KMPath)
        m_Hwnd = FindWindow(vbNullString, "VirtualMouse.exe")
    End Sub

    Public Shared Sub CloseWindow()
        ' Sends only if an earlier lookup found a window; it never launches the process.
        If m_Hwnd > 0 Then
            SendMessage(m_Hwnd, &HBDC, &H4B3, 0)
        End If
    End Sub

    Public Shared Function ShowLegacyWindow() As Integer
        Return SendKMMessage(&HBDC, &H4B0, 0)
    End Function

    Public Shared Function HideLegacyWindow() As Integer
        Return SendKMMessage(&HBDC, &H4B1, 0)
    End Function

    Private Shared Function SendKMMessage(ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        ' Returns -1 without sending when the window cannot be found; otherwise it returns
        ' SendMessage's result.
        LaunchAndFindWindow()
        If m_Hwnd = 0 Then
            Return -1
        End If

        Return SendMessage(m_Hwnd, wMsg, wParam, lParam)
    End Function

    Private Shared Sub CloseKMProcess(ByVal procPath As String)
        If Not File.Exists(procPath) Then
            Return
        End If
        For Each p In Process.GetProcessesByName(Path.GetFileNameWithoutExtension(procPath))
            ' Matches on the full executable path, so a same-named program in another folder is
            ' left alone.
            If p.MainModule.FileName <> procPath Then
                Continue For
            End If
            p.Kill()
            Exit For
        Next
    End Sub

    Private Shared Sub OpenKMProcess(ByVal procPath As String)
        If Not File.Exists(procPath) Then
            Return
        End If
        For Each p In Process.GetProcessesByName(Path.GetFileNameWithoutExtension(procPath))
            If p.MainModule.FileName <> procPath Then
                Continue For
            End If
            Exit Sub
        Next

        Process.Start(procPath)
        ' The half-second pause lets the new process create its window before FindWindow looks for
        ' it.
        System.Threading.Thread.Sleep(500)
    End Sub

    Private Shared Sub ReOpenKMProcess(ByVal procPath As String)
        If Not File.Exists(procPath) Then
            Return
        End If
        ' Restarts the helper: kills the running copy, pauses, then starts it again.
        CloseKMProcess(procPath)
        System.Threading.Thread.Sleep(500)
        OpenKMProcess(procPath)
    End Sub
End Class
