Imports System.Threading.Thread

Module QueryDevice

    Sub Main()

        Dim cp As New ACOMPORTLib.ComPort
        Dim strBaudRate As String = ""


        cp.Device = AskDevice(cp)

        If cp.Device.Substring(0, 3) = "COM" Then
            ' An empty entry becomes 0, which the prompt describes as the default baud rate. Any
            ' other entry that is no number asks again.
            Do
                strBaudRate = Ask("Enter baudrate (empty string means: default baudrate):", True)
                If strBaudRate = "" Then strBaudRate = "0"
            Loop Until Integer.TryParse(strBaudRate, cp.BaudRate)
        End If

        cp.Open()
        System.Console.WriteLine("Open, result: " & cp.LastError.ToString & " (" & cp.GetErrorDescription(cp.LastError) & ")")

        ' Commands are only sent, and Close only called, when Open reported no error.
        If cp.LastError = 0 Then
            'Device opened, send query command:
            Call ReadResponse(cp)

            Do While (WriteCommand(cp))
                Call ReadResponse(cp)
            Loop

            cp.Close()

            System.Console.WriteLine("Close, result: " & cp.LastError.ToString & " (" & cp.GetErrorDescription(cp.LastError) & ")")
        End If


        System.Console.WriteLine("Ready.")

        ' Keep the console output visible before the program exits.
        Sleep(3000)

    End Sub

    Private Function AskDevice(ByVal objComport As Object) As String

        Dim i As Integer
        Dim iDevice As Integer
        Dim iSel As Integer
        Dim strDeviceSel As String = ""
        Dim strDevice As String = ""

        Console.WriteLine("Select a device: ")

        ' List COM ports: 
        For i = 1 To 8
            System.Console.WriteLine("  " + i.ToString + ": COM" + i.ToString)
        Next i

        ' After this loop, iDevice equals GetDeviceCount, which the selection check below relies
        ' on.
        For iDevice = 0 To objComport.GetDeviceCount() - 1
            ' The For loop leaves i at 9, so extra devices are numbered from 9 upward. With
            ' two devices, they show as 9 and 10.
            System.Console.WriteLine("  " + (i + iDevice).ToString() + ": " + objComport.GetDevice(iDevice).ToString)
        Next iDevice


        Do While strDevice = ""

            System.Console.Write("  > ")
            strDeviceSel = System.Console.ReadLine()

            ' Numbers below i map to COMn. Numbers from i to i + iDevice - 1 map to device index
            ' (number - i). Any other number, or an entry that is no number, leaves strDevice
            ' empty, so the prompt repeats.
            If Not Integer.TryParse(strDeviceSel, iSel) Then
            ElseIf iSel < i Then
                strDevice = "COM" + iSel.ToString
            ElseIf iSel < i + iDevice Then
                strDevice = objComport.GetDevice(iSel - i)
            End If

        Loop

        System.Console.WriteLine("  Selected device: " & strDevice & vbCrLf)

        AskDevice = strDevice

    End Function

    Private Function Ask(ByVal strTitle As Object, ByVal bAllowEmpty As Object) As String
        'Displays a prompt & gets keyboard input

        Dim input As String = ""
        Dim output As String = ""

        System.Console.WriteLine(strTitle)

        'Get input
        Do
            System.Console.Write("  > ")
            input = System.Console.ReadLine
            If input.Length > 0 Then output = input
        Loop Until output <> "" Or bAllowEmpty

        'Return value
        Ask = output

    End Function

    Private Sub ReadResponse(ByVal objComport As Object)
        ' read data from incoming buffer. (with strings)

        Dim strResponse As String = "notempty"
        ' Pause first so the reply has time to arrive.
        objComport.Sleep(200)

        'Read data & output
        Do While strResponse <> ""
            strResponse = CStr(objComport.ReadString)
            If strResponse <> "" Then
                System.Console.WriteLine("  <- " & strResponse)
            End If
        Loop

    End Sub

    Private Function WriteCommand(ByVal objComport As Object) As Boolean

        Dim strCommand As String

        System.Console.Write("Enter command (enter QUIT to stop the program):" & vbCrLf & "  > ")
        strCommand = System.Console.ReadLine

        ' QUIT is also sent to the device before the loop stops.
        objComport.WriteString(strCommand)

        If strCommand = "QUIT" Then
            WriteCommand = False
        Else
            WriteCommand = True
        End If

    End Function


End Module
