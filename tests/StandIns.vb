''' <summary>
''' Stand-in modems behind pseudo-terminals in a temporary DEVICE_ROOT: COM1 and the named
''' devices Modem-A and Modem-B. Dispose stops every process that was started here.
''' </summary>
Public Class StandIns
  Implements IDisposable

  Public Shared ReadOnly Output As String = AppDomain.CurrentDomain.BaseDirectory
  Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
  Private ReadOnly _processes As New List(Of Process)

  Public Sub New()
    Directory.CreateDirectory(Path.Combine(Root, "serial/by-id"))
    For Each strFile As String In {"ttyS0", "serial/by-id/Modem-A", "serial/by-id/Modem-B"}
      Dim strLink As String = Path.Combine(Root, strFile)
      Start("socat", "PTY,link=" & strLink & ",raw,echo=0 EXEC:""mono " & Path.Combine(Output, "Modem.exe") & """")
      Dim dtEnd As Date = Now.AddSeconds(10)
      Do Until File.Exists(strLink) OrElse Now > dtEnd
        Threading.Thread.Sleep(50)
      Loop
    Next
  End Sub

  ' Starts a process with DEVICE_ROOT set to this Root; Dispose stops it.
  Public Function Start(strFile As String, strArguments As String) As Process
    Dim objInfo As New ProcessStartInfo(strFile, strArguments)
    objInfo.UseShellExecute = False
    objInfo.RedirectStandardInput = True
    objInfo.RedirectStandardOutput = True
    objInfo.EnvironmentVariables("DEVICE_ROOT") = Root
    Dim objProcess As Process = Process.Start(objInfo)
    _processes.Add(objProcess)
    Return objProcess
  End Function

  Public Sub Dispose() Implements IDisposable.Dispose
    For Each objProcess As Process In _processes
      ' SIGTERM lets the site's start script stop the servers that it started.
      If Not objProcess.HasExited Then Process.Start("kill", objProcess.Id.ToString).WaitForExit()
      objProcess.WaitForExit()
    Next
    Directory.Delete(Root, True)
  End Sub

End Class
