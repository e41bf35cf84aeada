''' <summary>
''' Checks device profiles kept in an INI file beside the program: saving two, listing them, loading
''' each one's fields, deleting one, and rejecting an empty name. It also checks that the
''' configuration button opens that file in notepad. Profiles are written through the toolbar fields
''' and the add button, and the file itself is checked after the form closes.
''' </summary>
Public Class ProfileTests
    Private Shared ReadOnly IniFile As String = IO.Path.Combine(Environment.CurrentDirectory, "TORRATIA-2-ARCHIVE.ini")

    ''' <summary>
    ''' Fills every profile field and then clicks add, the same way a user saves a profile.
    ''' </summary>
    Private Shared Sub Save(F As OBNOZO.TORRATIA2ArchiveForm, Name As String, Phone As String, Address As String, Protocol As String, Mode As String, [Stop] As String)
        F.TSDeviceComboBox.Text = Name
        F.TSTextBoxPhoneNumber.Text = Phone
        F.TSAddressComboBox.Text = Address
        F.TSProtocolComboBox.Text = Protocol
        F.TSModeComboBox.Text = Mode
        F.TSStopTextBox.Text = [Stop]
        F.TSAddDeviceButton.PerformClick()
    End Sub

    <Fact>
    Public Sub ProfilesAreSavedListedLoadedAndDeleted()
        ' Starting with no file means only the two profiles saved here can appear in the list.
        IO.File.Delete(IniFile)
        WithForm(Sub(F)
                     Save(F, "Узел учёта 1", "5551234", "3", "MODBUS", "По времени", "50")
                     Save(F, "Узел учёта 2", "5559876", "4", "DCON", "По индексу", "60")
                     ' The device list is filled when it drops down, so the drop-down is raised
                     ' before the items are read.
                     Raise(F.TSDeviceComboBox, "OnDropDown", EventArgs.Empty)
                     Assert.Equal({"Узел учёта 1", "Узел учёта 2"}, F.TSDeviceComboBox.Items.Cast(Of String)())
                     ' Selecting a device loads its stored fields into the toolbar.
                     F.TSDeviceComboBox.SelectedIndex = 0
                     Assert.Equal({"5551234", "3", "MODBUS", "По времени", "50"}, {F.TSTextBoxPhoneNumber.Text, F.TSAddressComboBox.Text, F.TSProtocolComboBox.Text, F.TSModeComboBox.Text, F.TSStopTextBox.Text})
                     F.TSDeviceComboBox.SelectedIndex = 1
                     Assert.Equal({"5559876", "4", "DCON", "По индексу", "60"}, {F.TSTextBoxPhoneNumber.Text, F.TSAddressComboBox.Text, F.TSProtocolComboBox.Text, F.TSModeComboBox.Text, F.TSStopTextBox.Text})
                     F.TSDeviceComboBox.SelectedIndex = 0
                     ' The selected entry, device 1, is the one deleted.
                     F.TSDeleteDeviceButton.PerformClick()
                     Raise(F.TSDeviceComboBox, "OnDropDown", EventArgs.Empty)
                     Assert.Equal({"Узел учёта 2"}, F.TSDeviceComboBox.Items.Cast(Of String)())
                     ' An empty name is refused with a message instead of being saved.
                     F.TSDeviceComboBox.Text = ""
                     F.TSAddDeviceButton.PerformClick()
                     Assert.Equal("Введите наименование прибора", Messages.Last())
                 End Sub)
        ' The file is checked after WithForm returns; the deleted section header is gone, while
        ' the other profile's phone key remains.
        Assert.DoesNotContain("[Узел учёта 1]", IO.File.ReadAllLines(IniFile))
        Assert.Contains("Телефон=5559876", IO.File.ReadAllLines(IniFile))
    End Sub

    <Fact>
    Public Sub ConfigButtonOpensTheProfilesFileInTheEditor()
        ClearLog("opened.log")
        WithForm(Sub(F)
                     F.TSCfgButton.PerformClick()
                     ' Waits, with a limit of 10, until the log shows notepad launched with the
                     ' profile file as its argument.
                     Pump(Function() LogLines("opened.log").Any(Function(L) L.StartsWith("notepad.exe ") AndAlso L.EndsWith("TORRATIA-2-ARCHIVE.ini")), 10)
                 End Sub)
    End Sub
End Class
