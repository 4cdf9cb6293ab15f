' Stand-in for System.IO.Ports.SerialPort, whose Mono version cannot open a pseudo-terminal:
' the members frmMain uses, on the port's device file. A reader thread gathers what arrives and
' raises DataReceived, as the driver does.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports Mono.Unix.Native

Namespace Global.System.IO.Ports

    Public Class SerialDataReceivedEventArgs
        Inherits EventArgs
    End Class

    Public Class SerialPort
        Inherits Component

        Private input As FileStream
        Private output As FileStream
        Private ReadOnly received As New List(Of Byte)

        Public Property PortName As String = "COM1"
        Public Property BaudRate As Integer = 9600
        Public Property Encoding As System.Text.Encoding = System.Text.Encoding.ASCII

        Public Event DataReceived(sender As Object, e As SerialDataReceivedEventArgs)
        Public Event ErrorReceived As SerialErrorReceivedEventHandler
        Public Event PinChanged As SerialPinChangedEventHandler

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return input IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property BytesToRead As Integer
            Get
                SyncLock received
                    Return received.Count
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Every write is flushed at once, so nothing waits to be sent.
        ''' </summary>
        Public ReadOnly Property BytesToWrite As Integer
            Get
                Return 0
            End Get
        End Property

        Public Sub Open()
            ' Unbuffered, so that a read hands on what has arrived instead of waiting for more.
            input = New FileStream(PortName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
            output = New FileStream(PortName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
            Dim reader As New Thread(AddressOf Receive)
            reader.IsBackground = True
            reader.Start(input)
        End Sub

        ''' <summary>
        ''' Polls rather than blocks in Read, so that the thread of a closed port ends instead of
        ''' taking what arrives for the port opened after it.
        ''' </summary>
        Private Sub Receive(port As Object)
            Dim stream As FileStream = CType(port, FileStream)
            Dim waiting() As Pollfd = {New Pollfd() With {.fd = stream.SafeFileHandle.DangerousGetHandle().ToInt32(), .events = PollEvents.POLLIN}}
            Dim chunk(255) As Byte
            Dim count As Integer
            Do While stream Is input
                If Syscall.poll(waiting, 1, 100) < 1 Then Continue Do
                Try
                    count = stream.Read(chunk, 0, chunk.Length)
                Catch ex As Exception
                    count = 0
                End Try
                If count = 0 Then Exit Do
                SyncLock received
                    received.AddRange(chunk.Take(count))
                End SyncLock
                RaiseEvent DataReceived(Me, New SerialDataReceivedEventArgs())
            Loop
        End Sub

        Public Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
            SyncLock received
                count = Math.Min(count, received.Count)
                received.CopyTo(0, buffer, offset, count)
                received.RemoveRange(0, count)
            End SyncLock
            Return count
        End Function

        Public Sub Write(buffer() As Byte, offset As Integer, count As Integer)
            output.Write(buffer, offset, count)
            output.Flush()
        End Sub

        Public Sub DiscardInBuffer()
            SyncLock received
                received.Clear()
            End SyncLock
        End Sub

        Public Sub Close()
            If input Is Nothing Then Return
            input.Dispose()
            output.Dispose()
            input = Nothing
            DiscardInBuffer()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
