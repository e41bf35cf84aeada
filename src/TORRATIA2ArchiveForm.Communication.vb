' Talks to a device over a serial port and reads and writes INI-file settings. Every exchange goes
' through RequestTORRATIA, which opens the port on demand from the form's PORT, SPEED and PARITY
' fields. It then writes a frame and polls until enough bytes arrive or a deadline passes.
' ModBusRequest builds Modbus frames, checks them with CRC16 and makes up to three attempts, while
' SetTORRATIAValue and sRequestTORRATIA send raw frames. The INI helpers ignore errors and return
' empty results on failure.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Threading
Imports System.IO.Ports
Imports System.Threading.Thread


Partial Public Class TORRATIA2ArchiveForm
	Inherits System.Windows.Forms.Form

    Public Function GetPrivateProfileSections(ByVal sIniFile As String) As String()

        Dim bytes(4096) As Byte
        Dim I As Integer = _
        GetPrivateProfileSectionNames(bytes, bytes.Length, sIniFile)
        ' The returned count includes the null after the last name but not the final one. I - 1
        ' drops that separator, so Split yields no trailing empty entry. No file or no sections
        ' returns 0 and gives no names.
        If I = 0 Then Return New String() {}
        Return System.Text.Encoding.Default.GetString(bytes, 0, _
            I - 1).Split(New Char() {ControlChars.NullChar})
    End Function


    Private Sub WritePrivateProfileStr(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String)
        On Error Resume Next
        WritePrivateProfileString(lpApplicationName, lpKeyName, lpString, lpFileName)
        FlushPrivateProfileString(0, 0, 0, lpFileName)
    End Sub

    Private Function GetPrivateProfileStr(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As String, ByVal lpFileName As String) As String
        On Error Resume Next
        Dim rtVal As String, nLength As Int32
        ' The buffer holds 255 NUL characters, and the returned count trims it to the real text. A
        ' missing key still yields the default, so an empty result appears only when the default
        ' is empty or the call fails.
        rtVal = Strings.StrDup(255, Chr(0))
        nLength = 255
        nLength = GetPrivateProfileString(lpApplicationName, lpKeyName, nDefault, rtVal, nLength, lpFileName)
        If (nLength <> 0) Then
            GetPrivateProfileStr = Strings.Left(rtVal, nLength)
        Else
            GetPrivateProfileStr = ""
        End If
    End Function

    Sub DeleteSection(ByRef Section As String, ByRef IniFile As String)
        ' Passing Nothing as the key removes the whole section with all its keys.
        WritePrivateProfileString(Section, Nothing, Nothing, IniFile)
    End Sub

    ''' <summary>
    ''' Modbus CRC-16 with reflected polynomial 0xA001 and start value 0xFFFF, returned low byte
    ''' first. For example, the frame 01 03 00 00 00 01 yields {&amp;H84, &amp;H0A}.
    ''' </summary>
    Function CRC16(ByRef Data() As Byte, ByVal DataWithCRC As Boolean) As Byte()
        Dim CRC, Coeff As UShort
        Dim HignByte, LowByte, LastBit As Byte, intLen As Byte

        Coeff = 40961 ' 1010 0000 0000 0001
        CRC = 65535
        ' intLen is the last index to include, so Data may hold at most 256 bytes, since CByte
        ' rejects a larger value. With DataWithCRC, the two trailing CRC bytes are left out so a
        ' received frame can be checked against its own tail.
        intLen = CByte(Data.Length - 1)
        If DataWithCRC Then intLen = CByte(intLen - 2)

        For i = 0 To intLen
            CRC = CRC Xor Data(i)
            For j = 0 To 7
                LastBit = CByte(CRC And &H1)
                CRC = CRC >> 1
                If LastBit <> 0 Then
                    CRC = CRC Xor Coeff
                End If
            Next
        Next
        HignByte = CByte((CRC >> 8) And 255)
        LowByte = CByte(CRC And 255)
        Return {LowByte, HignByte}
    End Function

    Private Sub Concat(ByRef A() As Byte, ByRef B() As Byte)
        On Error Resume Next
        Dim L As Integer
        L = A.Length
        ' A is ByRef, so the caller's variable receives the enlarged array, with B copied after
        ' A's old length.
        Array.Resize(A, A.Length + B.Length)
        B.CopyTo(A, L)
    End Sub

    Private Function OpenCOMPort() As Boolean
        ' An open port is reused as is, so settings changed later take effect only after
        ' CloseCOMPort.
        If SerialPort.IsOpen Then
            Return True
        End If
        Try
            With SerialPort
                .PortName = Me.PORT
                .BaudRate = CInt(Me.SPEED)
                .ReadTimeout = 1000
                .Parity = PARITY
                .StopBits = StopBits.One
                .DataBits = 8
                .DtrEnable = True
                .RtsEnable = True
                .Encoding = System.Text.Encoding.GetEncoding(866)
                .Open()
                Return True
            End With
        Catch ex As Exception
            ' Invoke shows the message on the form's thread, because this is reached from the
            ' background worker.
            Invoke(Sub() MessageBox.Show("Ошибка при открытии порта: " & ex.Message, "Ошибка!!!", MessageBoxButtons.OK, MessageBoxIcon.Error))
            Return False
        End Try
    End Function

    Private Sub CloseCOMPort()
        On Error Resume Next
        If SerialPort.IsOpen Then
            SerialPort.Close()
        End If
    End Sub

    Private Function RequestTORRATIA(ByVal CMD() As Byte, Optional ByVal msWaitTimeOut As Integer = 100000, Optional ByVal msReceiveTimeOut As Integer = 100000, Optional ByVal BytesToRecieve As Integer = 256) As Byte()
        Dim TimeOut As ULong = 0
        Dim BytesReceived As Integer = 0
        Dim Answer() As Byte = {}
        ' If the port cannot be opened, the worker is asked to cancel and an empty array is
        ' returned.
        If OpenCOMPort() = False Then
            BackgroundWorker.CancelAsync()
            Return Answer
        End If
        System.Threading.Thread.CurrentThread.Priority = Threading.ThreadPriority.Highest
        If SerialPort.IsOpen() Then
            If CMD.Length <> 0 Then
                ' Stale input is discarded before the write, so the answer holds only the reply.
                SerialPort.ReadExisting()
            End If
            SerialPort.Write(CMD, 0, CMD.Length)
            ' The deadline is in Date.Now ticks of 100 ns, so the default 100000 means 10 ms.
            TimeOut = CType(Date.Now.Ticks + msWaitTimeOut, ULong)
            Do
                ' Each time new bytes arrive, the deadline moves forward by msReceiveTimeOut. The
                ' loop ends when the line stays quiet that long or BytesToRecieve bytes are
                ' buffered.
                If BytesReceived <> SerialPort.BytesToRead Then
                    TimeOut = CType(Date.Now.Ticks + msReceiveTimeOut, ULong)
                End If
                BytesReceived = SerialPort.BytesToRead
            Loop Until Date.Now.Ticks >= TimeOut Or BytesReceived >= BytesToRecieve
        End If
        ' The array holds the bytes read. It is trimmed only when they exceed BytesToRecieve.
        ReDim Answer(BytesReceived - 1)
        SerialPort.Read(Answer, 0, BytesReceived)
        If Answer.Length > BytesToRecieve Then
            ReDim Preserve Answer(BytesToRecieve - 1)
        End If
        Return Answer
    End Function

    Private Function sRequestTORRATIA(ByVal CMD() As Byte, Optional ByVal msWaitTimeOut As Integer = 500000, Optional ByVal msReceiveTimeOut As Integer = 500000) As String
        sRequestTORRATIA = ""
        Dim Data() As Byte = RequestTORRATIA(CMD, msWaitTimeOut, msReceiveTimeOut)
        ' Drops the first byte, then decodes the rest with the system ANSI code page.
        If Data.Length > 1 Then
            ' For example, a 5-byte reply gives a 4-character string, and a reply of 0 or 1 bytes
            ' gives "".
            Return System.Text.Encoding.Default.GetString(Data, 1, Data.Length - 1)
        End If
    End Function

    Private Sub SetTORRATIAValue(ByVal Address As Integer, ByVal Command As String, ByVal Value As String)
        On Error Resume Next
        Dim InBuffer() As Byte
        ' Frame layout: address, then 240, then the command number from Int(Command) (for example
        ' "12" gives 12), then Value as ASCII. Errors are ignored.
        Dim Buffer() As Byte = {CByte(Address), 240, CByte(Int(Command))}
        InBuffer = System.Text.Encoding.ASCII.GetBytes(Value)
        Concat(Buffer, InBuffer)

        ' Zero timeouts make the polling loop end almost at once, so the reply is not awaited, and
        ' the one-second sleep spaces out consecutive writes.
        RequestTORRATIA(Buffer, 0, 0)
        Thread.Sleep(1000)
    End Sub

    Private Function ToUnixTime(ByVal DT As DateTime) As UInt32
        ' DT is used without time-zone conversion. For example, 1970-01-02 00:00 gives 86400.
        Return CType(DT.Subtract(New DateTime(1970, 1, 1, 0, 0, 0)).TotalSeconds, UInt32)
    End Function

    Private Function ModBusArcRequest(ByVal Address As Byte, ByVal Code As Integer, ByVal Value As UInt32, ByVal Len As Int32) As Byte()
        Dim ArcValue() As Byte = BitConverter.GetBytes(Value)
        ' On a little-endian machine, Value &H00010002 gives PSL = 2 and PSH = 1. The high word
        ' goes out as the register and the low word as the count, giving bytes 00 01 00 02.
        Dim PSL As UShort = BitConverter.ToUInt16(ArcValue, 0)
        Dim PSH As UShort = BitConverter.ToUInt16(ArcValue, 2)
        Return ModBusRequest(Address, CByte(Code), PSH, PSL)
    End Function

    Private Function ModBusRequest(ByVal Address As Byte, ByVal FunctionCode As Byte, ByVal Register As UInt16, ByVal RegCount As UInt16) As Byte()
        Dim RegisterBytes() As Byte = BitConverter.GetBytes(Register)
        Dim RegCountBytes() As Byte = BitConverter.GetBytes(RegCount)
        ' BitConverter yields little-endian bytes, so taking index 1 before 0 puts each 16-bit
        ' field on the wire high byte first.
        Dim Query() As Byte = {Address, FunctionCode, RegisterBytes(1), RegisterBytes(0), RegCountBytes(1), RegCountBytes(0)}
        Dim CRC(1) As Byte
        Dim Answer() As Byte
        Dim CRCBytes() As Byte = CRC16(Query, False)
        Concat(Query, CRCBytes)
        Dim Count As Integer = 1
        Do
            Dim MaxBytes As Byte = 25
            ' A function-3 reply is capped at 9 bytes, which is address, function, count, 4 data
            ' bytes and 2 CRC bytes. Other functions allow 25.
            If FunctionCode = 3 Then MaxBytes = 9
            Answer = RequestTORRATIA(Query, WaitTimeout, ReceiveTimeout, MaxBytes)
            If Answer.Length > 2 Then
                If Answer(0) = Address AndAlso Answer(1) = FunctionCode Then
                    ' The total length must equal the byte count in Answer(2) plus 5. Replies
                    ' whose function byte differs, such as error replies, fail the check above and
                    ' are retried.
                    If Answer.Length = (5 + Answer(2)) Then
                        CRC = CRC16(Answer, True)
                        If CRC(0) = Answer(Answer.Length - 2) And CRC(1) = Answer(Answer.Length - 1) Then Return Answer
                    End If
                End If
            End If
            Count += 1
        Loop While Count < 4
        ' After three failed attempts an empty array is returned, which callers can test by its
        ' length.
        ReDim Answer(-1)
        Return Answer
    End Function

End Class
