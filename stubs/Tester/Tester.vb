Imports System.IO
Imports System.Threading

''' <summary>
''' Stand-in for the keying tester, the device at the far end of the serial line: it holds its end
''' of a pty pair and answers the program's requests (shared/protocol.md) with the checksum framing.
''' It keeps the settings written to it, runs the press counter at the cycle time up to the preset
''' count, and keeps error bits and counts that the operator raises on standard input:
'''   sol N on | sol N off | sw N on | sw N off      (N = 1-8)
''' Usage: Tester.exe PORT [DSW (hex, 00)] [VRQ (tenths of a volt, 240)]
''' Each request and reply is printed on standard output.
''' </summary>
Module Tester

    '//名前の長いものから照合する
    Private ReadOnly Names() As String = {"PARA", "PCT", "RCT", "KCT", "CYT", "RES", "MON", "MEN", "MER", "RUN", "SER",
                                          "ETP", "ECT", "VRQ", "DSW", "WR", "ON", "OF", "DM", "ST", "A"}
    '//書込みで保持する設定 (読出し応答の形)。初期値は工場出荷値: 8本、1回/秒 (オン 100ms、オフ 25ms)、0.3A
    Private ReadOnly Para As New Dictionary(Of String, String) From {
        {"PCT", "00001000"}, {"KCT", "008"}, {"ON", "0100"}, {"OF", "0025"}, {"CYT", "001000"}, {"RES", "000"},
        {"A", "0300"}, {"DM", "0"}, {"MON", "0"}, {"ETP", "03,03,01"}, {"MEN", "FF"}}
    Private ReadOnly Lock As New Object
    Private Port, PortOut As FileStream         '読み書き別 (Mono の FileStream は一本で両方すると読んだ分を書き戻す)
    Private St As Char = "B"c                   'B 設定前 / S 適用中 / I 停止 / M 動作中 / G 指定回数 / E エラー
    Private ParaFl As Integer = 0               'SWR1 後 1
    Private ApplyEnd As Date
    Private Count As UInteger = 0
    Private NextCount As Date
    Private ReadOnly MerBit(15, 1) As Byte      'ユニット毎 スイッチ ON / OFF エラー
    Private ReadOnly SerBit(15, 1) As Byte      'ユニット毎 ソレノイド ON / OFF エラー
    Private ReadOnly ErrCt(63) As UInteger
    Private Dsw As Integer = 0
    Private Vrq As Integer = 240

    Sub Main(args() As String)
        If args.Length > 1 Then Dsw = Convert.ToInt32(args(1), 16)
        If args.Length > 2 Then Vrq = CInt(args(2))
        Port = New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        PortOut = New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Dim rd As New Thread(AddressOf ReadJob) With {.IsBackground = True}
        rd.Start()
        Dim tm As New Thread(Sub()
                                 Do
                                     SyncLock Lock
                                         Tick()
                                     End SyncLock
                                     Thread.Sleep(5)
                                 Loop
                             End Sub) With {.IsBackground = True}
        tm.Start()
        Console.WriteLine("tester on " & args(0))
        Do
            Dim line As String = Console.ReadLine()
            If line Is Nothing Then
                Thread.Sleep(Timeout.Infinite)
            End If
            SyncLock Lock
                Operate(line.Trim().ToLower().Split(" "c))
            End SyncLock
        Loop
    End Sub

    '//適用終了・カウント
    Private Sub Tick()
        If St = "S"c AndAlso Date.Now >= ApplyEnd Then St = "I"c
        If St <> "M"c Then Return
        Dim cyc As Integer = Math.Max(1, CInt(Para("CYT")))
        Do While Date.Now >= NextCount
            Count += 1UI
            NextCount = NextCount.AddMilliseconds(cyc)
            If Count >= CUInt(Para("PCT")) Then
                St = "G"c
                Exit Do
            End If
        Loop
    End Sub

    '//オペレータ操作: sol|sw N on|off
    Private Sub Operate(w() As String)
        Dim no As Integer
        If w.Length <> 3 OrElse Not Integer.TryParse(w(1), no) OrElse no < 1 OrElse no > 8 OrElse (w(2) <> "on" And w(2) <> "off") Then
            Console.WriteLine("? sol N on | sol N off | sw N on | sw N off  (N = 1-8)")
            Return
        End If
        Dim bits(,) As Byte = If(w(0) = "sol", SerBit, If(w(0) = "sw", MerBit, Nothing))
        If bits Is Nothing Then Return
        Dim k As Integer = If(w(2) = "on", 0, 1)
        bits(0, k) = bits(0, k) Or CByte(1 << (no - 1))
        ErrCt(no - 1) += 1UI
        If St = "M"c Then St = "E"c
        Console.WriteLine("error " & String.Join(" ", w) & ", status " & St)
    End Sub

    Private Sub ReadJob()
        Dim sb As New Text.StringBuilder
        Do
            Dim b As Integer = Port.ReadByte()
            If b < 0 Then Thread.Sleep(10) : Continue Do
            If b <> 13 And b <> 10 Then
                sb.Append(ChrW(b))
                Continue Do
            End If
            If sb.Length <= 2 Then sb.Clear() : Continue Do
            Dim req As String = sb.ToString()
            sb.Clear()
            If Bcc(req.Substring(0, req.Length - 2)) <> req.Substring(req.Length - 2) Then
                Console.WriteLine("> " & req & "  (BCC NG)")
                Continue Do
            End If
            Dim rep As String = ""
            SyncLock Lock
                Tick()
                Try
                    rep = Answer(req.Substring(0, req.Length - 2))
                Catch                                   '形の崩れた要求には応答しない
                End Try
            End SyncLock
            Console.WriteLine("> " & req & "  < " & rep)
            If rep = "" Then Continue Do
            Dim tx() As Byte = Text.Encoding.ASCII.GetBytes(rep & Bcc(rep) & vbCr)
            PortOut.Write(tx, 0, tx.Length)
            PortOut.Flush()
        Loop
    End Sub

    Private Function Bcc(s As String) As String
        Dim sum As Integer = 0
        For Each c As Char In s
            sum += AscW(c)
        Next
        Return (sum And &HFF).ToString("X2")
    End Function

    '//要求 (チェックサムなし) への応答
    Private Function Answer(req As String) As String
        If Not req.StartsWith("S") Then Return ""
        Dim name As String = Names.FirstOrDefault(Function(n) req.Substring(1).StartsWith(n))
        If name Is Nothing Then Return ""
        Dim arg As String = req.Substring(1 + name.Length)
        Dim rd As Boolean = arg.EndsWith("?")
        Dim idx As String = If({"MEN", "MER", "SER", "ECT"}.Contains(name), arg.Substring(0, 2), "")
        Dim val As String = If(idx = "", arg, arg.Substring(3))
        Dim u As Integer = If(idx = "", 0, CInt(idx))
        Select Case name
            Case "PARA"
                Return "APARA" & ParaFl
            Case "WR"
                ParaFl = 1
                St = "S"c
                ApplyEnd = Date.Now.AddMilliseconds(300)
                Return "AWR1"
            Case "ST"
                Return "AST" & St
            Case "RCT"
                If Not rd Then
                    Count = 0
                    If St = "G"c Then St = "I"c
                End If
                Return "ARCT" & Count.ToString("00000000")
            Case "RUN"
                If arg = "0" Then
                    St = "M"c
                    NextCount = Date.Now.AddMilliseconds(Math.Max(1, CInt(Para("CYT"))))
                ElseIf arg = "1" AndAlso St = "M"c Then
                    St = "I"c
                End If
                Return "ARUN" & If(St = "M"c, "1", "0")
            Case "MER", "SER"
                Dim bits(,) As Byte = If(name = "MER", MerBit, SerBit)
                If Not rd Then
                    Dim v() As String = val.Split(","c)
                    bits(u, 0) = Convert.ToByte(v(0), 16)
                    bits(u, 1) = Convert.ToByte(v(1), 16)
                    If St = "E"c AndAlso Not MerBit.Cast(Of Byte).Concat(SerBit.Cast(Of Byte)).Any(Function(b) b <> 0) Then St = "I"c
                End If
                Return "A" & name & idx & "," & bits(u, 0).ToString("X2") & "," & bits(u, 1).ToString("X2")
            Case "ECT"
                Return "AECT" & idx & "," & ErrCt(u).ToString("00000000")
            Case "VRQ"
                Return "AVRQ" & Vrq.ToString("000000")
            Case "DSW"
                Return "ADSW" & Dsw.ToString("X2")
            Case "MEN"
                If Not rd Then Para("MEN") = val
                Return "AMEN" & idx & "," & Para("MEN")
            Case Else
                If Not Para.ContainsKey(name) Then Return ""
                If Not rd Then Para(name) = val
                Return "A" & name & Para(name)
        End Select
    End Function

End Module
