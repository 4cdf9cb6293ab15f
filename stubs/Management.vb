' Stand-in for WMI, which only Windows has: ManagementObjectSearcher lists this machine's USB
' serial ports, /dev/ttyUSB*, each as a Win32_PnPEntity named "USB Serial Port (<path>)".
Imports System.IO

Namespace Global.System.Management

    Public Class ManagementObjectSearcher
        Implements IDisposable

        ''' <summary>
        ''' The query is the one frmMain sends for entities named like "%USB Serial Port%".
        ''' </summary>
        Public Sub New(scope As String, queryString As String)
        End Sub

        Public Function [Get]() As List(Of ManagementObject)
            Dim ports As New List(Of ManagementObject)
            For Each path As String In Directory.GetFiles("/dev", "ttyUSB*")
                ports.Add(New ManagementObject("USB Serial Port (" & path & ")"))
            Next
            Return ports
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObject
        Private ReadOnly name As String

        Friend Sub New(name As String)
            Me.name = name
        End Sub

        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                If propertyName = "Name" Then Return name
                Return Nothing
            End Get
        End Property
    End Class
End Namespace
