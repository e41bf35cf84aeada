' Reads a device's archive one record per call, over either DCON text requests or MODBUS binary
' requests, and keeps window layout, port, timeout and archive settings in the per-user settings
' store between runs. TORRATIA2ReadFromArchive picks the protocol from Protocol and sends the
' request through DCONRequest or ModBusArcRequest. On the MODBUS path it also decodes the raw
' bytes with ModBusStrReply, so both paths yield the same six-column string row. The start button
' packs the chosen mode and range into an argument array for BackgroundWorker. The stop button and
' form closing cancel the worker. ExecuteModemCommand polls the port for an expected modem reply
' and reports progress through that same worker.
Partial Public Class TORRATIA2ArchiveForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Decodes a MODBUS reply into display strings chosen by FunctionCode. An empty reply or an
    ''' unlisted code gives {""}. Because Reply is ByRef and reversed in place, the caller's array
    ''' is left reversed after the call.
    ''' </summary>
    Private Function ModBusStrReply(ByRef Reply() As Byte, FunctionCode As Byte) As String()
        If Reply.Length <> 0 Then
            Dim Date1970 As New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
            ' Reversing turns the big-endian payload into the byte order BitConverter reads on
            ' little-endian hosts. It also moves the frame's last two bytes to offsets 0 and 1,
            ' which is why every field is read from offset 2 on. Multi-field frames therefore list
            ' their fields from the end of the frame backwards.
            Array.Reverse(Reply)
            Dim SingleVal As Single = BitConverter.ToSingle(Reply, 2)
            Dim Val As UInt32 = BitConverter.ToUInt32(Reply, 2)
            ' Seconds since 1970-01-01 UTC, so a value of 86400 decodes as 02.01.1970.
            Dim ValDate As Date = Date1970.AddSeconds(Val)
            Select Case FunctionCode
                Case 55, 78, 97
                    Return {Val.ToString("0")}
                Case 51
                    Return {SingleVal.ToString("0.00")}
                Case 48, 49, 52
                    Return {SingleVal.ToString("0.000000")}
                Case 68
                    If Val = 0 Then
                        Return {"-"}
                    Else
                        Return {ValDate.ToString("dd.MM.yyyy")}
                    End If
                Case 69
                    If Val = 0 Then
                        Return {"-"}
                    Else
                        Return {ValDate.ToString("HH:mm:ss")}
                    End If
                ' 96 and 118 are Asc("`") and Asc("v"), the two archive request codes used by
                ' TORRATIA2ReadFromArchive. Only a 25-byte reply is decoded; any other length
                ' returns an empty array, and the caller then leaves columns 1 to 5 as "--".
                Case 96, 118
                    Dim Result(-1) As String
                    If Reply.Length = 25 Then
                        Dim Index As UInt32 = BitConverter.ToUInt32(Reply, 2)
                        ' The index is also treated as a count of seconds and shown as
                        ' hours:minutes:seconds, with the hours not wrapped at 24. For example,
                        ' 3725 gives 1:02:05 and 90000 gives 25:00:00.
                        Dim Time As New TimeSpan(Index * TimeSpan.TicksPerSecond)
                        Dim PS As Single = BitConverter.ToSingle(Reply, 6)
                        Dim ET As Single = BitConverter.ToSingle(Reply, 10)
                        Dim RealTime As Date = Date1970.AddSeconds(BitConverter.ToUInt32(Reply, 14))
                        Dim NV As UInt32 = BitConverter.ToUInt32(Reply, 18)
                        ' An index of UInt32.MaxValue yields an empty result. The caller then
                        ' keeps "--" in every column.
                        If Index <> UInt32.MaxValue Then
                            ' The five fields are in the same order as a tab-split DCON reply, so
                            ' the caller can copy either into columns 1 to 5 without telling them
                            ' apart.
                            Result = {NV.ToString, RealTime.ToString("HH:mm:ss dd.MM.yyyy"), ET.ToString("0.000000"), PS.ToString("0.000000"), $"{CInt(Math.Truncate(Time.TotalHours))}:{Time.Minutes:D2}:{Time.Seconds:D2}"}
                        End If
                    End If
                    Return Result
            End Select
        End If
        Return {""}
    End Function

    ''' <summary>
    ''' The request frame starts with the address, the byte 250 and the command code. An Int32 or
    ''' String Value is then appended as ASCII text. The request is sent up to WaitCycles times and
    ''' stops early once two consecutive replies are identical and non-empty. The last reply is
    ''' split on tabs into fields.
    ''' </summary>
    Private Function DCONRequest(Address As Byte, Code As Byte, Value As Object, Optional WaitCycles As Integer = 1) As String()
        Dim Request() As Byte = {Address, 250, Code}
        If Value.GetType.Name = "Int32" Then Concat(Request, System.Text.Encoding.ASCII.GetBytes(Value))
        If Value.GetType.Name = "String" Then Concat(Request, System.Text.Encoding.ASCII.GetBytes(Value))
        Dim Result As String = ""
        For i = 1 To WaitCycles
            Dim CurrentResult As String
            CurrentResult = sRequestTORRATIA(Request, WaitTimeout, ReceiveTimeout)
            ' Example with WaitCycles = 10: the replies "A", "B", "B" stop the loop after the
            ' third send and return "B". Two empty replies in a row never count as a match.
            If Result = CurrentResult And (CurrentResult <> "") Then Exit For
            Result = CurrentResult
        Next
        Return Result.Split(vbTab)
    End Function

    ''' <summary>
    ''' Builds one grid row. Column 0 is the requested index or time, and columns 1 to 5 are the
    ''' decoded fields. Every column starts as "--" and is overwritten only when the reply has
    ''' exactly five fields. A Value that is neither Int32 nor DateTime, or an unknown protocol,
    ''' returns the row with all "--".
    ''' </summary>
    Private Function TORRATIA2ReadFromArchive(Address As Byte, Value As Object) As String()
        Dim Result(5) As String : For i = 0 To 5 : Result(i) = "--" : Next
        Dim Response(-1) As String
        If Value.GetType.Name = "Int32" Then
            Result(0) = Value.ToString
            If Protocol = ProtocolType.DCON Then Response = DCONRequest(Address, Asc("v"), Value, 10)
            ' On the MODBUS path the index is sent as a UInt32, and 25 is the reply length that
            ' ModBusStrReply accepts.
            If Protocol = ProtocolType.MODBUS Then Dim ModBusResponse() As Byte = ModBusArcRequest(Address, Asc("v"), CUInt(Value), 25) : Response = ModBusStrReply(ModBusResponse, Asc("v"))
        End If
        If Value.GetType.Name = "DateTime" Then
            Dim ValueDate As Date = Value
            Result(0) = ValueDate.ToString("HH:mm:ss dd.MM.yyyy")
            ' On the DCON path the time is sent as the text already placed in column 0, with two
            ' send cycles against ten for index reads.
            If Protocol = ProtocolType.DCON Then Response = DCONRequest(Address, Asc("`"), Value:=Result(0), WaitCycles:=2)
            ' On the MODBUS path the time is sent as Unix seconds and decoded with the same 96
            ' code that DCON uses.
            If Protocol = ProtocolType.MODBUS Then Dim ModBusResponse() As Byte = ModBusArcRequest(Address, Asc("`"), ToUnixTime(ValueDate), 25) : Response = ModBusStrReply(ModBusResponse, Asc("`"))
        End If
        If Response.Length = 5 Then For i = 0 To Response.Length - 1 : Result(i + 1) = Response(i).Trim : Next
        Return Result
    End Function

    ''' <summary>
    ''' Settings are restored in a fixed order: window geometry, then port and timeouts, then
    ''' archive range, then toolbar layout, then date pickers. Each GetSetting default is used only
    ''' when no saved value exists. A stored Maximized of True skips the saved geometry.
    ''' </summary>
    Private Sub TORRATIA2ArchiveForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If CBool(GetSetting("TORRATIA-2-ARCHIVE", "Size", "Maximized", CType(False, String))) = True Then
            Me.WindowState = FormWindowState.Maximized
        Else
            Me.Left = GetSetting("TORRATIA-2-ARCHIVE", "Size", "Left", CStr(Me.Left))
            Me.Top = GetSetting("TORRATIA-2-ARCHIVE", "Size", "Top", CStr(Me.Top))
            Me.Height = GetSetting("TORRATIA-2-ARCHIVE", "Size", "Height", CStr(Me.Height))
            Me.Width = GetSetting("TORRATIA-2-ARCHIVE", "Size", "Width", CStr(Me.Width))
        End If
        'Восстанавливаем настройки порта и времени ожидания событий при запуске
        Call TSPortComboBox_Click(sender, e)
        ' The port list handler runs before the saved port name is assigned.
        TSPortComboBox.Text = GetSetting("TORRATIA-2-ARCHIVE", "Settings", "ComPort", PORT)
        TSSpeedComboBox.Text = GetSetting("TORRATIA-2-ARCHIVE", "Settings", "Speed", SPEED)
        TSAddressComboBox.Text = GetSetting("TORRATIA-2-ARCHIVE", "Settings", "Addr", "1")
        TSParityComboBox.Text = GetSetting("TORRATIA-2-ARCHIVE", "Settings", "Parity", "Нет")
        WaitTimeOutNumUpDown.Text = GetSetting("TORRATIA-2-ARCHIVE", "Settings", "WaitTimeout", "200")
        ReceiveTimeOutNumUpDown.Text = GetSetting("TORRATIA-2-ARCHIVE", "Settings", "ReceiveTimeout", "200")
        'Восстанавливаем настройки архива при запуске
        TSStartTextBox.Text = GetSetting("TORRATIA-2-ARCHIVE", "Archive", "Start", "0")
        TSStopTextBox.Text = GetSetting("TORRATIA-2-ARCHIVE", "Archive", "Stop", "200")
        TSStepComboBox.Text = GetSetting("TORRATIA-2-ARCHIVE", "Archive", "Step", "1")
        TSModeComboBox.Text = GetSetting("TORRATIA-2-ARCHIVE", "Archive", "Mode", "По индексу")
        TSProtocolComboBox.Text = GetSetting("TORRATIA-2-ARCHIVE", "Archive", "Protocol", "DCON")
        'Считываем ранее использовавшиеся порт и скорость
        PORT = TSPortComboBox.Text : SPEED = TSSpeedComboBox.Text
        'Управляем видимостью кнопок запуска и остановки считывания
        TSStopButton.Visible = False
        'Добавляем элементы времени ожидания на панель соединения
        ConnectionToolStrip.Items.Insert(ConnectionToolStrip.Items.Count - 1, TSWaitTimeOutNumUpDown)
        ' Inserting at Count - 1 keeps the strip's last existing item at the end. Each new item
        ' lands just before it, so the items appear in the order they are added.
        ConnectionToolStrip.Items.Add(TSReceiveTimeOutNumUpDown)
        'Добавляем элементы временного интервала на панель архива
        With ArcToolStrip.Items
            .Insert(.Count - 1, TSStartTimeLabel)
            .Insert(.Count - 1, TSStartTime)
            .Insert(.Count - 1, TSStopTimeLabel)
            .Insert(.Count - 1, TSStopTime)
            .Insert(.Count - 1, TSStepTimeLabel)
            .Insert(.Count - 1, TSStepTime)
        End With
        ' This changes the default only. The saved StepTime read a few lines below replaces it
        ' whenever one exists.
        TSTimeStepComboBox.SelectedIndex = 0 : DTPStepTime.Value = DTPStepTime.Value.AddSeconds(10)
        'Восстанавливаем состояние выбоки за временной интервал и значения даты
        DTPStartTime.Value = GetSetting("TORRATIA-2-ARCHIVE", "Archive", "StartTime", CStr(DTPStartTime.Value))
        DTPStopTime.Value = GetSetting("TORRATIA-2-ARCHIVE", "Archive", "StopTime", CStr(DTPStopTime.Value))
        DTPStepTime.Value = GetSetting("TORRATIA-2-ARCHIVE", "Archive", "StepTime", CStr(DTPStepTime.Value))
        TSBCVPanel.Checked = CBool(GetSetting("TORRATIA-2-ARCHIVE", "CurrentValues", "Visible", CStr(True)))
        TSClearBeforeReadButton.Checked = CBool(GetSetting("TORRATIA-2-ARCHIVE", "CurrentValues", "ClearBeforeRead", CStr(True)))
        ToolStripCurrentValues.Visible = TSBCVPanel.Checked
        Started = True
        DataGridView.EnableHeadersVisualStyles = False
        For Each Column As DataGridViewColumn In DataGridView.Columns
            ' The header colour carries each column's stored flag, and FormClosing saves it back
            ' by testing for RoyalBlue. A header recoloured elsewhere in any other colour is
            ' therefore saved as False.
            Column.HeaderCell.Style.ForeColor = CType(IIf(CBool(GetSetting("TORRATIA-2-ARCHIVE", "Settings", "CS" & Column.Index.ToString, CStr(True))) = True, Color.RoyalBlue, Color.Black), Color)
        Next
    End Sub

    ''' <summary>
    ''' Before saving, the handler cancels any running read and waits. If a modem is connected, it
    ''' then runs the worker once more with argument {5}. Errors are ignored, so a failing step does
    ''' not stop the settings from being written.
    ''' </summary>
    Private Sub TORRATIA2ArchiveForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Дожидаемся завершения работы контрольной линии и сохраняем настройки
        'Сохраняем размер окна
        On Error Resume Next
        If BackgroundWorker.IsBusy Then BackgroundWorker.CancelAsync()
        ' 100,000,000 ticks is 10 seconds. DoEvents keeps the UI thread pumping so the worker's
        ' completion can be processed while the loop waits.
        Dim ModemWaitTime As UInt64 = DateTime.Now.Ticks + 100000000
        Do While BackgroundWorker.IsBusy And (ModemWaitTime > Date.Now.Ticks)
            Windows.Forms.Application.DoEvents()
        Loop
        If ModemConnected Then BackgroundWorker.RunWorkerAsync({5})
        ModemWaitTime = DateTime.Now.Ticks + 100000000
        Do While BackgroundWorker.IsBusy And (ModemWaitTime > Date.Now.Ticks)
            Windows.Forms.Application.DoEvents()
        Loop
        ' A minimized window saves nothing here, so the last normal or maximized geometry is
        ' restored on the next start.
        If Me.WindowState = FormWindowState.Maximized Then
            SaveSetting("TORRATIA-2-ARCHIVE", "Size", "Maximized", CStr(True))
        ElseIf Me.WindowState = FormWindowState.Minimized Then
        Else
            SaveSetting("TORRATIA-2-ARCHIVE", "Size", "Maximized", CStr(False))
            SaveSetting("TORRATIA-2-ARCHIVE", "Size", "Left", CStr(Me.Left))
            SaveSetting("TORRATIA-2-ARCHIVE", "Size", "Top", CStr(Me.Top))
            SaveSetting("TORRATIA-2-ARCHIVE", "Size", "Height", CStr(Me.Height))
            SaveSetting("TORRATIA-2-ARCHIVE", "Size", "Width", CStr(Me.Width))
        End If
        'Сохраняем настройки порта, скорости и адреса
        SaveSetting("TORRATIA-2-ARCHIVE", "Settings", "ComPort", TSPortComboBox.Text)
        SaveSetting("TORRATIA-2-ARCHIVE", "Settings", "Speed", TSSpeedComboBox.Text)
        SaveSetting("TORRATIA-2-ARCHIVE", "Settings", "Addr", TSAddressComboBox.Text)
        SaveSetting("TORRATIA-2-ARCHIVE", "Settings", "Parity", TSParityComboBox.Text)
        SaveSetting("TORRATIA-2-ARCHIVE", "Settings", "WaitTimeout", CStr(WaitTimeOutNumUpDown.Value))
        SaveSetting("TORRATIA-2-ARCHIVE", "Settings", "ReceiveTimeout", CStr(ReceiveTimeOutNumUpDown.Value))
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "Start", TSStartTextBox.Text)
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "Stop", TSStopTextBox.Text)
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "Step", TSStepComboBox.Text)
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "Mode", TSModeComboBox.Text)
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "StartTime", CStr(DTPStartTime.Value))
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "StopTime", CStr(DTPStopTime.Value))
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "StepTime", CStr(DTPStepTime.Value))
        SaveSetting("TORRATIA-2-ARCHIVE", "Archive", "Protocol", TSProtocolComboBox.Text)
        SaveSetting("TORRATIA-2-ARCHIVE", "CurrentValues", "Visible", CStr(TSBCVPanel.Checked))
        SaveSetting("TORRATIA-2-ARCHIVE", "CurrentValues", "ClearBeforeRead", CStr(TSClearBeforeReadButton.Checked))
        For Each Column As DataGridViewColumn In DataGridView.Columns
            SaveSetting("TORRATIA-2-ARCHIVE", "Settings", "CS" & Column.Index.ToString, CStr(Column.HeaderCell.Style.ForeColor = Color.RoyalBlue))
        Next
    End Sub

    Private Sub TSLinkLogoLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSLinkLogoLabel.Click
        ' Opens a fixed web address through the shell's default handler.
        Process.Start("http://www.vendor.example")
    End Sub

    ''' <summary>
    ''' Index mode needs Start, Stop and Step to all parse as integers, and then passes {0, address,
    ''' {Start, Stop, Step}}. Time mode passes {1, address, {start, stop, step picker value, step
    ''' unit index}}. A mode text that matches neither string leaves Ready False, so nothing starts
    ''' and no message is shown.
    ''' </summary>
    Private Sub TSStartButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSStartButton.Click
        Dim TORRATIA2Address As Integer = 1
        If BackgroundWorker.IsBusy = False Then
            If Integer.TryParse(TSAddressComboBox.Text, TORRATIA2Address) Then
                Dim Ready As Boolean = False
                Dim BackgroundWorkerArguments(-1) As Object
                If TSModeComboBox.Text = "По индексу" Then
                    PORT = TSPortComboBox.Text : SPEED = TSSpeedComboBox.Text
                    Dim Start As Integer = 0, Stop1 As Integer = 100, Step1 As Integer = 1
                    If Integer.TryParse(TSStartTextBox.Text, Start) And Integer.TryParse(TSStopTextBox.Text, Stop1) And Integer.TryParse(TSStepComboBox.Text, Step1) Then
                        BackgroundWorkerArguments = {0, TORRATIA2Address, New Integer() {Start, Stop1, Step1}}
                        Ready = True
                    End If
                End If
                If TSModeComboBox.Text = "По времени" Then
                    ProgressBar.Minimum = 0
                    Dim Start, Stop1 As Date : Dim StepTimeSpan As TimeSpan = TimeSpan.Zero
                    Start = DTPStartTime.Value : Stop1 = DTPStopTime.Value
                    If TSTimeStepComboBox.SelectedIndex = 0 Then StepTimeSpan = DTPStepTime.Value.TimeOfDay
                    If TSTimeStepComboBox.SelectedIndex = 1 Then StepTimeSpan = New TimeSpan(DTPStepTime.Value.Day, 0, 0, 0)
                    If TSTimeStepComboBox.SelectedIndex = 2 Then StepTimeSpan = New TimeSpan(DTPStepTime.Value.Month * 31, 0, 0, 0)
                    If Integer.TryParse(TSAddressComboBox.Text, TORRATIA2Address) Then Ready = True
                    BackgroundWorkerArguments = {1, TORRATIA2Address, New Object() {Start, Stop1, DTPStepTime.Value, TSTimeStepComboBox.SelectedIndex}}
                End If
                If Ready Then
                    ' The grid is cleared only after the arguments are ready, so a rejected start
                    ' keeps the earlier rows.
                    If TSClearBeforeReadButton.Checked Then DataGridView.Rows.Clear()
                    TSStartButton.Visible = False
                    TSStopButton.Visible = True
                    DataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    BackgroundWorker.RunWorkerAsync(BackgroundWorkerArguments)
                End If
            Else
                MessageBox.Show("Введено некорректное значение адреса.", "Невозможно запустить считывание. ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            MessageBox.Show("Выполняется другая операция.", "Невозможно запустить считывание. ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub TSStopButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSStopButton.Click
        ' This only requests cancellation. The worker stops when its own loop checks
        ' CancellationPending, and the reading code shown here does not check it.
        BackgroundWorker.CancelAsync()
    End Sub

    ''' <summary>
    ''' Sends ModemCommand, then keeps reading and appending to ModemReply until any entry of
    ''' Replies appears as a substring or ReplyTimeOut seconds pass. It returns whether a match was
    ''' found. Progress moves linearly from ProgressMin to ProgressMax as time passes and jumps to
    ''' ProgressMax on a match.
    ''' </summary>
    Public Function ExecuteModemCommand(ModemCommand As String, ByRef ModemReply As String, ReplyTimeOut As Integer, Replies() As String, ProgressMin As Integer, ProgressMax As Integer) As Boolean
        On Error Resume Next
        Dim Replied As Boolean = False
        ModemReply = sRequestTORRATIA(System.Text.Encoding.ASCII.GetBytes(ModemCommand), 500000, 500000)
        Dim ModemWaitTimeout As UInt64 = CULng(ReplyTimeOut * 10000000) : Dim ModemWaitTime As UInt64 = DateTime.Now.Ticks + ModemWaitTimeout
        Do While Date.Now.Ticks < ModemWaitTime
            ' An empty byte array sends nothing and collects whatever has arrived since the last
            ' poll.
            ModemReply = ModemReply & sRequestTORRATIA(New Byte() {}, 500000, 500000)
            For Each Reply In Replies
                If ModemReply.Contains(Reply) Then Replied = True
            Next
            Dim HadProgress As Integer = ProgressMax
            If (Date.Now.Ticks <= ModemWaitTime) And Replied = False Then
                ' Example: ReplyTimeOut 10, ProgressMin 0, ProgressMax 50, with 4 seconds elapsed.
                ' The fraction used is 0.4, so the progress is 0 + 0.4 × 50 = 20.
                HadProgress = CInt(ProgressMin + ((1 - ((ModemWaitTime) - (Date.Now.Ticks)) / (ModemWaitTimeout)) * (ProgressMax - ProgressMin)))
            End If
            ' The progress is scaled on a 0 to 100 range, so the 20 from the example above is
            ' reported as 2000.
            BackgroundWorker.ReportProgress(CInt(ProgressValue(HadProgress, 100, 0)), Nothing)
            If Replied Then Exit Do
        Loop
        Return Replied
    End Function

    ''' <summary>
    ''' Returns Value divided by the range and multiplied by 10000, without subtracting Min. With
    ''' Max 100 and Min 0, a value of 50 gives 5000. A zero range returns 100 rather than dividing
    ''' by zero.
    ''' </summary>
    Private Function ProgressValue(ByVal Value As Double, ByVal Max As Double, ByVal Min As Double) As Double
        If Max = Min Then Return 100 Else Return Value / (Max - Min) * 10000
    End Function

End Class
