' A draggable floating window that reports user choices to its owner through FlowWinEvent instead
' of acting on them itself. Context-menu clicks raise ROLLCALL or PICCLOSE directly. A left click
' on the icon raises FLOWMENU only when the press did not start a drag: the move handler sets
' isDragging before DragMove, and the icon handlers reset and test that flag.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public Class FlowWin
    Public Delegate Sub FlowWinHandler(ByVal sender As Object, ByVal action As FlowWinAction)

    ''' <summary>
    ''' FLOWMENU asks for the tool panel (ZoomIn); PICCLOSE closes the bubble (ZoomOut).
    ''' </summary>
    Public Enum FlowWinAction
        ''' <summary>
        ''' ZoomIn and ZoomOut take the values 0 and 1, Close 2 and ROLLCALL 3; the aliases below
        ''' share 0 and 1, so a handler cannot tell FLOWMENU from ZoomIn.
        ''' </summary>
        ZoomIn
        ZoomOut
        Close
        ROLLCALL
        FLOWMENU = ZoomIn
        PICCLOSE = ZoomOut
    End Enum

#Region "Events"
    Public Event FlowWinEvent As FlowWinHandler
#End Region
    ''' <summary>
    ''' Tells the icon's button-up handler to skip FLOWMENU after a drag.
    ''' </summary>
    Private isDragging As Boolean
    ''' <summary>
    ''' The window's top-left corner on the screen.
    ''' </summary>
    Public Property Position() As Point
        Get
            Dim point As Point = New Point
            point.X = Me.Left
            point.Y = Me.Top
            Return point
        End Get
        Set(ByVal value As Point)
            Me.Left = value.X
            Me.Top = value.Y
        End Set
    End Property

    Private Sub imgMove_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        isDragging = True
        Me.DragMove()
    End Sub

#Region "Context menu"
    Private Sub RollCallMenuItem_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        RaiseEvent FlowWinEvent(Me, FlowWinAction.ROLLCALL)
    End Sub

    Private Sub ClosePicMenuItem_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        RaiseEvent FlowWinEvent(Me, FlowWinAction.PICCLOSE)
    End Sub
#End Region

    Private Sub FlowIcon_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        isDragging = False
    End Sub

    Private Sub FlowIcon_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        If isDragging = True Then
            Exit Sub
        End If
        RaiseEvent FlowWinEvent(Me, FlowWinAction.FLOWMENU)
    End Sub

End Class
