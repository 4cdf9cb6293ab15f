''' <summary>
''' Checks program start-up. One test seeds a database in its unmigrated form with numeric
''' timestamps, starts the program, and afterwards reads the converted new_timestamp columns of both
''' tables. The other removes the database file and expects an error dialog, after which the program
''' closes without starting the dongle search.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub Start_MigratesOldTimestamps()
        App.CreateDatabase(migrated:=False)
        ' Each timestamp packs year, month, day, hour and minute as two digits each, so 2612150930
        ' becomes 2026-12-15 09:30.
        App.Execute("INSERT INTO cycle_records (firmware, unit, serial, [timestamp], cycle_num, status) VALUES ('0201', 1, 'S1', 2612150930, '1', '0'), ('0201', 1, 'S2', 612150930, '2', '0')")
        App.Execute("INSERT INTO system_records (firmware, unit, serial, [timestamp], event, info) VALUES ('0201', 1, 'S1', 2612150930, '3', 'x')")
        ' A culture whose date separator is not "/".
        Using program As New App(culture:="de-DE")
            Assert.Equal("TalroRio V2.1.0", program.Ui(Function() program.Main.Text))
            Assert.Equal({"Live Cycle Data", "Archived Cycle Data", "Firmware Update"}, program.Ui(Function() program.Main.tabControl.TabPages.Cast(Of TabPage).Select(Function(page) page.Text).ToArray()))
            Assert.Equal("DISCONNECTED", program.Ui(Function() program.Main.lblDongle.Text))
        End Using
        ' A year below 10 is stored with one digit fewer.
        Assert.Equal({"S1|12/15/2026 09:30:00", "S2|12/15/2006 09:30:00"}, App.Rows("SELECT serial, new_timestamp FROM cycle_records ORDER BY ID"))
        Assert.Equal({"S1|12/15/2026 09:30:00"}, App.Rows("SELECT serial, new_timestamp FROM system_records"))
    End Sub

    <Fact>
    Public Sub Start_WithoutDatabase_SaysDatabaseErrorAndExits()
        IO.File.Delete(App.Database)
        ' The main view is not waited for, since an error dialog is expected instead.
        Using program As New App(waitForView:=False)
            Assert.StartsWith("DATABASE ERROR", App.Message(App.Dialog("Validation Suite")))
            App.Answer("Validation Suite", "OK")
            App.WaitFor(Function() program.Main.IsDisposed)
            Assert.Empty(Application.OpenForms)
            ' The start goes no further: no dongle search.
            Assert.Null(program.Search())
        End Using
    End Sub
End Class
