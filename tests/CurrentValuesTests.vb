Public Class CurrentValuesTests
    Private Shared Function Panel(F As OBNOZO.TORRATIA2ArchiveForm) As String()
        Return {F.TSLSNV.Text, F.TSLDuV.Text, F.TSLQV.Text, F.TSLVfV.Text, F.TSLVrV.Text, F.TSLTnV.Text, F.TSLTpD.Text, F.TSLTpT.Text, F.TSLNaV.Text}
    End Function

    Private Shared Sub ReadCurrentValues(F As OBNOZO.TORRATIA2ArchiveForm, Protocol As String)
        Connect(F, Protocol)
        RunJob(F, Sub() F.TSButtonCurrentValues.PerformClick())
    End Sub

    <Fact>
    Public Sub CurrentValuesOverDCON()
        WithForm(Sub(F)
                     ReadCurrentValues(F, "DCON")
                     ' A 100-record archive gives 100×1.25 = 125 and 100×0.125 = 12.5, uptime
                     ' (360000 − 10×1800)/3600 = 95 h, and a last record stamped 100 h in.
                     Assert.Equal({"12345", "50", "3.500000", "125.000000", "12.500000", "95.000000", "05.01.2026", "04:00:00", "100"}, Panel(F))
                 End Sub)
    End Sub

    <Fact>
    Public Sub CurrentValuesOverModbus()
        WithForm(Sub(F)
                     ReadCurrentValues(F, "MODBUS")
                     ' Over Modbus the floats take the culture's decimal mark, and the hours show
                     ' two decimals.
                     Assert.Equal({"12345", "50", "3,500000", "125,000000", "12,500000", "95,00", "05.01.2026", "04:00:00", "100"}, Panel(F))
                 End Sub)
    End Sub

    <Fact>
    Public Sub StopButtonEndsTheCurrentValuesRead()
        WithForm(Sub(F)
                     Connect(F, "DCON")
                     RunJob(F, Sub()
                                   F.TSButtonCurrentValues.PerformClick()
                                   Pump(Function() F.TSLSNV.Text <> "-")
                                   F.TSButtonStop.PerformClick()
                               End Sub)
                     ' A size still "-" shows the stop ended the read before its last value.
                     Assert.Equal("-", F.TSLNaV.Text)
                     Assert.True(F.TSButtonCurrentValues.Available)
                 End Sub)
    End Sub

    <Fact>
    Public Sub CopyPutsThePanelOnTheClipboard()
        WithForm(Sub(F)
                     F.TSCopyButton.PerformClick()
                     Dim Row As Func(Of String, String) = Function(Name) Name & vbTab & "-" & vbTab & vbCrLf
                     ' Unread, every value is "-"; after a leading CRLF each row is name, tab,
                     ' value, tab, CRLF, and Tп carries two values.
                     Assert.Equal(vbCrLf & Row("SN") & Row("Dу(мм)") & Row("Q(м³/ч)") & Row("Vп(м³)") & Row("Vр(м³)") & Row("Tн(ч)") & "Tп" & vbTab & Row("-") & Row("Nа"), Clipboard.GetText())
                 End Sub)
    End Sub

    <Fact>
    Public Sub ClickOnArchiveSizeSetsTheStopIndex()
        WithForm(Sub(F)
                     ReadCurrentValues(F, "DCON")
                     Raise(F.TSLNaV, "OnClick", EventArgs.Empty)
                     ' A size of 100 sets the stop index to the last record, 99.
                     Assert.Equal("99", F.TSStopTextBox.Text)
                 End Sub)
    End Sub

    ''' <summary>Dials the modem stand-in with a fresh meter log.</summary>
    Private Shared Sub Dial(F As OBNOZO.TORRATIA2ArchiveForm, Number As String)
        Connect(F, "DCON")
        ClearLog("meter.log")
        F.TSTextBoxPhoneNumber.Text = Number
        RunJob(F, Sub() F.TSButtonModemConnect.PerformClick())
    End Sub

    <Fact>
    Public Sub ModemDialsHangsUpAndReportsNoCarrier()
        WithForm(Sub(F)
                     Dial(F, "5551234")
                     Assert.Contains("Модемное соединение установлено.", Messages)
                     Assert.False(F.TSPortComboBox.Enabled)
                     Assert.False(F.TSButtonModemConnect.Enabled)
                     RunJob(F, Sub() F.TSButtonModemDisconnect.PerformClick())
                     Assert.Contains("Соединение успешно разорвано.", Messages)
                     Assert.True(F.TSPortComboBox.Enabled)
                     ' Each command ends in CR ([13]) except the +++ escape sent before ATH0.
                     Assert.Equal({"AT[13]", "ATZ[13]", "ATDT5551234[13]", "+++", "ATH0[13]"}, LogLines("meter.log"))
                     Dial(F, "")
                     Assert.Contains("Соединение не установлено.", Messages)
                 End Sub)
        ' After the failed dial, closing the form sent no hang-up.
        Assert.Equal({"AT[13]", "ATZ[13]", "ATDT[13]"}, LogLines("meter.log"))
    End Sub

    <Fact>
    Public Sub ClosingWhileConnectedHangsUpFirst()
        WithForm(Sub(F) Dial(F, "5551234"))
        Assert.Equal({"+++", "ATH0[13]"}, LogLines("meter.log").Skip(3))
    End Sub

    <Fact>
    Public Sub SpeedChangeTellsTheMeterAndTimeoutsFollowPortAndSpeed()
        WithForm(Sub(F)
                     Connect(F, "DCON")
                     ClearLog("meter.log")
                     Dim Wait = Field(Of NumericUpDown)(F, "WaitTimeOutNumUpDown")
                     Wait.Value = 300
                     F.TSSpeedComboBox.Text = "19200"
                     ' Each speed keeps its own wait timeout: 300 set at 9600 and 400 at 19200
                     ' return when that speed is chosen again.
                     Assert.Equal(200, Wait.Value)
                     Wait.Value = 400
                     F.TSSpeedComboBox.Text = "9600"
                     Assert.Equal(300, Wait.Value)
                     F.TSSpeedComboBox.Text = "19200"
                     Assert.Equal(400, Wait.Value)
                 End Sub)
        ' A speed frame carries list positions, 3 for 9600 and 4 for 19200, then their sum, 7.
        Assert.Equal({"[255][240][255]3 4 7", "speed 19200", "[255][240][255]4 3 7", "speed 9600"}, LogLines("meter.log").Take(4))
    End Sub
End Class
