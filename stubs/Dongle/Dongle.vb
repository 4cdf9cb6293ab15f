' Stand-in for the Bluetooth dongle and the units beyond it, run on the other end of a socat pty
' pair whose first end is /dev/ttyUSB0. It answers frmMain's AT handshake, sends each line typed on
' its input to the program as a unit's message, prints every command the program sends, and
' acknowledges each firmware packet as a unit does. It ends at the end of its input. Given a third
' argument, it leaves the commands that start with it unanswered, as a dongle that stops answering.
' Usage: mono Dongle.exe <pty> <Bluetooth address> [unanswered command]
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Module Dongle
    Private output As FileStream

    Sub Main(args() As String)
        Dim port As New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        output = New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
        Dim units As New Thread(AddressOf Type_Messages)
        units.IsBackground = True
        units.Start()

        Dim command As New StringBuilder()
        Dim received As Integer = port.ReadByte()
        Do While received >= 0
            If received = 13 Then
                Console.WriteLine(command.ToString())
                If args.Length < 3 OrElse Not command.ToString().StartsWith(args(2)) Then Answer(command.ToString(), args(1))
                command.Clear()
            Else
                command.Append(ChrW(received))
            End If
            received = port.ReadByte()
        Loop
    End Sub

    Private Sub Type_Messages()
        Dim line As String = Console.ReadLine()
        Do While line IsNot Nothing
            Send("+SRSPP_DATA: " & line)
            line = Console.ReadLine()
        Loop
        Environment.Exit(0)
    End Sub

    Private Sub Answer(command As String, address As String)
        If command.StartsWith("AT+SRBTNAME?") Then
            Send("+SRBTNAME: ""HYGEA-DONGLE""" & vbCrLf & "OK")
        ElseIf command.StartsWith("AT+FMI") Then
            Send("+FMI: SIERRA WIRELESS" & vbCrLf & "OK")
        ElseIf command.StartsWith("AT+SRBTADDR?") Then
            Send("+SRBTADDR: """ & address & """" & vbCrLf & "OK")
        ElseIf command.StartsWith("AT+SRSPPSND=") Then
            ' A firmware packet, "<nnnn>,<count>,<data>", is acknowledged on its channel.
            Dim packet As Match = Regex.Match(command, "^AT\+SRSPPSND=([^,]*),""\d{4},\d{4},")
            If packet.Success Then Send("+SRSPP_DATA: " & packet.Groups(1).Value & ",ACK")
        ElseIf command.StartsWith("AT+") Then
            Send("OK")
        End If
    End Sub

    Private Sub Send(text As String)
        Dim bytes() As Byte = Encoding.Default.GetBytes(text & vbCrLf)
        SyncLock output
            output.Write(bytes, 0, bytes.Length)
            output.Flush()
        End SyncLock
    End Sub
End Module
