Imports System.Diagnostics
Imports System.IO

''' <summary>
''' socat's pty pair with /dev/ttyUSB0 at one end and the dongle stand-in at the other: Type sends
''' a unit's message through it, Sent lists the commands that the program has sent the dongle.
''' </summary>
Public Class DongleLink
    Implements IDisposable

    Public Const Address As String = "00:1a:7d:da:71:13"
    Private Const Port As String = "/dev/ttyUSB0"
    Private ReadOnly otherEnd As String = Path.Combine(Path.GetTempPath(), "talrorio-dongle")
    Private ReadOnly socat As Process
    Private ReadOnly dongle As Process
    Private ReadOnly received As New List(Of String)

    ''' <summary>
    ''' Links the dongle stand-in; where unanswered is given, commands that start with it get no reply.
    ''' </summary>
    Public Sub New(Optional unanswered As String = "")
        socat = Process.Start("socat", "pty,raw,echo=0,link=" & Port & " pty,raw,echo=0,link=" & otherEnd)
        App.WaitFor(Function() File.Exists(Port) AndAlso File.Exists(otherEnd))
        Dim dongleExe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Dongle.exe")
        dongle = Process.Start(New ProcessStartInfo("mono", """" & dongleExe & """ " & otherEnd & " " & Address & " " & unanswered) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        AddHandler dongle.OutputDataReceived, Sub(sender, e)
                                                  SyncLock received
                                                      If e.Data IsNot Nothing Then received.Add(e.Data)
                                                  End SyncLock
                                              End Sub
        dongle.BeginOutputReadLine()
    End Sub

    Public Sub Type(message As String)
        dongle.StandardInput.WriteLine(message)
        dongle.StandardInput.Flush()
    End Sub

    Public Function Sent() As String()
        SyncLock received
            Return received.ToArray()
        End SyncLock
    End Function

    ''' <summary>
    ''' The payloads of the program's AT+SRSPPSND commands, the messages to the units.
    ''' </summary>
    Public Function Replies() As String()
        Return Sent().Where(Function(command) command.StartsWith("AT+SRSPPSND=1,""")).Select(Function(command) command.Substring(15, command.Length - 16)).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        dongle.Kill()
        socat.Kill()
        socat.WaitForExit()
        File.Delete(Port)
        File.Delete(otherEnd)
    End Sub
End Class
