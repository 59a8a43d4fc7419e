Imports System.ComponentModel
Imports System.IO

Public NotInheritable Class UserSettings
    Implements INotifyPropertyChanged

    Private Shared s_instance As UserSettings
    ''' <summary>
    ''' The temp path is read once, when the single instance is constructed.
    ''' </summary>
    Private _tempPath As String = Path.GetTempPath()
    Private _defaultName As String = StringResolver.ResolveString(-138120881)
    Private _lastFile As String = String.Empty
    Private _autoSave As Boolean = False
    Private _interval As Double = 10
    Private _delay As Integer = 500

    ''' <summary>
    ''' Private, so only code inside this class can create instances.
    ''' </summary>
    Private Sub New()

    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

End Class
