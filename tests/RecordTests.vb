''' <summary>
''' Exercises the cycle-record screens end to end. Each test builds a fresh database through App,
''' seeds cycles with AddCycle, starts the program, and then reads and drives its forms through
''' program.Ui. Actions that open a modal dialog are posted with BeginInvoke instead, which leaves
''' the test thread free to answer the dialog or wait for the new window with App.WaitFor. The tests
''' cover which rows the live and archive grids list and in what order, how the two date pickers
''' keep FROM before TO, what the record window shows after a double-click, and what a printed
''' record looks like on the preview page.
''' </summary>
Public Class RecordTests
    Private Shared ReadOnly Today As DateTime = DateTime.Today

    ''' <summary>
    ''' Returns one column's values in grid order by reading the cell under that header name in each
    ''' row and calling ToString, so a cell with no value throws instead of giving an empty entry.
    ''' </summary>
    Private Shared Function Column(grid As DataGridView, name As String) As String()
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(row) row.Cells(name).Value.ToString()).ToArray()
    End Function

    <Fact>
    Public Sub LiveView_ListsCyclesSinceMidnightSevenDaysAgoNewestFirstColoured()
        App.CreateDatabase(migrated:=True)
        ' The timestamps straddle the cutoff. OLD sits one minute before midnight seven days ago
        ' and must be left out, while EDGE sits exactly on it and must be kept, so the lower bound
        ' is inclusive.
        App.AddCycle("OLD", Today.AddDays(-7).AddMinutes(-1), "1", "0")
        App.AddCycle("EDGE", Today.AddDays(-7), "2", "0")
        App.AddCycle("FAIL", Today.AddDays(-1), "3", "2")
        App.AddCycle("NEW", Today.AddMinutes(5), "4", "0")
        Using program As New App()
            Dim grid As DataGridView = program.Main.liveDataGrid
            Assert.Equal({"NEW", "FAIL", "EDGE"}, program.Ui(Function() Column(grid, "Serial")))
            ' The statuses follow the row order asserted above: FAIL's seeded status "2" is shown
            ' as FAIL - LID OPENED, and "0" is shown as PASS.
            Assert.Equal({"PASS", "FAIL - LID OPENED", "PASS"}, program.Ui(Function() Column(grid, "Status")))
            Assert.Equal("HYGEA D3NTAL", program.Ui(Function() grid.Rows(0).Cells("Model").Value))
            ' Date/Time uses day/month/year with a 24-hour clock, so five minutes past midnight
            ' today reads as today's date followed by 00:05.
            Assert.Equal(Today.AddMinutes(5).ToString("dd/MM/yyyy HH:mm"), program.Ui(Function() grid.Rows(0).Cells("Date/Time").Value))
            ' The colour is polled rather than read once. The failed row, second in order, is
            ' awaited first, so the passing row's colour is read only after colouring has been
            ' seen.
            App.WaitFor(Function() program.Ui(Function() grid.Rows(1).DefaultCellStyle.BackColor = Color.FromArgb(255, 120, 120)))
            Assert.Equal(Color.FromArgb(120, 255, 150), program.Ui(Function() grid.Rows(0).DefaultCellStyle.BackColor))
        End Using
    End Sub

    <Fact>
    Public Sub Archive_ListsTheWholeDaysPickedNewestFirst()
        App.CreateDatabase(migrated:=True)
        Dim first As New DateTime(2026, 11, 10)
        App.AddCycle("BEFORE", first.AddMinutes(-1), "5", "0")
        App.AddCycle("EARLY", first, "9", "0")
        ' Together with BEFORE and AFTER, these bracket the two picked days: one minute before the
        ' first day and midnight after the second are outside, while 23:59 on the last day is
        ' inside, so TO covers its whole day.
        App.AddCycle("LATE", first.AddDays(1).AddHours(23).AddMinutes(59), "1", "1")
        App.AddCycle("AFTER", first.AddDays(2), "5", "0")
        ' A culture whose date separator is not "/".
        Using program As New App(culture:="de-DE")
            ' Without the test's own culture, as a user's click comes.
            Using Threading.ExecutionContext.SuppressFlow()
                program.Main.BeginInvoke(Sub()
                                             program.Main.tabControl.SelectedTab = program.Main.tabArchivedData
                                             program.Main.toDatePicker.Value = first.AddDays(1)
                                             program.Main.fromDatePicker.Value = first
                                             program.Main.btnGo.PerformClick()
                                         End Sub)
            End Using
            ' The click is only posted, so the test polls until the archive grid has rows before
            ' reading them.
            App.WaitFor(Function() program.Ui(Function() program.Main.archiveDataGrid.Rows.Count > 0))
            Assert.Equal({"LATE", "EARLY"}, program.Ui(Function() Column(program.Main.archiveDataGrid, "Serial")))
        End Using
    End Sub

    <Fact>
    Public Sub Archive_PickersStayInOrder()
        App.CreateDatabase(migrated:=True)
        Using program As New App()
            Dim main As frmMain = program.Main
            ' Reads both pickers' dates in one call on the form's thread, giving FROM and then TO.
            Dim dates = Function() program.Ui(Function() {main.fromDatePicker.Value.Date, main.toDatePicker.Value.Date})
            program.Ui(Sub() main.fromDatePicker.Value = New DateTime(2030, 6, 15))
            ' Moving FROM onto or past TO pushes TO to the following day, so 15 June gives TO 16
            ' June.
            Assert.Equal({New DateTime(2030, 6, 15), New DateTime(2030, 6, 16)}, dates())
            program.Ui(Sub() main.toDatePicker.Value = New DateTime(2030, 6, 1))
            ' Moving TO before FROM pulls FROM back to the day before, so 1 June gives FROM 31
            ' May.
            Assert.Equal({New DateTime(2030, 5, 31), New DateTime(2030, 6, 1)}, dates())
            ' At the earliest date FROM can't move a day back, so it takes TO's day and TO moves on.
            program.Ui(Sub() main.toDatePicker.Value = main.toDatePicker.MinDate)
            Assert.Equal({New DateTime(2000, 1, 1), New DateTime(2000, 1, 2)}, dates())
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClick_ShowsEveryFieldOfTheRecord()
        App.CreateDatabase(migrated:=True)
        App.AddCycle("S100", Today.AddHours(9).AddMinutes(30), "12", "2")
        App.AddCycle("S200", New DateTime(2026, 11, 10, 8, 15, 0), "7", "0")
        Using program As New App()
            ' Describes column 0, row 0 at position 0,0 with a left button and a click count of 2,
            ' and is reused for both grids.
            Dim doubleClick As New DataGridViewCellMouseEventArgs(0, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
            program.Ui(Sub() App.Raise(program.Main.liveDataGrid, "OnCellMouseDoubleClick", doubleClick))
            ' The record window is found by polling the open forms for a visible frmCycleRecord
            ' and is kept for the later checks.
            Dim record As frmCycleRecord = App.WaitFor(Function() Application.OpenForms.OfType(Of frmCycleRecord)().FirstOrDefault(Function(form) form.Visible))
            ' Row 0 of the live grid is the newest cycle, S100 at 09:30 today, and its status "2"
            ' is expected to appear on the last label as FAIL - LID OPENED.
            Assert.Equal({"02010300", "HYGEA D3NTAL", "S100", Today.ToString("dd/MM/yyyy") & " 09:30", "12", "40Hz", "YES",
                          "55°C", "50°C", "60°C", "45°C", "56°C", "44°C", "57°C", "10 minute(s)", "11 minute(s)", "80%", "FAIL - LID OPENED"},
                         program.Ui(Function() {record.lblFirmware, record.lblModel, record.lblSerial, record.lblTimestamp, record.lblCycleNum,
                                                record.lblFrequency, record.lblLeap, record.lblSetTemp, record.lblUserTempMin, record.lblUserTempMax,
                                                record.lblCycleStartTemp, record.lblCycleEndTemp, record.lblCycleMinTemp, record.lblCycleMaxTemp,
                                                record.lblSetTime, record.lblRunTime, record.lblPower, record.lblStatus}.Select(Function(label) label.Text).ToArray()))

            ' The archive is narrowed to the single day of S200, so that record is row 0 of its
            ' grid.
            program.Ui(Sub()
                           program.Main.tabControl.SelectedTab = program.Main.tabArchivedData
                           program.Main.fromDatePicker.Value = New DateTime(2026, 11, 10)
                           program.Main.toDatePicker.Value = New DateTime(2026, 11, 10)
                           program.Main.btnGo.PerformClick()
                           App.Raise(program.Main.archiveDataGrid, "OnCellMouseDoubleClick", doubleClick)
                       End Sub)

            ' The labels are read from the window found earlier, so the second double-click is
            ' expected to refill the window already open.
            Assert.Equal({"S200", "10/11/2026 08:15"}, program.Ui(Function() {record.lblSerial.Text, record.lblTimestamp.Text}))
        End Using
    End Sub

    <Fact>
    Public Sub PrintRecord_PreviewsThePageUntilAClickOnTheForm()
        App.CreateDatabase(migrated:=True)
        App.AddCycle("S100", Today.AddHours(9).AddMinutes(30), "12", "0")
        App.AddCycle("S101", Today.AddHours(9), "11", "0")
        ' S101 differs from S100 in serial, time, cycle number and the sonozyme flag set to 'N',
        ' so the Sonozyme Added field can be compared between the two printouts.
        App.Execute("UPDATE cycle_records SET sonozyme = 'N' WHERE serial = 'S101'")
        Using program As New App()
            Dim main As frmMain = program.Main
            ' Clicks a row, prints it and gives the preview's page, drawn in hundredths of an inch.
            Dim printed = Function(row As Integer) As Bitmap
                              program.Ui(Sub()
                                             main.liveDataGrid.CurrentCell = main.liveDataGrid.Rows(row).Cells(0)
                                             App.Raise(main.liveDataGrid, "OnCellClick", New DataGridViewCellEventArgs(0, row))
                                         End Sub)
                              Assert.True(program.Ui(Function() main.btnLivePrint.Enabled))
                              ' The click is posted rather than run through Ui because it opens
                              ' the modal print dialog, which App.Answer then confirms with OK.
                              main.BeginInvoke(Sub() main.btnLivePrint.PerformClick())
                              App.Answer("Print", "OK")
                              Dim preview As PrintPreviewDialog = App.WaitFor(Function() Application.OpenForms.OfType(Of PrintPreviewDialog)().FirstOrDefault(Function(form) form.Visible))
                              ' Mono keeps the rendered pages in page_infos.
                              Dim pages = App.WaitFor(Function() preview.Invoke(Function() GetType(PrintPreviewControl).GetField("page_infos", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(preview.PrintPreviewControl)))
                              ' The page is copied into a new Bitmap before the preview closes, so
                              ' the returned page stays usable afterwards.
                              Dim page As New Bitmap(CType(pages(0).Image, Bitmap))
                              preview.Invoke(Sub() preview.Close())
                              Return page
                          End Function
            ' Counts how many of the 300 pixel columns from left hold at least one dark pixel
            ' among the 20 rows from top. At a hundredth of an inch per unit, top 67 is about 17
            ' mm, 157 about 40 mm and 276 about 70 mm.
            Dim inked = Function(page As Bitmap, left As Integer, top As Integer) Enumerable.Range(left, 300).Count(Function(x) Enumerable.Range(top, 20).Any(Function(y) page.GetPixel(x, y).GetBrightness() < 0.5))
            Dim withSonozyme As Bitmap = printed(0)
            Assert.True(inked(withSonozyme, 59, 67) > 50, "the title, 17 mm down")
            Assert.True(inked(withSonozyme, 59, 157) > 10, "the first field, 40 mm down")
            ' Sonozyme Added, 70 mm down: S101's NO is narrower than S100's YES.
            Assert.True(inked(printed(1), 315, 276) < inked(withSonozyme, 315, 276), "Sonozyme Added")

            ' A click on the form itself is expected to disable the print button again.
            program.Ui(Sub() App.Raise(main, "OnClick", EventArgs.Empty))
            Assert.False(program.Ui(Function() main.btnLivePrint.Enabled))
        End Using
    End Sub
End Class
