Public Class QueryDeviceTests
  Implements IClassFixture(Of StandIns)

  Private ReadOnly _standIns As StandIns

  Public Sub New(objStandIns As StandIns)
    _standIns = objStandIns
  End Sub

  ' Runs QueryDevice under Mono, answers its prompts with the given lines and returns what it printed.
  Private Function Run(ParamArray astrInput As String()) As String
    Dim objProgram As Process = _standIns.Start("mono", Path.Combine(StandIns.Output, "QueryDevice.exe"))
    objProgram.StandardInput.Write(String.Join(vbLf, astrInput) & vbLf)
    objProgram.StandardInput.Close()
    Dim strOutput As String = objProgram.StandardOutput.ReadToEnd()
    objProgram.WaitForExit()
    Return strOutput.Replace(vbCr, "")
  End Function

  <Fact>
  Public Sub QueriesCom1AtChosenBaudRate()
    Dim strOutput As String = Run("1", "fast", "9600", "ATI0", "QUIT")
    Assert.Matches("(Enter baudrate .*\n  > ){2}Open", strOutput)
    Assert.Matches("(?s)Open, result: 0 \(.+\)\n.*  <- ATI0\n  <- OK\n.*Close, result: 0 \(.+\)\nReady\.", strOutput)
  End Sub

  <Fact>
  Public Sub AsksAgainPastTheMenuThenQueriesNamedDevice()
    Dim strOutput As String = Run("", "x", "11", "10", "ATI0", "QUIT")
    Assert.Matches("  9: Modem-A\n  10: Modem-B\n(  > ){4}  Selected device: Modem-B", strOutput)
    Assert.DoesNotContain("baudrate", strOutput)
    Assert.Matches("  <- ATI0\n  <- OK", strOutput)
  End Sub

  <Fact>
  Public Sub ReportsOpenErrorOfPortWithoutDevice()
    Dim strOutput As String = Run("2", "")
    Assert.Matches("Open, result: [1-9][0-9]* \(.+\)\nReady\.", strOutput)
    Assert.DoesNotContain("Close, result", strOutput)
  End Sub

End Class
