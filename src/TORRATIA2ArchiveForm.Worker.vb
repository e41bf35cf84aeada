' Runs archive reads, status polling, CSV export and modem dial or hang-up on a BackgroundWorker,
' picking the job from the first item of the argument array. On the UI thread, it turns the
' worker's progress reports into grid rows and status-label text. Each report carries a progress
' value and an object array whose first item repeats the job code, and ProgressChanged dispatches
' on that code. For table reads, SetRowValues fills a row and computes difference columns against
' the row above with the Sub_s helpers. Those helpers rely on Parse choosing a parser from the
' runtime type of the variable passed in.
Imports System.IO
Imports System.IO.Ports
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Partial Public Class TORRATIA2ArchiveForm
    Inherits System.Windows.Forms.Form

#Region "Работа с архивом"

    ''' <summary>
    ''' The argument is an array: item 0 is the job code, item 1 the device address or phone number,
    ''' and item 2 the job's parameters. Message boxes go through Invoke because this code runs off
    ''' the UI thread.
    ''' </summary>
    Private Sub BackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
        Select Case e.Argument(0)
            Case 0 'чтение архива, с проверкой CheckSum
                Dim DeviceAddress = e.Argument(1)
                Dim IndexParams = e.Argument(2)
                Dim MinArcIndex As Integer = IndexParams(0)
                Dim MaxArcIndex As Integer = IndexParams(1)
                Dim Step1 As Integer = IndexParams(2)

                For I = MinArcIndex To MaxArcIndex Step Step1
                    Dim Result As String() = Nothing

                    ' Up to 11 attempts are made, and a reply counts as complete only with 6
                    ' fields. If every attempt falls short, the last partial reply is still
                    ' reported, and SetRowValues fills it with dashes.
                    For k = 0 To 10
                        Result = TORRATIA2ReadFromArchive(DeviceAddress, I)
                        If (Result.Length = 6) Then
                            Exit For
                        End If
                    Next

                    ' Cancellation is checked only after the retries, so the current index is read
                    ' but not reported.
                    If BackgroundWorker.CancellationPending Then
                        e.Cancel = True
                        Exit For
                    End If

                    BackgroundWorker.ReportProgress(ProgressValue(I, e.Argument(2)(1), e.Argument(2)(0)), New Object() {e.Argument(0), Result})
                Next

            Case 1 'чтение архива, с контрольной суммой
                Dim DeviceAddress = e.Argument(1)
                ' DateParams holds the start date, end date, step value and step kind, in that
                ' order.
                Dim DateParams = e.Argument(2)
                Dim ArcDate As Date = DateParams(0)
                While ArcDate <= DateParams(1)
                    Dim Result As String() = Nothing
                    For k = 0 To 10
                        Result = TORRATIA2ReadFromArchive(DeviceAddress, ArcDate)
                        ' Unlike job 0, cancellation is checked inside the retry loop and leaves
                        ' the whole handler at once.
                        If BackgroundWorker.CancellationPending Then
                            e.Cancel = True
                            Exit Sub
                        End If
                        If (Result.Length = 6) Then
                            Exit For
                        End If
                    Next
                    ' The step kind selects one part of DateParams(2): 0 adds its time of day, 1
                    ' its day number, 2 its month number. For example, a step date with day 1 and
                    ' kind 1 reads one record per day.
                    If DateParams(3) = 0 Then ArcDate += DateParams(2).TimeOfDay
                    If DateParams(3) = 1 Then ArcDate = ArcDate.AddDays(DateParams(2).Day)
                    If DateParams(3) = 2 Then ArcDate = ArcDate.AddMonths(DateParams(2).Month)
                    ' Progress is measured after the date advances, so the last pass can exceed
                    ' the range; ProgressChanged then skips setting the bar.
                    BackgroundWorker.ReportProgress(ProgressValue(ArcDate.Ticks - DateParams(0).Ticks, DateParams(1).Ticks - DateParams(0).Ticks, 0), New Object() {e.Argument(0), Result})
                End While

            Case 2 'чтение строки состояния элемента памяти
                Dim DeviceAddress = e.Argument(1)

                ' Each code here matches a Case in ProgressChanged that picks the label to fill.
                Dim ElemMem() As Byte = {&H4E, &H37, &H34, &H31, &H30, &H33, &H44, &H45, &H61}

                ' All labels are blanked first, at fixed progress 1, so values from an earlier
                ' poll are not shown while the reads run.
                For Each Mem As Byte In ElemMem
                    BackgroundWorker.ReportProgress(1, New Object() {e.Argument(0), Mem, "-"}) 'очистка отображаемых значений
                Next

                For I = 0 To ElemMem.Length - 1
                    Dim Mem = ElemMem(I)
                    Dim Result = "-"
                    If Protocol = ProtocolType.DCON Then Result = DCONRequest(DeviceAddress, Mem, VariantType.Null, 1)(0)
                    If Protocol = ProtocolType.MODBUS Then Result = ModBusStrReply(ModBusRequest(DeviceAddress, 3, Mem, 2), Mem)(0)
                    If BackgroundWorker.CancellationPending Then
                        e.Cancel = True
                        Exit For
                    End If
                    ' An empty reply is shown as "-", the same as an unread one.
                    If Result = "" Then Result = "-"
                    BackgroundWorker.ReportProgress(ProgressValue(I, ElemMem.Length - 1, 0), New Object() {e.Argument(0), Mem, Result})
                Next

            Case 3 'сохранение архива в файл
                Dim DGV = e.Argument(2)
                ' Any existing file is overwritten, using code page 1251. Each row item becomes
                ' one line of fields joined by ";".
                Using Writer As StreamWriter = New StreamWriter(SaveFileDialog.FileName, False, System.Text.Encoding.GetEncoding(1251))
                    For i As Integer = 0 To DGV.Count - 1
                        If BackgroundWorker.CancellationPending Then
                            e.Cancel = True
                            ' On cancel, Using still closes the writer, so the lines written so
                            ' far stay in the file, and it is not opened.
                            Exit Sub
                        End If
                        Dim Line As String = String.Join(";", CType(DGV(i).ToArray, String()))
                        Writer.WriteLine(Line)
                        BackgroundWorker.ReportProgress(ProgressValue(i, DGV.Count - 1, 0), New Object() {e.Argument(0)})
                    Next
                End Using
                ' Opens the saved file with the program associated with its extension.
                Process.Start(SaveFileDialog.FileName)

            Case 4 'попытка установки соединения
                Dim ModemAnswer As String = ""
                ' Each stage runs only if the previous one got its expected answer: AT, then ATZ,
                ' then ATDT with the number from e.Argument(1), waiting for CONNECT. If dialing
                ' fails, a message appears only when the answer contains CARRIER.
                If ExecuteModemCommand("AT" & Chr(13), ModemAnswer, 1, {"OK"}, 0, 15) Then 'проверка модема
                    If ExecuteModemCommand("ATZ" & Chr(13), ModemAnswer, 1, {"OK"}, 15, 30) Then 'выполоняется сброс модема в начальное состояние
                        If ExecuteModemCommand("ATDT" & e.Argument(1) & Chr(13), ModemAnswer, 20, {"CONNECT"}, 30, 100) Then 'выполняется соединение
                            ModemConnected = True
                            Invoke(Sub() MessageBox.Show("Модемное соединение установлено.", "Статус модемного подключения", MessageBoxButtons.OK, MessageBoxIcon.Exclamation))
                        ElseIf ModemAnswer.Contains("CARRIER") Then
                            Invoke(Sub() MessageBox.Show("Соединение не установлено.", "Статус модемного подключения", MessageBoxButtons.OK, MessageBoxIcon.Error))
                        End If
                    Else
                        Invoke(Sub() MessageBox.Show("Нет ответа от модема.", "Статус модемного подключения", MessageBoxButtons.OK, MessageBoxIcon.Error))
                    End If
                Else
                    Invoke(Sub() MessageBox.Show("Нет ответа от модема.", "Статус модемного подключения", MessageBoxButtons.OK, MessageBoxIcon.Error))
                End If

            Case 5 'попытка разрыва модемного соединения
                Dim ModemAnswer As String = ""
                ' "+++" is sent first, then an empty command, then ATH0; success is reported only
                ' when ATH0 answers OK.
                If ExecuteModemCommand("+++", ModemAnswer, 5, {"OK"}, 0, 20) = True Then
                    ExecuteModemCommand("", ModemAnswer, 5, {}, 20, 50)
                    If ExecuteModemCommand("ATH0" & Chr(13), ModemAnswer, 5, {"OK"}, 50, 100) Then
                        Invoke(Sub() MessageBox.Show("Соединение успешно разорвано.", "Статус модемного подключения", MessageBoxButtons.OK, MessageBoxIcon.Information))
                    End If
                Else
                    Invoke(Sub() MessageBox.Show("Получен неверный ответ модема.", "Статус модемного подключения", MessageBoxButtons.OK, MessageBoxIcon.Error))
                End If
                ' The flag is cleared on every outcome, even when the hang-up was not confirmed.
                ModemConnected = False

        End Select
    End Sub

    ''' <summary>
    ''' Obj is late-bound, so any control with AutoSize, Size and Text works. Text over 10
    ''' characters grows the control; shorter text keeps it at 70×24.
    ''' </summary>
    Private Sub SetValue(ByRef Obj As Object, ByVal Value As String)
        If Value.Length > 10 Then
            Obj.AutoSize = True
        Else
            Obj.AutoSize = False
            Obj.Size = New Size(70, 24)
        End If
        Obj.Text = Value
    End Sub

    Private Sub BackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker.ProgressChanged
        ' The range is reset on every report, and values above 10000 leave the bar where it was.
        ProgressBar.Minimum = 0
        ProgressBar.Maximum = 10000
        ProgressBar.Visible = True
        If e.ProgressPercentage <= ProgressBar.Maximum Then
            ProgressBar.Value = e.ProgressPercentage
        End If
        ' Job 3 reports only its code, so only the bar moves; no branch matches it.
        If Not (e.UserState Is Nothing) Then
            Select Case CInt(e.UserState(0))
                Case 0, 1 'заполнение таблицы
                    ' Rows.Add returns the new row's index, which SetRowValues uses to reach the
                    ' row above.
                    SetRowValues(e.UserState(1), DataGridView.Rows.Add)
                Case 2 'вывод строки состояния в соотв. элемент контрола
                    Dim Text As String = e.UserState(2).Trim
                    Select Case CInt(e.UserState(1))
                        Case &H4E : SetValue(TSLSNV, Text)
                        Case &H37 : SetValue(TSLDuV, Text)
                        Case &H33 : SetValue(TSLTnV, Text)
                        Case &H31 : SetValue(TSLVfV, Text)
                        Case &H30 : SetValue(TSLVrV, Text)
                        Case &H34 : SetValue(TSLQV, Text)
                        Case &H44 : TSLTpD.Text = Text
                        Case &H45 : TSLTpT.Text = Text
                        Case &H61 : TSLNaV.Text = Text
                    End Select
            End Select
        End If
    End Sub

    Private Sub BackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted
        ProgressBar.Value = ProgressBar.Minimum
        TSStopButton.Visible = False
        TSStartButton.Visible = True
        TSButtonCurrentValues.Visible = True
        TSButtonStop.Visible = False
        DataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ProgressBar.Visible = False
        ArcToolStrip.Enabled = True
        ConnectionToolStrip.Enabled = True
        MainToolStrip.Enabled = True
        CloseCOMPort()
        ModemConnectObjectsEnabledSet(Not ModemConnected)
    End Sub

    ''' <summary>
    ''' Builds 11 cells: index, field 1, date, two values and an h:m:s time. The remaining columns
    ''' hold differences from the previous row. A reply shorter than 6 fields keeps only item 0 and
    ''' dashes.
    ''' </summary>
    Private Sub SetRowValues(ByRef V As String(), ByVal RowIndex As Integer)
        On Error Resume Next
        Dim A As Object() = {V(0), "--", "--", "--", "--", "--", "--", "--", "--", "--", "--"}
        Dim Date1 As Date
        If V.Length = 6 Then
            A(0) = V(0)
            A(1) = V(1)
            ' Fields 3 to 5 are kept only when field 2 parses as a date; otherwise they stay "--".
            If Parse(V(2), Date1) Then
                A(2) = Date1
                A(3) = V(3)
                A(4) = V(4)
                A(5) = V(5)
            End If
            If V(0) <> "-" Then
                If Parse(V(0), Date1) Then
                    A(0) = Date1
                End If
            End If
        End If
        ' The first row has no predecessor, so its difference columns stay "--".
        If RowIndex <> 0 Then
            A(6) = Sub_sT(DataGridView.Item(2, RowIndex - 1).Value, A(2))
            A(7) = Sub_sV(DataGridView.Item(3, RowIndex - 1).Value, A(3))
            A(8) = Sub_sV(DataGridView.Item(4, RowIndex - 1).Value, A(4))
            A(9) = Sub_sUT(DataGridView.Item(5, RowIndex - 1).Value, A(5))
            ' The result is A(6) minus A(9). Example: dates 10:00 then 11:00 give A(6) "1:00:00",
            ' and times 5:00:00 then 5:45:00 give A(9) "0:45:00". So A(10) is "0:15:00".
            A(10) = Sub_sUT(A(9), A(6))
        End If

        DataGridView.Rows(RowIndex).SetValues(A)
    End Sub

    Function Sep(ByVal InStr As String) As String
        On Error Resume Next
        If InStr = Nothing Then InStr = ""
        ' Both "." and "," become Separator, so either decimal mark is accepted.
        Return InStr.Replace(".", Separator).Replace(",", Separator)
    End Function

    ''' <summary>
    ''' The parser is chosen by the runtime type of V's current value, so callers must initialise
    ''' the variable with the wanted type. Any other type returns False. Because V is ByRef Object,
    ''' the parsed value is copied back into the caller's typed variable.
    ''' </summary>
    Private Function Parse(ByVal S As String, ByRef V As Object) As Boolean
        Dim R As Boolean = False
        If V.GetType().Name = "Int32" Then
            R = Int32.TryParse(S, V)
        End If
        If V.GetType().Name = "Double" Then
            R = Double.TryParse(Sep(S), V)
        End If
        If V.GetType().Name = "DateTime" Then
            R = Date.TryParse(S, V)
        End If
        If V.GetType().Name = "TimeSpan" Then
            ' Needs exactly "h:m:s". Hours may exceed 23, so "30:15:00" becomes 1 day 6 h 15 min.
            ' A non-numeric part throws in CInt. A leading minus, as Sub_sT and Sub_sUT print it,
            ' negates the whole value, so "-0:30:00" is minus 30 min.
            Dim Array() As String = S.Split(":"c)
            If Array.Length = 3 Then
                V = New TimeSpan(CInt(Array(0).TrimStart("-"c)), CInt(Array(1)), CInt(Array(2)))
                If S.StartsWith("-") Then V = V.Negate()
                R = True
            Else
                V = TimeSpan.MaxValue
            End If
        End If
        Return R
    End Function

    ''' <summary>
    ''' Returns the second date minus the first as hours:mm:ss, with days folded into hours. For
    ''' example, 1 day 2 h 5 min gives "26:05:00", which Parse reads back as a TimeSpan. If either
    ''' date fails to parse, it returns "-".
    ''' </summary>
    Private Function Sub_sT(ByRef sT1 As String, ByRef sT2 As String) As String
        Dim D1 As Date = Date.MaxValue
        Dim D2 As Date = Date.MaxValue
        Dim T3 As TimeSpan = TimeSpan.MaxValue
        Dim R1 As Boolean = Parse(sT1, D1)
        Dim R2 As Boolean = Parse(sT2, D2)
        If R1 And R2 Then
            T3 = D2.Subtract(D1)
            If T3 >= TimeSpan.Zero Then
                Return $"{CInt(Math.Truncate(T3.TotalHours))}:{T3.Minutes:D2}:{T3.Seconds:D2}"
            Else
                ' The sign is printed once, before the hours, and the parts are negated to print
                ' without it. For example, minus 30 min gives "-0:30:00".
                Return $"-{CInt(Math.Truncate(-T3.TotalHours))}:{-T3.Minutes:D2}:{-T3.Seconds:D2}"
            End If
        Else
            Return "-"
        End If
    End Function

    ''' <summary>
    ''' Uses the same format for the second h:m:s string minus the first, so it can take Sub_sT
    ''' output as input.
    ''' </summary>
    Private Function Sub_sUT(ByRef sUT1 As String, ByRef sUT2 As String) As String
        Dim UT1, UT2 As TimeSpan
        Dim R1 As Boolean = Parse(sUT1, UT1)
        Dim R2 As Boolean = Parse(sUT2, UT2)
        If R1 And R2 Then
            Dim UT3 = UT2 - UT1
            If UT3 >= TimeSpan.Zero Then
                Return $"{CInt(Math.Truncate(UT3.TotalHours))}:{UT3.Minutes:D2}:{UT3.Seconds:D2}"
            Else
                Return $"-{CInt(Math.Truncate(-UT3.TotalHours))}:{-UT3.Minutes:D2}:{-UT3.Seconds:D2}"
            End If
        Else
            Return "-"
        End If
    End Function

    ''' <summary>
    ''' Returns the second number minus the first with six decimals in the current culture. For
    ''' example, 12,5 then 13 gives "0.500000" or "0,500000". If either parse fails, NaN is returned
    ''' and converted to the string result.
    ''' </summary>
    Private Function Sub_sV(ByRef sV1 As String, ByRef sV2 As String) As String
        Dim V1 As Double = Double.NaN
        Dim V2 As Double = Double.NaN
        Dim V3 As Double = Double.NaN
        Dim R1 As Boolean = Parse(sV1, V1)
        Dim R2 As Boolean = Parse(sV2, V2)
        If R1 And R2 Then
            V3 = V2 - V1
            Return V3.ToString("0.000000")
        Else
            Return Double.NaN
        End If
    End Function

    Private Sub TSPortComboBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSPortComboBox.Click
        On Error Resume Next
        Dim PortName = TSPortComboBox.Text
        ' The list is rebuilt on each click so newly attached ports appear, and the typed name is
        ' restored afterwards.
        TSPortComboBox.Items.Clear()
        If My.Computer.Ports.SerialPortNames.Count > 0 Then
            For Each port As String In My.Computer.Ports.SerialPortNames
                TSPortComboBox.Items.Add(port)
            Next
        Else
            MessageBox.Show("В системе отсутствуют последовательные порты!!!", "Ошибка!!!")
        End If
        TSPortComboBox.Text = PortName
    End Sub

    ''' <summary>
    ''' Device choices are the section names of the ini file at IniPath, reloaded on every click and
    ''' drop-down.
    ''' </summary>
    Private Sub TSDeviceComboBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSDeviceComboBox.Click, TSDeviceComboBox.DropDown
        On Error Resume Next
        TSDeviceComboBox.Items.Clear()
        TSDeviceComboBox.Items.AddRange(GetPrivateProfileSections(IniPath))
    End Sub
#End Region

End Class
