Imports System.ComponentModel
Imports System.IO

Public NotInheritable Class UserSettings
    Implements INotifyPropertyChanged

    Private Shared s_instance As UserSettings
    ''' <summary>
    ''' The temp path is read once, when the single instance is constructed.
    ''' </summary>
    Private _tempPath As String = Path.GetTempPath()
    Private _imageFormat As String = StringResolver.ResolveString(-138120881)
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

    ''' <summary>
    ''' The one shared instance, created on first call.
    ''' </summary>
    Public Shared Function GetInstance() As UserSettings
        If s_instance Is Nothing Then
            s_instance = New UserSettings()
        End If
        Return s_instance
    End Function

    ''' <summary>
    ''' Starts the log: trace output from here on goes to name.log in the temp path.
    ''' </summary>
    Public Sub LogInit(ByVal name As String)
        Trace.Listeners.Add(New TextWriterTraceListener(Path.Combine(_tempPath, name & ".log")))
        Trace.AutoFlush = True
    End Sub

    ''' <summary>
    ''' The slide-show layer lies over the slides at screen size, so it does not scale.
    ''' </summary>
    Public Function GetScaleType() As Evdenex.DrawingInterface.ScaleType
        Return Evdenex.DrawingInterface.ScaleType.None
    End Function

    ''' <summary>
    ''' The format captures are saved in.
    ''' </summary>
    Public Function GetImageFormat() As String
        Return _imageFormat
    End Function

    ''' <summary>
    ''' Where an opened package is unpacked: the temp path.
    ''' </summary>
    Public Function GetPackageLocation() As String
        Return _tempPath
    End Function

End Class
