' Starts the WPF application and runs a fixed chain of startup checks before the main board is set
' up. Main loads the application resource XAML and then calls Run, which raises Startup. The
' Startup handler goes in order: single-instance check, culture dictionary, app config into
' AppState, settings file, optional splash, licence check, then logging and board setup. Any
' failed step shuts the application down early. Exit, SessionEnding and unhandled dispatcher
' exceptions each have their own handler.
Imports System
Imports System.Windows
Imports System.Windows.Input

Public NotInheritable Class Application
  Inherits System.Windows.Application
#Region "Splash Screen"
  ''' <summary>
  ''' Shared so it can be closed outside Startup; stays Nothing when the config turns the splash
  ''' off.
  ''' </summary>
  Public Shared _splashScreen As SplashScreen
#End Region

  ''' <summary>
  ''' Makes InitializeComponent load the resource XAML at most once per instance.
  ''' </summary>
  Private _contentLoaded As Boolean

  <STAThread()>
  Public Shared Sub Main()
    Dim app As New Application()
    ' Must come before Run, because the Startup handler reads message strings from
    ' Application.Current.Resources.
    app.InitializeComponent()
    app.Run()
  End Sub

  Public Sub InitializeComponent()
    If _contentLoaded Then
      Return
    End If
    _contentLoaded = True
    Dim resourceLocater As New System.Uri("/ZaltaRo;component/ApplicationResources.xaml", System.UriKind.Relative)

    System.Windows.Application.LoadComponent(Me, resourceLocater)
  End Sub

  <System.Diagnostics.DebuggerHidden()>
  Friend Function GetApplicationInfo() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
    ' Wraps the executing assembly's metadata in the Visual Basic AssemblyInfo helper.
    Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
  End Function

  Private Sub Application_Startup(ByVal sender As Object, ByVal e As System.Windows.StartupEventArgs) Handles Me.Startup
    ' Busy cursor for the whole startup, set back to Arrow at the end of the handler.
    Mouse.SetCursor(Cursors.AppStarting)
    Mouse.UpdateCursor()
    '重复的进程不能加载
    Try
      ' A running instance gets the hand-off and this process exits with code 0; an exception
      ' during the check also exits with 0.
      Dim startedInstance = SmartStudio.WPFComponent.FavoriteClasses.ProcessEx.GetCurrentRunningInstance()
      If startedInstance IsNot Nothing Then
        SmartStudio.WPFComponent.FavoriteClasses.ProcessEx.HandleRunningInstance(startedInstance)
        Application.Current.Shutdown(0)
        Return
      End If
    Catch ex As Exception
      Application.Current.Shutdown(0)
      Return
    End Try

    Dim oClass1 As New Evdenex.Resources.Class1
    oClass1 = Nothing

    'add language
    LocalizationManager.GetInstance().ApplyCurrentCulture()

    Dim MustShowSplashScreen As Boolean = True
    Dim oSao As AppConfig = Nothing
    Try
      oSao = New AppConfig
      AppState.ProductName = oSao.ProductName
      ' Stored as an integer and later passed to RegistrationChecker.Load.
      AppState.PageIndex = CInt(oSao.SupportedFeatures)
      AppState.ProductVersion = String.Format("{0}.{1}.{2}", System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major, System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor, System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build)
      MustShowSplashScreen = oSao.IsShowSplash
    Catch MyEx As Exception
      ' The caption comes from the resources loaded by InitializeComponent; exit code -1 marks the
      ' config failure.
      MessageBox.Show(MyEx.Message, System.Windows.Application.Current.Resources("Windows_Error").ToString())
      Application.Current.Shutdown(-1)
      Return
    Finally
      If oSao IsNot Nothing Then
        oSao = Nothing
      End If
    End Try

    ' Loads the settings file and writes it straight back.
    XmlSettings.GetInstance().LoadConfigFile()
    XmlSettings.GetInstance().WriteConfigFile()

    If MustShowSplashScreen Then
      _splashScreen = New SplashScreen(System.Reflection.Assembly.Load("ZaltaRo"), "ZaltaRo/Images/startup.png")
      ' False means the splash does not close by itself, so it needs an explicit Close.
      _splashScreen.Show(False)
    End If

    Dim authorized As Boolean = False

    CommandRouter.Load()

    ' A Permitted processing model skips the licence check entirely.
    If CommandRouter.ProcessingModel = CommandId.Permitted Then
      authorized = True
    End If

    If Not authorized Then
      Dim oLic As New RegistrationChecker
      oLic.Load(AppState.PageIndex)
      If Not oLic.CheckResult Then
        Dim regwin As New RegWin()

        MessageBox.Show(Application.Current.Resources("License_InvalidMsg").ToString(), CStr(Application.Current.Resources("License_Invalid")), MessageBoxButton.OK, MessageBoxImage.Warning)
        If _splashScreen IsNot Nothing Then
          _splashScreen.Close(New TimeSpan(0))
        End If

        ' Whatever the dialog returns, the application shuts down right after.
        Dim dialogResult As Boolean = CBool(regwin.ShowDialog())

        Application.Current.Shutdown()
        Return
      End If
    End If

    UserSettings.GetInstance().LogInit("DrawingBoard")

    BoardController.GetInstance().Initialize()

    Mouse.SetCursor(Cursors.Arrow)
    Mouse.UpdateCursor()
  End Sub

  Private Sub Application_Exit(ByVal sender As Object, ByVal e As System.Windows.ExitEventArgs) Handles Me.[Exit]
    Try
      ' Each folder is deleted recursively in its own Try, so a failure on the launch folder still
      ' lets the cache folder be removed.
      System.IO.Directory.Delete(AppState.DrawingBoard.LanuchPath, True)
    Catch
    End Try
    Try
      System.IO.Directory.Delete(AppState.CacheManager.CacheFolder, True)
    Catch
    End Try
  End Sub

  Private Sub Application_SessionEnding(ByVal sender As Object, ByVal e As System.Windows.SessionEndingCancelEventArgs) Handles Me.SessionEnding

    ' e.Cancel is never set, so the session still ends; Yes only runs the save command first.
    If MessageBox.Show(Application.Current.Resources("Exit_Tip").ToString(), Application.Current.Resources("Exit_Tips").ToString(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
      DrawingWindowModel.Current.FileSaveCommand.Execute(Nothing)
    End If

  End Sub

  Private Sub Application_DispatcherUnhandledException(ByVal sender As Object, ByVal e As System.Windows.Threading.DispatcherUnhandledExceptionEventArgs) Handles Me.DispatcherUnhandledException
    ' e.Handled is left False, so WPF still treats the exception as unhandled after the message is
    ' shown.
    MessageBox.Show(e.Exception.ToString(), "Error ")
  End Sub

End Class
