Imports Microsoft.Win32

''' <summary>One test for each job in JOBS.md, through the program's own forms and Connection.</summary>
Public Class JobTests
    <Fact>
    Sub Start_ShowsStartTimeSlotsAndNumberedList()
        Setup({"09:00", "13:30", "18:45"}, "Sales", "Stock")
        Dim app As New Global.SolvaTix.My.MyApplication
        ' The main form is built the way application start-up builds it, and then read back
        ' through the non-public MainForm property.
        Raise(app, "OnCreateMainForm")
        Using f As AutoBackup = app.GetType().GetProperty("MainForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(app)
            f.Show()
            Assert.StartsWith("App Start Time", f.lblStartTime.Text)
            Assert.Equal({"09:00", "13:30", "18:45"}, {f.lblFirstTime, f.lblSecondTime, f.lblThirdTime}.Select(Function(l) CDate(l.Text).ToString("HH:mm")))
            ' The grid's first two cells are expected to hold a running number and the database
            ' name for each DBList row, in insertion order.
            Assert.Equal({"1 Sales", "2 Stock"}, f.Grd.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & " " & r.Cells(1).Value))
        End Using
        ' A master without BackupTime: the error shows and the timers stay off.
        Run("Alter table BackupTime rename to BackupTimeOld")
        Try
            Dim message As String = ""
            ' The message box is modal and blocks inside f.Show(), so the closer must be queued
            ' before the form is shown; it retries on each tick until the box exists.
            WhenShown(Sub() message = CloseMessageBox())
            Using f As New AutoBackup
                f.Show()
                Assert.Contains("BackupTime", message)
                Assert.False(f.Timer1.Enabled)
            End Using
        Finally
            ' The table is renamed back even when an assertion fails, because every later Setup
            ' deletes from and inserts into BackupTime.
            Run("Alter table BackupTimeOld rename to BackupTime")
        End Try
    End Sub

    <Fact>
    Sub ScheduledBackup_CopiesEachListedDatabaseOnceASlotMatches()
        Dim folder As String = Path.Combine(Application.StartupPath, "BACKUP", "Sales")
        ' Old copies are removed so that Max() below can only pick a file made by this run.
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Dim slot As String = ThisMinute()
        ' The first two slots share this minute: only the first fires on a tick.
        Setup({slot, slot, Now.AddHours(2).ToString("HH:mm")}, "Sales")
        Using f As New AutoBackup
            f.Show()
            ' The shorter interval makes a tick arrive within a second, so Pump's ten-second limit
            ' is enough.
            f.Timer1.Interval = 1000
            Pump(Function() f.lblFirstTime.BackColor = Color.Green)
            f.Timer1.Stop()
            Assert.Equal("Backup Complete at " & slot, f.Grd.Item(2, 0).Value)
            Assert.NotEqual(Color.Green, f.lblSecondTime.BackColor)
            Dim copy As String = Directory.GetFiles(folder).Max()
            Assert.StartsWith("Sales-" & Now.ToString("dd-MM-yyyy-HH"), Path.GetFileName(copy))
            ' The copy is read back with sqlite3, whose default output separates columns with |
            ' and rows with a newline.
            Assert.Equal("1|pen" & vbLf & "2|ink", Sqlite(copy, "select * from Orders order by Id"))
        End Using
        ' A tick held up past the slot's minute, as by a long backup, still runs it.
        Dim start As Date = Now
        Setup({start.ToString("HH:mm"), start.AddHours(1).ToString("HH:mm"), start.AddHours(2).ToString("HH:mm")}, "Sales")
        Using f As New AutoBackup
            f.Show()
            f.Timer1.Interval = 1000
            ' This is the start of the next minute. For example, a start of 14:05:37 is 845.6
            ' minutes, Int gives 845, and adding 1 gives 14:06:00.
            Dim turn As Date = start.Date.AddMinutes(Int(start.TimeOfDay.TotalMinutes) + 1)
            ' Sleeping on the UI thread holds back every tick until the slot's minute has passed,
            ' which imitates a long-running backup.
            Do While Now < turn
                Threading.Thread.Sleep(100)
            Loop
            Pump(Function() f.lblFirstTime.BackColor = Color.Green)
        End Using
    End Sub

    <Fact>
    Sub ScheduledBackup_ThirdSlotStopsTheTimerAndClosesTheWindow()
        Dim slot As String = ThisMinute()
        Setup({Now.AddHours(1).ToString("HH:mm"), Now.AddHours(2).ToString("HH:mm"), slot}, "Stock")
        ' No Using block is needed, because the third slot is expected to close and dispose the
        ' form itself.
        Dim f As New AutoBackup
        f.Show()
        f.Timer1.Interval = 1000
        Pump(Function() f.IsDisposed)
        Assert.Equal(Color.Green, f.lblThirdTime.BackColor)
        Assert.False(f.Timer1.Enabled)
    End Sub

    <Fact>
    Sub PeriodicReload_ReadsTimesAndListAgain()
        Setup({"09:00", "13:30", "18:45"}, "Sales")
        Using f As New AutoBackup
            f.Show()
            ' The tables change only after the form has loaded them, so the two-row grid and 10:15
            ' can only come from a reload.
            Setup({"10:15", "13:30", "18:45"}, "Sales", "Stock")
            ' A 10 ms interval makes the reload timer fire almost at once instead of waiting for
            ' its normal period.
            f.Timer2.Interval = 10
            Pump(Function() f.Grd.Rows.Count = 2)
            Assert.Equal("10:15", CDate(f.lblFirstTime.Text).ToString("HH:mm"))
        End Using
    End Sub

    <Fact>
    Sub ChangeSetup_ShowsCurrentSetupAndReloadsAfter()
        Setup({"09:00", "13:30", "18:45"}, "Sales")
        Using f As New AutoBackup
            f.Show()
            ' Stock is added after the main form loaded, so the dialog showing "Sales Stock"
            ' proves that it reads the database again when it opens.
            Run("Insert into DBList (DBName) Values (@a)", "Stock")
            Dim times As String = "", names As String = ""
            WhenShown(Sub()
                          Dim c As ChangeTime = OpenForm(Of ChangeTime)()
                          times = String.Join(" ", {c.dtpFirst, c.DtpSecond, c.DtpThird}.Select(Function(p) p.Value.ToString("HH:mm")))
                          names = String.Join(" ", c.grd.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells(0).Value))
                          c.Close()
                      End Sub)
            Click(f.lblChangeSetup)
            Assert.Equal("09:00 13:30 18:45", times)
            Assert.Equal("Sales Stock", names)
            Assert.Equal(2, f.Grd.Rows.Count)
        End Using
    End Sub

    <Fact>
    Sub SaveSetup_WritesTimesAndNonEmptyNames()
        Setup({"09:00", "13:30", "18:45"}, "Sales")
        Dim c As New ChangeTime
        c.Show()
        c.dtpFirst.Value = New Date(2000, 1, 1, 7, 15, 0)
        c.grd.Rows.Add()
        c.grd.Rows.Add()
        ' Row 1 stays empty and row 2 gets Stock. DBList then holding only Sales and Stock shows
        ' that empty names are skipped.
        c.grd.Item(0, 2).Value = "Stock"
        c.cmdUpdate.PerformClick()
        Dim times As DataTable = Query("Select * from BackupTime")
        Assert.Equal(1, times.Rows.Count)
        ' Only the time of day is compared, so the year 2000 date on the picker does not matter.
        Assert.Equal({"07:15:00", "13:30:00", "18:45:00"}, times.Rows(0).ItemArray.Select(Function(t) CDate(t).ToString("HH:mm:ss")))
        Assert.Equal({"Sales", "Stock"}, Query("Select * from DBList").Rows.Cast(Of DataRow).Select(Function(r) r(0)))
        Assert.True(c.IsDisposed)
    End Sub

    <Fact>
    Sub EditList_RowPlusAddsAndDeleteRemoves()
        Setup({"09:00", "13:30", "18:45"}, "Sales", "Stock")
        Using c As New ChangeTime
            c.Show()
            Dim rows As Integer = c.grd.Rows.Count
            c.cmdAddRow.PerformClick()
            Assert.Equal(rows + 1, c.grd.Rows.Count)
            c.grd.CurrentCell = c.grd.Item(0, 0)
            ' Delete on the current first row removes Sales, which moves Stock up to row 0 and
            ' brings the count back to its value before the add.
            Raise(c.grd, "OnKeyDown", New KeyEventArgs(Keys.Delete))
            Assert.Equal("Stock", c.grd.Item(0, 0).Value)
            Assert.Equal(rows, c.grd.Rows.Count)
        End Using
    End Sub

    <Fact>
    Sub PickDatabase_LetterOpensSelectionAndEnterFillsTheCell()
        ' DBList is left empty, so the new row is the only one and the picker lists every database
        ' file the server knows.
        Setup({"09:00", "13:30", "18:45"})
        Using c As New ChangeTime
            c.Show()
            c.cmdAddRow.PerformClick()
            c.grd.CurrentCell = c.grd.Item(0, 0)
            Dim listed As String = "", search As String = ""
            WhenShown(Sub()
                          Dim l As frmListofValues = OpenForm(Of frmListofValues)()
                          listed = String.Join(" ", l.lstItems.Items.Cast(Of DataRowView).Select(Function(r) r("name")))
                          search = l.txtSearch.Text
                          Raise(l, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                      End Sub)
            ' A typed letter is expected to open the list with that letter as its search text.
            ' Enter then puts the first match, Sales, into the cell.
            Raise(c.grd, "OnKeyDown", New KeyEventArgs(Keys.S))
            Assert.Equal("master Sales Stock", listed)
            Assert.Equal("S", search)
            Assert.Equal("Sales", c.grd.Item(0, 0).Value)
        End Using
    End Sub

    <Fact>
    Sub ListFromTable_SelectsDistinctAliasedNamesInOrder()
        ' Stock is listed twice so that a single Stock in the result shows duplicates are removed,
        ' and Sales coming first shows the names are sorted.
        Setup({"09:00", "13:30", "18:45"}, "Stock", "Sales", "Stock")
        Using l As New frmListofValues
            l.Show()
            l.AddListOfValuesForm("DBList", "", "DBName", "", "DBName", True, True)
            Assert.Equal({"Sales", "Stock"}, l.lstItems.Items.Cast(Of DataRowView).Select(Function(r) r("ItemName")))
        End Using
    End Sub

    <Fact>
    Sub AddInStartup_WritesRunValueWithExecutablePath()
        Setup({"09:00", "13:30", "18:45"})
        Using c As New ChangeTime
            c.Show()
            Click(c.lblStartup)
        End Using
        Using run As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
            Assert.Equal(Application.ExecutablePath, run.GetValue(Application.ProductName))
            ' The value is deleted so the test leaves no start-up entry behind in the current
            ' user's registry.
            run.DeleteValue(Application.ProductName)
        End Using
    End Sub

    ' Mono's X11 driver re-minimises a form shown again while the window manager still holds its
    ' window iconic, so the restored window's visibility is not asserted here.
    <Fact>
    Sub Tray_MinimiseHidesToTheIconWhichRestoresOrExits()
        Setup({"09:00", "13:30", "18:45"}, "Sales")
        ' The same path runs once for each way of restoring. A new form is made each time because
        ' EXIT disposes the old one.
        For Each restore As String In {"DoubleClick", "OPEN"}
            Dim f As New AutoBackup
            f.Show()
            Dim icon As NotifyIcon = f.GetType().GetField("_NotifyIcon1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
            f.WindowState = FormWindowState.Minimized
            ' Hiding to the tray happens through window messages, so Pump keeps the message loop
            ' running until the form is hidden and the icon is shown.
            Pump(Function() Not f.Visible AndAlso icon.Visible)
            If restore = "OPEN" Then f.OPENToolStripMenuItem.PerformClick() Else Raise(icon, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
            Assert.False(icon.Visible)
            f.EXITToolStripMenuItem.PerformClick()
            Assert.True(f.IsDisposed)
        Next
    End Sub

    <Fact>
    Sub SqlError_ShowsServerMessageAndTheCallerGoesOn()
        Dim slot As String = ThisMinute()
        ' Ghost has no database file, so the server answers the backup with error 911. Sales is
        ' listed after it to show the loop continues past the error.
        Setup({slot, Now.AddHours(1).ToString("HH:mm"), Now.AddHours(2).ToString("HH:mm")}, "Ghost", "Sales")
        Dim message As String = ""
        Using f As New AutoBackup
            f.Show()
            WhenShown(Sub() message = CloseMessageBox())
            f.Timer1.Interval = 1000
            Pump(Function() f.lblFirstTime.BackColor = Color.Green)
            f.Timer1.Stop()
            Assert.Contains("Database 'Ghost' does not exist. Make sure that the name is entered correctly.", message)
            ' Row 1 is Sales. Its completion text shows the failed Ghost backup did not stop the
            ' other databases in the same slot.
            Assert.Equal("Backup Complete at " & slot, f.Grd.Item(2, 1).Value)
        End Using
    End Sub
End Class
