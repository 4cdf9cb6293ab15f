Imports System.IO
Imports System.Text

''' <summary>
''' Loads update files through the program's own open dialog, then checks the labels, the version
''' reply to FW? and the packets sent after FW#.
''' </summary>
Public Class FirmwareTests
    ''' <summary>
    ''' An update file: build date 151226 in characters 4 to 9, version 02010300 in 10 to 17, the
    ''' beta flag in 18; after the first 32, bytes of every kind.
    ''' </summary>
    Private Shared Function UpdateFile(beta As String, Optional length As Integer = 100) As String
        ' One fixed name: each call overwrites the last file, so reloading the same path rereads
        ' it.
        Dim name As String = Path.Combine(Path.GetTempPath(), "update.qfu")
        ' Four characters, six of date, eight of version and one flag make 19; the 13 characters
        ' after them complete the 32-byte header.
        Dim header() As Byte = Encoding.ASCII.GetBytes("QFU015122602010300" & beta & "HYGEA D3NTAL ")
        ' As 37 is odd, any 256 successive i give every byte once: i of 0, 1 and 2 give 200, 237
        ' and 18. A length under 32 throws.
        File.WriteAllBytes(name, header.Concat(Enumerable.Range(0, length - 32).Select(Function(i) CByte((i * 37 + 200) Mod 256))).ToArray())
        Return name
    End Function

    ''' <summary>
    ''' Load File, answering the open dialog with the file's path.
    ''' </summary>
    Private Shared Sub Load(program As App, fileName As String)
        ' Not Invoke: the click opens a modal dialog on the UI thread, which would block until the
        ' steps below answer it.
        program.Main.BeginInvoke(Sub()
                                     program.Main.tabControl.SelectedTab = program.Main.tabFirmware
                                     program.Main.btnOpenFile.PerformClick()
                                 End Sub)
        Dim dialog As Form = App.Dialog("Open firmware update file")
        ' The editable combo box is the file name box.
        dialog.Invoke(Sub() App.Controls(dialog).OfType(Of ComboBox)().First(Function(box) box.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName)
        App.Answer("Open firmware update file", "Open")
        ' Waiting for the dialog to hide keeps a following Load from finding this one still
        ' visible.
        App.WaitFor(Function() Not dialog.Visible)
    End Sub

    <Fact>
    Public Sub LoadFile_ShowsItsNameVersionAndDate()
        App.CreateDatabase(migrated:=True)
        Using program As New App()
            Dim main As frmMain = program.Main
            Load(program, UpdateFile("1"))
            App.WaitFor(Function() program.Ui(Function() main.lblVersion.Text = "02010300 beta"))
            ' The date digits show as pairs with slashes; the name shows without its folder.
            Assert.Equal({"update.qfu", "15/12/26"}, program.Ui(Function() {main.lblFileName.Text, main.lblDate.Text}))
            Load(program, UpdateFile("0"))
            ' With the same path and flag 0, the version loses its beta suffix.
            App.WaitFor(Function() program.Ui(Function() main.lblVersion.Text = "02010300"))
        End Using
    End Sub

    <Fact>
    Public Sub VersionQuery_IsAnsweredOnceAFileIsLoaded()
        App.CreateDatabase(migrated:=True)
        Using link As New DongleLink(), program As New App()
            program.WaitForDongle()
            link.Type("1,FW?")
            App.WaitFor(Function() link.Replies().Length = 1)
            Load(program, UpdateFile("1"))
            App.WaitFor(Function() program.Ui(Function() program.Main.lblVersion.Text <> "..."))
            link.Type("1,FW?")
            App.WaitFor(Function() link.Replies().Length = 2)
            ' Without a file the reply is 0; with one, it is 1, then the version and the beta flag
            ' run together.
            Assert.Equal({"0", "1,020103001"}, link.Replies())
        End Using
    End Sub

    <Fact>
    Public Sub Transfer_SendsTheFileInAcknowledgedPackets()
        App.CreateDatabase(migrated:=True)
        Using link As New DongleLink(), program As New App()
            program.WaitForDongle()
            ' With no file loaded FW# is passed over: the FW? after it gets the first reply.
            link.Type("1,FW#")
            link.Type("1,FW?")
            App.WaitFor(Function() link.Replies().Length = 1)
            Dim fileName As String = UpdateFile("1")
            Load(program, fileName)
            App.WaitFor(Function() program.Ui(Function() program.Main.lblVersion.Text <> "..."))
            link.Type("1,FW#")
            ' The FW? reply plus four packets, each of which the dongle acknowledges on its
            ' channel.
            App.WaitFor(Function() link.Replies().Length = 5)
            ' Skip drops the earlier FW? reply.
            Dim packets() As String = link.Replies().Skip(1).ToArray()
            Assert.Equal({"0001,0004,", "0002,0004,", "0003,0004,", "0004,0004,"}, packets.Select(Function(packet) packet.Substring(0, 10)))
            ' The first packet's bytes come raw, the others as hex digits.
            Dim data As IEnumerable(Of Byte) = Encoding.ASCII.GetBytes(packets(0).Substring(10))
            For Each packet As String In packets.Skip(1)
                Dim hex As String = packet.Substring(10)
                ' Two hex digits per byte: C8 becomes 200.
                data = data.Concat(Enumerable.Range(0, hex.Length \ 2).Select(Function(i) Convert.ToByte(hex.Substring(i * 2, 2), 16)))
            Next
            Assert.Equal(File.ReadAllBytes(fileName), data.ToArray())

            ' A file of whole packets ends with its last full one.
            Load(program, UpdateFile("1", length:=64))
            link.Type("1,FW#")
            ' The five earlier replies plus the two packets of a 64-byte file.
            App.WaitFor(Function() link.Replies().Length >= 7)
            Threading.Thread.Sleep(600) ' time for one packet more, were there one
            ' Comparing against exactly two entries fails if a third packet arrived during the
            ' pause.
            Assert.Equal({"0001,0002,", "0002,0002,"}, link.Replies().Skip(5).Select(Function(packet) packet.Substring(0, 10)))
        End Using
    End Sub
End Class
