' Stand-in for a modem, which can't be had here. Started behind a pseudo-terminal by socat, it
' reads commands ending in CR from standard input and answers each with the command and OK.

Module Modem

  Sub Main()
    Dim strCommand As String = ""
    Dim iChar As Integer = Console.In.Read()
    Do While iChar >= 0
      If iChar = 13 Then
        Console.Out.Write(strCommand & vbCrLf & "OK" & vbCrLf)
        Console.Out.Flush()
        strCommand = ""
      Else
        strCommand &= ChrW(iChar)
      End If
      iChar = Console.In.Read()
    Loop
  End Sub

End Module
