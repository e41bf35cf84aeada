''' <summary>
''' Checks the main window: its layout on opening, settings that persist across a close and reopen,
''' the panel toggle, mode-dependent controls, and the logo link. Settings live under the
''' TORRATIA-2-ARCHIVE application, section "Archive", and are read with SaveSetting and GetSetting.
''' The form restores them when it opens and writes them when it closes, so the order of the two
''' WithForm calls matters.
''' </summary>
Public Class WindowTests
    <Fact>
    Public Sub OpenShowsStripsGridPortsAndRestoredSettings()
        ' These values are stored before the form opens so the test can see them restored into the
        ' toolbar.
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "Mode", "По времени")
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "Protocol", "MODBUS")
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "Start", "7")
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "Stop", "42")
        WithForm(Sub(F)
                     ' The form should show four tool strips and a grid of twelve columns.
                     Assert.Equal(4, F.Controls.OfType(Of ToolStrip)().Count())
                     Assert.Equal(12, F.DataGridView.Columns.Count)
                     ' The serial port list should include a Linux USB port name.
                     Assert.Contains("/dev/ttyUSB0", F.TSPortComboBox.Items.Cast(Of String)())
                     Assert.Equal("По времени", F.TSModeComboBox.Text)
                     Assert.Equal("MODBUS", F.TSProtocolComboBox.Text)
                     Assert.Equal("7", F.TSStartTextBox.Text)
                     Assert.Equal("42", F.TSStopTextBox.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ClosingSavesSettingsThatTheNextOpenShows()
        WithForm(Sub(F)
                     F.TSStopTextBox.Text = "77"
                     F.TSParityComboBox.Text = "Четная"
                     F.TSBCVPanel.Checked = False
                 End Sub)
        ' The value is already in the stored settings once the first form has closed.
        Assert.Equal("77", GetSetting("TORRATIA-2-ARCHIVE", "Archive", "Stop"))
        WithForm(Sub(F)
                     Assert.Equal("77", F.TSStopTextBox.Text)
                     Assert.Equal("Четная", F.TSParityComboBox.Text)
                     ' An unchecked panel button was saved and comes back as a hidden
                     ' current-values strip.
                     Assert.False(F.ToolStripCurrentValues.Visible)
                     ' Checked panel and parity "Нет" are written back so the next stored settings
                     ' don't carry this test's changes.
                     F.TSBCVPanel.Checked = True
                     F.TSParityComboBox.Text = "Нет"
                 End Sub)
    End Sub

    <Fact>
    Public Sub PanelButtonHidesAndShowsCurrentValues()
        WithForm(Sub(F)
                     ' Forcing Checked first gives the two clicks a known starting state; each
                     ' click toggles it, and visibility follows.
                     F.TSBCVPanel.Checked = True
                     F.TSBCVPanel.PerformClick()
                     Assert.False(F.ToolStripCurrentValues.Visible)
                     F.TSBCVPanel.PerformClick()
                     Assert.True(F.ToolStripCurrentValues.Visible)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ModeShowsItsControlsAndStepUnitSetsPickerFormat()
        WithForm(Sub(F)
                     F.TSModeComboBox.Text = "По времени"
                     ' Time mode shows the private start-time host and hides the start-index box.
                     Assert.True(Field(Of ToolStripControlHost)(F, "TSStartTime").Available)
                     Assert.False(F.TSStartTextBox.Available)
                     Assert.Equal("Запрошенное время", F.RQDataColumn.HeaderText)
                     F.TSTimeStepComboBox.Text = "дни"
                     ' A step unit of days gives the step picker the custom format "dd".
                     Assert.Equal("dd", Field(Of DateTimePicker)(F, "DTPStepTime").CustomFormat)
                     F.TSModeComboBox.Text = "По индексу"
                     Assert.True(F.TSStartTextBox.Available)
                     ' Index mode brings back the start box and renames the requested-value
                     ' column.
                     Assert.Equal("Запрошенный индекс", F.RQDataColumn.HeaderText)
                 End Sub)
    End Sub

    <Fact>
    Public Sub LogoClickOpensTheMakersAddressAndTheFormStaysOpen()
        ClearLog("opened.log")
        WithForm(Sub(F)
                     F.TSLinkLogoLabel.PerformClick()
                     ' Waits, with a limit of 10, until the log records that the vendor's web
                     ' address was opened; the form must still be visible afterwards.
                     Pump(Function() LogLines("opened.log").Contains("http://www.vendor.example"), 10)
                     Assert.True(F.Visible)
                 End Sub)
    End Sub
End Class
