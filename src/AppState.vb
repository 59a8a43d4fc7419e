' Holds process-wide state in shared fields, so any code can read or replace the current product,
' user, drawing objects, main views and cache manager without passing them around.
Imports SmartStudio.WPFComponent.FileHelper
Imports Evdenex.DrawingInterface

Public NotInheritable Class AppState
    Public Shared ProductName As String
    Public Shared PageIndex As Integer
    Public Shared ProductVersion As String
    Public Shared UserName As String
    Public Shared DrawingLayer As Object
    Public Shared DrawingBoard As IDrawingBoard
    Public Shared ActiveDrawingWindow As DrawingWindow
    Public Shared MainPanelView As MainPanel
    Public Shared FlowWindow As FlowWin
    Public Shared CacheManager As CacheFilesManager
    ''' <summary>
    ''' Run-state flags that start False until other code sets them.
    ''' </summary>
    Public Shared IsSlideShowRunning As Boolean = False
    Public Shared IsRunning As Boolean = False

End Class
