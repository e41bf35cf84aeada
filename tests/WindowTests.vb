Public Class WindowTests
    <Fact>
    Public Sub OpenShowsStripsGridPortsAndRestoredSettings()
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "Mode", "По времени")
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "Protocol", "MODBUS")
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "Start", "7")
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "Stop", "42")
        WithForm(Sub(F)
                     Assert.Equal(4, F.Controls.OfType(Of ToolStrip)().Count())
                     Assert.Equal(12, F.DataGridView.Columns.Count)
                     Assert.Contains("/dev/ttyUSB0", F.TSPortComboBox.Items.Cast(Of String)())
                     Assert.Equal("По времени", F.TSModeComboBox.Text)
                     Assert.Equal("MODBUS", F.TSProtocolComboBox.Text)
                     Assert.Equal("7", F.TSStartTextBox.Text)
                     Assert.Equal("42", F.TSStopTextBox.Text)
                 End Sub)
    End Sub
End Class
