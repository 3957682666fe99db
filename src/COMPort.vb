' Drives a line-based serial link. Get_Com_Setting configures the SerialPort from ClsCom and hooks
' DataReceivedHandler. COM_Open and COM_Close manage the port and its DTR line, and
' COM_Send_Receive writes a command and waits for its reply. Incoming bytes arrive on the port's
' event thread and go one at a time into RxTextJob, which builds CR- or LF-terminated frames in
' ClsData.RxBufs, checks a two-hex-digit checksum with RxCalc and passes the text to CommandCheck.
' MoniStr, RcvOkFl and ClsData.strRx link the two sides: the sender sets MoniStr and clears
' RcvOkFl, the receiver raises RcvOkFl for a matching reply, and RcvWait polls it while
' ClsData.Use_Flag keeps exchanges from overlapping.
Imports System.IO.Ports
Imports System.Threading
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The parse, retry and timer state lives in this object, but the receive buffer, the reply text
''' and the busy and error flags are kept in ClsData.
''' </summary>
Public Class COMPort

    '構造体定義
    Public COMNum As SerialPort  'ComPortの番号を記録
    Public ComEnable As Integer  '0=無$01:有効
    Public ComOnline As Integer  '0=Offline/1=Online
    Public ComSt As Integer      '0=通信ステータス  0:動作中以外     255:業務動作中
    Public rx_ack As Integer     '0=受信ACK  1:受信ACK
    ''' <summary>
    ''' RxTextJob's frame state: 0 starts a frame and clears the buffer, 1 starts one without
    ''' clearing it, and 2 collects bytes until CR or LF.
    ''' </summary>
    Public rx_stat As Integer    '0=受信処理状態 1x=受信サブ
    ''' <summary>
    ''' Count of bytes stored for the current frame, which is also the next index Rx_make writes to
    ''' in ClsData.RxBufs.
    ''' </summary>
    Public rx_len As Integer     'R1B=受信データバッファポインタ
    Public tx_stat As Integer    '0=送信処理状態 1x=連続送信
    Public tx_len As Integer     '0=送信データバッファポインタ
    Public tx_ptr As Integer     'R1B=送信データバッファポインタ
    ''' <summary>
    ''' Counts restarts made by Ack_job, stepping 0, 1, 2 and then wrapping to 0 with retry_out set.
    ''' </summary>
    Public rx_retry As Integer   '0=受信リトライ回数
    Public retry_out As Integer  '0=リトライアウト 0:以外     255:リトライアウト
    Public ack_time As Integer   '0=ACKタイムアウトタイマー
    ''' <summary>
    ''' Raised to 1 by every received byte and cleared only by Chr_job or an ACK.
    ''' </summary>
    Public chr_time As Integer   '0=キャラクタタイムアウトタイマー
    ''' <summary>
    ''' Get_Com_Setting points RBUF and TBUF at ClsData.RxBufs and ClsData.TxBufs, so they refer to
    ''' those same arrays.
    ''' </summary>
    Public RBUF As Byte()        '受信バッファ
    Public TBUF As Byte()        '送信バッファ
    Public cBcc As Byte          'CHECK SUM
    '制御コード定義
    Public Const LF As Byte = &HAS
    Public Const CR As Byte = &HD
    Public Const ESC As Byte = &H1B
    Public Const STX As Byte = 2S
    Public Const ETX As Byte = 3S
    Public Const EOT As Byte = 4S
    Public Const DLE As Byte = &H10S
    Public Const SP As Byte = &H20S
    Public Const ACK As Byte = 6S
    Public Const NAK As Byte = &H15S
    Public Const ENQ As Byte = 5S
    Public Const DC1 As Byte = &H11S
    Public Const DC2 As Byte = &H12S

    ''' <summary>
    ''' The object starts offline and idle; ComEnable, the retry counters and ack_time keep their
    ''' default of 0.
    ''' </summary>
    Public Sub New()
        ComOnline = ComState.Offline
        ComSt = ComState.Offline
        rx_ack = 0
        rx_stat = 0
        rx_len = 0
        tx_stat = 0
        tx_len = 0
        tx_ptr = 0
        chr_time = 0
    End Sub
    '**********************************************************************
    '*
    '*      COMポートのオープン
    '*
    '**********************************************************************
    Public Function COM_Open(ByVal COMPort As SerialPort) As Boolean
        ' An already-open port only has its flags reset before True is returned, so DTR is not
        ' raised again. Exceptions in this check are swallowed, and the open attempt below still
        ' runs.
        Try
            If COMPort.IsOpen = True Then
                ClsData.ERR_Flag = 0
                ClsData.EI_Flag = True
                Return True
            End If
        Catch ex As Exception
        End Try

        Try
            COMPort.Open()
            SetDtr(True, COMPort)
            ClsData.ERR_Flag = 0
            ClsData.EI_Flag = True
            COM_Open = True
        Catch ex As Exception
            ClsData.ERR_Flag = 1
            ClsData.EI_Flag = False
            ClsData.Use_Flag = False
            Return False
        End Try
    End Function
    '**********************************************************************
    '*
    '*      COMポートのクローズ
    '*
    '**********************************************************************
    Public Function COM_Close(ByVal COMPort As SerialPort) As Boolean
        Dim tmpDate As Date
        Dim blRetu As Boolean

        SetDtr(False, COMPort)

        blRetu = True
        Try
            If COMPort.IsOpen = True Then
                ' tmpDate is taken before the drain loop, so time spent draining output counts
                ' toward the 5000 ms allowed for Use_Flag to clear; the drain loop itself has no
                ' limit and pumps window messages while it waits.
                tmpDate = Date.Now
                Do While COMPort.BytesToWrite > 0
                    Thread.Sleep(100)
                    System.Windows.Forms.Application.DoEvents()
                Loop
                Do While ClsData.Use_Flag = True
                    Thread.Sleep(100)
                    If (Date.Now - tmpDate).TotalMilliseconds > 5000 Then Exit Do
                Loop
            End If
            COMPort.RtsEnable = False
            COMPort.Close()
            blRetu = True
        Catch ex As Exception
            blRetu = False
        End Try
        ' Whatever happened above, the object ends offline and disabled with ERR_Flag cleared;
        ' only an exception from the close steps makes the result False.
        ComOnline = ComState.Offline
        ClsData.ERR_Flag = 0
        ClsData.EI_Flag = False
        ComEnable = ComState.Disable
        Return blRetu
    End Function
    '**********************************************************************
    '*
    '*      テキストの送信
    '*
    '**********************************************************************
    Public Function COM_Send(ByVal tx As String, ByVal del As String) As Boolean

        Try
            ' Writes through COMNum, the port stored by Get_Com_Setting, rather than through a
            ' parameter; a closed port or a write timeout gives False.
            COMNum.Write(tx & del)
            COM_Send = True
        Catch ex As Exception
            COM_Send = False
        End Try

    End Function
    '**********************************************************************
    '*
    '*      テキストの受信
    '*
    '**********************************************************************
    Public Function COM_Receive(ByRef rx As String, ByVal del As String) As Boolean
        Try
            rx = ""
            ' ReadTo blocks until del arrives or ReadTimeout expires and returns the text without
            ' the delimiter; on failure rx stays empty.
            rx = COMNum.ReadTo(del)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    '**********************************************************************
    '*
    '*      テキストの送受信コマンドシーケンス
    '*
    '**********************************************************************
    Public Function COM_Send_Receive(ByVal COMPort As SerialPort, ByVal tx As String, _
                                     ByRef rx As String, ByVal del As String) As Integer
        ' Returns 0 with the reply in rx, 1 for a closed port, the value of ClsData.ERR_Flag when
        ' it is nonzero, 2 when the write or the wait fails, and 3 when Use_Flag stays busy or no
        ' reply comes in time.
        Dim tmpDate As Date
        Dim tmpTimeSpan As TimeSpan
        Dim iRet As Integer

        iRet = 0

        tmpDate = Date.Now
        iRet = 0

        rx = ""

        Try
            If COMPort.IsOpen = False Then
                ClsData.EI_Flag = False
                ComOnline = ComState.Offline
                Return 1
            End If
        Catch ex As Exception
            ClsData.EI_Flag = False
            ComOnline = ComState.Offline
            Return 1
        End Try

        If COMPort.IsOpen = False Then
            ClsData.EI_Flag = False
            ComOnline = ComState.Offline
            COM_Send_Receive = 1
            Exit Function
        End If

        ' COM_Open sets ERR_Flag to 1 on failure, so every exchange is refused until a later open
        ' or close clears it.
        If ClsData.ERR_Flag <> 0 Then
            ComOnline = ComState.Offline
            COM_Send_Receive = ClsData.ERR_Flag
            Exit Function
        End If

        tmpDate = Date.Now
        ' Use_Flag serialises exchanges, and the wait for it is bounded by ReadTimeout
        ' milliseconds. On timeout 3 is returned, and the exchange holding the flag keeps it, its
        ' MoniStr and its input.
        Do While ClsData.Use_Flag = True
            Thread.Sleep(10)
            tmpTimeSpan = Date.Now - tmpDate
            ' ReadTimeoutを判定に使う
            If tmpTimeSpan.TotalMilliseconds > COMNum.ReadTimeout Then
                iRet = 3
                Exit Do
            End If
        Loop
        If iRet <> 0 Then Return iRet
        ClsData.Use_Flag = True
        Try
            ' A non-empty MoniStr makes RxTextJob keep ClsData.strRx after the frame and makes
            ' CommandCheck match the reply against this command, so it must be set before the
            ' write. The discards drop stale bytes still in the driver buffers.
            MoniStr = tx
            COMPort.DiscardInBuffer()
            COMPort.DiscardOutBuffer()
            tmpDate = Date.Now
            ' RcvOkFl is cleared before the write because the reply is parsed on the DataReceived
            ' thread and can arrive before RcvWait starts polling.
            RcvOkFl = 0
            COMPort.Write(tx & del)
        Catch
            iRet = 2
        End Try


        If iRet = 0 Then
            Try
                ' With ReadTimeout 1000, a busy Use_Flag costs up to about 1000 ms, and RcvWait
                ' then allows up to about 3000 ms more for the reply.
                iRet = RcvWait(rx)
            Catch ex As TimeoutException
                iRet = 3
            End Try
        End If

        tmpTimeSpan = Date.Now - tmpDate

        ' Use_Flag and MoniStr are released on every path once the flag has been taken; on failure
        ' strRx is also emptied and the link is marked offline.
        ClsData.Use_Flag = False

        If iRet <> 0 Then
            ClsData.strRx = ""
            ComOnline = ComState.Offline
        End If
        MoniStr = ""
        COM_Send_Receive = iRet   '0 complete
    End Function
    '**********************************************************************
    '*
    '*      テキストの受信
    '*
    '**********************************************************************
    Public Function COM_Receiven(ByVal COMPort As SerialPort, ByRef rx As String, ByVal del As String) As Integer
        ' Waits for a frame without sending. Unlike COM_Send_Receive, it takes Use_Flag without
        ' waiting for it and leaves MoniStr as it is, so with no command pending the next frame
        ' that passes its checksum raises RcvOkFl.
        Dim iRet As Integer
        iRet = 0

        rx = ""

        If COMPort.IsOpen = False Then
            ClsData.EI_Flag = False
            ComOnline = ComState.Offline
            COM_Receiven = 1
            Exit Function
        End If

        If ClsData.ERR_Flag <> 0 Then
            COM_Receiven = ClsData.ERR_Flag
            Exit Function
        End If

        ClsData.Use_Flag = True
        RcvOkFl = 0
        Try
            iRet = RcvWait(rx)
        Catch ex As TimeoutException
            ClsData.Use_Flag = False
            iRet = 3
        End Try

        If iRet <> 0 Then ComOnline = ComState.Offline
        ClsData.Use_Flag = False
        COM_Receiven = iRet
    End Function
    '**********************************************************************
    '*
    '*      受信応答待ち
    '*
    '**********************************************************************
    Public Function RcvWait(ByRef rx As String) As Integer
        ' Polls RcvOkFl without sleeping, pumping window messages on each pass, and copies
        ' ClsData.strRx into rx once the flag is up. It returns 0 on success, 3 after three times
        ' COMNum.ReadTimeout milliseconds, and 2 on an exception.
        Dim tmpDate As Date
        Dim tmpTimeSpan As TimeSpan
        RcvWait = 0
        Try
            tmpDate = Date.Now
            Do
                Application.DoEvents()
                If RcvOkFl <> 0 Then
                    rx = ClsData.strRx
                    Exit Function
                End If
                tmpTimeSpan = Date.Now - tmpDate
            Loop Until tmpTimeSpan.TotalMilliseconds > COMNum.ReadTimeout * 3
            RcvWait = 3
        Catch
            RcvWait = 2
        End Try
    End Function
    '**********************************************************************
    '*
    '*      COMポートの設定
    '*
    '**********************************************************************
    '--------------------------------------------------------------------
    '|type:対象機器|ComPort:ComPort設定構造体
    '--------------------------------------------------------------------
    Public Function Get_Com_Setting(ByVal type As String, ByRef ComPort As SerialPort) As Boolean

        ' Only the type "STS" configures anything; any other type returns True with the port
        ' untouched. Settings come from ClsCom and are stored on Form1.COM_OBJ, while the bound
        ' DataReceived handler is this instance's.
        Try
            With Form1.COM_OBJ
                Select Case type
                    Case "STS"
                        ' PortName is assigned only when it differs, because SerialPort refuses a
                        ' name change on an open port; an open port with a different name lands in
                        ' the catch, which disables the object and returns False.
                        If ComPort.PortName <> ClsCom.com Then
                            ComPort.PortName = ClsCom.com
                        End If
                        .COMNum = ComPort
                        ComPort.BaudRate = ClsCom.baud_rate
                        ComPort.DataBits = ClsCom.datalength
                        ComPort.StopBits = CType(ClsCom.stopbit, StopBits)
                        ComPort.Parity = CType(ClsCom.parity, Parity)
                        ComPort.Handshake = IO.Ports.Handshake.None
                        ComPort.ReadTimeout = ClsCom.ReadTimeout
                        ComPort.WriteTimeout = 1000
                        ComPort.RtsEnable = False
                        .RBUF = ClsData.RxBufs
                        .TBUF = ClsData.TxBufs
                        .ComEnable = ComState.Online
                        ClsData.Use_Flag = False
                        ' Each call adds one more DataReceived subscription, so a second call for
                        ' the same port would pass every byte to RxTextJob twice.
                        AddHandler ComPort.DataReceived, AddressOf DataReceivedHandler
                End Select
            End With
        Catch
            'ステージコントロール通信
            ClsData.Use_Flag = False
            Form1.COM_OBJ.ComEnable = ComState.Disable
            Get_Com_Setting = False
            Exit Function
        End Try
        Return True
    End Function
    '******************************************************************************************************
    '*Module    : BCCSet
    '*Content   :
    '******************************************************************************************************
    Public Function BccSet(ByRef str As String) As Integer
        ' Sums the character codes and appends the low byte as two uppercase hex digits. Example:
        ' "AB" sums to 0x41 + 0x42 = 0x83, X4 gives "0083", Mid$ from position 3 gives "83", str
        ' becomes "AB83" and 4 is returned. A character code above 255 makes Convert.ToByte throw,
        ' leaving str unchanged and returning 0.
        Dim SumBVal As UInt16
        Dim bccans As String
        Dim i As Integer
        SumBVal = 0
        bccans = ""
        Try
            For i = 0 To str.Length - 1
                SumBVal = SumBVal + Convert.ToByte(str.Chars(i))
            Next
            bccans = SumBVal.ToString("X4")
            str = str & Mid$(bccans, 3)
            Return str.Length
        Catch
        End Try
        Return 0
    End Function
    '******************************************************************************************************
    '*Module    : BCCCheck
    '*Content   :
    '******************************************************************************************************
    Public Function BccCheck(ByVal str As String) As Integer
        ' Checks the format BccSet produces. The sum covers all but the last two characters, and
        ' the loop leaves i at Length - 2, the first check digit. "AB83" gives 1; an empty string
        ' throws at str.Chars(0) and gives 0.
        Dim SumBVal As UInt16
        Dim bccans As String
        Dim i As Integer
        SumBVal = 0
        bccans = ""
        Try
            For i = 0 To str.Length - 3
                SumBVal = SumBVal + Convert.ToByte(str.Chars(i))
            Next
            bccans = SumBVal.ToString("X4")
            If str.Chars(i) = bccans.Chars(2) And str.Chars(i + 1) = bccans.Chars(3) Then
                Return 1
            End If
        Catch
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Dropping back to rx_stat 0 abandons a partly received frame; the next byte starts a new
    ''' frame with rx_len reset.
    ''' </summary>
    Public Sub Chr_job()

        chr_time = 0

        rx_stat = 0

    End Sub

    ''' <summary>
    ''' The first two calls restart the pending send, and the third sets retry_out to 1 and wraps
    ''' rx_retry to 0; for values above 2 only ack_time is cleared.
    ''' </summary>
    Public Sub Ack_job()

        ack_time = 0

        Select Case rx_retry

            Case 0

                Tx_restart()

                rx_retry += 1

            Case 1

                Tx_restart()

                rx_retry += 1

            Case 2

                rx_retry = 0

                retry_out = 1

            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' With nothing queued (tx_len 0) the pointer is left alone; otherwise sending starts again
    ''' from the first byte.
    ''' </summary>
    Public Sub Tx_restart()

        If tx_len = 0 Then Exit Sub

        tx_ptr = 0

    End Sub

    Public Function RxTextJob(ByVal val As Byte) As Integer
        '
        ' SUB ROUTINE
        '
        '   TITLE
        '       COM受信データ処理
        '
        '   PARAM
        '
        '   OUTLINE
        '       受信データからテキストを作成する
        Dim wk_st As Integer
        '
        '   PRG Start.act ---------------------------------------------------------------
        wk_st = 0
        chr_time = 1
        Try
            ' States 0 and 1 begin a frame and state 2 collects it; any other value ignores the
            ' byte. Because CR and LF are dropped at a frame start, a CR LF pair ends a frame once
            ' and leaves the parser at 0.
            Select Case rx_stat
                Case 0, 1
                    If rx_stat = 0 Then
                        rx_len = 0  ' reset rx buffer
                        cBcc = 0
                    End If
                    ' 受信１ byte 目にょりの処理
                    Select Case val
                        Case LF
                            rx_stat = 0
                            rx_len = 0
                        ' A lone ACK is a complete message: it sets rx_ack and clears both timers
                        ' without touching the text buffer.
                        Case ACK
                            rx_ack = 1
                            ack_time = 0
                            chr_time = 0
                            rx_stat = 0
                            rx_len = 0
                        Case CR
                            rx_stat = 0
                            rx_len = 0
                        Case Else
                            ' 通常ケース
                            rx_stat = 2
                            ' The first data byte moves the state to 2 before Rx_make stores it; a
                            ' full buffer sends the parser back to 0.
                            If Rx_make(val) <> 0 Then
                                rx_stat = 0
                            End If
                    End Select

                Case 2
                    ' 受信２ byte 目以降の処理
                    Select Case val
                        Case LF, CR
                            ' The terminator is never stored, so rx_len counts only the text and
                            ' its two check digits. Frames of two bytes or fewer are dropped and
                            ' return 0.
                            If rx_len > 2 Then ' 不正受信データの無効化
                                '                             分割転送データの処理
                                Try
                                    ' The whole buffer is decoded with code page 932 and then cut
                                    ' to rx_len characters.
                                    ClsData.strRx = Encoding.GetEncoding(932).GetString(ClsData.RxBufs).Substring(0, rx_len)
                                    ' RcvOkFl is raised only after the checksum test. While a
                                    ' command waits, CommandCheck raises it for that reply alone.
                                    If RxCalc() = True Then
                                        If MoniStr = "" Then RcvOkFl = 1
                                        wk_st = CommandCheck()
                                        If wk_st = 0 Then
                                            ComOnline = ComState.Online
                                        End If
                                        rx_stat = 0
                                    Else
                                        ' A checksum failure marks the link offline but leaves
                                        ' RcvOkFl down, so a waiting RcvWait keeps waiting for a
                                        ' good frame or its timeout.
                                        ComOnline = ComState.Offline
                                        rx_stat = 0
                                    End If
                                Catch ex As Exception
                                    rx_stat = 0
                                    rx_len = 0
                                    Return 1
                                End Try
                                '                           分割転送データの処理
                                Try
                                    ' SetText is called on the DataReceived thread; an exception
                                    ' from it only clears rx_len.
                                    Form1.SetText(ClsData.strRx)
                                Catch ex As Exception
                                    rx_len = 0
                                End Try

                                ' While a command is pending, the text stays in strRx for RcvWait
                                ' to copy. rx_len need not be cleared then, because the next byte
                                ' at state 0 resets it.
                                If MoniStr = "" Then
                                    ClsData.strRx = ""
                                    rx_len = 0
                                End If
                            Else
                                rx_stat = 0
                                rx_len = 0
                                Return wk_st
                            End If
                        Case Else
                            ' 通常ケース
                            If Rx_make(val) <> 0 Then
                                ' An overflow in mid-frame discards everything received so far.
                                rx_stat = 0
                                rx_len = 0 ' reset rx buffer
                            End If
                    End Select

                Case Else
            End Select
        Catch ex As Exception
            Return 1
        End Try
        '   PRG End.act -----------------------------------------------------------------
        Return wk_st
    End Function
    '******************************************************************************************************
    '*Module    : Rx_make
    '*Content   :
    '******************************************************************************************************
    Public Function Rx_make(ByVal val As Byte) As Integer
        Try
            ' The byte is stored before the length check, so 1001 bytes are written before 1 is
            ' returned; an index past the end of ClsData.RxBufs also returns 1 through the catch.
            ClsData.RxBufs(rx_len) = val
            rx_len += 1
            If rx_len > 1000 Then
                Return 1
            End If
        Catch
            Return 1
        End Try
        Return 0
    End Function

    '******************************************************************************************************
    '*Module    : RxCalc
    '*Content   :
    '******************************************************************************************************
    Public Function RxCalc() As Boolean
        Try
            Dim SumBVal As UInt16  '加算用
            Dim i As UInt16
            Dim bccans As String   '受信チェックサム文字列
            ' Sums every byte except the last two and compares the low byte with those two bytes
            ' read as hex, which is the BccSet format. With rx_len 3 the loop runs zero times, so
            ' only byte 0 is summed. Check digits that are not hex make Convert.ToUInt16 throw and
            ' give False.
            SumBVal = ClsData.RxBufs(0)

            For i = 1 To rx_len - 3
                SumBVal = SumBVal + ClsData.RxBufs(i)
            Next

            SumBVal = CType(SumBVal And &HFF, UInt16)
            ' After the loop i has stepped to rx_len - 2, so these are the last two stored
            ' characters, read as hex. Example: frame "AB83" has rx_len 4; 0x41 + 0x42 = 0x83,
            ' which matches "83".
            bccans = Chr(ClsData.RxBufs(i)) & Chr(ClsData.RxBufs(i + 1))
            If SumBVal = Convert.ToUInt16(bccans, 16) Then
                Return True
            End If
        Catch
        End Try
        Return False
    End Function
    '******************************************************************************************************
    '*Module    :
    '*Content   :
    '******************************************************************************************************
    Public Sub Memmove(ByRef source As Byte(), ByVal index1 As Integer, _
                        ByVal index2 As Integer, ByVal ct As Integer)
        ' Copies ct bytes from index2 to index1 through a temporary array, so overlapping ranges
        ' copy correctly in either direction. ConstrainedCopy throws if a range leaves the array.
        Dim tmp As Byte()
        ReDim tmp(ct)
        Array.ConstrainedCopy(source, index2, tmp, 0, ct)
        Array.ConstrainedCopy(tmp, 0, source, index1, ct)
    End Sub
    Private Sub DataReceivedHandler(ByVal sender As Object, _
    ByVal e As System.IO.Ports.SerialDataReceivedEventArgs)

        ' Runs on the SerialPort's event thread. It reads at most 201 bytes at a time, the length
        ' of buff, and repeats until BytesToRead is 0, so bytes that arrive during parsing are
        ' handled in the same event. Any exception discards the rest of the driver input.
        Dim sp As SerialPort = CType(sender, SerialPort)

        Dim buff As Byte()
        ReDim buff(200)
        Dim bSize As Integer = 0

        Try
            Do
                bSize = sp.BytesToRead
                If bSize = 0 Then
                    Exit Do
                End If

                If bSize > buff.Length Then
                    bSize = buff.Length
                End If
                bSize = sp.Read(buff, 0, bSize)

                For i As Integer = 0 To bSize - 1
                    RxTextJob(buff(i))
                Next
            Loop
        Catch
            RsDummyRead(sp)
        End Try

    End Sub
    '******************************************************************************************************
    '*Module    : CtsSetup_set
    '*Content   :
    '******************************************************************************************************
    Public Sub RsDummyRead(ByRef COM_OBJ As SerialPort)
        Try
            ' An exception, such as one from a closed port, is ignored.
            COM_OBJ.DiscardInBuffer()
        Catch
        End Try
    End Sub
    '******************************************************************************************************
    '*Module    : CtsSetup_set
    '*Content   :
    '******************************************************************************************************
    Public Function GetCts(ByRef COM_OBJ As SerialPort) As Boolean
        Try
            ' An exception gives False, which callers cannot tell apart from a low CTS line.
            Return COM_OBJ.CtsHolding()
        Catch
            Return False
        End Try
    End Function
    '******************************************************************************************************
    '*Module    : CtsSetup_set
    '*Content   :
    '******************************************************************************************************
    Public Function SetRts(ByVal on_off As Boolean, ByRef COM_OBJ As SerialPort) As Boolean
        Try
            COM_OBJ.RtsEnable = on_off
        Catch
            Return False
        End Try
        Return True
    End Function
    '******************************************************************************************************
    '*Module    : CtsSetup_set
    '*Content   :
    '******************************************************************************************************
    Public Function GetDsr(ByRef COM_OBJ As SerialPort) As Boolean
        Try
            Return COM_OBJ.DsrHolding()
        Catch
            Return False
        End Try
    End Function
    '******************************************************************************************************
    '*Module    : CtsSetup_set
    '*Content   :
    '******************************************************************************************************
    Public Function SetDtr(ByVal on_off As Boolean, ByRef COM_OBJ As SerialPort) As Boolean
        Try
            ' COM_Open and COM_Close drive DTR through this; False is returned only when the
            ' assignment throws.
            COM_OBJ.DtrEnable = on_off
        Catch
            Return False
        End Try
        Return True
    End Function
    '******************************************************************************************************
    '*Module    : CommandCheck
    '*Content   : 受信コマンド確認
    '******************************************************************************************************
    Public Function CommandCheck() As Integer
        ' With a command pending in MoniStr, it tests whether the reply belongs to that command;
        ' otherwise it stores the fields of a status reply and sets iDispChangeFl to 1. It returns
        ' 1 for a matched or unrecognised reply, 2 when MoniStr has one to three characters, and
        ' otherwise the result of the RcvOkFl test at the end.
        Dim rStr() As String
        Dim ptr As UInt16 = 0
        Dim sptr As UInt16 = 0
        Dim tempstr As String = ""

        Try
            ' A first field shorter than the prefix being tested throws in Substring, and the
            ' catch skips to the RcvOkFl test. So a first field under five characters that is not
            ' an AST reply never reaches the four-character tests.
            rStr = Microsoft.VisualBasic.Split(ClsData.strRx, ",")
            If MoniStr.Length > 3 Then
                Dim mStr() As String
                mStr = Microsoft.VisualBasic.Split(MoniStr, ",")

                ' ptr is how many characters after the first are compared. Example: MoniStr
                ' "SUNIT1" is longer than five, so ptr is 2 and "UN" is compared with characters 1
                ' to 2 of a reply "AUNIT1"; MoniStr "SRUN1" gives ptr 1 and compares only "R".
                If mStr(0).Length > 5 Then
                    ptr = 2
                Else
                    ptr = 1
                End If

                If mStr(0).Substring(1, ptr) = rStr(0).Substring(1, ptr) Then
                    RcvOkFl = 1
                    Return 1
                Else
                    ' A reply that does not match falls through to the status parsing below, so it
                    ' still updates the stored values.
                    RcvOkFl = 0 'Next command
                End If
            ElseIf MoniStr.Length <> 0 Then  '最小トークンはA 必須 変更999.以下の項目なので4文字ないときは検出エラー
                Return 2
            End If

            '状態取得応答
            If rStr(0).Substring(0, 3) = "AST" Then
                'Stageからの応答　状態
                tempstr = rStr(0).Substring(3, 1)

                ' Only the fourth character of the first field is passed on, and ComSt is raised
                ' to Online whenever it is still Offline.
                Form1.StateToInteger(tempstr)
                Form1.StateToStartfl()
                If Form1.COM_OBJ.ComSt = ComState.Offline Then
                    Form1.COM_OBJ.ComSt = ComState.Online
                End If
                iDispChangeFl = 1
                '単位
            ElseIf rStr(0).Substring(0, 5) = "AUNIT" Then
                iDispChangeFl = 1

            ElseIf rStr(0).Substring(0, 4) = "ARCT" Then
                '使用回数応答
                '                '0,999.000;　回数
                ClsData.lLifeCt = Convert.ToUInt32(rStr(0).Substring(4, rStr(0).Length - 4))
                iDispChangeFl = 1
            ElseIf rStr(0).Substring(0, 4) = "AMER" Then
                'モニタ関連エラーアラーム情報
                ' AMER1,20001234,00010001;　上4桁：電源のビット状況　下4桁：計装のビット状況　モニタのみなら上4桁は無し　エラーアラームは起動後発生時のみ諸電源のON/OFF入れなおしで更新
                sptr = Convert.ToUInt16(rStr(0).Substring(4, rStr(0).Length - 4))
                ' The number after the prefix selects the row, and the first two characters of
                ' fields 1 and 2 are parsed as hex. Example: "AMER1,20001234,00010001" sets
                ' MoniErrBit(1, 0) to 0x20 and MoniErrBit(1, 1) to 0x00.
                ClsData.MoniErrBit(sptr, 0) = Convert.ToByte(rStr(1).Substring(0, 2), 16)
                ClsData.MoniErrBit(sptr, 1) = Convert.ToByte(rStr(2).Substring(0, 2), 16)
                iDispChangeFl = 1
            ElseIf rStr(0).Substring(0, 4) = "ASER" Then
                'ソレノイドエラーアラーム情報
                ' AMER1,20001234,00010001;　上4桁：電源のビット状況　下4桁：計装のビット状況　エラーアラームは起動後発生時のみ諸電源のON/OFF入れなおしで更新
                sptr = Convert.ToUInt16(rStr(0).Substring(4, rStr(0).Length - 4))
                ' Same layout as AMER, stored in SolErrBit.
                ClsData.SolErrBit(sptr, 0) = Convert.ToByte(rStr(1).Substring(0, 2), 16)
                ClsData.SolErrBit(sptr, 1) = Convert.ToByte(rStr(2).Substring(0, 2), 16)
                iDispChangeFl = 1

            ElseIf rStr(0).Substring(0, 4) = "ARUN" Then
                'サイクル動作応答
                'cmd = "ARUN1;" or "ARUN0;"
                sptr = Convert.ToUInt16(rStr(0).Substring(4, rStr(0).Length - 4))
                ' The digit goes straight into iStartFl, so "ARUN1" stores 1.
                ClsData.iStartFl = sptr
                iDispChangeFl = 1
            ElseIf rStr(0).Substring(0, 4) = "AETP" Then
                'エラー検出時の動作 iErrStopFl iErrStopFl,iErrJudgeCt,iContMode
                If ClsData.iErrStopFl.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SETP, 1)) <> rStr(0).Substring(4, rStr(0).Length - 4) Then
                    ' Each of the three fields is compared with the current value formatted by the
                    ' SETP entry of arrParaForm. Only a field that differs is parsed as hex and
                    ' sets iDispChangeFl; field 0 uses everything after the prefix, and fields 1
                    ' and 2 use only their first two characters.
                    ClsData.iErrStopFl = Convert.ToUInt16(rStr(0).Substring(4, rStr(0).Length - 4), 16)
                    iDispChangeFl = 1
                End If
                If ClsData.iErrJudgeCt.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SETP, 1)) <> rStr(1) Then
                    ClsData.iErrJudgeCt = Convert.ToUInt16(rStr(1).Substring(0, 2), 16)
                    iDispChangeFl = 1
                End If
                If ClsData.iContMode.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SETP, 1)) <> rStr(2) Then
                    ClsData.iContMode = Convert.ToUInt16(rStr(2).Substring(0, 2), 16)
                    iDispChangeFl = 1
                End If
            ElseIf rStr(0).Substring(0, 4) = "AECT" Then
                '機種別使用回数応答
                'AECT1,1234567890;　回数
                sptr = Convert.ToUInt16(rStr(0).Substring(4, rStr(0).Length - 4))
                ' The count is stored only when its formatted form differs from the received text,
                ' so an unchanged count leaves iDispChangeFl alone.
                If ClsData.lErrCt(sptr).ToString(ClsData.arrParaForm(DtCnst.NoCommand.SECT, 0)) <> rStr(1) Then
                    ClsData.lErrCt(sptr) = Convert.ToUInt32(rStr(1))
                    iDispChangeFl = 1
                End If

            ElseIf rStr(0).Substring(0, 4) = "AVRQ" Then
                'VR空圧応答
                'AVRQ1,920;　:①
                sptr = Convert.ToUInt16(rStr(0).Substring(4, rStr(0).Length - 4))
                ClsData.iSolMonV = Convert.ToUInt16(rStr(1))
                ' The raw value is kept and a tenth of it is stored as the float, so "AVRQ1,920"
                ' gives 920 and 92.0.
                ClsData.fSolMonV = ClsData.iSolMonV / 10
                iDispChangeFl = 1

            ElseIf rStr(0).Substring(0, 4) = "AVER" Then   '画面表示用変数
                'Stageからのデータ
                '制御ソフトVER
                ClsData.strContVer = rStr(1) '"1.9900"
            Else
                ' An unrecognised prefix returns 1 at once and bypasses the RcvOkFl test.
                Return 1
            End If
        Catch
        End Try

        ' With no command pending, RcvOkFl holds the 1 set by RxTextJob before this call;
        ' otherwise it holds what the comparison above set. A status frame therefore returns 0
        ' only when it differs from a pending command.
        If RcvOkFl = 1 Then
            Return 1
        End If
        Return 0
    End Function
    '******************************************************************************************************
    '*Module    : PrnToString
    '*Content   : 数字以外を空文字列に置換
    '******************************************************************************************************
    Public Function PrnToString(ByVal str As String) As String
        ' Removes every character that is not a digit or a period, so "V1.99a" becomes "1.99". The
        ' result can still be empty or hold several periods.
        Dim r As New Regex("[^0-9.]")
        PrnToString = r.Replace(str, "")

    End Function


End Class
