Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

''' <summary>
''' The licence check. The user information (the registration code stored for a feature index) is
''' read and written for real, in a file under the base directory. The check of a registration
''' code, whose algorithm these files do not hold, refuses every code, as a licence server's
''' stand-in does.
''' </summary>
Public NotInheritable Class RegistrationChecker
  Private _index As Integer
  Private _code As String = String.Empty
  Private _checkResult As Boolean

  ''' <summary>
  ''' True only when the stored code passes CheckZcm; False until Load runs.
  ''' </summary>
  Public ReadOnly Property CheckResult As Boolean
    Get
      Return _checkResult
    End Get
  End Property

  ''' <summary>
  ''' Reads the user information of the feature index and checks its stored code.
  ''' </summary>
  Public Sub Load(ByVal index As Integer)
    DeserialUInfo(index)
    _checkResult = CheckZcm(_code)
  End Sub

  ''' <summary>
  ''' Reads the code stored for the feature index; empty when none is stored.
  ''' </summary>
  Public Sub DeserialUInfo(ByVal index As Integer)
    _index = index
    _code = If(File.Exists(UInfoFile()), File.ReadAllText(UInfoFile()), String.Empty)
  End Sub

  ''' <summary>
  ''' This machine's hardware code for the loaded feature index: a hash of the machine name, the
  ''' processor count and architecture, and the first non-loopback network adapter's MAC address,
  ''' as 20 hex digits.
  ''' </summary>
  Public Function EncodeHardware() As String
    Dim nic = NetworkInterface.GetAllNetworkInterfaces().FirstOrDefault(Function(n) n.NetworkInterfaceType <> NetworkInterfaceType.Loopback)
    Dim mac As String = If(nic Is Nothing, String.Empty, nic.GetPhysicalAddress().ToString())
    Dim source As String = String.Join("|", Environment.MachineName, Environment.ProcessorCount, RuntimeInformation.ProcessArchitecture, mac, _index)
    Return Convert.ToHexString(SHA256.HashData(System.Text.Encoding.UTF8.GetBytes(source)), 0, 10)
  End Function

  ''' <summary>
  ''' The registration algorithm is not in these files, so every code is refused.
  ''' </summary>
  Public Function CheckZcm(ByVal code As String) As Boolean
    Return False
  End Function

  ''' <summary>
  ''' Stores the code as the user information of the loaded feature index; False when it cannot
  ''' be written.
  ''' </summary>
  Public Function SerialUInfo(ByVal code As String) As Boolean
    Try
      File.WriteAllText(UInfoFile(), code)
      Return True
    Catch
      Return False
    End Try
  End Function

  Private Function UInfoFile() As String
    Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "uinfo" & _index & ".dat")
  End Function
End Class
