' Runs the main window of a desktop tool that finds a Bluetooth serial dongle, takes cycle and
' system records from units over it, stores them in a Jet database, and shows, prints and serves
' firmware updates for them. On first show it adds a DateTime column new_timestamp to both record
' tables and fills it, then loads the last week of cycles and starts Find_Dongle on a background
' thread. Find_Dongle polls USB serial ports every five seconds. Once a port answers the AT
' handshake, it sets isRun and starts Receive_Data and Protocol. Receive_Data copies incoming
' bytes into the shared buf under bufLock and wakes Protocol, which splits buf into
' newline-terminated lines and hands each recognised request to the UI thread with BeginInvoke.
' The grids, the detail window and the printed page all find a record again by serial,
' minute-precision timestamp and cycle number.
Imports System.IO
Imports System.Threading
Imports System.Text
Imports System.Data.OleDb
Imports System.Management

Public Class frmMain
    Const MAJOR As Integer = 2
    Const MINOR As Integer = 1
    Const REVISION As Integer = 0
    Const BETA As Boolean = False

    ''' <summary>
    ''' 3.937008 is 100 divided by 25.4, the number of hundredths of an inch in one millimetre,
    ''' which matches the default hundredth-inch unit of the print page Graphics used in
    ''' PrintDocument_PrintPage.
    ''' </summary>
    Const PointsPerMM As Single = 3.937008
    ''' <summary>
    ''' The database file name is appended to this path in connectionString, so the trailing
    ''' backslash is needed.
    ''' </summary>
    Public commonAppFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Telnomex\Validation Suite\"
    ''' <summary>
    ''' Each database method builds its own OleDbConnection from this string, opens it for one
    ''' operation and closes it, so no connection is held between calls.
    ''' </summary>
    Dim connectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & commonAppFolder & "telnomex.mdb;Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"

    ''' <summary>
    ''' COM port names found by the WMI query in Find_Dongle, rebuilt with ReDim Preserve on each
    ''' scan; a scan that finds fewer ports shrinks the array to the new count.
    ''' </summary>
    Dim gSerialPorts() As String
    ''' <summary>
    ''' Becomes True only when the handshake steps in Find_Dongle succeed; while it is True,
    ''' Find_Dongle stops probing ports and only refreshes gSerialPorts.
    ''' </summary>
    Dim gDongleDetected As Boolean = False
    Dim gRxData As String = ""
    Dim gTxBuf(0) As Byte
    ''' <summary>
    ''' Maps the numeric unit code stored in the database to display text; it has 101 slots, and
    ''' only indexes 0 and 1 are filled in frmMain_Load.
    ''' </summary>
    Dim modelLUT(100) As String
    ''' <summary>
    ''' Maps status codes to text, with 0 to 9 filled in frmMain_Load; dataGrid_CellFormatting
    ''' colours rows by comparing against the PASS text at index 0.
    ''' </summary>
    Dim statusLUT(10) As String

    ''' <summary>
    ''' Find_Dongle sets this for the length of each scan pass and clears it before its five-second
    ''' sleep; frmMain_FormClosing waits for it to clear so the port is not closed in the middle of
    ''' a handshake.
    ''' </summary>
    Dim doingBluetooth As Boolean = False
    ''' <summary>
    ''' Manual-reset gate. Find_Dongle sets it before starting the worker threads, Receive_Data and
    ''' Protocol loop only while a zero-timeout WaitOne on it returns True, and FormClosing resets
    ''' it.
    ''' </summary>
    Dim isRun As New ManualResetEvent(False)
    ''' <summary>
    ''' Holds bytes received but not yet split into lines; Receive_Data appends to it and Protocol
    ''' removes from it, both inside bufLock.
    ''' </summary>
    Dim buf As New List(Of Byte)
    Dim bufLock As New Object()
    ''' <summary>
    ''' Auto-reset signal from SerialPort_DataReceived to Receive_Data. Several Sets before one wait
    ''' collapse into a single release, which is harmless because Receive_Data reads everything
    ''' available.
    ''' </summary>
    Dim receiveEvent As New AutoResetEvent(False)
    Dim receiveThread As Thread
    ''' <summary>
    ''' Auto-reset signal from Receive_Data to Protocol, raised after new bytes are appended to buf.
    ''' </summary>
    Dim procprotoEvent As New AutoResetEvent(False)
    Dim procprotoThread As Thread
    ''' <summary>
    ''' All three threads are created in frmMain_Shown. Only connectThread starts there; the other
    ''' two start from Find_Dongle once a dongle answers.
    ''' </summary>
    Dim connectThread As Thread
    ''' <summary>
    ''' Firmware state, set by btnOpenFile_Click and read by the FW? and FW# handlers in Protocol:
    ''' the file path, an availability flag, and the nine header characters that hold the version
    ''' and beta flag.
    ''' </summary>
    Dim gFwFile As String = ""
    Dim gFwAvailable As Boolean = False
    Dim gFwVersion As String = ""
    ''' <summary>
    ''' Protocol sets this to True when an ACK line arrives during a download; the FW# handler
    ''' clears it before each packet and then waits for it.
    ''' </summary>
    Dim gMsgSent As Boolean = False
    ''' <summary>
    ''' While this is True, Protocol dispatches no requests and only watches for ACK lines, so a
    ''' second FW# cannot start a parallel download.
    ''' </summary>
    Dim gDownloadInProgress As Boolean = False
    ''' <summary>
    ''' Holds seventeen characters taken from the AT+SRBTADDR? reply; it is shown upper-cased in
    ''' lblDongle.
    ''' </summary>
    Dim gMacAddress As String = ""
    ''' <summary>
    ''' Public; the PAIR? handler fills it with the model text and serial just before showing
    ''' frmPairRequest as a dialog.
    ''' </summary>
    Public sModelInfo As String = ""
    ' Figure out if a firmware update file is available
    Private Sub btnOpenFile_Click(sender As Object, e As EventArgs) Handles btnOpenFile.Click
        ' Using disposes the dialog afterwards; Cancel leaves the previous firmware selection in
        ' place.
        Using openfiledialog As New OpenFileDialog
            openfiledialog.Title = "Open firmware update file"
            openfiledialog.Filter = "Telnomex Firmware Update|*.qfu"
            If openfiledialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                ' gFwAvailable stays True once any file is picked; later picks only replace the
                ' path and the header fields.
                gFwFile = openfiledialog.FileName
                gFwAvailable = True

                ' Display the file name to the user
                lblFileName.Text = Mid(gFwFile, (InStrRev(gFwFile, Path.DirectorySeparatorChar) + 1))

                ' Only the first 32 characters are read, and every header field used below lies
                ' within that range.
                Dim buf(31) As Char
                ' open and read the update file
                Using sr As New StreamReader(gFwFile)
                    ' StreamReader decodes the file as text, so buf holds characters, not raw
                    ' bytes; for a short file, ReadBlock can fill fewer than 32 slots and the rest
                    ' stay as null characters.
                    sr.ReadBlock(buf, 0, 32)
                End Using

                ' get the version number
                gFwVersion = ""
                ' Characters 10 through 18 form a nine-character field, and the FW? reply sends
                ' all nine.
                For i As Integer = 10 To 18
                    gFwVersion = gFwVersion & buf(i)
                Next
                ' Only the first eight characters are shown, and a ninth character of 1 adds the
                ' beta suffix; for example, a field of 12345678 followed by 1 is shown as 12345678
                ' beta.
                lblVersion.Text = Mid(gFwVersion, 1, 8)
                If Mid(gFwVersion, 9, 1) = "1" Then lblVersion.Text = lblVersion.Text & " beta"

                ' get the date of the current firmware update file
                lblDate.Text = buf(4) & buf(5) & "/" & buf(6) & buf(7) & "/" & buf(8) & buf(9)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Clicking the form background or the logo clears both grids and disables both print buttons,
    ''' so printing needs a fresh row click through dataGrid_CellClick.
    ''' </summary>
    Private Sub Deselect_Grid_Click(sender As Object, e As EventArgs) Handles Me.Click, formLogo.Click
        liveDataGrid.ClearSelection()
        btnLivePrint.Enabled = False
        archiveDataGrid.ClearSelection()
        btnArchivePrint.Enabled = False
    End Sub

    ''' <summary>
    ''' Fills the lookup tables that turn database codes into text; it runs before frmMain_Shown,
    ''' the first code that reads them.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' With the designer title this gives "TalroRio V2.1.0".
        Me.Text = Me.Text & " V" & MAJOR.ToString() & "." & MINOR.ToString() & "." & REVISION.ToString

        modelLUT(0) = "N/A"
        modelLUT(1) = "HYGEA D3NTAL"

        statusLUT(0) = "PASS"
        statusLUT(1) = "FAIL - USER ABORT"
        statusLUT(2) = "FAIL - LID OPENED"
        statusLUT(3) = "FAIL - WATER LOW"
        statusLUT(4) = "FAIL - WATER TEMP."
        statusLUT(5) = "FAIL - HEATER TEMP."
        statusLUT(6) = "FAIL - UNIT TEMP."
        statusLUT(7) = "FAIL - THERMO. FAIL"
        statusLUT(8) = "FAIL - SONICS LOW"
        statusLUT(9) = "FAIL - POWER OFF"
    End Sub

    ''' <summary>
    ''' Upgrades the database first, then builds the worker threads and the first grid view; this
    ''' order matters because Update_View filters on new_timestamp.
    ''' </summary>
    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The connection and command are closed and disposed by hand, on both the error path and
        ' the normal path below, rather than with Using.
        Dim updateCon As New OleDbConnection
        updateCon.ConnectionString = connectionString
        Dim updateCmd As OleDbCommand = updateCon.CreateCommand

        Try
            updateCon.Open()

            ' check if time update cols exist, if not create them and populate
            Dim tbl As DataTable = updateCon.GetSchema("COLUMNS")
            ' The inner Try only makes sure tbl is disposed; errors still reach the outer Catch,
            ' which ends the application.
            Try
                ' iterate through table schema using OleDb, find our new col in system_records table
                Dim iRows() As DataRow = tbl.Select("TABLE_NAME='system_records' AND COLUMN_NAME='new_timestamp'")
                ' The check looks only at whether the column exists, so for each table the copy
                ' runs on the first start that finds the column missing; later starts skip the
                ' whole block.
                If iRows.Length = 0 Then
                    '  col doesn't exist: add it
                    updateCmd.CommandText = "ALTER TABLE system_records ADD COLUMN new_timestamp DateTime"
                    updateCmd.ExecuteNonQuery()
                    '  recover data
                    updateCmd.CommandText = "SELECT ID, [timestamp] FROM system_records ORDER BY ID ASC;"
                    ' Dimension 0 picks ID text or timestamp text, and dimension 1 is the record
                    ' number, because ReDim Preserve can grow only the last dimension.
                    Dim idTimestamp(1, 0) As String
                    Dim size As Long = 0
                    Dim index As Long
                    Dim tempTimestamp As String
                    Dim timestamp As Long
                    Using iReader As OleDbDataReader = updateCmd.ExecuteReader()
                        Do While iReader.Read()
                            ' The array grows by one record per read; an empty table leaves size
                            ' at 0, and the update loop then does not run.
                            ReDim Preserve idTimestamp(1, size)
                            idTimestamp(0, size) = iReader(0).ToString
                            ' The old timestamp is read as a Long, so any leading zero in its
                            ' ten-digit form has been lost; a nine-digit value is one example.
                            timestamp = iReader(1)
                            ' D10 pads the number back to ten digits, so a nine-digit value
                            ' regains its leading zero.
                            idTimestamp(1, size) = timestamp.ToString("D10")
                            size = size + 1
                        Loop
                    End Using
                    For index = 0 To size - 1
                        ' The ten digits are read as two-digit groups: the first group plus 2000
                        ' gives the year, followed by month, day, hour and minute, with seconds
                        ' always 0.
                        tempTimestamp = idTimestamp(1, index)
                        ' convert to native DateTime object
                        Dim newTimestamp As New DateTime(CShort(Mid(tempTimestamp, 1, 2)) + 2000, CShort(Mid(tempTimestamp, 3, 2)), CShort(Mid(tempTimestamp, 5, 2)), CShort(Mid(tempTimestamp, 7, 2)), CShort(Mid(tempTimestamp, 9, 2)), 0)
                        ' write back into database with original ID
                        updateCmd.CommandText = "UPDATE system_records SET new_timestamp=#" & newTimestamp.ToString("MM/dd/yyyy HH:mm", System.Globalization.CultureInfo.InvariantCulture) & "# WHERE ID=" & idTimestamp(0, index) & ";"
                        ' The date is written as a #MM/dd/yyyy HH:mm# literal formatted with the
                        ' invariant culture, so the text does not depend on regional settings; the
                        ' ID text is inserted unquoted.
                        updateCmd.ExecuteNonQuery()
                    Next
                End If

                '  do the same for cycle_records
                iRows = tbl.Select("TABLE_NAME='cycle_records' AND COLUMN_NAME='new_timestamp'")
                ' Repeats the system_records steps for cycle_records; a change to one block must
                ' be copied to the other.
                If iRows.Length = 0 Then
                    '  col doesn't exist, add it
                    updateCmd.CommandText = "ALTER TABLE cycle_records ADD COLUMN new_timestamp DateTime"
                    updateCmd.ExecuteNonQuery()
                    '  recover data
                    updateCmd.CommandText = "SELECT ID, [timestamp] FROM cycle_records ORDER BY ID ASC;"
                    Dim idTimestamp(1, 0) As String
                    Dim size As Long = 0
                    Dim index As Long
                    Dim tempTimestamp As String
                    Dim timestamp As Long
                    Using iReader As OleDbDataReader = updateCmd.ExecuteReader()
                        Do While iReader.Read()
                            ReDim Preserve idTimestamp(1, size)
                            idTimestamp(0, size) = iReader(0).ToString
                            timestamp = iReader(1)
                            idTimestamp(1, size) = timestamp.ToString("D10")
                            size = size + 1
                        Loop
                    End Using

                    For index = 0 To size - 1
                        tempTimestamp = idTimestamp(1, index)
                        ' convert to native DateTime object
                        Dim newTimestamp As New DateTime(CShort(Mid(tempTimestamp, 1, 2)) + 2000, CShort(Mid(tempTimestamp, 3, 2)), CShort(Mid(tempTimestamp, 5, 2)), CShort(Mid(tempTimestamp, 7, 2)), CShort(Mid(tempTimestamp, 9, 2)), 0)
                        ' write back into database with original ID
                        updateCmd.CommandText = "UPDATE cycle_records SET new_timestamp=#" & newTimestamp.ToString("MM/dd/yyyy HH:mm", System.Globalization.CultureInfo.InvariantCulture) & "# WHERE ID=" & idTimestamp(0, index) & ";"
                        updateCmd.ExecuteNonQuery()
                    Next
                End If
            Finally
                tbl.Dispose()
            End Try

        Catch ex As Exception
            ' Any database failure at startup is reported and the application exits; Exit Sub
            ' keeps the threads below from being created.
            MsgBox("DATABASE ERROR" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Validation Suite")
            If updateCon.State = ConnectionState.Open Then
                updateCon.Close()
            End If
            updateCon.Dispose()
            updateCmd.Dispose()
            Application.Exit()
            Exit Sub
        End Try

        updateCon.Close()
        updateCon.Dispose()
        updateCmd.Dispose()

        ' The threads are background threads, so they do not keep the process alive after the form
        ' closes.
        Me.receiveThread = New Thread(AddressOf Receive_Data)
        Me.receiveThread.IsBackground = True

        Me.procprotoThread = New Thread(AddressOf Protocol)
        Me.procprotoThread.IsBackground = True

        Me.connectThread = New Thread(AddressOf Find_Dongle)
        Me.connectThread.IsBackground = True
        ' Only the dongle search starts now. receiveThread and procprotoThread start in
        ' Find_Dongle after a successful handshake, because a Thread object can be started only
        ' once.
        Me.connectThread.Start()

        ' Runs on the UI thread, after the migration has created new_timestamp.
        Update_View()
    End Sub

    ''' <summary>
    ''' Shutdown order: wait for any scan pass to finish, stop the worker loops, then switch the
    ''' dongle's Bluetooth state off and close the port.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Pumps window messages while Find_Dongle is mid-pass, so the form keeps responding until
        ' the pass ends.
        While doingBluetooth
            My.Application.DoEvents()
        End While

        Try
            ' isRun is reset before the events are set. Receive_Data and Protocol then wake, find
            ' the zero-timeout WaitOne on isRun returning False, and leave their loops.
            Me.isRun.Reset()
            Me.receiveEvent.Set()
            Me.procprotoEvent.Set()
            ' Any exception in this block is swallowed by the empty Catch, which also skips the
            ' remaining steps, including closing the port.
            Me.receiveThread.Abort()
            Me.procprotoThread.Abort()
            Me.connectThread.Abort()
            If Me.serialPort.IsOpen Then
                Me.serialPort.DiscardInBuffer()
                ' AT+SRBTSTATE=0,0 is sent before the port closes; the busy loop below waits until
                ' BytesToWrite reaches 0 so that Close does not cut the command off.
                Dim command = Encoding.Default.GetBytes("AT+SRBTSTATE=0,0" & vbCr)
                Me.serialPort.Write(command, 0, command.Length)
                While Me.serialPort.BytesToWrite > 0
                End While
                serialPort.Close()
                serialPort.Dispose()
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Endless polling loop on connectThread: one scan pass, then five seconds of sleep.
    ''' </summary>
    Private Sub Find_Dongle()
        ' One buffer serves every handshake step. Each step clears it first so that text from an
        ' earlier reply cannot satisfy the next InStr check, because GetString decodes all 251
        ' bytes.
        Dim rxBuf(250) As Byte
        Dim response As String = ""
        Dim count As Int16

        ' check if serial port is a Hygea Dongle
        Do
            Me.doingBluetooth = True
            ' A full scan and handshake run only while no dongle is known.
            If gDongleDetected = False Then
                count = 0

                ' find available USB serial ports
                Try
                    ' Port names come from the WMI display names of USB serial devices, reduced by
                    ' GetStringInsideBrackets to the part in parentheses; a WMI failure is
                    ' swallowed and leaves count at 0, so no port is tried this pass.
                    Using mosearch As New ManagementObjectSearcher("root\cimv2", _
                        "SELECT * FROM Win32_PnPEntity WHERE Name LIKE '%USB Serial Port%'")

                        For Each mo As ManagementObject In mosearch.Get()
                            ReDim Preserve gSerialPorts(count)
                            gSerialPorts(count) = GetStringInsideBrackets(mo("Name").ToString().Trim())
                            count = count + 1
                        Next
                    End Using
                Catch ex As Exception

                End Try

                ' The baud rate is set while the port is closed, before any attempt to open it.
                Me.serialPort.BaudRate = 115200

                ' check for Hygea dongle on all reported USB serial ports
                If count > 0 Then
                    ' count is reused as the loop index; the loop runs to the end of gSerialPorts,
                    ' whose length equals the count just found.
                    For count = 0 To (gSerialPorts.Length - 1)
                        ' A port that is still open is reused without renaming, since PortName can
                        ' only be changed while the port is closed.
                        If Me.serialPort.IsOpen = False Then
                            Me.serialPort.PortName = gSerialPorts(count)
                            ' A port that can't be opened, such as one in use by another program,
                            ' stays closed and is passed over.
                            Try
                                Me.serialPort.Open()
                                Me.serialPort.DiscardInBuffer()
                            Catch ex As Exception

                            End Try
                        End If

                        If Me.serialPort.IsOpen Then
                            'check name

                            Me.serialPort.DiscardInBuffer()
                            ' Step 1 is the name query; the reply must contain the expected dongle
                            ' name.
                            Dim command = Encoding.Default.GetBytes("AT+SRBTNAME?" & vbCr)
                            Me.serialPort.Write(command, 0, command.Length)
                            ' This step waits a fixed 250 ms and then reads once whatever has
                            ' arrived; unlike the later steps, it does no extra polling.
                            Thread.Sleep(250)
                            If Me.serialPort.BytesToRead > 0 Then
                                Me.serialPort.Read(rxBuf, 0, Me.serialPort.BytesToRead)
                                response = System.Text.Encoding.ASCII.GetString(rxBuf)
                                ' Upper-casing the reply makes the match case-insensitive; a port
                                ' that answers with anything else is closed below, and the next
                                ' one is tried.
                                If InStr(response.ToUpper(), "HYGEA-DONGLE") <> 0 Then

                                    ' check module name
                                    response = ""
                                    System.Array.Clear(rxBuf, 0, rxBuf.Length)
                                    Me.serialPort.DiscardInBuffer()

                                    ' Step 2 asks for module information; the reply must contain
                                    ' the expected module text.
                                    command = Encoding.Default.GetBytes("AT+FMI" & vbCr)
                                    Me.serialPort.Write(command, 0, command.Length)
                                    Thread.Sleep(250)

                                    ' Waits up to 500 ms more for the first byte, then reads only what
                                    ' has arrived so far. With no reply the response stays empty and
                                    ' the check fails.
                                    For wait As Integer = 0 To 500 Step 5
                                        If Me.serialPort.BytesToRead > 0 Then
                                            Me.serialPort.Read(rxBuf, 0, Me.serialPort.BytesToRead)
                                            response = System.Text.Encoding.ASCII.GetString(rxBuf)
                                            Exit For
                                        End If
                                        Thread.Sleep(5)
                                    Next
                                    If InStr(response.ToUpper(), "SIERRA") <> 0 Then

                                        ' set to bluetooth
                                        response = ""
                                        System.Array.Clear(rxBuf, 0, rxBuf.Length)
                                        Me.serialPort.DiscardInBuffer()

                                        ' Step 3 sends AT+SRBTSYSTEM=2. A reply containing 916
                                        ' leads to AT+SRBTSYSTEM=1, which must answer OK;
                                        ' otherwise this first reply must itself contain OK.
                                        ' Either way, gDongleDetected is set here, and later steps
                                        ' can clear it again.
                                        command = Encoding.Default.GetBytes("AT+SRBTSYSTEM=2" & vbCr)
                                        Me.serialPort.Write(command, 0, command.Length)
                                        Thread.Sleep(250)

                                        For wait As Integer = 0 To 500 Step 5
                                            If Me.serialPort.BytesToRead > 0 Then
                                                Me.serialPort.Read(rxBuf, 0, Me.serialPort.BytesToRead)
                                                response = System.Text.Encoding.ASCII.GetString(rxBuf)
                                                Exit For
                                            End If
                                            Thread.Sleep(5)
                                        Next
                                        If InStr(response.ToUpper(), "916") <> 0 Then
                                            ' enable bluetooth

                                            response = ""
                                            System.Array.Clear(rxBuf, 0, rxBuf.Length)
                                            Me.serialPort.DiscardInBuffer()

                                            command = Encoding.Default.GetBytes("AT+SRBTSYSTEM=1" & vbCr)
                                            Me.serialPort.Write(command, 0, command.Length)
                                            Thread.Sleep(250)

                                            For wait As Integer = 0 To 500 Step 5
                                                If Me.serialPort.BytesToRead > 0 Then
                                                    Me.serialPort.Read(rxBuf, 0, Me.serialPort.BytesToRead)
                                                    response = System.Text.Encoding.ASCII.GetString(rxBuf)
                                                    Exit For
                                                End If
                                                Thread.Sleep(5)
                                            Next
                                            ' On the 916 path, only an OK from the second command
                                            ' counts.
                                            If InStr(response.ToUpper(), "OK") <> 0 Then gDongleDetected = True
                                        ElseIf InStr(response.ToUpper(), "OK") <> 0 Then
                                            gDongleDetected = True
                                        End If

                                        If gDongleDetected = True Then
                                            ' set tx power
                                            response = ""
                                            System.Array.Clear(rxBuf, 0, rxBuf.Length)
                                            Me.serialPort.DiscardInBuffer()

                                            ' Step 4 sets transmit power to 7,7. A reply
                                            ' containing 916 retries with 6,6, and whichever reply
                                            ' is checked last must contain OK or detection is
                                            ' cancelled.
                                            command = Encoding.Default.GetBytes("AT+SRBTCTXPWR=7,7" & vbCr)
                                            Me.serialPort.Write(command, 0, command.Length)
                                            Thread.Sleep(250)

                                            For wait As Integer = 0 To 500 Step 5
                                                If Me.serialPort.BytesToRead > 0 Then
                                                    Me.serialPort.Read(rxBuf, 0, Me.serialPort.BytesToRead)
                                                    response = System.Text.Encoding.ASCII.GetString(rxBuf)
                                                    Exit For
                                                End If
                                                Thread.Sleep(5)
                                            Next
                                            If InStr(response.ToUpper(), "916") <> 0 Then
                                                ' retry with tx power 6

                                                response = ""
                                                System.Array.Clear(rxBuf, 0, rxBuf.Length)
                                                Me.serialPort.DiscardInBuffer()

                                                command = Encoding.Default.GetBytes("AT+SRBTCTXPWR=6,6" & vbCr)
                                                Me.serialPort.Write(command, 0, command.Length)
                                                Thread.Sleep(250)

                                                For wait As Integer = 0 To 500 Step 5
                                                    If Me.serialPort.BytesToRead > 0 Then
                                                        Me.serialPort.Read(rxBuf, 0, Me.serialPort.BytesToRead)
                                                        response = System.Text.Encoding.ASCII.GetString(rxBuf)
                                                        Exit For
                                                    End If
                                                    Thread.Sleep(5)
                                                Next
                                                If InStr(response.ToUpper(), "OK") = 0 Then gDongleDetected = False
                                            ElseIf InStr(response.ToUpper(), "OK") = 0 Then
                                                gDongleDetected = False
                                            End If

                                            If gDongleDetected = True Then
                                                ' set SPP profile
                                                response = ""
                                                System.Array.Clear(rxBuf, 0, rxBuf.Length)
                                                Me.serialPort.DiscardInBuffer()

                                                ' Step 5 sends the profile command; its reply is
                                                ' read but not checked, so this step cannot cancel
                                                ' detection.
                                                command = Encoding.Default.GetBytes("AT+SRBTCPROFILES=1" & vbCr)
                                                Me.serialPort.Write(command, 0, command.Length)
                                                Thread.Sleep(250)

                                                For wait As Integer = 0 To 500 Step 5
                                                    If Me.serialPort.BytesToRead > 0 Then
                                                        Me.serialPort.Read(rxBuf, 0, Me.serialPort.BytesToRead)
                                                        response = System.Text.Encoding.ASCII.GetString(rxBuf)
                                                        Exit For
                                                    End If
                                                    Thread.Sleep(5)
                                                Next
                                            End If

                                            If gDongleDetected = True Then
                                                ' check bluetooth status
                                                response = ""
                                                System.Array.Clear(rxBuf, 0, rxBuf.Length)
                                                Me.serialPort.DiscardInBuffer()

                                                ' Step 6, AT+SRBTSTATE=1,2, must answer OK;
                                                ' frmMain_FormClosing later sends AT+SRBTSTATE=0,0
                                                ' on the same port.
                                                command = Encoding.Default.GetBytes("AT+SRBTSTATE=1,2" & vbCr)
                                                Me.serialPort.Write(command, 0, command.Length)
                                                Thread.Sleep(250)

                                                For wait As Integer = 0 To 500 Step 5
                                                    If Me.serialPort.BytesToRead > 0 Then
                                                        Me.serialPort.Read(rxBuf, 0, Me.serialPort.BytesToRead)
                                                        response = System.Text.Encoding.ASCII.GetString(rxBuf)
                                                        Exit For
                                                    End If
                                                    Thread.Sleep(5)
                                                Next
                                                If InStr(response.ToUpper(), "OK") = 0 Then gDongleDetected = False
                                            End If

                                            If gDongleDetected = True Then
                                                ' get bluetooth address
                                                response = ""
                                                System.Array.Clear(rxBuf, 0, rxBuf.Length)
                                                Me.serialPort.DiscardInBuffer()

                                                ' Step 7 does not affect detection. When the reply
                                                ' contains ADDR, the 17 characters after the first
                                                ' double quote are kept; otherwise gMacAddress keeps
                                                ' its old value.
                                                command = Encoding.Default.GetBytes("AT+SRBTADDR?" & vbCr)
                                                Me.serialPort.Write(command, 0, command.Length)
                                                Thread.Sleep(250)

                                                For wait As Integer = 0 To 500 Step 5
                                                    If Me.serialPort.BytesToRead > 0 Then
                                                        Me.serialPort.Read(rxBuf, 0, Me.serialPort.BytesToRead)
                                                        response = System.Text.Encoding.ASCII.GetString(rxBuf)
                                                        Exit For
                                                    End If
                                                    Thread.Sleep(5)
                                                Next
                                                If InStr(response.ToUpper(), "ADDR") <> 0 Then
                                                    ' InStr returns the 1-based position of the first
                                                    ' quote, so +1 starts at the next character; an
                                                    ' address of six two-digit pairs with five
                                                    ' separators fills the 17 characters exactly.
                                                    gMacAddress = Mid(response, (InStr(response, """") + 1), 17)
                                                End If

                                            End If


                                            If gDongleDetected = True Then
                                                ' BeginInvoke moves the label change onto the UI
                                                ' thread, since this code runs on connectThread.
                                                Me.BeginInvoke(Sub() lblDongle.Text = gMacAddress.ToUpper())
                                                ' Leftover reply bytes are discarded, so the first
                                                ' data Receive_Data sees comes after the handshake.
                                                Me.serialPort.DiscardInBuffer()

                                                ' start processing threads
                                                isRun.Set()
                                                ' isRun must be set before these threads start: both
                                                ' loops test it after their first wait and would
                                                ' otherwise exit after one pass.
                                                Me.procprotoThread.Start()
                                                Me.receiveThread.Start()
                                            Else
                                                ' Reached when the name and module checks passed but
                                                ' a later step failed.
                                                Me.BeginInvoke(Sub() lblDongle.Text = "DISCONNECTED")
                                            End If
                                        End If
                                    End If
                                End If

                                ' if no dongle found or read errors then close port
                                If gDongleDetected = False Then
                                    ' Closing frees the port so the loop can try the next name; a
                                    ' port that passed stays open for the worker threads.
                                    Me.serialPort.Close()
                                End If
                            End If

                        End If
                        ' The first port that passes keeps the dongle; the rest are not tried.
                        If gDongleDetected Then Exit For
                    Next
                End If
            Else
                'scan for comports that are in range
                count = 0
                ' While a dongle is connected, the port list is still refreshed every pass, but
                ' nothing in this branch probes or reopens ports.
                Using mosearch As New ManagementObjectSearcher("root\cimv2", _
                    "SELECT * FROM Win32_PnPEntity WHERE Name LIKE '%USB Serial Port%'")

                    For Each mo As ManagementObject In mosearch.Get()
                        ReDim Preserve gSerialPorts(count)
                        gSerialPorts(count) = GetStringInsideBrackets(mo("Name").ToString().Trim())
                        count = count + 1
                    Next
                End Using
            End If

            ' Cleared before the sleep, so FormClosing waits only for active work and not for the
            ' five-second pause.
            Me.doingBluetooth = False
            Thread.Sleep(5000)
        Loop
    End Sub


    ''' <summary>
    ''' Rebuilds liveDataGrid from recent cycle records; it is called at startup and by the CDAT
    ''' handler.
    ''' </summary>
    Private Sub Update_View()
        Dim updateCon As New OleDbConnection
        updateCon.ConnectionString = connectionString
        Dim updateCmd As OleDbCommand = updateCon.CreateCommand
        Dim dataTable As New DataTable()

        ' These column names are the keys used by the grid formatting, double-click and print
        ' code, so renaming one breaks those lookups.
        dataTable.Columns.Add("Model")
        dataTable.Columns.Add("Version")
        dataTable.Columns.Add("Serial")
        dataTable.Columns.Add("Date/Time")
        dataTable.Columns.Add("Cycle No.")
        dataTable.Columns.Add("Status")

        ' The lower bound is midnight seven days before today, written as a Jet date literal in
        ' the invariant culture. Newest records come first, and ties are ordered by descending
        ' cycle number.
        updateCmd.CommandText = "SELECT [unit], [firmware], [serial], [new_timestamp], [cycle_num], [status] FROM cycle_records WHERE new_timestamp >= #" & DateTime.Now.Subtract(TimeSpan.FromDays(7)).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " 00:00:00# ORDER BY new_timestamp DESC, cycle_num DESC;"

        Dim tempDateTime As DateTime
        Dim tempDateTimeStr As String

        Try
            updateCon.Open()

            Using updateReader As OleDbDataReader = updateCmd.ExecuteReader()
                Dim row As DataRow
                While updateReader.Read()
                    row = dataTable.NewRow()
                    ' Unit and status codes become text through the lookup tables; a code outside
                    ' a table's bounds throws and lands in the Catch.
                    row("Model") = modelLUT(CShort(updateReader(0)))
                    row("Version") = updateReader(1)
                    row("Serial") = updateReader(2)
                    tempDateTime = updateReader(3)
                    ' The grid shows only down to the minute, as dd/MM/yyyy HH:mm; the
                    ' double-click and print handlers parse this exact text back to find the
                    ' record again.
                    tempDateTimeStr = tempDateTime.ToString("dd/MM/yyyy HH:mm")
                    row("Date/Time") = tempDateTimeStr
                    row("Cycle No.") = updateReader(4)
                    row("Status") = statusLUT(CShort(updateReader(5)))
                    dataTable.Rows.Add(row)
                End While
            End Using

        Catch ex As Exception
            MsgBox("DATABASE ERROR" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Validation Suite")
            If updateCon.State = ConnectionState.Open Then
                updateCon.Close()
            End If
            updateCmd.Dispose()
            dataTable.Dispose()
            Application.Exit()
        End Try

        updateCon.Close()
        updateCmd.Dispose()

        liveDataGrid.DataSource = dataTable
        liveDataGrid.ClearSelection()
        dataTable.Dispose()
    End Sub

    ''' <summary>
    ''' A RowIndex of -1 is the column header row, so header clicks do not enable printing; the
    ''' sender's Name decides which grid's print button is enabled.
    ''' </summary>
    Private Sub dataGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles liveDataGrid.CellClick, archiveDataGrid.CellClick
        If e.RowIndex <> -1 Then
            If sender.name.ToString() = "liveDataGrid" Then
                btnLivePrint.Enabled = True
            Else
                btnArchivePrint.Enabled = True
            End If
        End If
    End Sub

    ' if PASS row is green, otherwise red
    Private Sub dataGrid_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles liveDataGrid.CellFormatting, archiveDataGrid.CellFormatting
        ' Recolours every row on each formatting event, comparing Status with the text "PASS".
        ' Mono also raises it while a new DataSource removes the old columns.
        If Not sender.Columns.Contains("Status") Then Exit Sub
        ' Both branches run the same loop over one grid. A status of exactly PASS gives light
        ' green; anything else, including an empty value, gives light red.
        If sender.name.ToString() = "liveDataGrid" Then
            For i As Integer = 0 To (liveDataGrid.Rows.Count - 1)
                If liveDataGrid.Rows(i).Cells("Status").Value = "PASS" Then
                    liveDataGrid.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(120, 255, 150)
                Else
                    liveDataGrid.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(255, 120, 120)
                End If
            Next
        Else
            For i As Integer = 0 To (archiveDataGrid.Rows.Count - 1)
                If archiveDataGrid.Rows(i).Cells("Status").Value = "PASS" Then
                    archiveDataGrid.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(120, 255, 150)
                Else
                    archiveDataGrid.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(255, 120, 120)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Looks the clicked row up again in cycle_records and fills frmCycleRecord with its fields
    ''' before showing it.
    ''' </summary>
    Private Sub dataGrid_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles liveDataGrid.CellMouseDoubleClick, archiveDataGrid.CellMouseDoubleClick
        ' Clicks on the header row or the row-header column have index -1 and are ignored.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            Dim readCon As New OleDbConnection
            readCon.ConnectionString = connectionString
            Dim readCmd As OleDbCommand = readCon.CreateCommand
            Dim query As String = ""
            Dim dateStr As String
            Dim recordTime As DateTime

            ' need to use date string and parse it to get precise time
            If sender.name.ToString() = "liveDataGrid" Then

                dateStr = liveDataGrid.Rows(e.RowIndex).Cells("Date/Time").Value.ToString()
                ' The format matches the text written by Update_View and btnGo_Click; the parsed
                ' seconds are 0, as in every new_timestamp this file stores.
                recordTime = DateTime.ParseExact(dateStr, "dd/MM/yyyy HH:mm", Nothing)
                ' The OLE DB provider binds ? placeholders by position and ignores the parameter
                ' names, so the parameters must be added in the order serial, timestamp, cycle
                ' number.
                query = "SELECT * FROM cycle_records WHERE serial=? AND new_timestamp=? AND cycle_num=?;"
                readCmd.Parameters.AddWithValue("@serial", liveDataGrid.Rows(e.RowIndex).Cells("Serial").Value.ToString())
                ' The timestamp is passed as OleDbType.Date, so it is compared as a date value
                ' rather than as text.
                readCmd.Parameters.Add("@new_timestamp", OleDbType.Date).Value = recordTime
                readCmd.Parameters.AddWithValue("@cycle_num", liveDataGrid.Rows(e.RowIndex).Cells("Cycle No.").Value.ToString())
            Else
                dateStr = archiveDataGrid.Rows(e.RowIndex).Cells("Date/Time").Value.ToString()
                recordTime = DateTime.ParseExact(dateStr, "dd/MM/yyyy HH:mm", Nothing)
                query = "SELECT * FROM cycle_records WHERE serial=? AND new_timestamp=? AND cycle_num=?;"
                readCmd.Parameters.AddWithValue("@serial", archiveDataGrid.Rows(e.RowIndex).Cells("Serial").Value.ToString())
                readCmd.Parameters.Add("@new_timestamp", OleDbType.Date).Value = recordTime
                readCmd.Parameters.AddWithValue("@cycle_num", archiveDataGrid.Rows(e.RowIndex).Cells("Cycle No.").Value.ToString())
            End If

            readCmd.CommandText = query

            Try
                readCon.Open()

                Using readReader As OleDbDataReader = readCmd.ExecuteReader()
                    ' Only the first matching row is used; if no row matches, reading its columns
                    ' throws and the Catch path runs.
                    readReader.Read()
                    ' Columns are read by position, so this mapping depends on the table's column
                    ' order; position 23 is read as the record time.
                    frmCycleRecord.lblFirmware.Text = readReader(1)
                    frmCycleRecord.lblModel.Text = modelLUT(CShort(readReader(2)))
                    frmCycleRecord.lblSerial.Text = readReader(3)
                    recordTime = readReader(23)
                    frmCycleRecord.lblTimestamp.Text = recordTime.ToString("dd/MM/yyyy HH:mm")
                    frmCycleRecord.lblCycleNum.Text = readReader(8)
                    frmCycleRecord.lblFrequency.Text = readReader(10) + "Hz"
                    ' A value of Y shows YES; any other value shows NO.
                    If readReader(11) = "Y" Then
                        frmCycleRecord.lblLeap.Text = "YES"
                    Else
                        frmCycleRecord.lblLeap.Text = "NO"
                    End If
                    frmCycleRecord.lblSetTemp.Text = readReader(12) + "°C"
                    frmCycleRecord.lblUserTempMin.Text = readReader(13) + "°C"
                    frmCycleRecord.lblUserTempMax.Text = readReader(14) + "°C"
                    frmCycleRecord.lblCycleStartTemp.Text = readReader(15) + "°C"
                    frmCycleRecord.lblCycleEndTemp.Text = readReader(16) + "°C"
                    frmCycleRecord.lblCycleMinTemp.Text = readReader(17) + "°C"
                    frmCycleRecord.lblCycleMaxTemp.Text = readReader(18) + "°C"
                    frmCycleRecord.lblSetTime.Text = readReader(19) + " minute(s)"
                    frmCycleRecord.lblRunTime.Text = readReader(20) + " minute(s)"
                    frmCycleRecord.lblPower.Text = readReader(21) + "%"
                    frmCycleRecord.lblStatus.Text = statusLUT(CShort(readReader(22)))
                End Using

                ' frmCycleRecord is used through its default instance, so repeated double-clicks
                ' refill and re-show the same window.
                frmCycleRecord.Show()

            Catch ex As Exception
                MsgBox("Error reading from database." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Validation Suite")
                If readCon.State = ConnectionState.Open Then
                    readCon.Close()
                End If
                readCon.Dispose()
                readCmd.Dispose()
                Application.Exit()
            End Try

            readCon.Close()
            readCon.Dispose()
            readCmd.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Gets the string inside brackets.
    ''' </summary>
    ''' <param name="sString">String with brackets.</param>
    ''' <returns>String with text inside parenthesis.</returns>
    Private Shared Function GetStringInsideBrackets(ByVal sString As String) As String
        If (Not String.IsNullOrEmpty(sString)) Then
            ' Uses the first ( and the first ), and expects ( to come first. For USB Serial Port
            ' (COM3) the result is COM3, and a missing bracket or empty input gives an empty
            ' string.
            Dim iStartIndex = sString.IndexOf("(")
            Dim iEndIndex = sString.IndexOf(")")

            If (iStartIndex > -1) AndAlso (iEndIndex > -1) Then
                ' The length is the gap between the brackets: with ( at 16 and ) at 21, the
                ' substring starts at 17 and is 4 characters long.
                Return sString.Substring(iStartIndex + 1, iEndIndex - iStartIndex - 1)
            End If
        End If

        Return ""
    End Function
    ''' <summary>
    ''' Runs on a serial-port worker thread and only wakes Receive_Data; the reading itself happens
    ''' on receiveThread.
    ''' </summary>
    Private Sub SerialPort_DataReceived(sender As Object, e As System.IO.Ports.SerialDataReceivedEventArgs) Handles serialPort.DataReceived
        Me.receiveEvent.Set()
    End Sub

    ''' <summary>
    ''' Loop on receiveThread: drain what the port holds, append it to buf, wake Protocol, then wait
    ''' for the next DataReceived signal.
    ''' </summary>
    Private Sub Receive_Data()
        Do
            If Me.serialPort.IsOpen = True Then
                ' BytesToRead is a snapshot. Read can return fewer bytes, in which case the array
                ' is shrunk so that no trailing zero bytes are appended.
                Dim bytesAvailable As Integer = Me.serialPort.BytesToRead

                If bytesAvailable > 0 Then
                    Dim rxTmp(bytesAvailable - 1) As Byte

                    Try
                        bytesAvailable = Me.serialPort.Read(rxTmp, 0, bytesAvailable)
                        If bytesAvailable <> rxTmp.Length Then
                            Array.Resize(Of Byte)(rxTmp, bytesAvailable)
                        End If

                        ' The lock covers only the append, matching Protocol's use of bufLock
                        ' around its copy and removal.
                        System.Threading.Monitor.Enter(bufLock)
                        Me.buf.AddRange(rxTmp)
                        System.Threading.Monitor.Exit(bufLock)
                        Me.procprotoEvent.Set()
                    Catch ex As Exception

                    End Try
                End If
            End If

            ' sleep until we are awakened when serial port receives data
            Me.receiveEvent.WaitOne()

        Loop While (Me.isRun.WaitOne(0))

    End Sub

    ''' <summary>
    ''' Loop on procprotoThread. It turns buf into lines ending in LF and dispatches each line by
    ''' the first tag found, checked in the order CDAT, SDAT, PAIR?, FW?, FW#.
    ''' </summary>
    Private Sub Protocol()
        Dim i As Integer
        Dim response As String = ""
        Dim rxBuf(250) As Byte

        ' Process bluetooth data from serial port
        Do
            ' The inner loop consumes every complete line in buf before waiting again.
            If Me.buf.Count > 0 Then
                Dim index As Integer

                Do
                    ' Byte 10 is the line-feed terminator; bytes after the last LF stay in buf
                    ' until a later chunk completes the line.
                    index = Me.buf.IndexOf(10)
                    If index >= 0 Then
                        Dim sb As New System.Text.StringBuilder
                        System.Threading.Monitor.Enter(bufLock)
                        ' The decoded text excludes the LF, and any CR before it stays in the
                        ' text.
                        sb.Append(Me.serialPort.Encoding.GetChars(Me.buf.ToArray, 0, index))
                        ' index + 1 also removes the LF itself; the inner loop repeats until no LF
                        ' remains.
                        buf.RemoveRange(0, index + 1)
                        System.Threading.Monitor.Exit(bufLock)

                        ' Lines of length 0 or 1, such as an empty line or a lone CR, are skipped.
                        If sb.Length > 1 Then

                            If gDownloadInProgress = False Then
                                If InStr(sb.ToString(), "CDAT") <> 0 Then
                                    ' Each handler runs later on the UI thread via BeginInvoke and
                                    ' captures this line's StringBuilder; the database write, the
                                    ' ACK and the grid refresh all happen there, not on
                                    ' procprotoThread.
                                    Me.BeginInvoke(Sub()
                                                       Dim record As String = sb.ToString()
                                                       Dim fields() As String = record.Split(","c)
                                                       ' fields(0) carries the channel after the
                                                       ' +SRSPP_DATA: prefix, and each reply goes back on
                                                       ' that channel with AT+SRSPPSND.
                                                       Dim channel As String = fields(0).Replace("+SRSPP_DATA: ", "")
                                                       Dim ack() As Byte = Encoding.Default.GetBytes("AT+SRSPPSND=" & channel & ",""ACK""" & vbCr)
                                                       ' Lines that are too short, or whose field 8 does
                                                       ' not parse as yyMMddHHmm, are dropped without an
                                                       ' ACK.
                                                       If fields.Length < 10 Then
                                                           Exit Sub
                                                       End If
                                                       Dim cycleTime As DateTime
                                                       If Not DateTime.TryParseExact(fields(8), "yyMMddHHmm", Nothing, System.Globalization.DateTimeStyles.None, cycleTime) Then
                                                           Exit Sub
                                                       End If
                                                       Dim insertCon As New OleDbConnection
                                                       insertCon.ConnectionString = connectionString
                                                       Dim insertCmd As OleDbCommand = insertCon.CreateCommand
                                                       ' The placeholder count follows the field count:
                                                       ' four fixed values, one for each field from 9 to
                                                       ' the second-to-last, and one for the last field. A
                                                       ' 24-field record gives 4 + 14 + 1 = 19 values,
                                                       ' matching the 19 columns named.
                                                       Dim query As String = "INSERT INTO cycle_records ([unit],[firmware],[serial],[new_timestamp],[cycle_num],[sonozyme],[frequency],[leap],[set_temp],[user_min_temp],[user_max_temp],[cycle_start_temp],[cycle_end_temp],[cycle_min_temp],[cycle_max_temp],[set_time],[run_time],[power],[status]) VALUES (?,?,?,?"
                                                       ' Field positions: 5 is firmware, 6 is unit, 7 is
                                                       ' serial and 8 is the time; fields 9 onward fill
                                                       ' sonozyme through status in column order.
                                                       insertCmd.Parameters.AddWithValue("@unit", fields(6))
                                                       insertCmd.Parameters.AddWithValue("@firmware", fields(5))
                                                       insertCmd.Parameters.AddWithValue("@serial", fields(7))
                                                       insertCmd.Parameters.Add("@new_timestamp", OleDbType.Date).Value = cycleTime
                                                       For i = 9 To fields.Length - 2
                                                           query = query & ",?"
                                                           insertCmd.Parameters.AddWithValue("@p" & i, fields(i))
                                                       Next
                                                       query = query & ",?)"
                                                       ' The last field gets its own parameter after the
                                                       ' loop, matching the closing ,?) added just before.
                                                       insertCmd.Parameters.AddWithValue("@p" & (fields.Length - 1), fields(fields.Length - 1))
                                                       insertCmd.CommandText = query

                                                       Try
                                                           insertCon.Open()
                                                           insertCmd.ExecuteReader()
                                                           ' The ACK is written only after the insert succeeds;
                                                           ' on failure the error is shown and the application
                                                           ' exits without acknowledging.
                                                           serialPort.Write(ack, 0, ack.Length)
                                                       Catch ex As Exception
                                                           MsgBox("Error writing to database." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Validation Suite")
                                                           If insertCon.State = ConnectionState.Open Then
                                                               insertCon.Close()
                                                           End If
                                                           insertCon.Dispose()
                                                           insertCmd.Dispose()
                                                           Application.Exit()
                                                       End Try

                                                       insertCon.Close()
                                                       insertCon.Dispose()
                                                       insertCmd.Dispose()

                                                       ' The grid is rebuilt only when fields 3 and 4 are
                                                       ' equal, not after every record.
                                                       If fields(3) = fields(4) Then
                                                           Update_View()
                                                       End If
                                                   End Sub)
                                ElseIf InStr(sb.ToString(), "SDAT") <> 0 Then
                                    Me.BeginInvoke(Sub()
                                                       Dim record As String = sb.ToString()
                                                       Dim fields() As String = record.Split(","c)
                                                       Dim channel As String = fields(0).Replace("+SRSPP_DATA: ", "")
                                                       Dim ack() As Byte = Encoding.Default.GetBytes("AT+SRSPPSND=" & channel & ",""ACK""" & vbCr)
                                                       ' SDAT needs 11 fields. It uses the same header and
                                                       ' time positions as CDAT, with field 9 as the event
                                                       ' and field 10 as the info text, and is also
                                                       ' acknowledged only after the insert.
                                                       If fields.Length < 11 Then
                                                           Exit Sub
                                                       End If
                                                       Dim eventTime As DateTime
                                                       If Not DateTime.TryParseExact(fields(8), "yyMMddHHmm", Nothing, System.Globalization.DateTimeStyles.None, eventTime) Then
                                                           Exit Sub
                                                       End If
                                                       Dim insertCon As New OleDbConnection
                                                       insertCon.ConnectionString = connectionString
                                                       Dim insertCmd As OleDbCommand = insertCon.CreateCommand
                                                       Dim query As String = "INSERT INTO system_records ([unit],[firmware],[serial],[new_timestamp],[event],[info]) VALUES (?,?,?,?,?,?)"
                                                       insertCmd.Parameters.AddWithValue("@unit", fields(6))
                                                       insertCmd.Parameters.AddWithValue("@firmware", fields(5))
                                                       insertCmd.Parameters.AddWithValue("@serial", fields(7))
                                                       insertCmd.Parameters.Add("@new_timestamp", OleDbType.Date).Value = eventTime
                                                       insertCmd.Parameters.AddWithValue("@event", fields(9))
                                                       insertCmd.Parameters.AddWithValue("@info", fields(10))
                                                       insertCmd.CommandText = query

                                                       Try
                                                           insertCon.Open()
                                                           insertCmd.ExecuteReader()
                                                           serialPort.Write(ack, 0, ack.Length)
                                                       Catch ex As Exception
                                                           MsgBox("Error writing to database." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Validation Suite")
                                                           If insertCon.State = ConnectionState.Open Then
                                                               insertCon.Close()
                                                           End If
                                                           insertCon.Dispose()
                                                           insertCmd.Dispose()
                                                           Application.Exit()
                                                       End Try

                                                       insertCon.Close()
                                                       insertCon.Dispose()
                                                       insertCmd.Dispose()
                                                   End Sub)
                                ElseIf InStr(sb.ToString(), "PAIR?") <> 0 Then
                                    Me.BeginInvoke(Sub()
                                                       Dim record As String = sb.ToString()
                                                       Dim fields() As String = record.Split(","c)
                                                       Dim channel As String = fields(0).Replace("+SRSPP_DATA: ", "")
                                                       Dim reply As String = ""
                                                       Dim modelIndex As Short
                                                       ' The model code in field 3 must parse as a Short
                                                       ' within modelLUT's bounds of 0 to 100, and field 4
                                                       ' must exist; otherwise nothing is sent back.
                                                       If fields.Length < 5 OrElse Not Short.TryParse(fields(3), modelIndex) OrElse modelIndex < 0 OrElse modelIndex > modelLUT.GetUpperBound(0) Then
                                                           Exit Sub
                                                       End If
                                                       sModelInfo = modelLUT(modelIndex) & " - Serial: " & fields(4)
                                                       ' ShowDialog blocks the UI thread until the user
                                                       ' answers. Yes sends ACK, and any other result sends
                                                       ' NAK.
                                                       If frmPairRequest.ShowDialog() = Windows.Forms.DialogResult.Yes Then
                                                           reply = "ACK"
                                                       Else
                                                           reply = "NAK"
                                                       End If
                                                       ' The reply text is wrapped in double quotes inside
                                                       ' the AT+SRSPPSND command and ended with CR.
                                                       Dim command = Encoding.Default.GetBytes("AT+SRSPPSND=" & channel & ",""" & reply & """" & vbCr)
                                                       serialPort.Write(command, 0, command.Length)
                                                   End Sub)
                                ElseIf InStr(sb.ToString(), "FW?") <> 0 Then
                                    Me.BeginInvoke(Sub()
                                                       Dim record As String = sb.ToString()
                                                       Dim fields() As String = record.Split(","c)
                                                       Dim channel As String = fields(0).Replace("+SRSPP_DATA: ", "")
                                                       Dim reply As String = ""
                                                       ' The reply is 1 followed by the nine header
                                                       ' characters when a file is loaded, or 0 when none
                                                       ' is.
                                                       If gFwAvailable Then
                                                           reply = reply & "1," & gFwVersion
                                                       Else
                                                           reply = "0"
                                                       End If
                                                       Dim command = Encoding.Default.GetBytes("AT+SRSPPSND=" & channel & ",""" & reply & """" & vbCr)
                                                       serialPort.Write(command, 0, command.Length)
                                                   End Sub)
                                ElseIf InStr(sb.ToString(), "FW#") <> 0 Then
                                    Me.BeginInvoke(Sub()
                                                       ' A second FW# during a download, or one with no
                                                       ' file chosen, is ignored without a reply.
                                                       If gDownloadInProgress Or Not gFwAvailable Then
                                                           Exit Sub
                                                       End If
                                                       Dim record As String = sb.ToString()
                                                       Dim fields() As String = record.Split(","c)
                                                       Dim channel As String = fields(0).Replace("+SRSPP_DATA: ", "")
                                                       Dim fwInfo As New FileInfo(gFwFile)
                                                       Dim fileLength As Integer = CInt(fwInfo.Length)
                                                       ' Each packet carries 32 file bytes, and the count
                                                       ' is rounded up. A 100-byte file gives 4 packets of
                                                       ' 32, 32, 32 and 4 bytes, numbered 0001 to 0004
                                                       ' against a total of 0004.
                                                       Dim packetCount As Short = CShort(Math.Ceiling(fwInfo.Length / 32))
                                                       Dim packetNum As Short = 1
                                                       Dim packet(99) As Byte
                                                       ' The whole file is read into memory once;
                                                       ' fileLength comes from FileInfo and serves as the
                                                       ' byte count.
                                                       Dim fwData() As Byte = File.ReadAllBytes(gFwFile)
                                                       Dim offset As Integer = 0
                                                       Dim chunkLen As Integer = fileLength
                                                       Dim hexStr As String = ""
                                                       Dim firstSent As Boolean = False
                                                       Dim headerLen As Short
                                                       Dim timeout As Short

                                                       ' Set before the first packet, so Protocol routes
                                                       ' each following line to the ACK check at the end of
                                                       ' the chain.
                                                       gDownloadInProgress = True
                                                       ' One pass per packet, until the whole file is sent.
                                                       While offset < fileLength
                                                           If fileLength - offset >= 32 Then
                                                               chunkLen = 32
                                                           Else
                                                               chunkLen = fileLength - offset
                                                           End If
                                                           Array.Clear(packet, 0, packet.Count())
                                                           ' The header is AT+SRSPPSND=, the channel, a comma
                                                           ' and an opening quote, then the packet number and
                                                           ' the count as four digits, each followed by a
                                                           ' comma.
                                                           packet = Encoding.Default.GetBytes("AT+SRSPPSND=" & channel & ",""" & packetNum.ToString("0000") & "," & packetCount.ToString("0000") & ",")
                                                           headerLen = CShort(packet.Count())
                                                           ' Only the first packet carries the file bytes
                                                           ' unchanged. Each later packet carries them as two
                                                           ' uppercase hex digits per byte, so 32 bytes become
                                                           ' 64 characters.
                                                           If Not firstSent Then
                                                               firstSent = True
                                                               ' ReDim Preserve keeps the header and adds room for
                                                               ' the data plus two bytes: an upper bound of
                                                               ' headerLen + chunkLen + 1 gives a length of
                                                               ' headerLen + chunkLen + 2.
                                                               ReDim Preserve packet(headerLen + chunkLen + 1)
                                                               Array.Copy(fwData, offset, packet, headerLen, chunkLen)
                                                           Else
                                                               ReDim Preserve packet(headerLen + chunkLen * 2 + 1)
                                                               hexStr = ""
                                                               ' Hex text is built for this packet only, from
                                                               ' offset through offset + chunkLen - 1.
                                                               For i = offset To offset + chunkLen - 1
                                                                   hexStr &= fwData(i).ToString("X2")
                                                               Next
                                                               Array.Copy(Encoding.Default.GetBytes(hexStr), 0, packet, headerLen, chunkLen * 2)
                                                           End If
                                                           ' The last two bytes close the quote (34) and end
                                                           ' the command with CR (13).
                                                           packet(packet.Count() - 2) = 34
                                                           packet(packet.Count() - 1) = 13
                                                           ' gMsgSent is cleared before the write, so only an
                                                           ' ACK arriving after this packet is sent ends the
                                                           ' wait below.
                                                           gMsgSent = False
                                                           serialPort.Write(packet, 0, packet.Count())
                                                           ' The wait counts down from 500 in steps of 5 with a
                                                           ' 5 ms sleep each, about 100 tries or half a second.
                                                           ' If no ACK has come when it reaches 0, the download
                                                           ' stops and the flag is cleared so a new FW# can
                                                           ' start over.
                                                           timeout = 500
                                                           ' This loop runs on the UI thread, so the form does
                                                           ' not repaint during a download; gMsgSent is set
                                                           ' from procprotoThread.
                                                           While Not gMsgSent
                                                               If timeout = 0 Then
                                                                   gDownloadInProgress = False
                                                                   Exit Sub
                                                               End If
                                                               Thread.Sleep(5)
                                                               timeout = timeout - 5
                                                           End While
                                                           ' offset moves by 32 even after the short last
                                                           ' chunk, which ends the loop because offset then
                                                           ' passes fileLength.
                                                           offset = offset + 32
                                                           packetNum = packetNum + 1
                                                       End While
                                                       gDownloadInProgress = False
                                                   End Sub)
                                End If
                            Else
                                ' During a download, each line is checked only for ACK, and other
                                ' requests arriving then are dropped.
                                If InStr(sb.ToString(), "ACK") <> 0 Then gMsgSent = True
                            End If
                        End If

                    End If
                Loop While index >= 0
            End If

            'sleep until serial port receives data
            Me.procprotoEvent.WaitOne()

            'exit condition loop
        Loop While (isRun.WaitOne(0))

    End Sub

    Private Sub SerialPort_ErrorReceived(sender As Object, e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles serialPort.ErrorReceived

    End Sub

    Private Sub SerialPort_PinChanged(sender As Object, e As System.IO.Ports.SerialPinChangedEventArgs) Handles serialPort.PinChanged

    End Sub

    ''' <summary>
    ''' Both print buttons print the current row of the grid on the selected tab;
    ''' PrintDocument_PrintPage looks the record up when the preview renders.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnLivePrint.Click, btnArchivePrint.Click
        PrintPreview.Document = PrintDocument
        If PrintDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            ' The printer chosen in the dialog is copied to the document before the preview, so
            ' the preview lays out for that printer.
            PrintDocument.PrinterSettings = PrintDialog.PrinterSettings
            PrintPreview.WindowState = FormWindowState.Maximized
            PrintPreview.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Draws one page for the selected cycle record, fetched again from the database with the same
    ''' serial, timestamp and cycle number key as the double-click view; HasMorePages is never set,
    ''' so one page is printed.
    ''' </summary>
    Private Sub PrintDocument_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument.PrintPage
        Dim y As Short
        Dim G As Graphics = Me.CreateGraphics
        Dim myfont1 As New Font("Arial", 14, FontStyle.Bold)
        Dim myfont2 As New Font("Arial", 12, FontStyle.Bold)
        Dim myfont3 As New Font("Arial", 12)
        Dim mybrush As New SolidBrush(Color.Black)
        ' Layout values are millimetres converted by mmToPoints: labels start 15 mm from the left
        ' edge and values start at 80 mm.
        Dim textOffset As Short = 15
        Dim labelOffset As Short = 80
        Dim spineOffset As Short = 100
        Dim xOffset As Short = 40
        Dim yOffset As Short = 297
        Dim paperWidth As Short = 210
        Dim border As Short = 2
        Dim logoPoint As Point
        Dim commandCon As New OleDbConnection
        commandCon.ConnectionString = connectionString
        Dim commandCmd As OleDbCommand = commandCon.CreateCommand
        Dim commandCmdTxt As String = ""

        ' The row comes from CurrentCell of the grid on the selected tab.
        If tabControl.SelectedTab Is tabLiveData Then
            Dim dateStr As String = liveDataGrid.Rows(liveDataGrid.CurrentCell.RowIndex).Cells("Date/Time").Value.ToString()
            Dim recordTime As DateTime = DateTime.ParseExact(dateStr, "dd/MM/yyyy HH:mm", Nothing)

            commandCmdTxt = "SELECT * FROM cycle_records WHERE serial=? AND new_timestamp=? AND cycle_num=?;"
            commandCmd.Parameters.AddWithValue("@serial", liveDataGrid.Rows(liveDataGrid.CurrentCell.RowIndex).Cells("Serial").Value.ToString())
            commandCmd.Parameters.Add("@new_timestamp", OleDbType.Date).Value = recordTime
            commandCmd.Parameters.AddWithValue("@cycle_num", liveDataGrid.Rows(liveDataGrid.CurrentCell.RowIndex).Cells("Cycle No.").Value.ToString())
        Else
            Dim dateStr As String = archiveDataGrid.Rows(archiveDataGrid.CurrentCell.RowIndex).Cells("Date/Time").Value.ToString()
            Dim recordTime As DateTime = DateTime.ParseExact(dateStr, "dd/MM/yyyy HH:mm", Nothing)

            commandCmdTxt = "SELECT * FROM cycle_records WHERE serial=? AND new_timestamp=? AND cycle_num=?;"
            commandCmd.Parameters.AddWithValue("@serial", archiveDataGrid.Rows(archiveDataGrid.CurrentCell.RowIndex).Cells("Serial").Value.ToString())
            commandCmd.Parameters.Add("@new_timestamp", OleDbType.Date).Value = recordTime
            commandCmd.Parameters.AddWithValue("@cycle_num", archiveDataGrid.Rows(archiveDataGrid.CurrentCell.RowIndex).Cells("Cycle No.").Value.ToString())
        End If

        commandCmd.CommandText = commandCmdTxt

        Try
            commandCon.Open()

            Using commandReader As OleDbDataReader = commandCmd.ExecuteReader()
                commandReader.Read()

                ' Column positions match the double-click view: 1 is firmware, 2 unit, 3 serial, 8
                ' cycle number, 9 the sonozyme flag, 12 to 21 the parameters, 22 status and 23 the
                ' time.
                Dim printTime As DateTime = commandReader(23)
                Dim dateText As String = printTime.ToString("dd/MM/yyyy")
                Dim timeText As String = printTime.ToString("HH:mm")

                ' The logo is placed 112 mm across and 7 mm down; both offsets include the 2 mm
                ' border.
                logoPoint = New Point(mmToPoints(border + 110), mmToPoints(border + 5))
                e.Graphics.DrawImage(printLogo.Image, logoPoint)
                ' y is in millimetres: the title sits at 17, details start at 40 in 5 mm rows, and
                ' there are 10 mm gaps before and after each section heading.
                y = 17
                e.Graphics.DrawString("CYCLE VALIDATION RECORD", myfont1, mybrush, (mmToPoints(textOffset)), mmToPoints(y)) 'left align

                y = 40
                e.Graphics.DrawString("Model:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(modelLUT(CShort(commandReader(2))), myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align
                y = y + 5
                e.Graphics.DrawString("Version:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(commandReader(1), myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align
                y = y + 5
                e.Graphics.DrawString("Serial No.:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(commandReader(3), myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align
                y = y + 5
                e.Graphics.DrawString("Date:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(dateText, myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align
                y = y + 5
                e.Graphics.DrawString("Time:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(timeText, myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align
                y = y + 5
                e.Graphics.DrawString("Cycle No.:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(commandReader(8), myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align
                y = y + 5
                e.Graphics.DrawString("Sonozyme Added:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                ' Field 9 holds the sonozyme flag; Y prints YES and any other value prints NO.
                e.Graphics.DrawString(If(commandReader(9) = "Y", "YES", "NO"), myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align

                y = y + 10
                e.Graphics.DrawString("Set Parameters", myfont2, mybrush, (mmToPoints(textOffset)), mmToPoints(y)) 'left align
                y = y + 10
                e.Graphics.DrawString("Set Temp.:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(commandReader(12) + "°C", myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align
                y = y + 5
                e.Graphics.DrawString("Min. Temp.:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(commandReader(13) + "°C", myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align
                y = y + 5
                e.Graphics.DrawString("Max. Temp.:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(commandReader(14) + "°C", myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align
                y = y + 5
                e.Graphics.DrawString("Cycle Time:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(commandReader(19) + " minute(s)", myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align

                y = y + 10
                e.Graphics.DrawString("Cycle Parameters", myfont2, mybrush, (mmToPoints(textOffset)), mmToPoints(y)) 'left align
                y = y + 10
                e.Graphics.DrawString("Start Temp.:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(commandReader(15) + "°C", myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align
                y = y + 5
                e.Graphics.DrawString("Min. Temp.:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(commandReader(17) + "°C", myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align
                y = y + 5
                e.Graphics.DrawString("Max. Temp.:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(commandReader(18) + "°C", myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align
                y = y + 5
                e.Graphics.DrawString("End Temp.:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(commandReader(16) + "°C", myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align
                y = y + 5
                e.Graphics.DrawString("Run Time:", myfont3, mybrush, mmToPoints(textOffset), mmToPoints(y)) 'left align
                e.Graphics.DrawString(commandReader(20) + " minute(s)", myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align

                y = y + 10
                e.Graphics.DrawString("Cycle Status:", myfont2, mybrush, (mmToPoints(textOffset)), mmToPoints(y)) 'left align
                e.Graphics.DrawString(statusLUT(CShort(commandReader(22))), myfont2, mybrush, mmToPoints(labelOffset), mmToPoints(y)) 'left align
            End Using

        Catch ex As Exception
            MsgBox("Database Error" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Validation Suite")
            If commandCon.State = ConnectionState.Open Then
                commandCon.Close()
            End If
            commandCon.Dispose()
            commandCmd.Dispose()
            G.Dispose()
            myfont1.Dispose()
            myfont2.Dispose()
            myfont3.Dispose()
            mybrush.Dispose()
            Application.Exit()
        End Try

        commandCon.Close()
        commandCon.Dispose()
        commandCmd.Dispose()
        G.Dispose()
        myfont1.Dispose()
        myfont2.Dispose()
        myfont3.Dispose()
        mybrush.Dispose()
    End Sub

    ''' <summary>
    ''' Scales millimetres by PointsPerMM; for example, 15 mm gives about 59.06 page units and 80 mm
    ''' about 314.96.
    ''' </summary>
    Private Function mmToPoints(mm As Short) As Single
        Return mm * PointsPerMM
    End Function


    ''' <summary>
    ''' Fills archiveDataGrid with the cycle records that fall between the two pickers' dates.
    ''' </summary>
    Private Sub btnGo_Click(sender As Object, e As EventArgs) Handles btnGo.Click
        Me.Cursor = Cursors.WaitCursor

        Dim gridCon As New OleDbConnection
        gridCon.ConnectionString = connectionString
        ' Uses the same column names as Update_View, because the formatting, double-click and
        ' print code look cells up by these names.
        Dim gridDataTable As New DataTable()

        gridDataTable.Columns.Add("Model")
        gridDataTable.Columns.Add("Version")
        gridDataTable.Columns.Add("Serial")
        gridDataTable.Columns.Add("Date/Time")
        gridDataTable.Columns.Add("Cycle No.")
        gridDataTable.Columns.Add("Status")

        Dim gridCmd As OleDbCommand = gridCon.CreateCommand
        ' The bounds are the from date at 00:00:00 and the to date at 23:59:59, so BETWEEN
        ' includes both whole days; only the pickers' dates are used, not their times.
        gridCmd.CommandText = "SELECT [unit], [firmware], [serial], [new_timestamp], [cycle_num], [status] FROM cycle_records WHERE new_timestamp BETWEEN #" & fromDatePicker.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " 00:00:00# AND #" & toDatePicker.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " 23:59:59# ORDER BY new_timestamp DESC, cycle_num DESC;"

        Dim tempDateTime As DateTime
        Dim tempDateTimeStr As String

        Try
            gridCon.Open()

            Using gridReader As OleDbDataReader = gridCmd.ExecuteReader()
                Dim row As DataRow
                While gridReader.Read()
                    row = gridDataTable.NewRow()
                    row("Model") = modelLUT(CShort(gridReader(0)))
                    row("Version") = gridReader(1)
                    row("Serial") = gridReader(2)
                    tempDateTime = gridReader(3)
                    tempDateTimeStr = tempDateTime.ToString("dd/MM/yyyy HH:mm")
                    row("Date/Time") = tempDateTimeStr
                    row("Cycle No.") = gridReader(4)
                    row("Status") = statusLUT(CShort(gridReader(5)))
                    gridDataTable.Rows.Add(row)
                End While
            End Using

        Catch ex As Exception
            MsgBox("Database Error" & vbCrLf & ex.Message)
            If gridCon.State = ConnectionState.Open Then
                gridCon.Close()
            End If
            gridCon.Dispose()
            gridCmd.Dispose()
            gridDataTable.Dispose()
        End Try

        gridCon.Close()
        gridCon.Dispose()
        gridCmd.Dispose()

        archiveDataGrid.DataSource = gridDataTable
        archiveDataGrid.ClearSelection()
        gridDataTable.Dispose()

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Keeps the end after the start. When to is not later than from, from moves to one day before
    ''' to, or to to itself when to's date is not past fromDatePicker.MinDate; the comparison uses
    ''' the full Value, including the time.
    ''' </summary>
    Private Sub toDatePicker_ValueChanged(sender As Object, e As EventArgs) Handles toDatePicker.ValueChanged
        If toDatePicker.Value <= fromDatePicker.Value Then
            If toDatePicker.Value.Date > fromDatePicker.MinDate Then
                ' Setting fromDatePicker.Value fires fromDatePicker_ValueChanged; after this move
                ' from is earlier than to, so that handler changes nothing.
                fromDatePicker.Value = toDatePicker.Value.Subtract(TimeSpan.FromDays(1))
            Else
                fromDatePicker.Value = toDatePicker.Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of toDatePicker_ValueChanged. When from is not earlier than to, to moves to one day
    ''' after from, or to from itself when from's date is not below toDatePicker.MaxDate.
    ''' </summary>
    Private Sub fromDatePicker_ValueChanged(sender As Object, e As EventArgs) Handles fromDatePicker.ValueChanged
        If fromDatePicker.Value >= toDatePicker.Value Then
            If fromDatePicker.Value.Date < toDatePicker.MaxDate Then
                toDatePicker.Value = fromDatePicker.Value.Add(TimeSpan.FromDays(1))
            Else
                toDatePicker.Value = fromDatePicker.Value
            End If
        End If
    End Sub
End Class
