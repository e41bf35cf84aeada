Public Class ArchiveTests
    ''' <summary>
    ''' Clear-before-read is ticked so the grid holds only this read, and step 1 takes every index
    ''' from Start to Stop inclusive, so 8 to 11 gives four rows.
    ''' </summary>
    Friend Shared Sub ReadByIndex(F As OBNOZO.TORRATIA2ArchiveForm, Protocol As String, Start As String, [Stop] As String, Optional Address As String = "1")
        Connect(F, Protocol, Address)
        F.TSModeComboBox.Text = "По индексу"
        F.TSClearBeforeReadButton.Checked = True
        F.TSStartTextBox.Text = Start
        F.TSStopTextBox.Text = [Stop]
        F.TSStepComboBox.Text = "1"
        RunJob(F, Sub() F.TSStartButton.PerformClick())
    End Sub

    ''' <summary>Rows 8 to 11 of the meter's archive: a power cut of half an hour before record 10.</summary>
    Private Sub AssertRecords8To11(F As OBNOZO.TORRATIA2ArchiveForm)
        Assert.Equal(4, F.DataGridView.Rows.Count)
        ' DCON gives the meter's own text, Modbus the culture's decimal mark.
        Dim First = Cells(F, 0).Select(Function(C) C.Replace(".000000", ",000000")).ToArray()
        ' Record 8 gives 8×1.25 = 10 and 8×0.125 = 1, and uptime 8×3600 s = 8:00:00 with no cut
        ' yet.
        Assert.Equal({"8", "8", New Date(2026, 1, 1, 8, 0, 0).ToString(), "10,000000", "1,000000", "8:00:00"}, First.Take(6))
        ' The first row has no row before it, so its five difference cells stay "--".
        Assert.Equal({"--", "--", "--", "--", "--"}, First.Skip(6))
        ' Record 10 is the first after a cut: uptime 36000 − 1800 s = 9:30:00, only half an hour
        ' past record 9 against an hour of clock, so 0:30:00 without power.
        Assert.Equal({"9:30:00", "1:00:00", "1,250000", "0,125000", "0:30:00", "0:30:00"}, Cells(F, 2).Skip(5))
        ' Record 11 gains a full hour of uptime, so the time without power drops to 0:00:00.
        Assert.Equal({"10:30:00", "1:00:00", "1,250000", "0,125000", "1:00:00", "0:00:00"}, Cells(F, 3).Skip(5))
    End Sub

    <Fact>
    Public Sub ArchiveByIndexOverDCON()
        WithForm(Sub(F)
                     ReadByIndex(F, "DCON", "8", "11")
                     AssertRecords8To11(F)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ArchiveByIndexOverModbus()
        WithForm(Sub(F)
                     ReadByIndex(F, "MODBUS", "8", "11")
                     AssertRecords8To11(F)
                 End Sub)
    End Sub

    Private Sub ReadByTime(F As OBNOZO.TORRATIA2ArchiveForm, Protocol As String, Unit As String, Start As Date, [Stop] As Date, [Step] As Date)
        Connect(F, Protocol)
        F.TSModeComboBox.Text = "По времени"
        F.TSTimeStepComboBox.Text = Unit
        Field(Of DateTimePicker)(F, "DTPStartTime").Value = Start
        Field(Of DateTimePicker)(F, "DTPStopTime").Value = [Stop]
        Field(Of DateTimePicker)(F, "DTPStepTime").Value = [Step]
        RunJob(F, Sub() F.TSStartButton.PerformClick())
    End Sub

    <Fact>
    Public Sub ArchiveByTimeInHoursOverDCON()
        WithForm(Sub(F)
                     ' From 02:00 to 04:00 with MinimumDateTime.AddHours(1) as the step, one
                     ' record an hour is read: three rows.
                     ReadByTime(F, "DCON", "чч:мм:сс", New Date(2026, 1, 1, 2, 0, 0), New Date(2026, 1, 1, 4, 0, 0), DateTimePicker.MinimumDateTime.AddHours(1))
                     Assert.Equal(3, F.DataGridView.Rows.Count)
                     Assert.Equal({New Date(2026, 1, 1, 3, 0, 0).ToString(), "3", New Date(2026, 1, 1, 3, 0, 0).ToString()}, Cells(F, 1).Take(3))
                     Assert.Equal({"4", "4:00:00", "1:00:00"}, {Cells(F, 2)(1), Cells(F, 2)(5), Cells(F, 2)(6)})
                 End Sub)
    End Sub

    <Fact>
    Public Sub ArchiveByTimeInDaysOverModbus()
        WithForm(Sub(F)
                     ' Days from the 1st to the 3rd with MinimumDateTime as the step land on
                     ' records 0, 24 and 48.
                     ReadByTime(F, "MODBUS", "дни", New Date(2026, 1, 1), New Date(2026, 1, 3), DateTimePicker.MinimumDateTime)
                     Assert.Equal({"0", "24", "48"}, Enumerable.Range(0, 3).Select(Function(R) Cells(F, R)(1)))
                     ' Record 48 against 24: 24 h of clock and 24×1.25 = 30 m³, but two cuts, at
                     ' records 30 and 40, make uptime 23:00:00, so 1:00:00 without power.
                     Assert.Equal({"24:00:00", "30,000000", "23:00:00", "1:00:00"}, {Cells(F, 2)(6), Cells(F, 2)(7), Cells(F, 2)(9), Cells(F, 2)(10)})
                 End Sub)
    End Sub

    <Fact>
    Public Sub StopEndsAReadEarly()
        WithForm(Sub(F)
                     Connect(F, "DCON")
                     F.TSModeComboBox.Text = "По индексу"
                     F.TSStartTextBox.Text = "0"
                     F.TSStopTextBox.Text = "99"
                     RunJob(F, Sub()
                                   F.TSStartButton.PerformClick()
                                   Pump(Function() F.DataGridView.Rows.Count >= 2)
                                   F.TSStopButton.PerformClick()
                               End Sub)
                     ' A few rows may land before the worker sees the stop, hence a range, well
                     ' short of the 100 asked.
                     Assert.InRange(F.DataGridView.Rows.Count, 2, 10)
                     Assert.True(F.TSStartButton.Available)
                     Assert.False(F.TSStopButton.Available)
                     Assert.False(F.SerialPort.IsOpen)
                 End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickReadsTheRowAgain()
        WithForm(Sub(F)
                     ReadByIndex(F, "DCON", "8", "9")
                     F.DataGridView.Rows(1).SetValues("9", "--", "--", "--", "--", "--", "--", "--", "--", "--", "--")
                     Raise(F.DataGridView, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, 1))
                     ' The reread keeps the DCON dots: 9×1.25 = 11.25, 9×0.125 = 1.125, one hour
                     ' after row 0.
                     Assert.Equal({"9", "9", New Date(2026, 1, 1, 9, 0, 0).ToString(), "11.250000", "1.125000", "9:00:00", "1:00:00"}, Cells(F, 1).Take(7))
                 End Sub)
    End Sub

    <Fact>
    Public Sub ClearButtonKeepsOrClearsRowsBeforeARead()
        WithForm(Sub(F)
                     ReadByIndex(F, "DCON", "10", "11")
                     ' With clear unticked, rows 9 and 10 are appended after rows 10 and 11.
                     F.TSClearBeforeReadButton.Checked = False
                     F.TSStartTextBox.Text = "9"
                     F.TSStopTextBox.Text = "10"
                     RunJob(F, Sub() F.TSStartButton.PerformClick())
                     Assert.Equal(4, F.DataGridView.Rows.Count)
                     ' Record 9 after record 11: time 2 h back, uptime 1 h 30 min back, so the time
                     ' without power is half an hour back; under an hour the sign stays.
                     Assert.Equal({"-2:00:00", "-1:30:00", "-0:30:00"}, {Cells(F, 2)(6), Cells(F, 2)(9), Cells(F, 2)(10)})
                     ' Ticked again, the same read replaces all four rows with its two.
                     F.TSClearBeforeReadButton.Checked = True
                     RunJob(F, Sub() F.TSStartButton.PerformClick())
                     Assert.Equal(2, F.DataGridView.Rows.Count)
                 End Sub)
    End Sub

    <Fact>
    Public Sub MistakesTheCodeChecksFor()
        WithForm(Sub(F)
                     ' An address the meter does not answer: the row is read, and empty.
                     ReadByIndex(F, "DCON", "3", "3", Address:="2")
                     Assert.Equal({"3", "--", "--", "--", "--", "--"}, Cells(F, 0).Take(6))
                     ' A start index that is not a number starts nothing.
                     F.TSStartTextBox.Text = "три"
                     F.TSStartButton.PerformClick()
                     Assert.False(F.BackgroundWorker.IsBusy)
                     Assert.Equal(1, F.DataGridView.Rows.Count)
                 End Sub)
    End Sub
End Class
