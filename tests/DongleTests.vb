Imports Mono.Unix.Native

''' <summary>
''' Each test starts from a fresh database, then checks what the program sent to the dongle, stored
''' or showed; a Using list disposes the program before the link.
''' </summary>
Public Class DongleTests
    ''' <summary>
    ''' Set once for the class, in the messages' ten-digit time form of two digits each for year,
    ''' month, day, hour and minute.
    ''' </summary>
    Private Shared ReadOnly Now As String = DateTime.Now.ToString("yyMMddHHmm")

    <Fact>
    Public Sub Dongle_IsDetectedAndItsAddressShown()
        App.CreateDatabase(migrated:=True)
        ' A second port: one that can't be opened until the dongle is plugged in, then the dongle's.
        Syscall.symlink("/dev/ttyUSB0", "/dev/ttyUSB1")
        ' The link dangles until socat creates /dev/ttyUSB0; Finally removes it even when an
        ' assertion fails, so later tests list a single port.
        Try
            Using program As New App()
                ' The first pass has failed to open it and sleeps.
                App.WaitFor(Function() program.Search().ThreadState.HasFlag(Threading.ThreadState.WaitSleepJoin))
                Using link As New DongleLink()
                    program.WaitForDongle()
                    ' Further passes give any repeated handshake or growing port list time to show
                    ' in the checks below.
                    Threading.Thread.Sleep(11000) ' two more passes
                    Assert.Contains("AT+SRBTADDR?", link.Sent())
                    ' The handshake ran once: the other port to the same dongle was not tried.
                    Assert.Equal(1, link.Sent().Count(Function(command) command = "AT+SRBTNAME?"))
                    ' The port list holds the last pass's ports alone.
                    Assert.Equal(2, CType(GetType(frmMain).GetField("gSerialPorts", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(program.Main), String()).Length)
                End Using
            End Using
        Finally
            IO.File.Delete("/dev/ttyUSB1")
        End Try
    End Sub

    <Fact>
    Public Sub Dongle_ThatStopsAnswering_IsTriedAgainOnTheNextPass()
        App.CreateDatabase(migrated:=True)
        Using link As New DongleLink(unanswered:="AT+FMI"), program As New App()
            ' AT+FMI never gets an answer, so that handshake stalls; a second AT+SRBTNAME? shows
            ' that a new attempt began.
            App.WaitFor(Function() link.Sent().Count(Function(command) command = "AT+SRBTNAME?") = 2)
            Assert.Equal("DISCONNECTED", program.Ui(Function() program.Main.lblDongle.Text))
        End Using
    End Sub

    <Fact>
    Public Sub CycleRecord_IsStoredAcknowledgedAndListed()
        App.CreateDatabase(migrated:=True)
        ' Yesterday's record gives the live view an older row to sort the new one after.
        App.AddCycle("S499", DateTime.Today.AddDays(-1), "14", "0")
        Using link As New DongleLink(), program As New App()
            program.WaitForDongle()
            link.Type("1,CDAT,0,2,2,0201,1,S500," & Now & ",15,Y,40,Y,55,50,60,45,56,44,57,10,11,80,0")
            ' Too short, then a time that is no date: neither is stored nor acknowledged.
            link.Type("1,CDAT,0,2,2,0201,1,S501")
            ' Its month digits, 13, name no month.
            link.Type("1,CDAT,0,2,2,0201,1,S502,2613451200,15,Y,40,Y,55,50,60,45,56,44,57,10,11,80,0")
            ' Fields 3 and 4 differ: stored and acknowledged, but the live view is not reloaded.
            link.Type("1,CDAT,0,1,2,0201,1,S503," & Now & ",16,Y,40,Y,55,50,60,45,56,44,57,10,11,80,1")
            ' Only S500 and S503 earn a reply, so two replies mean both were handled.
            App.WaitFor(Function() link.Replies().Length = 2)
            Assert.Equal({"ACK", "ACK"}, link.Replies())
            ' S501 and S502 were never stored; S503 was, despite its differing fields.
            Assert.Equal({"S499|14|1", "S500|15|1", "S503|16|1"}, App.Rows("SELECT serial, cycle_num, unit FROM cycle_records ORDER BY ID"))
            ' Newest first; S503, stored after the last reload, is not in the view.
            Assert.Equal({"S500", "S499"}, program.Ui(Function() program.Main.liveDataGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(row) row.Cells("Serial").Value.ToString()).ToArray()))
        End Using
    End Sub

    <Fact>
    Public Sub SystemRecord_IsStoredAndAcknowledged()
        App.CreateDatabase(migrated:=True)
        Using link As New DongleLink(), program As New App()
            program.WaitForDongle()
            link.Type("1,SDAT,0,1,1,0201,1,S600,2612150930,7,door")
            App.WaitFor(Function() link.Replies().Length = 1)
            Assert.Equal({"ACK"}, link.Replies())
            ' The ten time digits come back in the invariant culture's month/day/year text with
            ' seconds; the trailing text field is not among these columns.
            Assert.Equal({"S600|0201|1|12/15/2026 09:30:00|7"}, App.Rows("SELECT serial, firmware, unit, new_timestamp, event FROM system_records"))
        End Using
    End Sub

    <Fact>
    Public Sub PairingRequest_IsAnsweredAsTheUserChooses()
        App.CreateDatabase(migrated:=True)
        Using link As New DongleLink(), program As New App()
            program.WaitForDongle()
            ' A model index outside the table gets no reply.
            link.Type("1,PAIR?,0,101,SN41")
            link.Type("1,PAIR?,0,1,SN42")
            Dim request As frmPairRequest = CType(App.Dialog("Pairing Request"), frmPairRequest)
            ' Index 1 names a model, and that name leads the label.
            Assert.StartsWith("HYGEA D3NTAL - Serial: SN42", request.Invoke(Function() request.lblModelInfo.Text))
            App.Answer("Pairing Request", "Yes")
            ' One reply here, from SN42, also shows that SN41 went unanswered.
            App.WaitFor(Function() link.Replies().Length = 1)
            link.Type("1,PAIR?,0,0,SN43")
            ' The dialog shows again, its label refreshed on becoming visible, so it names SN43.
            request = CType(App.Dialog("Pairing Request"), frmPairRequest)
            Assert.StartsWith("N/A - Serial: SN43", request.Invoke(Function() request.lblModelInfo.Text))
            App.Answer("Pairing Request", "No")
            App.WaitFor(Function() link.Replies().Length = 2)
            Assert.Equal({"ACK", "NAK"}, link.Replies())
        End Using
    End Sub

    <Fact>
    Public Sub Close_SwitchesTheDongleOff()
        App.CreateDatabase(migrated:=True)
        Using link As New DongleLink()
            Using program As New App()
                program.WaitForDongle()
            End Using
            ' Closing the program sends this switch-off command; the link, still open, records it.
            App.WaitFor(Function() link.Sent().Contains("AT+SRBTSTATE=0,0"))
        End Using
    End Sub
End Class
