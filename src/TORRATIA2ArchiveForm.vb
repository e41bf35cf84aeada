' Declares a Windows Forms window for reading device archives over a serial port or modem. Its
' tool strip holds connect/disconnect buttons, a phone number box, device selection, parity,
' timeout and export controls, and its grid has archive columns. Three date/time pickers and two
' numeric spinners are built in field initializers and wrapped in tool strip hosts. Serial
' settings sit in public fields. Win32 INI-file functions are declared for reading and writing a
' settings file in the current directory.
Imports System.ComponentModel
Imports System.IO.Ports
Imports System.Globalization
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class TORRATIA2ArchiveForm
    Inherits Form
    ''' <summary>
    ''' Container for designer-created components; Dispose releases it together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents TSButtonModemConnect As ToolStripButton
    Friend WithEvents TSButtonModemDisconnect As ToolStripButton
    Friend WithEvents TSTextBoxPhoneNumber As ToolStripTextBox
    Friend WithEvents ToolStripSeparator17 As ToolStripSeparator
    Friend WithEvents TSDeviceLabel As ToolStripLabel
    Friend WithEvents TSDeviceComboBox As ToolStripComboBox
    Friend WithEvents TSAddDeviceButton As ToolStripButton
    Friend WithEvents TSDeleteDeviceButton As ToolStripButton
    Friend WithEvents TSLinkLogoLabel As ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents TSDeleteEmptyButton As ToolStripButton
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents TSCSVExportButton As ToolStripButton
    Friend WithEvents ToolStripSeparator16 As ToolStripSeparator
    Friend WithEvents MainToolStrip As ToolStrip
    Friend WithEvents ProgressBar As ProgressBar
    Friend WithEvents TSBCVPanel As ToolStripButton
    Friend WithEvents TSParityLabel As ToolStripLabel
    Friend WithEvents TSParityComboBox As ToolStripComboBox
    Friend WithEvents TSCfgButton As ToolStripButton
    Friend WithEvents TSLabelWaitTimeout As ToolStripLabel
    Friend WithEvents TSLabelReceiveTimeOut As ToolStripLabel
    Friend WithEvents TSClearBeforeReadButton As ToolStripButton
    Friend WithEvents TSCopyButton As ToolStripButton
    Friend WithEvents RQDataColumn As DataGridViewTextBoxColumn
    Friend WithEvents ArchiveIndexColumn As DataGridViewTextBoxColumn
    Friend WithEvents ArchiveTimeColumn As DataGridViewTextBoxColumn
    Friend WithEvents VFColumn As DataGridViewTextBoxColumn
    Friend WithEvents VRColumn As DataGridViewTextBoxColumn
    Friend WithEvents ArchiveUpTimeColumn As DataGridViewTextBoxColumn
    Friend WithEvents DTimeColumn As DataGridViewTextBoxColumn
    Friend WithEvents DVFColumn As DataGridViewTextBoxColumn
    Friend WithEvents DVRColumn As DataGridViewTextBoxColumn
    Friend WithEvents DUpTimeColumn As DataGridViewTextBoxColumn
    Friend WithEvents NoPowerColumn As DataGridViewTextBoxColumn
    Friend WithEvents RQData As DataGridViewTextBoxColumn
    Private Started As Boolean = False
    Private WaitTimeout As Integer = 100000
    Private ReceiveTimeout As Integer = 100000
    Private ModemConnected As Boolean = False
    ''' <summary>
    ''' The exchange protocol starts as DCON until something changes it.
    ''' </summary>
    Private Protocol As ProtocolType = ProtocolType.DCON
    Private TSStartTimeLabel As ToolStripLabel = New ToolStripLabel("Начальное время")
    ''' <summary>
    ''' The custom format shows date and time to the second. ShowUpDown replaces the drop-down
    ''' calendar with spin buttons.
    ''' </summary>
    Private DTPStartTime As DateTimePicker = New DateTimePicker() With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "dd.MM.yyyy HH:mm:ss", .ShowUpDown = True, .Width = 123}
    ''' <summary>
    ''' Field initializers run in declaration order, so the picker must be declared above its host;
    ''' otherwise the host would wrap Nothing.
    ''' </summary>
    Private TSStartTime As ToolStripControlHost = New ToolStripControlHost(DTPStartTime)
    Private TSStopTimeLabel As ToolStripLabel = New ToolStripLabel("Конечное время")
    Private DTPStopTime As DateTimePicker = New DateTimePicker() With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "dd.MM.yyyy HH:mm:ss", .ShowUpDown = True, .Width = 123}
    Private TSStopTime As ToolStripControlHost = New ToolStripControlHost(DTPStopTime)
    Private TSStepTimeLabel As ToolStripLabel = New ToolStripLabel("Шаг")
    ''' <summary>
    ''' Starting at MinDate leaves only the time of day meaningful, so the step reads 00:00:00 until
    ''' the user changes it.
    ''' </summary>
    Private DTPStepTime As DateTimePicker = New DateTimePicker() With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "HH:mm:ss", .ShowUpDown = True, .Width = 65, .Value = .MinDate}
    Private TSStepTime As ToolStripControlHost = New ToolStripControlHost(DTPStepTime)
    ''' <summary>
    ''' WithEvents lets handlers attach to ValueChanged; the accepted range is 0 to 99999.
    ''' </summary>
    Private WithEvents WaitTimeOutNumUpDown As NumericUpDown = New NumericUpDown() With {.Maximum = 99999, .Minimum = 0}
    Private TSWaitTimeOutNumUpDown As ToolStripControlHost = New ToolStripControlHost(WaitTimeOutNumUpDown)
    Private WithEvents ReceiveTimeOutNumUpDown As NumericUpDown = New NumericUpDown() With {.Maximum = 99999, .Minimum = 0}
    Private TSReceiveTimeOutNumUpDown As ToolStripControlHost = New ToolStripControlHost(ReceiveTimeOutNumUpDown)
    ''' <summary>
    ''' The path comes from the working directory when the form is constructed, not from the
    ''' executable's folder, so launching from elsewhere reads a different file.
    ''' </summary>
    Private IniPath As String = Environment.CurrentDirectory & "\TORRATIA-2-ARCHIVE.ini"
    ''' <summary>
    ''' The decimal separator comes from the current culture, for example "," under a Russian
    ''' culture and "." under en-US.
    ''' </summary>
    Private Separator As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
    ''' <summary>
    ''' Serial port name, speed (kept as text) and parity are public so other code can read or set
    ''' them.
    ''' </summary>
    Public PORT As String = "COM1"
    Public SPEED As String = "9600"
    Public PARITY As Parity = Parity.None
    Private Declare Function RemoveMenu Lib "user32" (ByVal menu As Integer, ByVal Pos As Integer, ByVal u As Integer) As Integer
    Private Declare Function GetSystemMenu Lib "user32" (ByVal hwnd As Integer, ByVal rseve As Integer) As Integer
    ''' <summary>
    ''' The ANSI variant returns nDefault when the section or key is missing.
    ''' </summary>
    Private Declare Function GetPrivateProfileInt Lib "kernel32" Alias "GetPrivateProfileIntA" ( _
    ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, _
    ByVal nDefault As Integer, _
    ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' The caller must pass a string at least nSize characters long to receive the value. The
    ''' result is the number of characters copied, without the terminating null.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" ( _
    ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As String, _
    ByVal nSize As Integer, _
    ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' The byte buffer receives section names separated by nulls and ended by a double null.
    ''' </summary>
    Private Declare Function GetPrivateProfileSectionNames Lib "kernel32" Alias "GetPrivateProfileSectionNamesA" ( _
        ByVal lpReturnedString() As Byte, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" ( _
        ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, _
        ByVal lpString As String, _
        ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Declaring the parameters as Integer lets the caller pass zero (null) for section, key and
    ''' value, which makes Windows flush its cached copy of the INI file to disk.
    ''' </summary>
    Private Declare Function FlushPrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" ( _
        ByVal lpApplicationName As Integer, _
        ByVal lpKeyName As Integer, _
        ByVal lpString As Integer, _
        ByVal lpFileName As String) As Integer
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As IntPtr) As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base class dispose even if releasing the components throws.
        Try
            ' When disposing is False, the call comes from finalization, so managed components are
            ' left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
