Imports System.IO

Partial Public NotInheritable Class SessionStore

    Private filePath As String
    Private fileExtension As String
    Private SameFileCount As Integer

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
End Class
