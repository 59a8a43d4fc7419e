' An ICommand whose CanExecute always returns False, so WPF controls bound to it stay disabled and
' never call Execute, which only shows a message box.
Imports System.Windows.Input

Public NotInheritable Class MessageCommand
    Implements ICommand

    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute
        Return False
    End Function

    Public Event CanExecuteChanged As EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged

    Public Sub Execute(ByVal parameter As Object) Implements System.Windows.Input.ICommand.Execute
        MsgBox("run command kmmmm")
    End Sub
End Class
