' Event handlers for a form that shows archive records from a TORRATIA-2 device in a grid and
' holds the link settings. Device profiles are saved to and loaded from INI sections named after
' the device. Timeouts are remembered in VB registry settings keyed by the port and speed pair.
' Current-value reading, CSV export and modem connect and disconnect all run on one
' BackgroundWorker, with an argument array whose first element is an operation number; each
' starter refuses to run while the worker is busy. Column auto-sizing is switched off during
' sorts, resizes and export and switched back to Fill afterwards.
Imports System.IO.Ports

Imports FastLibrary.Functions

Partial Public Class TORRATIA2ArchiveForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the profile stored in the INI section named by the device text. Each read passes the
    ''' control's current value as the default, so a missing key leaves that control unchanged.
    ''' Setting the port and speed fires their handlers, which load registry timeouts; the later
    ''' timeout reads then overwrite them with the profile values. A speed change here can also send
    ''' the speed command when Started is set.
    ''' </summary>
    Private Sub TSDeviceComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSDeviceComboBox.SelectedIndexChanged
        On Error Resume Next
        TSTextBoxPhoneNumber.Text = GetPrivateProfileStr(TSDeviceComboBox.Text, "Телефон", TSTextBoxPhoneNumber.Text, IniPath)
        TSAddressComboBox.Text = GetPrivateProfileStr(TSDeviceComboBox.Text, "Адрес", TSAddressComboBox.Text, IniPath)
        TSPortComboBox.Text = GetPrivateProfileStr(TSDeviceComboBox.Text, "Порт", TSPortComboBox.Text, IniPath)
        TSSpeedComboBox.Text = GetPrivateProfileStr(TSDeviceComboBox.Text, "Скорость", TSSpeedComboBox.Text, IniPath)
        TSParityComboBox.Text = GetPrivateProfileStr(TSDeviceComboBox.Text, "Четность", TSParityComboBox.Text, IniPath)
        WaitTimeOutNumUpDown.Value = GetPrivateProfileStr(TSDeviceComboBox.Text, "Таймаут ожидания", WaitTimeOutNumUpDown.Value, IniPath)
        ReceiveTimeOutNumUpDown.Value = GetPrivateProfileStr(TSDeviceComboBox.Text, "Таймаут приема", ReceiveTimeOutNumUpDown.Value, IniPath)
        TSProtocolComboBox.Text = GetPrivateProfileStr(TSDeviceComboBox.Text, "Протокол", TSProtocolComboBox.Text, IniPath)
        TSModeComboBox.Text = GetPrivateProfileStr(TSDeviceComboBox.Text, "Режим", TSModeComboBox.Text, IniPath)
        DTPStartTime.Text = GetPrivateProfileStr(TSDeviceComboBox.Text, "Начальное время", DTPStartTime.Text, IniPath)
        DTPStopTime.Text = GetPrivateProfileStr(TSDeviceComboBox.Text, "Конечное время", DTPStopTime.Text, IniPath)
        DTPStepTime.Text = GetPrivateProfileStr(TSDeviceComboBox.Text, "Шаг времени", DTPStepTime.Text, IniPath)
        TSTimeStepComboBox.Text = GetPrivateProfileStr(TSDeviceComboBox.Text, "Формат шага времени", TSTimeStepComboBox.Text, IniPath)
        TSStartTextBox.Text = GetPrivateProfileStr(TSDeviceComboBox.Text, "Старт", TSStartTextBox.Text, IniPath)
        TSStopTextBox.Text = GetPrivateProfileStr(TSDeviceComboBox.Text, "Стоп", TSStopTextBox.Text, IniPath)
        TSStepComboBox.Text = GetPrivateProfileStr(TSDeviceComboBox.Text, "Шаг", TSStepComboBox.Text, IniPath)
    End Sub

    ''' <summary>
    ''' Removes the whole INI section for the device named in the box, then clears the name.
    ''' </summary>
    Private Sub TSDeleteDeviceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSDeleteDeviceButton.Click
        On Error Resume Next
        DeleteSection(TSDeviceComboBox.Text, IniPath)
        TSDeviceComboBox.Text = ""
    End Sub

    Private Sub TSAddDeviceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSAddDeviceButton.Click
        On Error Resume Next
        ' An empty device name cannot name an INI section, so saving is refused with a message
        ' instead.
        If TSDeviceComboBox.Text <> Nothing And TSDeviceComboBox.Text <> "" Then
            ' Writes the same keys the selection handler reads, so a saved profile restores every
            ' field listed here.
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Телефон", TSTextBoxPhoneNumber.Text, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Адрес", TSAddressComboBox.Text, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Порт", TSPortComboBox.Text, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Скорость", TSSpeedComboBox.Text, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Четность", TSParityComboBox.Text, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Таймаут ожидания", WaitTimeOutNumUpDown.Value, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Таймаут приема", ReceiveTimeOutNumUpDown.Value, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Протокол", TSProtocolComboBox.Text, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Режим", TSModeComboBox.Text, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Начальное время", DTPStartTime.Text, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Конечное время", DTPStopTime.Text, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Шаг времени", DTPStepTime.Text, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Формат шага времени", TSTimeStepComboBox.Text, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Старт", TSStartTextBox.Text, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Стоп", TSStopTextBox.Text, IniPath)
            WritePrivateProfileStr(TSDeviceComboBox.Text, "Шаг", TSStepComboBox.Text, IniPath)
        Else
            MessageBox.Show("Введите наименование прибора", "Ошибка сохранения", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub TSDeleteEmptyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSDeleteEmptyButton.Click
        On Error Resume Next
        ' Runs from the last row to the first so that RemoveAt does not shift rows that have not
        ' been checked yet. A row is dropped when column 5 contains "--".
        For i = DataGridView.Rows.Count - 1 To 0 Step -1
            If DataGridView(5, i).Value.ToString.Contains("--") = True Then
                DataGridView.Rows.RemoveAt(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Double-clicking a data row rereads that one record. Header clicks give RowIndex -1 and are
    ''' ignored.
    ''' </summary>
    Private Sub DataGridView_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView.CellDoubleClick
        On Error Resume Next
        If e.RowIndex >= 0 Then
            ' In mode 0, column 0 holds a record index; in mode 1 it holds a date, which goes to
            ' the date overload of the archive read. A row is only updated when exactly six fields
            ' come back.
            If TSModeComboBox.SelectedIndex = 0 Then
                Dim Index As Integer = DataGridView.Item(0, e.RowIndex).Value
                Dim DataArray() As String = TORRATIA2ReadFromArchive(CInt(TSAddressComboBox.Text), Index)
                If DataArray.Length = 6 Then SetRowValues(DataArray, e.RowIndex)
            End If
            If TSModeComboBox.SelectedIndex = 1 Then
                Dim Index As Date = DateTime.Parse(DataGridView.Item(0, e.RowIndex).Value)
                Dim DataArray() As String = TORRATIA2ReadFromArchive(CInt(TSAddressComboBox.Text), Index)
                If DataArray.Length = 6 Then SetRowValues(DataArray, e.RowIndex)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks the comparison from the column's display format. "N0" compares as integers, "N6"
    ''' compares as doubles after passing each value through Sep, and "G" compares as dates. Other
    ''' formats keep the grid's default text ordering. Auto-sizing stays off until the Sorted
    ''' handler turns it back on.
    ''' </summary>
    Private Sub DataGridView_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles DataGridView.SortCompare
        On Error Resume Next
        DataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        Select Case e.Column.DefaultCellStyle.Format
            Case "N0"
                e.SortResult = CInt(e.CellValue1).CompareTo(CInt(e.CellValue2))
                e.Handled = True
            Case "N6"
                e.SortResult = CDbl(Sep(e.CellValue1)).CompareTo(CDbl(Sep(e.CellValue2)))
                e.Handled = True
            Case "G"
                e.SortResult = DateTime.Compare(DateTime.Parse(e.CellValue1), (DateTime.Parse(e.CellValue2)))
                e.Handled = True
        End Select
        ' A first value of "-" is always reported as greater, whatever the comparison above
        ' returned, so such a row moves toward the end in an ascending sort.
        If e.CellValue1 = "-" Then e.SortResult = 1
    End Sub

    Private Sub DataGridView_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView.Sorted
        DataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub

    ''' <summary>
    ''' Auto-sizing is off while the form is being dragged and comes back as Fill when the drag
    ''' ends.
    ''' </summary>
    Private Sub TORRATIA2ArchiveForm_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin
        DataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
    End Sub

    Private Sub TORRATIA2ArchiveForm_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        DataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub

    ''' <summary>
    ''' Builds the export table. Row 0 is the header list, and each later entry is one selected grid
    ''' row. Only visible columns whose header text is RoyalBlue are included; the colour is toggled
    ''' by right-clicking a header. "³" in headers becomes "3".
    ''' </summary>
    Private Function GetData2Export() As List(Of List(Of String))
        Dim DataList As New List(Of List(Of String))
        Dim HeaderList As New List(Of String)
        For Each Column As DataGridViewColumn In DataGridView.Columns
            If Column.Visible = True AndAlso Column.HeaderCell.Style.ForeColor = Color.RoyalBlue Then HeaderList.Add(Column.HeaderText.Replace("³", "3"))
        Next
        DataList.Add(HeaderList)
        For Each Row As DataGridViewRow In DataGridView.Rows
            Dim RowList As New List(Of String)
            ' Rows that are not selected are skipped, so a result with a count of 1 means that
            ' only the header is present.
            If Row.Selected = True Then
                For Each Cell As DataGridViewCell In Row.Cells
                    If Cell.Visible = True AndAlso DataGridView.Columns(Cell.ColumnIndex).HeaderCell.Style.ForeColor = Color.RoyalBlue Then
                        RowList.Add(Cell.Value)
                    End If
                Next
                DataList.Add(RowList)
            End If
        Next
        Return DataList
    End Function

    Private Sub TSCSVExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSCSVExportButton.Click
        Dim DataList As List(Of List(Of String)) = GetData2Export()
        ' A count above 1 needs at least one selected row, and a non-empty first list needs at
        ' least one marked column.
        If DataList.Count > 1 Then
            If DataList(0).Count > 0 Then
                Dim Address As Integer = 1
                ' The address must parse before export, and it is passed to the worker with code 3
                ' and the table.
                If Parse(TSAddressComboBox.Text, Address) = True Then
                    If BackgroundWorker.IsBusy = False Then
                        With SaveFileDialog
                            .Filter = "CSV files (*.csv)|*.csv"
                            .FilterIndex = 2
                            .RestoreDirectory = True
                            If .ShowDialog() = DialogResult.OK And .FileName <> "" Then
                                ' Auto-sizing is turned off during the export. No handler shown
                                ' here restores it.
                                DataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                                BackgroundWorker.RunWorkerAsync(New Object() {3, Address, DataList})
                            End If
                        End With
                    Else
                        MessageBox.Show("Невозможно выполнить экспорт. Выполняется другая операция.", "Внимание!!!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            Else
                MessageBox.Show("Не выбрано ни одного столбца для экспорта.", "Внимание!!!", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            MessageBox.Show("Не выбрано ни одной строки для экспорта.", "Внимание!!!", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' The text "По индексу" selects index mode, and any other text selects time mode. Only the
    ''' matching set of start, stop and step controls stays visible.
    ''' </summary>
    Private Sub TSModeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSModeComboBox.SelectedIndexChanged
        Dim Index As Boolean = False
        Dim Time As Boolean = False
        If TSModeComboBox.Text = "По индексу" Then Index = True Else Time = True
        TSStartLabel.Visible = Index
        TSStartTextBox.Visible = Index
        TSStopLabel.Visible = Index
        TSStepLabel.Visible = Index
        TSStopTextBox.Visible = Index
        TSStepComboBox.Visible = Index
        TSStartTime.Visible = Time
        TSStopTime.Visible = Time
        TSStepTime.Visible = Time
        TSStartTimeLabel.Visible = Time
        TSStopTimeLabel.Visible = Time
        TSStepTimeLabel.Visible = Time
        TSTimeStepComboBox.Visible = Time
        RQDataColumn.HeaderText = If(Index, "Запрошенный индекс", "Запрошенное время")
        ' The new format also drives DataGridView_SortCompare, so this column sorts as integers in
        ' index mode and as dates in time mode.
        RQDataColumn.DefaultCellStyle.Format = If(Index, "N0", "G")
        ' Every requested value in column 0 is reset to "--" because old values belong to the
        ' other mode.
        For Each Row As DataGridViewRow In DataGridView.Rows
            Row.Cells(0).Value = "--"
        Next
    End Sub


    ''' <summary>
    ''' Changes only the display format of the step picker. Text that matches none of the three
    ''' options leaves the previous format.
    ''' </summary>
    Private Sub TSTimeStepComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSTimeStepComboBox.SelectedIndexChanged
        If TSTimeStepComboBox.Text = "чч:мм:сс" Then DTPStepTime.CustomFormat = "HH:mm:ss"
        If TSTimeStepComboBox.Text = "дни" Then DTPStepTime.CustomFormat = "dd"
        If TSTimeStepComboBox.Text = "месяцы" Then DTPStepTime.CustomFormat = "MM"
    End Sub

    Private Sub TSProtocolComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSProtocolComboBox.SelectedIndexChanged, TSProtocolComboBox.TextChanged
        ' Protocol stores the list position, and it is also updated on typed text. SelectedIndex
        ' is -1 when the text matches no item. ProtocolType names the values 0 and 1.
        Protocol = TSProtocolComboBox.SelectedIndex
    End Sub

    Private Sub WaitTimeoutNumUpDown_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WaitTimeOutNumUpDown.TextChanged, WaitTimeOutNumUpDown.ValueChanged
        On Error Resume Next
        ' The value is saved only when both the port and the speed are known, under the key
        ' "port-speed". The working timeout is the control value times 1000, so 0.5 becomes 500.
        If TSPortComboBox.Text <> "" And TSSpeedComboBox.Text <> "" Then SaveSetting("TORRATIA-2", "WaitTimeout", TSPortComboBox.Text & "-" & TSSpeedComboBox.Text, WaitTimeOutNumUpDown.Value)
        WaitTimeout = WaitTimeOutNumUpDown.Value * 1000
    End Sub

    Private Sub ReceiveTimeoutNumUpDown_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReceiveTimeOutNumUpDown.TextChanged, ReceiveTimeOutNumUpDown.ValueChanged
        On Error Resume Next
        If TSPortComboBox.Text <> "" And TSSpeedComboBox.Text <> "" Then SaveSetting("TORRATIA-2", "ReceiveTimeout", TSPortComboBox.Text & "-" & TSSpeedComboBox.Text, ReceiveTimeOutNumUpDown.Value)
        ReceiveTimeout = ReceiveTimeOutNumUpDown.Value * 1000
    End Sub

    Private Sub TSBCVPanel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBCVPanel.CheckedChanged
        ToolStripCurrentValues.Visible = TSBCVPanel.Checked
    End Sub

    ''' <summary>
    ''' Address 0, or text that does not parse, silently starts nothing. DoEvents lets the swapped
    ''' Start and Stop buttons repaint before the worker starts with code 2.
    ''' </summary>
    Private Sub TSButtonCurrentValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSButtonCurrentValues.Click
        If BackgroundWorker.IsBusy = False Then
            Dim Address As Integer = 0
            If Integer.TryParse(TSAddressComboBox.Text, Address) And Address <> Nothing Then
                TSButtonCurrentValues.Visible = False
                TSButtonStop.Visible = True
                Application.DoEvents()
                BackgroundWorker.RunWorkerAsync(New Integer() {2, Address})
            End If
        Else
            MessageBox.Show("Невозможно запустить считывание. Выполняется другая операция.", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub TSButtonStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSButtonStop.Click
        ' This only asks for cancellation. The worker has to check CancellationPending to stop.
        BackgroundWorker.CancelAsync()
    End Sub


    ''' <summary>
    ''' Enables or disables the modem dial controls and the port, speed and parity controls
    ''' together.
    ''' </summary>
    Private Sub ModemConnectObjectsEnabledSet(ByVal State As Boolean)
        TSTextBoxPhoneNumber.Enabled = State
        TSButtonModemConnect.Enabled = State
        TSPortComboBox.Enabled = State
        TSSpeedComboBox.Enabled = State
        TSParityComboBox.Enabled = State
    End Sub

    Private Sub TSButtonModemConnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSButtonModemConnect.Click
        If BackgroundWorker.IsBusy = False Then
            Dim PhoneNumber As String = TSTextBoxPhoneNumber.Text
            ' Code 4 is passed with the phone number and the value 30.
            BackgroundWorker.RunWorkerAsync(New Object() {4, PhoneNumber, 30})
        Else
            MessageBox.Show("Невозможно запустить процедуру установки модемной связи. Выполняется другая операция.")
        End If
    End Sub

    Private Sub TSButtonModemDisconnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSButtonModemDisconnect.Click
        If BackgroundWorker.IsBusy = False Then
            BackgroundWorker.RunWorkerAsync(New Integer() {5})
        Else
            MessageBox.Show("Невозможно запустить процедуру разрыва модемного соединения. Выполняется другая операция.")
        End If
    End Sub

    Private Sub TSCfgButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSCfgButton.Click
        On Error Resume Next
        ' If Notepad cannot be started, the error is discarded by On Error Resume Next.
        Process.Start("notepad.exe", IniPath)
    End Sub

    ''' <summary>
    ''' Copies the number shown in the label, minus one, into the stop index. "120" gives "119", "0"
    ''' stays "0", and non-numeric text is ignored.
    ''' </summary>
    Private Sub TSLNaV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSLNaV.Click
        Dim Index As Integer = 0
        If Integer.TryParse(TSLNaV.Text, Index) Then
            If Index > 0 Then Index -= 1
            TSStopTextBox.Text = Index.ToString
        End If
    End Sub

    Private Sub TSParityComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSParityComboBox.SelectedIndexChanged, TSParityComboBox.TextChanged
        On Error Resume Next
        ' PARITY takes the list position, not the text.
        PARITY = TSParityComboBox.SelectedIndex
    End Sub

    Private Sub TSPortComboBox_PortChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSPortComboBox.SelectedIndexChanged, TSPortComboBox.TextChanged
        On Error Resume Next
        ' Acts only when the port really changes. Closing the port makes later traffic reopen it
        ' with the new name. Loading the stored timeouts, with 200 as the default, fires the
        ' timeout handlers, which write the same values back and recompute the working timeouts.
        If TSPortComboBox.Text <> "" And TSPortComboBox.Text <> PORT Then
            PORT = TSPortComboBox.Text
            CloseCOMPort()
            If TSPortComboBox.Text <> "" And TSSpeedComboBox.Text <> "" Then
                Dim Key As String = TSPortComboBox.Text & "-" & TSSpeedComboBox.Text
                WaitTimeOutNumUpDown.Value = GetSetting("TORRATIA-2", "WaitTimeout", Key, 200)
                ReceiveTimeOutNumUpDown.Value = GetSetting("TORRATIA-2", "ReceiveTimeout", Key, 200)
            End If
        End If
    End Sub

    Private Sub TSSpeedComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSSpeedComboBox.SelectedIndexChanged, TSSpeedComboBox.TextChanged
        On Error Resume Next
        If TSSpeedComboBox.Text <> "" Then
            ' The old speed's list position, the new one and their sum go to SetTORRATIAValue. This
            ' happens only once Started is set and the speed really changed; the local port is
            ' switched afterwards.
            If Started And TSSpeedComboBox.Text <> SPEED Then
                Dim OldIndex As Byte = TSSpeedComboBox.Items.IndexOf(SPEED) '@ 2008.06.06 Запоминаем старую скорость прибора
                Dim SpeedOffset As Byte = TSSpeedComboBox.SelectedIndex  '@ 2008.06.06 Запоминаем Смещение в списке
                ' Example: an old speed at position 2 and a new one at position 4 send "2 4 6".
                Dim IndexSum As Byte = OldIndex + SpeedOffset
                Dim Params As String = OldIndex.ToString & " " & SpeedOffset.ToString & " " & IndexSum.ToString
                SetTORRATIAValue(255, 255, Params)
            End If
            ' SPEED is updated even when no command was sent, so the comparison above works
            ' against the latest speed.
            SPEED = TSSpeedComboBox.Text
            CloseCOMPort()
            If TSPortComboBox.Text <> "" Then
                Dim Key As String = TSPortComboBox.Text & "-" & TSSpeedComboBox.Text
                WaitTimeOutNumUpDown.Value = GetSetting("TORRATIA-2", "WaitTimeout", Key, 200)
                ReceiveTimeOutNumUpDown.Value = GetSetting("TORRATIA-2", "ReceiveTimeout", Key, 200)
            End If
        End If
    End Sub

    Private Sub TSCopyButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSCopyButton.Click
        Dim Value As String = ""
        ' Builds tab-separated text from the current-value strip: each label adds its text and a
        ' tab, and each separator starts a new line.
        For Each Obj In ToolStripCurrentValues.Items
            If Obj.GetType.Name.Contains("Label") Then Value += Obj.text + vbTab
            If Obj.GetType.Name.Contains("Separator") Then Value += vbNewLine
        Next
        Clipboard.SetText(Value)
    End Sub

    Private Sub DataGridView_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView.CellMouseClick
        ' A right-click on a column header switches its text between RoyalBlue and Black.
        ' RoyalBlue marks the column for export in GetData2Export.
        If e.RowIndex = -1 And e.ColumnIndex >= 0 And e.Button = System.Windows.Forms.MouseButtons.Right Then
            If DataGridView.Columns(e.ColumnIndex).HeaderCell.Style.ForeColor = Color.RoyalBlue Then DataGridView.Columns(e.ColumnIndex).HeaderCell.Style.ForeColor = Color.Black _
            Else DataGridView.Columns(e.ColumnIndex).HeaderCell.Style.ForeColor = Color.RoyalBlue
        End If
    End Sub

    ''' <summary>
    ''' Gives names to the numeric protocol values 0 and 1.
    ''' </summary>
    Public Enum ProtocolType As Integer
        DCON = 0
        MODBUS = 1
    End Enum

End Class
