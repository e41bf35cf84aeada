Public Class ArchiveTests
    Private Sub ReadByIndex(F As OBNOZO.TORRATIA2ArchiveForm, Protocol As String, Start As String, [Stop] As String, Optional Address As String = "1")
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
        Dim First = Cells(F, 0)
        Assert.Equal({"8", "8", New Date(2026, 1, 1, 8, 0, 0).ToString(), "10,000000", "1,000000", "8:00:00"}, First.Take(6))
        Assert.Equal({"--", "--", "--", "--", "--"}, First.Skip(6))
        Assert.Equal({"9:30:00", "1:00:00", "1,250000", "0,125000", "0:30:00", "0:30:00"}, Cells(F, 2).Skip(5))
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
End Class
