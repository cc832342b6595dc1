Imports ACOMPORTLib

Public Class WebForm1
  Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

  'This call is required by the Web Form Designer.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

  End Sub

  Private designerPlaceholderDeclaration As System.Object

  Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
    'CODEGEN: This method call is required by the Web Form Designer
    'Do not modify it using the code editor.
    InitializeComponent()
  End Sub

#End Region

  Public _objComPort As ComPort

  Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    'Put user code to initialize the page here
    ' setup baudrates to list
    Dim astrBaudRates As String() = { _
      "Default", "110", "300", "600", "1200", "2400", _
      "4800", "9600", "14400", "19200", "38400", "56000", _
      "57600", "115200"}

    ' A new port object is made on every request, postbacks included, because the page object does
    ' not survive between requests. Submit_Click depends on Load running first to set it.
    _objComPort = New ComPort
    _objComPort.HardwareFlowControl = _objComPort.asFLOWCONTROL_DEFAULT
    _objComPort.SoftwareFlowControl = _objComPort.asFLOWCONTROL_DISABLE

    ' This is executed if the page is a intial load (i.e.not a post back with a button click event)
    ' This prevents the control lists being repopulated with each round trip to the web server
    If Not IsPostBack Then


      ' fill combo boxes with values
      _ctlDevice.Items.Clear()
      Dim iCnt As Integer

      ' Add device names
      For iCnt = 0 To _objComPort.GetDeviceCount - 1
        ' Device names reported by the component come first, then COM1 to COM8.
        _ctlDevice.Items.Add(_objComPort.GetDevice(iCnt))
      Next

      ' Add COM1 - COM8 as a string
      For iCnt = 1 To 8
        _ctlDevice.Items.Add("COM" + iCnt.ToString)
      Next


      _ctlBaudrate.Items.Clear()
      For Each strBaud As String In astrBaudRates
        _ctlBaudrate.Items.Add(strBaud)
      Next

      _ctlCommand.Text = "ATI0"

    End If


  End Sub

  Private Sub Submit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ctlSubmit.Click

    Dim iResult As Integer
    Dim strResponse As String

    _ctlResponse.Text = ""

    ' The selected item's text becomes the device name.
    _objComPort.Device = _ctlDevice.SelectedItem.Text
    If _ctlBaudrate.SelectedItem.Text = "Default" Then
      ' "Default" is sent to the component as baud rate 0.
      _objComPort.BaudRate = 0
    Else
      _objComPort.BaudRate = Int32.Parse(_ctlBaudrate.SelectedItem.Value)
    End If

    _objComPort.Open()

    ' If Open fails, its error code skips the write and read and becomes the shown result.
    iResult = _objComPort.LastError
    If iResult = 0 Then
      iResult = WriteCommand(_ctlCommand.Text)
    End If


    If iResult = 0 Then
      iResult = ReadResponse(strResponse)
    End If


    ' Runs whichever step failed, so the port is closed before the result is shown.
    _objComPort.Close()

    _ctlResult.Text = iResult.ToString + ": " + _objComPort.GetErrorDescription(iResult)
    _ctlResponse.Text = strResponse

    _objComPort.Close()

  End Sub

  Private Function WriteCommand(ByVal strCommand) As Integer


    _objComPort.WriteString(strCommand)

    Return _objComPort.LastError


  End Function

  Private Function ReadResponse(ByRef strResponse) As Integer

    Dim strLine As String

    strResponse = ""

    ' The loop stops at the first empty read, so this pause comes before reading starts.
    _objComPort.Sleep(200)

    Do
      strLine = _objComPort.ReadString
      If strLine <> "" Then
        ' Every line gets a leading line break. For example, "ATI0" then "OK" becomes CRLF,
        ' "ATI0", CRLF, "OK".
        strResponse = strResponse & vbCrLf & strLine
      End If
    Loop Until _objComPort.LastError <> 0 Or strLine = ""

    Return _objComPort.LastError

  End Function


End Class
