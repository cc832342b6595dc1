' Stand-in for the outside serial port component ACOMPORTLib.ComPort, which can't be had here.
' It holds only the members that the two programs call, and talks to this machine's serial
' device files: COMn is $DEVICE_ROOT/ttyS<n-1>, any other name $DEVICE_ROOT/serial/by-id/<name>.

Imports System.IO

Public Class ComPort

  Public Const asFLOWCONTROL_DEFAULT As Integer = 0
  Public Const asFLOWCONTROL_DISABLE As Integer = 1

  Private Const ERROR_DEVICE_NOT_FOUND As Integer = 1001
  Private Const ERROR_DEVICE_SETUP As Integer = 1002
  Private Const ERROR_PORT_NOT_OPEN As Integer = 1003

  ' Tenths of a second that a read waits for data before it gives up.
  Private Const READ_TIMEOUT_TENTHS As Integer = 5

  Public Device As String = ""
  Public BaudRate As Integer = 0
  Public HardwareFlowControl As Integer = asFLOWCONTROL_DEFAULT
  Public SoftwareFlowControl As Integer = asFLOWCONTROL_DEFAULT

  Private _lastError As Integer = 0
  Private _stream As FileStream
  Private _devices As String() = New String() {}

  Public ReadOnly Property LastError() As Integer
    Get
      Return _lastError
    End Get
  End Property

  Private Shared Function DeviceRoot() As String
    Dim strRoot As String = Environment.GetEnvironmentVariable("DEVICE_ROOT")
    If String.IsNullOrEmpty(strRoot) Then strRoot = "/dev"
    Return strRoot
  End Function

  Private Shared Function DeviceNames() As String()
    Dim strFolder As String = Path.Combine(DeviceRoot(), "serial/by-id")
    If Not Directory.Exists(strFolder) Then Return New String() {}
    Dim astrNames As String() = Directory.GetFileSystemEntries(strFolder)
    For i As Integer = 0 To astrNames.Length - 1
      astrNames(i) = Path.GetFileName(astrNames(i))
    Next
    Array.Sort(astrNames, StringComparer.Ordinal)
    Return astrNames
  End Function

  ' Lists the devices once; GetDevice then reads from that same list.
  Public Function GetDeviceCount() As Integer
    _lastError = 0
    _devices = DeviceNames()
    Return _devices.Length
  End Function

  Public Function GetDevice(ByVal iIndex As Integer) As String
    _lastError = 0
    Return _devices(iIndex)
  End Function

  Private Function DeviceFile() As String
    Dim iPort As Integer
    If Device.StartsWith("COM") AndAlso Integer.TryParse(Device.Substring(3), iPort) Then
      Return Path.Combine(DeviceRoot(), "ttyS" & (iPort - 1).ToString)
    End If
    Return Path.Combine(DeviceRoot(), "serial/by-id/" & Device)
  End Function

  Public Sub Open()
    Close()
    Dim strFile As String = DeviceFile()
    If Not File.Exists(strFile) Then
      _lastError = ERROR_DEVICE_NOT_FOUND
      Return
    End If

    Dim strArgs As String = "-F " & strFile
    If BaudRate <> 0 Then strArgs &= " " & BaudRate.ToString
    strArgs &= " raw -echo min 0 time " & READ_TIMEOUT_TENTHS.ToString
    If HardwareFlowControl = asFLOWCONTROL_DISABLE Then strArgs &= " -crtscts"
    If SoftwareFlowControl = asFLOWCONTROL_DISABLE Then strArgs &= " -ixon -ixoff"

    Dim objInfo As New ProcessStartInfo("stty", strArgs)
    objInfo.UseShellExecute = False
    objInfo.RedirectStandardError = True
    Using objStty As Process = Process.Start(objInfo)
      objStty.StandardError.ReadToEnd()
      objStty.WaitForExit()
      If objStty.ExitCode <> 0 Then
        _lastError = ERROR_DEVICE_SETUP
        Return
      End If
    End Using

    Try
      _stream = New FileStream(strFile, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
    Catch ex As Exception
      _lastError = ERROR_DEVICE_SETUP
    End Try
  End Sub

  Public Sub Close()
    If _stream IsNot Nothing Then
      _stream.Dispose()
      _stream = Nothing
    End If
    _lastError = 0
  End Sub

  Public Sub WriteString(ByVal strData As String)
    If _stream Is Nothing Then
      _lastError = ERROR_PORT_NOT_OPEN
      Return
    End If
    Dim abData As Byte() = Text.Encoding.ASCII.GetBytes(strData & vbCr)
    _stream.Write(abData, 0, abData.Length)
    _stream.Flush()
    _lastError = 0
  End Sub

  ' The next line without its CR/LF, skipping empty lines; "" when nothing more arrives in time.
  Public Function ReadString() As String
    If _stream Is Nothing Then
      _lastError = ERROR_PORT_NOT_OPEN
      Return ""
    End If
    _lastError = 0
    Dim objLine As New Text.StringBuilder
    Do
      Dim iByte As Integer = _stream.ReadByte()
      If iByte < 0 Then Return objLine.ToString
      If iByte = 13 OrElse iByte = 10 Then
        If objLine.Length > 0 Then Return objLine.ToString
      Else
        objLine.Append(Chr(iByte))
      End If
    Loop
  End Function

  Public Sub Sleep(ByVal iMilliseconds As Integer)
    Threading.Thread.Sleep(iMilliseconds)
  End Sub

  Public Function GetErrorDescription(ByVal iError As Integer) As String
    Select Case iError
      Case 0 : Return "Success"
      Case ERROR_DEVICE_NOT_FOUND : Return "Device not found"
      Case ERROR_DEVICE_SETUP : Return "Device can't be set up or opened"
      Case ERROR_PORT_NOT_OPEN : Return "Port is not open"
      Case Else : Return "Unknown error"
    End Select
  End Function

End Class
