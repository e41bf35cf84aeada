Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the real form on one UI thread, as a user would: boxes set, buttons clicked, events
''' pumped until the worker ends. Message boxes are closed as they come, their texts kept.
''' </summary>
Friend Module Driver
    Private ReadOnly Work As New BlockingCollection(Of Action)
    Private UiThread As Thread
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Logs As String = If(Environment.GetEnvironmentVariable("STUBS_LOG"), "/tmp/obnozo-stubs")

    Public Sub WithForm(Body As Action(Of OBNOZO.TORRATIA2ArchiveForm))
        If UiThread Is Nothing Then
            UiThread = New Thread(Sub()
                                      SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                      For Each A In Work.GetConsumingEnumerable() : A() : Next
                                  End Sub) With {.IsBackground = True}
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.Start()
        End If
        Dim Failure As ExceptionDispatchInfo = Nothing
        Using Done As New ManualResetEventSlim
            Work.Add(Sub()
                         Dim F As OBNOZO.TORRATIA2ArchiveForm = Nothing
                         ' Ticks in the modal loops of message boxes shown by a click, too.
                         Dim Watcher As New System.Windows.Forms.Timer() With {.Interval = 50, .Enabled = True}
                         AddHandler Watcher.Tick, Sub() CloseMessageBoxes()
                         Try
                             Messages.Clear()
                             F = New OBNOZO.TORRATIA2ArchiveForm()
                             F.Show()
                             Application.DoEvents()
                             Body(F)
                         Catch ex As Exception
                             Failure = ExceptionDispatchInfo.Capture(ex)
                         Finally
                             If F IsNot Nothing Then F.Close() : F.Dispose()
                             Watcher.Dispose()
                             Done.Set()
                         End Try
                     End Sub)
            Done.Wait()
        End Using
        If Failure IsNot Nothing Then Failure.Throw()
    End Sub

    ''' <summary>Pumps events until Condition holds; fails after Seconds.</summary>
    Public Sub Pump(Condition As Func(Of Boolean), Optional Seconds As Integer = 60)
        Dim Deadline = Date.Now.AddSeconds(Seconds)
        Do Until Condition()
            If Date.Now > Deadline Then Throw New TimeoutException("the form did not get there in time")
            CloseMessageBoxes()
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
        Application.DoEvents()
    End Sub

    ''' <summary>Runs Start (a click) and pumps until the worker job it started has ended.</summary>
    Public Sub RunJob(F As OBNOZO.TORRATIA2ArchiveForm, Start As Action, Optional Seconds As Integer = 60)
        Dim Ended As Boolean = False
        Dim Handler As System.ComponentModel.RunWorkerCompletedEventHandler = Sub() Ended = True
        AddHandler F.BackgroundWorker.RunWorkerCompleted, Handler
        Try
            Start()
            Pump(Function() Ended, Seconds)
        Finally
            RemoveHandler F.BackgroundWorker.RunWorkerCompleted, Handler
        End Try
    End Sub

    ''' <summary>The serial line to the meter stand-in, the protocol, and timeouts it can meet.</summary>
    Public Sub Connect(F As OBNOZO.TORRATIA2ArchiveForm, Protocol As String, Optional Address As String = "1")
        F.TSPortComboBox.Text = "/dev/ttyUSB0"
        F.TSSpeedComboBox.Text = "9600"
        F.TSProtocolComboBox.Text = Protocol
        F.TSAddressComboBox.Text = Address
        Field(Of NumericUpDown)(F, "WaitTimeOutNumUpDown").Value = 1000
        Field(Of NumericUpDown)(F, "ReceiveTimeOutNumUpDown").Value = 500
    End Sub

    Public Function Field(Of T)(F As OBNOZO.TORRATIA2ArchiveForm, Name As String) As T
        ' A WithEvents field is a property over a field named with a leading underscore.
        Dim Flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim Fi = If(GetType(OBNOZO.TORRATIA2ArchiveForm).GetField(Name, Flags), GetType(OBNOZO.TORRATIA2ArchiveForm).GetField("_" & Name, Flags))
        Return CType(Fi.GetValue(F), T)
    End Function

    Public Function Cells(F As OBNOZO.TORRATIA2ArchiveForm, Row As Integer) As String()
        Return F.DataGridView.Rows(Row).Cells.Cast(Of DataGridViewCell)().Take(11).Select(Function(C) Convert.ToString(C.FormattedValue)).ToArray()
    End Function

    ''' <summary>Raises a protected On... event method of a control, as a mouse would.</summary>
    Public Sub Raise(Target As Object, Method As String, Args As EventArgs)
        Target.GetType().GetMethod(Method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {Args.GetType()}, Nothing).Invoke(Target, {Args})
    End Sub

    Public Sub ClearLog(Name As String)
        IO.File.Delete(IO.Path.Combine(Logs, Name))
    End Sub

    Public Function LogLines(Name As String) As String()
        Dim Path = IO.Path.Combine(Logs, Name)
        Return If(IO.File.Exists(Path), IO.File.ReadAllLines(Path), New String() {})
    End Function

    ''' <summary>Closes every open window but the program's own, keeping the text of those shown.</summary>
    Public Sub CloseMessageBoxes()
        For Each Open As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If TypeOf Open Is OBNOZO.TORRATIA2ArchiveForm Then Continue For
            Dim Text = Open.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic) _
                .Where(Function(Fi) Fi.FieldType Is GetType(String) AndAlso Fi.Name.Contains("text")) _
                .Select(Function(Fi) CStr(Fi.GetValue(Open))).FirstOrDefault()
            If Open.Visible AndAlso Not Open.InvokeRequired Then Messages.Add(If(Text, Open.Text))
            Open.Close()
        Next
    End Sub
End Module
