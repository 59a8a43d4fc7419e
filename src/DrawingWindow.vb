''' <summary>
''' The window that holds the drawing layer (AppState.DrawingLayer). WinState is set before Show:
''' a Note window is see-through over the desktop, a FullScreen one is opaque.
''' </summary>
Public Class DrawingWindow
    Inherits Window

    Public Enum WinStateEnum
        Note
        FullScreen
    End Enum

    Private _winState As WinStateEnum

    Public Sub New()
        WindowStyle = WindowStyle.None
        WindowState = WindowState.Maximized
        ShowInTaskbar = False
    End Sub

    Public Property WinState() As WinStateEnum
        Get
            Return _winState
        End Get
        Set(ByVal value As WinStateEnum)
            _winState = value
            AllowsTransparency = (value = WinStateEnum.Note)
            Background = If(value = WinStateEnum.Note, Brushes.Transparent, Brushes.White)
        End Set
    End Property

End Class
