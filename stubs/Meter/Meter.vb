' Stand-in for the TORRATIA-2 flow meter and the dial-up modem in front of it: a console program
' that stubs/run.sh joins by socat to the far end of the serial line, so that it reads the
' program's frames on its standard input and writes its replies to its standard output. It
' answers the DCON, Modbus RTU and Hayes AT frames of ../shared/PROTOCOL.md from an archive that
' it computes: a record an hour from 01.01.2026 00:00:00, volumes that grow by 1.25 and 0.125 m³
' a record, and an uptime that loses half an hour in every tenth record (a power cut).
' The archive holds 100 records; the meter answers address 1. Option: --log FILE (a line for every
' frame it takes).
Imports System.Collections.Concurrent
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Threading

Module Meter
    Private ReadOnly Address As Integer = 1
    Private ReadOnly Records As Integer = 100
    Private Speed As String = "9600"
    Private LogFile As String = Nothing
    Private ReadOnly Start As New Date(2026, 1, 1)
    Private ReadOnly Speeds() As String = {"1200", "2400", "4800", "9600", "19200", "38400", "57600", "115200"}
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Sub Main(Args() As String)
        For i = 0 To Args.Length - 2
            If Args(i) = "--log" Then LogFile = Args(i + 1)
        Next
        Dim Output As Stream = Console.OpenStandardOutput()
        Dim Chunks As New BlockingCollection(Of Byte())
        Dim Reader As New Thread(
            Sub()
                Dim Input As Stream = Console.OpenStandardInput()
                Do
                    Dim Buffer(1023) As Byte
                    Dim N As Integer = Input.Read(Buffer, 0, Buffer.Length)
                    If N <= 0 Then Exit Do
                    Array.Resize(Buffer, N)
                    Chunks.Add(Buffer)
                Loop
                Chunks.CompleteAdding()
            End Sub) With {.IsBackground = True}
        Reader.Start()
        Dim Chunk() As Byte = Nothing
        ' A frame is what arrives before a short silence: DCON frames have no terminator.
        While Chunks.TryTake(Chunk, Timeout.Infinite)
            Dim Frame As New List(Of Byte)(Chunk)
            While Chunks.TryTake(Chunk, 3)
                Frame.AddRange(Chunk)
            End While
            Dim Reply() As Byte = Answer(Frame.ToArray())
            If Reply IsNot Nothing Then
                Output.Write(Reply, 0, Reply.Length)
                Output.Flush()
            End If
        End While
    End Sub

    Private Sub Note(Line As String)
        If LogFile IsNot Nothing Then File.AppendAllText(LogFile, Line & vbLf)
    End Sub

    Private Function Answer(F() As Byte) As Byte()
        Dim Text As String = Encoding.ASCII.GetString(F)
        Dim Shown As New StringBuilder
        For Each B In F
            If B < 32 OrElse B > 126 Then Shown.Append($"[{B}]") Else Shown.Append(ChrW(B))
        Next
        Note(Shown.ToString())
        If Text.StartsWith("AT") OrElse Text = "+++" Then
            Dim R As String = "OK"
            If Text.StartsWith("ATDT") Then R = If(Text.Substring(4).Trim() = "", "NO CARRIER", "CONNECT " & Speed)
            Return Encoding.ASCII.GetBytes(vbCrLf & R & vbCrLf)
        End If
        If F.Length > 3 AndAlso F(0) = 255 AndAlso F(1) = 240 AndAlso F(2) = 255 Then
            ' "old new sum": positions in the speed list; no reply.
            Speed = Speeds(CInt(Text.Substring(3).Split(" "c)(1)))
            Note("speed " & Speed)
            Return Nothing
        End If
        If F.Length < 3 OrElse F(0) <> Address Then Return Nothing
        If F(1) = 250 Then Return DCON(F(2), Text.Substring(3))
        If F.Length = 8 AndAlso CRC(F, 6) = F(6) + 256 * F(7) Then Return ModBus(F)
        Return Nothing
    End Function

    Private Function Uptime(I As Integer) As Integer
        Return I * 3600 - (I \ 10) * 1800
    End Function

    Private Function IndexAt(T As Date) As Integer
        If T < Start Then Return -1
        Return CInt(Math.Floor((T - Start).TotalHours))
    End Function

    Private Function Unix(T As Date) As UInteger
        Return CUInt((T - New Date(1970, 1, 1)).TotalSeconds)
    End Function

    ''' <summary>The current value under a DCON code or Modbus register, or Nothing.</summary>
    Private Function Current(Code As Byte) As Object
        Select Case ChrW(Code)
            Case "N"c : Return 12345UI
            Case "7"c : Return 50UI
            Case "4"c : Return 3.5F
            Case "1"c : Return CSng(Records * 1.25)
            Case "0"c : Return CSng(Records * 0.125)
            Case "3"c : Return CSng(Uptime(Records) / 3600)
            Case "D"c, "E"c : Return Start.AddHours(Records)
            Case "a"c : Return CUInt(Records)
        End Select
        Return Nothing
    End Function

    Private Function DCON(Code As Byte, Arg As String) As Byte()
        Dim Text As String = Nothing
        Dim I As Integer = -1
        If Code = 118 AndAlso Integer.TryParse(Arg, I) Then Text = Record(I)
        If Code = 96 Then Text = Record(IndexAt(Date.ParseExact(Arg, "HH:mm:ss dd.MM.yyyy", Inv)))
        If Code <> 118 AndAlso Code <> 96 Then
            Dim V As Object = Current(Code)
            If TypeOf V Is Single Then Text = CSng(V).ToString("0.000000", Inv)
            If TypeOf V Is UInteger Then Text = V.ToString()
            If TypeOf V Is Date Then Text = CDate(V).ToString(If(Code = 68, "dd.MM.yyyy", "HH:mm:ss"), Inv)
        End If
        Return Encoding.ASCII.GetBytes(If(Text Is Nothing, "?", "!" & Text) & vbCr)
    End Function

    Private Function Record(I As Integer) As String
        If I < 0 OrElse I >= Records Then Return Nothing
        Dim U As Integer = Uptime(I)
        Return String.Join(vbTab, I.ToString(), Start.AddHours(I).ToString("HH:mm:ss dd.MM.yyyy", Inv),
                           (I * 1.25).ToString("0.000000", Inv), (I * 0.125).ToString("0.000000", Inv),
                           $"{U \ 3600}:{U \ 60 Mod 60:D2}:{U Mod 60:D2}")
    End Function

    Private Function BigEndian(V As Object) As Byte()
        Dim B() As Byte
        If TypeOf V Is Single Then B = BitConverter.GetBytes(CSng(V)) Else B = BitConverter.GetBytes(CUInt(V))
        Array.Reverse(B)
        Return B
    End Function

    Private Function ModBus(F() As Byte) As Byte()
        Dim Data As New List(Of Byte)
        If F(1) = 3 Then
            Dim V As Object = Current(F(3))
            If V Is Nothing Then Return Nothing
            If TypeOf V Is Date Then V = Unix(CDate(V))
            Data.AddRange(BigEndian(V))
        ElseIf F(1) = 118 OrElse F(1) = 96 Then
            Dim Arg As UInteger = CUInt(F(2)) << 24 Or CUInt(F(3)) << 16 Or CUInt(F(4)) << 8 Or F(5)
            Dim I As Integer = If(F(1) = 118, CInt(Arg), IndexAt(New Date(1970, 1, 1).AddSeconds(Arg)))
            Dim Found As Boolean = I >= 0 AndAlso I < Records
            Data.AddRange(BigEndian(CUInt(Math.Max(I, 0))))
            Data.AddRange(BigEndian(If(Found, Unix(Start.AddHours(I)), 0UI)))
            Data.AddRange(BigEndian(If(Found, CSng(I * 1.25), 0.0F)))
            Data.AddRange(BigEndian(If(Found, CSng(I * 0.125), 0.0F)))
            Data.AddRange(BigEndian(If(Found, CUInt(Uptime(I)), UInteger.MaxValue)))
        Else
            Return Nothing
        End If
        Data.InsertRange(0, {F(0), F(1), CByte(Data.Count)})
        Dim C As Integer = CRC(Data.ToArray(), Data.Count)
        Data.Add(CByte(C And 255))
        Data.Add(CByte(C >> 8))
        Return Data.ToArray()
    End Function

    ''' <summary>CRC-16/Modbus of the first Length bytes.</summary>
    Private Function CRC(F() As Byte, Length As Integer) As Integer
        Dim C As Integer = &HFFFF
        For i = 0 To Length - 1
            C = C Xor F(i)
            For j = 1 To 8
                If (C And 1) <> 0 Then C = (C >> 1) Xor &HA001 Else C >>= 1
            Next
        Next
        Return C
    End Function
End Module
