' Base for bindable classes: subclasses call RaisePropertyChanged with a property's name so WPF
' bindings read that property again.
Imports System.ComponentModel

Public MustInherit Class ObservableBase
    Implements INotifyPropertyChanged

    Protected Sub New()

    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
