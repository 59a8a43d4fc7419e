Imports System.IO

Partial Public NotInheritable Class SessionStore

    Private filePath As String
    Private fileExtension As String
    Private SameFileCount As Integer
    Private dmtRecords As List(Of Record)
    Private fzRecords As List(Of Record)

    ''' <summary>
    ''' Defaults to a "cache" folder under the application base directory; fields are emptied before
    ''' Reset and Init run.
    ''' </summary>
    Sub New()
        filePath = String.Empty
        fileExtension = String.Empty
        Reset(0)
        Init(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cache"))
    End Sub

    Sub New(ByVal dir As String)
        filePath = String.Empty
        fileExtension = String.Empty
        Reset(0)
        Init(dir)
    End Sub

    ''' <summary>
    ''' Empties both record lists, sized for count records.
    ''' </summary>
    Public Sub Reset(ByVal count As Integer)
        SameFileCount = count
        dmtRecords = New List(Of Record)(count)
        fzRecords = New List(Of Record)(count)
    End Sub

    ''' <summary>
    ''' The records lie in dir, one file for each feature index: index & fileExtension.
    ''' </summary>
    Public Sub Init(ByVal dir As String)
        filePath = dir
        fileExtension = ".dat"
    End Sub

    ''' <summary>
    ''' Reads the records of the feature index. Each line is Kind, Id, Name, Path and Value,
    ''' tab-separated, where Kind is DMT or FZ. With no file there are no records.
    ''' </summary>
    Public Sub Get_XKM_DMT_Array_Info(ByVal index As Integer)
        Reset(0)
        Dim file As String = Path.Combine(filePath, index & fileExtension)
        If Not System.IO.File.Exists(file) Then
            Return
        End If
        For Each line In System.IO.File.ReadAllLines(file)
            Dim parts() As String = line.Split(ControlChars.Tab)
            Dim rec As Record
            rec.Id = CInt(parts(1))
            rec.Name = parts(2)
            rec.Path = parts(3)
            rec.Value = parts(4)
            If parts(0) = "DMT" Then
                dmtRecords.Add(rec)
            ElseIf parts(0) = "FZ" Then
                fzRecords.Add(rec)
            End If
            SameFileCount += 1
        Next
    End Sub

    Public Function recvDMTInfo() As Record()
        Return dmtRecords.ToArray()
    End Function

    Public Function recvFZInfo() As Record()
        Return fzRecords.ToArray()
    End Function
End Class
