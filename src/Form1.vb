' Main window of a serial-port test controller. It loads solenoid and strike-rate settings from
' CSV and INI data, opens the first serial port, and drives a device through the shared sequence
' variable SeqContFl. Every device request uses the same handshake: pump Windows messages until
' SeqContFl reads ComExit, store a command code in it, then pump again until it returns to
' ComExit. ContCheck ends either wait on shutdown or on an error state. Results land in ClsData,
' and the display methods (AllDisplay and the one-second WindowsTimer tick) turn them into labels,
' coloured markers and button states. Button handlers guard against re-entry with flags, because
' DoEventsJob lets further clicks and ticks run while a request is in flight.
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Timers
Imports Microsoft.Win32
Imports System.IO.Ports


Public Class Form1

    ''' <summary>
    ''' Passed as bRevert to GetSystemMenu. Zero asks for the window's current system menu handle
    ''' instead of resetting the menu to its default.
    ''' </summary>
    Public Const Win32False = 0

    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Public Shared Function GetSystemMenu(ByVal hWnd As IntPtr, ByVal bRevert As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Declared with UInt32 parameters while the constants below are Integer. The values are small
    ''' and positive, so the implicit widening keeps them unchanged.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Public Shared Function EnableMenuItem(ByVal hMenu As IntPtr, ByVal uIDEnableItem As UInt32, ByVal uEnable As UInt32) As Integer
    End Function
    ''' <summary>
    ''' Command id of the Close entry in the window's system menu. MF_BYPOSITION is not among the
    ''' flags, so EnableMenuItem treats this as a command id. Greying that entry also disables the
    ''' title-bar X.
    ''' </summary>
    Public Const SC_CLOSE As Integer = &HF060 ''//閉じるボタン
    Public Const MF_GRAYED As Integer = 1
    Public Const MF_ENABLED As Integer = 0

    'スリープを抑制するAPIをコールする
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function SetThreadExecutionState(ByVal esFlags As UInteger) As UInteger
    End Function

    ''' <summary>
    ''' ES_CONTINUOUS makes the request stick until the next call that carries ES_CONTINUOUS.
    ''' Combined with the system and display bits, it keeps both the machine and the screen awake.
    ''' Passing ES_CONTINUOUS alone, as Form1_Closed does, clears the request.
    ''' </summary>
    Private Enum EXECUTION_STATE As UInteger
        ES_SYSTEM_REQUIRED = &H1
        ES_DISPLAY_REQUIRED = &H2
        ES_CONTINUOUS = &H80000000UI

    End Enum

    Public definefile As DtCnst = New DtCnst    'インスタンス定義

    Public Cont As New ClsCont
    Public COM_OBJ As New COMPort
    Public ClsCom As New ClsCom
    Public Ini As IniData
    Public File_ As New FileIo
    Public Calc As New CalcSub
    Public Rx As String

    ''' <summary>
    ''' Set to 1 by BtStop_Click when it starts the post-stop wait.
    ''' </summary>
    Private cRunEndFl As Integer = 0            '運転停止後処理要求フラグ
    ''' <summary>
    ''' Tick count for the post-stop wait. WindowsTimer_Tick lowers it by one per tick while it is
    ''' nonzero, and BtStop_Click pumps messages until it reaches 0.
    ''' </summary>
    Private lRunEndTimer As Integer = 0         '運転中停止後処理動作中フラグ
    ''' <summary>
    ''' Raised to 1 around the all-read, all-write, error-clear and startup parameter reads, and
    ''' lowered again when each finishes.
    ''' </summary>
    Private iComEntryFl As Integer = 0          '通信中フラグ
    ''' <summary>
    ''' Re-entry guard shared by all three MessBoxDisp overloads. While it is 1, further calls
    ''' return without showing anything.
    ''' </summary>
    Public MessDiFl As Integer = 0              'メッセージ通知中フラグ
    Public Sol() As OvalShape
    ''' <summary>
    ''' Sixteen markers built by LbSolInit. Index i (0–7) is solenoid i, and index i+8 is the switch
    ''' paired with it, as used by SolDisplay.
    ''' </summary>
    Private LSol() As Label
    Private gCh As GCHandle          'バッファの固定に使用
    Private Ret As Integer           'バッファの取得件数
    Private Ret2 As Integer
    Private Id As Short
    Private AiChannels As Short
    Private Const DATA_MAX As Short = 16000
    ''' <summary>
    ''' VB array bounds are upper indices, so this holds DATA_MAX+1 = 16001 integers.
    ''' </summary>
    Private AiData(DATA_MAX) As Integer
    Public ErrorString As String
    Private TextString As String
    Private DispTimer As Integer
    Public writeImageFlag As Integer = 0
    Public NowTime As DateTime     'タイマーによる現時刻
    Public MyPath As String  '実行ファイルパスを格納
    Public BackEndFl As Integer = 0     'アプリケーション終了中
    Private strSleepEvent As String
    Public ThreadTimer As System.Threading.Timer
    Public ServerBaseTimer As System.Timers.Timer

    Public WithEvents WindowsTimer As Windows.Forms.Timer

    Public COMNum As String  'シリアルポート番号

    Private ToolTip1 As ToolTip

    ''' <summary>
    ''' Last station number written to LbDSW. The tick compares it with the low four bits of iSolDSW
    ''' to decide whether to redraw.
    ''' </summary>
    Private DSW_No As UShort = 0
    ''' <summary>
    ''' Last life count written to LbTotalCt, so the tick redraws only when ClsData.lLifeCt changes.
    ''' </summary>
    Private lLifeCt As UInteger = 0UI
    Private StateMoniTimer As Integer      'SolErrBit読込時間ヶウント用
    '
    Private OnLineBk As Integer
    ''' <summary>
    ''' Re-entry guard for WindowsTimer_Tick. Methods called from the tick pump messages, so a
    ''' second tick can arrive before the first finishes.
    ''' </summary>
    Private WinTimerFl As Integer
    ''' <summary>
    ''' Previous ClsData.iStartFl seen by the tick. It is used to detect the transition into StsStop
    ''' and request error data once.
    ''' </summary>
    Private StartFlBk As Integer
    Public StartDiEiFl As Integer
    ''' <summary>
    ''' Re-entry guard for BtStart_Click.
    ''' </summary>
    Private btStartFl As Integer
    ''' <summary>
    ''' Re-entry guard for BtStop_Click. It is cleared on the normal path and in the exception
    ''' handler.
    ''' </summary>
    Private BtStopEntry As UShort = 0
    ''' <summary>
    ''' One-shot latch for IniParaRcv. Once it is 1 the method returns at once. Only its failure
    ''' paths put it back to 0.
    ''' </summary>
    Private IniParaRcvFl As Integer = 0

    ''' <summary>
    ''' Greys the title-bar Close button through the system menu.
    ''' </summary>
    Private Sub DisableCloseButton()
        EnableMenuItem(GetSystemMenu(Me.Handle, Win32False), SC_CLOSE, MF_GRAYED)
    End Sub

    ''' <summary>
    ''' Undoes DisableCloseButton by re-enabling the Close entry.
    ''' </summary>
    Private Sub EnableCloseButton()
        EnableMenuItem(GetSystemMenu(Me.Handle, Win32False), SC_CLOSE, MF_ENABLED)
    End Sub

    ''' <summary>
    ''' Settings dialog flow: refuse while running, refresh from the device if online so Form2 shows
    ''' current values, show Form2 modally, push every value back to the device, then redisplay and
    ''' save the INI data. Any exception is swallowed.
    ''' </summary>
    Private Sub BtSet_Click(sender As Object, e As EventArgs) Handles BtSet.Click
        Const cLoopMax As UInt16 = 3
        Const cRetrayCt As UInt16 = 2
        Dim iRet As Integer
        Dim RtrayCt As Integer = 0

        Dim winSt As Form2 = New Form2()
        ' A nonzero iStartFl means the device last reported a running test.
        If ClsData.iStartFl Then
            MessBoxDisp("動作中です。設定が出来ません。停止してから設定してください。")
            Return
        End If
        Try
            If COM_OBJ.ComSt = ComState.Online Then ComAllRead()
            winSt.ShowDialog(Me)
            winSt.Dispose()
            '全データの送信
            Dim LpCt2 As Integer = 0
            ' Up to four attempts, but comErr ends the loop on its third occurrence. Errors on
            ' attempts 0 and 1 raise RtrayCt to 1 and 2 and retry. A third error makes RtrayCt 3
            ' and exits, with the timeout message shown only if the port is not offline.
            For LpCt2 = 0 To cLoopMax
                iRet = ComAllWr()
                ' The device is running. The settings are not sent, and local values are reloaded
                ' from the device so the screen matches it.
                If iRet = ComRet.comInAct Then
                    MessBoxDisp("動作中です。設定が出来ません。")
                    ComAllRead()
                    Exit For
                ElseIf iRet = ComRet.comErr Then
                    RtrayCt = RtrayCt + 1
                    If RtrayCt <= cRetrayCt Then Continue For
                    If COM_OBJ.ComSt = ComState.Offline Then Exit For
                    MessBoxDisp("送信タイムアウトエラーです。設定が出来ません。")
                    Exit For
                ElseIf iRet = ComRet.comOk Then
                    Exit For
                End If
            Next
            ' Redisplay and saving run whatever the send outcome was, so the INI files keep the
            ' dialog's values even if the device rejected them.
            AllDisplay()
            SettingFl = 0
            Ini.IniSaveComSw()      'ファイル保存
            Ini.IniSave()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Power-state handler registered in Form1_Load. On suspend it only records the event. On
    ''' resume it pauses the sequence, waits for it to reach SeqOff, shows the accumulated event log
    ''' in TbStatus, and then restarts port initialisation with ComInit.
    ''' </summary>
    Private Sub SystemEvents_PowerModeChanged(sender As Object, e As Microsoft.Win32.PowerModeChangedEventArgs)

        If e.Mode = PowerModes.Suspend Then
            'スリープ直前のイベント
            strSleepEvent &= "スリープ直前イベント発生,"
        ElseIf e.Mode = PowerModes.Resume Then
            '復帰した時のイベントをインターセプトする。
            strSleepEvent &= "復帰イベント発生,"

            '1秒待つ
            SeqContFl = SeqCont.TimeWait
            ' This wait has no timeout. It returns only once the sequence reaches SeqOff, and it
            ' keeps the UI responsive through DoEventsJob.
            Do
                DoEventsJob()
            Loop While SeqContFl <> SeqCont.SeqOff
            strSleepEvent &= "復帰イベントCOM初期化スタート" & vbCr
            TbStatus.Text = strSleepEvent
            SeqContFl = SeqCont.ComInit
        End If

    End Sub

    ''' <summary>
    ''' Startup order matters. Fix the culture and window size, refuse a second instance, register
    ''' the power handler, show the splash, block sleep, load settings, open the port, probe the
    ''' stored ports, wait for the sequence to go idle, read the device parameters and error data,
    ''' then display everything and show the form.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Number and date formatting follow Japanese culture for the whole UI thread.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("ja")

        Dim winTitle As Form
        'ウィンドゥ非表示
        Me.Visible = False
        'フォーム表示サイズ固定
        Size = New Size(664, 366)
        MaximizeBox = False
        MaximumSize = Size
        MinimumSize = Size

        ' 同じアプリの起動をロック
        Dim myProcessName As String = _
         System.Diagnostics.Process.GetCurrentProcess().ProcessName
        ' The list includes this process. An upper bound above 0 means at least two processes
        ' share the name, for example an array of length 2 with upper bound 1.
        If (System.Diagnostics.Process.GetProcessesByName( _
            myProcessName).GetUpperBound(0) > 0) Then
            'すでに起動していると判断する
            MessageBoxTimer("同じアプリがすでに起動しています", "", 1)
            '終了する
            Me.Close()
            End
        End If
        ' イベントの追加
        AddHandler Microsoft.Win32.SystemEvents.PowerModeChanged, AddressOf SystemEvents_PowerModeChanged
        '
        winTitle = New FormTitle
        ' Splash window shown during the blocking initialisation below, and closed at the end of
        ' Load.
        winTitle.Show()
        'スリープ禁止
        SetThreadExecutionState(EXECUTION_STATE.ES_SYSTEM_REQUIRED Or EXECUTION_STATE.ES_DISPLAY_REQUIRED Or EXECUTION_STATE.ES_CONTINUOUS)
        'データ初期化
        Ini = New IniData
        ' WindowsTimer is declared WithEvents, so assigning it here attaches WindowsTimer_Tick. It
        ' is started only after the initial device exchange.
        WindowsTimer = New Windows.Forms.Timer()
        Init()          '動別ライン、初期化
        ' Ensures a trailing backslash, so "C:\data" becomes "C:\data\". An empty name is left
        ' alone.
        If File_.DirectryName <> "" Then
            If File_.DirectryName.Substring(File_.DirectryName.Length - 1) <> "\" Then File_.DirectryName &= "\"
        End If
        SeqContFl = SeqCont.ComInit
        ' The port is closed first so the following COM_Port_init opens it from a known state.
        ' SeqContFl was set to ComInit just before.
        COM_Port_close()        'COM インターフェース初期化
        Cont.Init()             'コンソール初期化
        'Com初期化
        If Not COM_Port_init() Then MessageBoxTimer("COM ポートを空けることが出来ません。", "接続確認", 3)
        IniCom()
        ' Waits until the sequence is idle at ComExit. SeqOff is restarted as ComInit, and an
        ' error state or a pending close leaves the loop early.
        Do While SeqContFl <> SeqCont.ComExit
            DoEventsJob()
            If SeqContFl = SeqCont.SeqOff Then SeqContFl = SeqCont.ComInit
            If ContCheck() = -1 Then Exit Do
        Loop

        ' Runs after IniCom so the strike rate and solenoid file come from whatever slot data
        ' IniCom restored into ClsData.
        IniPara()
        WindowsTimer.Interval = 1000
        WindowsTimer.Start()

        Try
            ' iComEntryFl stays 1 for the parameter read. If IniParaRcv or LimitDataSet throws,
            ' the Catch below leaves it at 1.
            iComEntryFl = 1
            'COM I/Fから設定値読込/送信
            IniParaRcv()
            Calc.LimitDataSet()
            iComEntryFl = 0
            'エラー値取得要求
            ComErrReq()
            ' Eight solenoids per unit. IniParaRcv fixes iSolUnit at 1, giving 8.
            ClsData.iSolEnable = ClsData.iSolUnit * 8
            Calc.SolAToN()

            ' Counts per second from the cycle time, rounded to one decimal. For example,
            ' fSolCyTime 0.4 gives 1/0.4 = 2.5, formatted "2.5", and converted back when assigned.
            ClsData.fCountPSec = (1 / ClsData.fSolCyTime).ToString("0.0")
            AllDisplay()        '全項目表示
            DispStart()
        Catch ex As Exception
        End Try
        'タイトルウィンドゥを閉じる
        winTitle.Close()
        Me.Visible = True   'ウィンドゥ表示
        ' Hides controls that are kept on the form but not meant to be shown.
        SwVisibleJob()
    End Sub

    Private Sub SwVisibleJob()              '余分なTextBox等非表示JOB
        LbDSW.Visible = False
    End Sub

    ''' <summary>
    ''' Calling with ES_CONTINUOUS alone clears the system and display requirements set in
    ''' Form1_Load, so the machine may sleep again.
    ''' </summary>
    Private Sub Form1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        'スリープ許可
        SetThreadExecutionState(EXECUTION_STATE.ES_CONTINUOUS)

    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    End Sub

    ''' <summary>
    ''' Late-bound WScript.Shell Popup. AckTime is the number of seconds before it closes itself,
    ''' and type 0 shows only an OK button. Popup returns 1 for OK and -1 on timeout, and the result
    ''' is not acted on.
    ''' </summary>
    Public Sub MessageBoxTimer(strMess As String, strTiTle As String, AckTime As Integer)
        Dim mResult As Object
        Dim wsShell As Object
        wsShell = CreateObject("WScript.Shell")
        mResult = wsShell.Popup(strMess, AckTime, strTiTle, 0)
        If mResult = 1 OrElse mResult = -1 Then
        End If
    End Sub

    ''' <summary>
    ''' Picks the first name from SerialPort.GetPortNames and sets the link to 38400 baud, parity 0,
    ''' 8 data bits, 1 stop bit and a read timeout of 1000. With no ports, ports(0) throws, the
    ''' popup is shown, and ClsCom is left unchanged.
    ''' </summary>
    Private Sub InitPort()
        Dim ports As String()
        Try
            ports = IO.Ports.SerialPort.GetPortNames()
            COMNum = ports(0)  'やはり最初のポートを選択
        Catch ex As Exception
            MessageBoxTimer("シリアルポートが使用できません。", "Error", 3)
            Exit Sub
        End Try
        ClsCom.com = COMNum
        ClsCom.baud_rate = 38400
        ClsCom.parity = 0
        ClsCom.datalength = 8
        ClsCom.stopbit = 1
        ClsCom.ReadTimeout = 1000
    End Sub

    ''' <summary>
    ''' Loads static data. It appends the assembly version to the title, anchors the working
    ''' directory at the executable folder so relative paths resolve there, reads the solenoid CSV,
    ''' loads the strike-rate table, configures the port and initialises the INI data.
    ''' </summary>
    Public Sub Init()      'データ初期化
        Dim SolFileName As String

        '    	バージョン情報の取得
        Dim ver1 As System.Version = _
            System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        ClsData.strVer = " Ver " & ver1.ToString()
        Text = Text & ClsData.strVer

        '実行ファイルパスを格納
        MyPath = System.Windows.Forms.Application.StartupPath
        If Not MyPath.EndsWith("\") Then MyPath &= "\"
        'カレントディレクトリを変更
        System.Environment.CurrentDirectory = MyPath

        SolPath = MyPath & "SOL\"   'データフォールダパス
        Try
            File_.DirectryMake(SolPath)    'フォルダ生成
            ' The solenoid file is SOL\<strSolName>.csv under the application folder. Any failure,
            ' including a missing file, shows the same folder message.
            ClsData.strSolFileName = SolPath & ClsData.strSolName & ".csv"
            File_.SolDataRead(ClsData.strSolFileName)
        Catch ex As Exception
            MessBoxDisp("ソレノイドデータフォルダが有りません。")
        End Try
        ' Interlock on by default. SwDataRead and IniPara switch it off for the CYLINDER case.
        ClsData.InterLockFl = 1
        Try
            SolFileName = MyPath & "sys\打鍵頻度表.csv"
            ' Strike-rate table from sys\打鍵頻度表.csv. If reading throws, the six built-in rows below
            ' are used.
            File_.SolSetJob(SolFileName)        '打撃設定読み込み
        Catch ex As Exception
            ' ReDim SolSet(5) gives six rows. In each row the second value is the reciprocal of
            ' the first, for example 2.0 and 0.5 or 3.0 and 0.333.
            ReDim SolSet(5)
            SolSet(0) = New ClsSolSet(1.0F, 1.0F, 0.1F, 0.025F, 0)
            SolSet(1) = New ClsSolSet(2.0F, 0.5F, 0.05F, 0.075F, 1)
            SolSet(2) = New ClsSolSet(2.5F, 0.4F, 0.05F, 0.05F, 1)
            SolSet(3) = New ClsSolSet(3.0F, 0.333F, 0.05F, 0.033F, 1)
            SolSet(4) = New ClsSolSet(4.0F, 0.25F, 0.05F, 0.012F, 1)
            SolSet(5) = New ClsSolSet(5.0F, 0.2F, 0.04F, 0.01F, 1)
        End Try
        ' InitPort runs before Ini.Initialize, so the port settings exist before the INI data is
        ' loaded.
        InitPort()
        Ini.Initialize()

    End Sub
    ''' <summary>
    ''' Fills ComStr with the machine's serial port names, growing it one slot per name. With no
    ''' ports it stays a single element holding Nothing.
    ''' </summary>
    Public Sub GetSerialPortNames()
        Dim i As Short = 0
        ReDim ComStr(0)
        Dim sp As String
        For Each sp In My.Computer.Ports.SerialPortNames
            ReDim Preserve ComStr(i)
            ComStr(i) = sp
            i += 1
        Next sp
    End Sub

    ''' <summary>
    ''' Copies the stored settings of slot no into ClsData. The CYLINDER name turns the interlock
    ''' off and any other name turns it on. The slot's port name is also overwritten with the
    ''' current ClsCom.com.
    ''' </summary>
    Public Sub SwDataRead(no As Byte)            'デバイス動作データ読込
        SwComPara(no).ComNo = ClsCom.com
        ClsData.strSolName = SwComPara(no).strSolName
        If ClsData.strSolName <> "CYLINDER" Then
            ClsData.InterLockFl = 1
        Else
            ClsData.InterLockFl = 0
        End If
        ClsData.iSolUnit = 1
        ClsData.lPresetCt = SwComPara(no).lPresetCt
        ' Runs on the rate already in ClsData, before the slot's fCountPSec is copied in below.
        ' The timing fields therefore come from the earlier rate, while fCountPSec ends up as the
        ' slot's raw value.
        Call SolCtPSecToPara()
        ClsData.iKeyCt = SwComPara(no).iKeyCt
        ClsData.fSolA = SwComPara(no).fSolA
        Calc.SolAToN()
        ClsData.fCountPSec = SwComPara(no).fCountPSec
        ClsData.iSwMoniFl = SwComPara(no).iSwMoniFl
        ClsData.MoniBit = SwComPara(no).MoniBit
    End Sub
    ''' <summary>
    ''' Reverse of SwDataRead: stores the current ClsData settings into slot no. An empty slot name
    ''' keeps the current strSolName instead of clearing it.
    ''' </summary>
    Public Sub SwDataSet(no As Byte)            'デバイス動作データセット
        SwComPara(no).ComNo = ClsCom.com
        If SwComPara(no).strSolName <> "" Then
            ClsData.strSolName = SwComPara(no).strSolName
        End If
        SwComPara(no).lPresetCt = ClsData.lPresetCt
        ' Snaps ClsData.fCountPSec to a table row before it is stored, so slots only hold rates
        ' found in SolSet.
        Call SolCtPSecToPara()
        SwComPara(no).iKeyCt = ClsData.iKeyCt
        SwComPara(no).fSolA = ClsData.fSolA
        SwComPara(no).fCountPSec = ClsData.fCountPSec
        SwComPara(no).iSwMoniFl = ClsData.iSwMoniFl
        SwComPara(no).MoniBit = ClsData.MoniBit
    End Sub

    ''' <summary>
    ''' Probes up to 16 stored slots in order. For each slot with a port name, it switches
    ''' ClsCom.com if needed and gives the sequence 5 seconds to reach ComExit or beyond. On a
    ''' successful all-read it saves that device's settings into the slot chosen by iSolDSW and
    ''' returns. A failed read moves on to the next slot.
    ''' </summary>
    Public Sub IniCom()
        Dim ComStDatTime As DateTime = DateTime.Now
        Dim iSpaTime As TimeSpan
        For i = 0 To 15
            If SwComPara(i).ComNo <> "" Then
                Try
                    ComStDatTime = DateTime.Now
                    If ClsCom.com <> "" Then
                        Try
                            If ClsCom.com <> SwComPara(i).ComNo Then
                                ' A nonzero SeqContFl is moved to TimeWait so the sequence pauses
                                ' before the new port name is used. A zero state is left
                                ' unchanged.
                                If SeqContFl Then SeqContFl = SeqCont.TimeWait
                                ClsCom.com = SwComPara(i).ComNo
                            End If
                        Catch ex As Exception
                        End Try
                        Do
                            If SeqContFl = SeqCont.SeqOff Then
                                SeqContFl = SeqCont.ComInit
                            End If
                            DoEventsJob()
                            ' Any state at or above ComExit ends the wait, including error states.
                            ' The read that follows decides success.
                            If SeqContFl >= SeqCont.ComExit Then
                                ComStDatTime = DateTime.Now
                                If ComAllRead() = 0 Then
                                    ' The slot index is the low four bits of iSolDSW, 0–15,
                                    ' matching the 16 slots scanned.
                                    SwDataSet((iSolDSW And 15))
                                    Ini.IniSaveComSw()      'ファイル保存
                                    Ini.IniSave()
                                    Return
                                Else
                                    SeqContFl = SeqCont.TimeWait
                                    Continue For
                                End If
                            End If
                            iSpaTime = DateTime.Now - ComStDatTime
                            ' Only the 5-second timeout leaves this loop without a read. The
                            ' sequence is then restarted with ComInit and the next slot is tried.
                            If iSpaTime.TotalMilliseconds > 5000 Then Exit Do
                        Loop
                        SeqContFl = SeqCont.ComInit
                    End If
                Catch ex As Exception
                End Try
            End If
        Next
    End Sub
    ''' <summary>
    ''' Snaps ClsData.fCountPSec to the first SolSet row whose CtPSec is at least the requested
    ''' rate, then copies that row's timing into ClsData. Rows must ascend by CtPSec. With CtPSec 1,
    ''' 2, 2.5, 3, 4, 5, a request of 2.2 picks 2.5 and 0.5 picks 1. SolSet needs at least one row.
    ''' </summary>
    Public Sub SolCtPSecToPara()
        Dim LpCt As Int16 = 0               'loop用変数
        SolSetNo = 0
        For LpCt = 0 To (SolSet.Length - 1)
            If ClsData.fCountPSec <= SolSet(LpCt).CtPSec Then
                SolSetNo = LpCt
                ClsData.fCountPSec = SolSet(LpCt).CtPSec
                Exit For
            End If
        Next

        ' A rate above every row leaves SolSetNo at 0 after the loop. This clamps to the last row
        ' instead, so a request of 7 becomes 5.
        If ClsData.fCountPSec > SolSet(SolSet.Length - 1).CtPSec Then           'データテーブル最大数よりデータが大きいとき
            ClsData.fCountPSec = SolSet(SolSet.Length - 1).CtPSec
            SolSetNo = SolSet.Length - 1
        End If

        ClsData.fCountPSec = SolSet(SolSetNo).CtPSec
        ClsData.fSolOnTime = SolSet(SolSetNo).OnTime
        ClsData.fSolCyTime = SolSet(SolSetNo).CycleTime
        ClsData.fSolOffTime = SolSet(SolSetNo).DelTime
        ClsData.iMultKeyMode = SolSet(SolSetNo).ParaFl
    End Sub

    ''' <summary>
    ''' Applies the loaded settings. It turns the interlock off for the fourth configured file name,
    ''' snaps the rate, reloads the solenoid CSV named after strSolName, recomputes through
    ''' Calc.SolAToN, and then builds the tooltip and the marker labels.
    ''' </summary>
    Public Sub IniPara()      'データ初期化

        'ソレノイドNo選択、リレーチェック無
        If ClsData.strSolFileName = ClsData.strSolFileNames(3) Then ClsData.InterLockFl = 0
        SolCtPSecToPara()
        ClsData.strSolFileName = SolPath & ClsData.strSolName & ".csv"
        File_.SolDataRead(ClsData.strSolFileName)
        Calc.SolAToN()
        Try
            TooltipInit()
            LbSolInit()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Creates the 16 markers LbSol01–LbSol16 in two rows of eight on Panel3. For i = 10, x = 95 +
    ''' (10 And 7) * 32 = 159 and y = 28 + 26 * (10 &gt;&gt; 3) = 54. Each call adds a fresh set of
    ''' labels.
    ''' </summary>
    Private Sub LbSolInit()
        Dim i As Integer = 0
        Dim s As String = ""
        Try
            ReDim LSol(15)
            For i = 0 To LSol.Length - 1
                LSol(i) = New Label
                s = "LbSol" & (i + 1).ToString("00")
                LSol(i).Name = s
                LSol(i).Text = "●"
                LSol(i).Location = New Point(95 + ((i And &H7) << 5), 28 + 26 * (i >> 3))
                LSol(i).Size = New Size(30, 26)
                ' The last argument is GDI character set 128, the Japanese Shift-JIS set, which
                ' matches the MS UI Gothic face.
                LSol(i).Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
                LSol(i).ForeColor = Color.Yellow
                LSol(i).Cursor = Cursors.Cross
            Next
            Panel3.Controls.AddRange(LSol)
            Me.ResumeLayout(False)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub TooltipInit()
        ToolTip1 = New ToolTip()
        ToolTip1.InitialDelay = 500      '初期　500ms後表示
        ToolTip1.ReshowDelay = 1000      '1000ms以上
        ToolTip1.AutoPopDelay = 10000    '10000ms後非表示 
        ' ShowAlways lets tips appear even while the form is not the active window.
        ToolTip1.ShowAlways = True
    End Sub
    ''' <summary>
    ''' Needs TooltipInit and LbSolInit to have run first. The index is not checked, so no must be
    ''' 0–15.
    ''' </summary>
    Public Sub ToolTipSet(no As Integer, str As String)
        ToolTip1.SetToolTip(LSol(no), str)
    End Sub
    '===== COM port 初期化 ==========
    'Return
    '   true:完了    false:失敗
    Public Function COM_Port_init() As Boolean
        Dim ComStDatTime As DateTime = DateTime.Now
        Dim ComNowDatTime As DateTime = DateTime.Now
        Dim iSpaTime As TimeSpan
        Try
            If SeqContFl = SeqCont.SeqOff Then
                SeqContFl = SeqCont.ComInit
                Do While SeqContFl <= SeqCont.ComEntry
                    DoEventsJob()
                Loop
            ElseIf SeqContFl >= SeqCont.SeqErr Then
                ComNowDatTime = DateTime.Now
                iSpaTime = (ComNowDatTime - ComStDatTime)
                Do While SeqContFl >= SeqCont.SeqErr
                    DoEventsJob()
                    iSpaTime = DateTime.Now - ComStDatTime
                    If iSpaTime.TotalMilliseconds > 3000 Then Exit Do
                Loop
                SeqContFl = SeqCont.ComInit
                Do While SeqContFl <= SeqCont.ComEntry
                    DoEventsJob()
                Loop
            End If
            ' This wait has no timeout. It ends only when the sequence moves past ComEntry.
            Do While SeqContFl <= SeqCont.ComEntry
                DoEventsJob()
            Loop
            If SeqContFl >= SeqCont.SeqErr Then Return False
        Catch ex As Exception
            ' An exception anywhere in the open sequence forces the offline state.
            COM_OBJ.ComOnline = ComState.Offline
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Updates the online button. When ClsCom.com differs from the open port, the caption shows the
    ''' open port while online and the configured name otherwise. It also mirrors ComOnline into
    ''' ComSt, which BtSet_Click checks.
    ''' </summary>
    Public Sub OnlineDisp()
        Try
            If ClsCom.com <> ComCont.PortName Then
                If COM_OBJ.ComOnline = ComState.Online Then
                    BtOnline.Text = ComCont.PortName
                Else
                    BtOnline.Text = ClsCom.com
                End If
            Else
                BtOnline.Text = ComCont.PortName
            End If
        Catch ex As Exception
            ' An exception here, such as a missing port object, marks the link disabled and clears
            ' EI_Flag, which makes CtClear reopen the port.
            COM_OBJ.ComEnable = ComState.Disable
            ClsData.EI_Flag = False
        End Try
        If COM_OBJ.ComOnline = ComState.Online Then
            BtOnline.BackColor = Color.Lime
            COM_OBJ.ComSt = ComState.Online
        Else
            BtOnline.BackColor = Color.Red
            COM_OBJ.ComSt = ComState.Offline
        End If
    End Sub
    '===================COM port close=====================
    Public Sub COM_Port_close()

        ' Closes the port object ComCont and marks the link disabled, so BtOnline_Click will try
        ' to open it again.
        Call COM_OBJ.COM_Close(ComCont)
        COM_OBJ.ComEnable = ComState.Disable
    End Sub
    'All変数 表示
    Public Sub AllDisplay()
        ' Redraw order. An exception in any step skips the remaining steps without notice.
        Try
            SolParaEiDi()
            OnlineDisp()
            ParaDisp()
            SolDisplay()
            LifeCountDisp()
            EndDateTimeDisp()
            DispStatus()
            DswNoDisp()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Shows the estimated finish time: now plus cycle time × remaining strikes. With fSolCyTime
    ''' 0.5, lPresetCt 10000 and lLifeCt 4000, that is 3000 s, so the time 50 minutes ahead is shown
    ''' as MM/dd HH:mm. Once lLifeCt exceeds lPresetCt, the previous lLifeTime is reused.
    ''' </summary>
    Public Sub EndDateTimeDisp()
        Dim DspTime As DateTime = DateTime.Now
        Dim fTim As Double
        If ClsData.lPresetCt >= ClsData.lLifeCt Then
            ClsData.lLifeTime = ClsData.fSolCyTime * (ClsData.lPresetCt - ClsData.lLifeCt)
        End If
        fTim = ClsData.lLifeTime
        DspTime = DspTime.AddSeconds(fTim)
        LbDateTime.Text = DspTime.ToString("MM/dd HH:mm")

    End Sub
    Public Sub DswNoDisp()      '自号機No表示
        Try
            ' The low four bits of iSolDSW become one hex digit. For example, iSolDSW &H1B shows
            ' "B".
            DSW_No = (iSolDSW And 15)
            LbDSW.Text = Hex(DSW_No)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub LifeCountDisp()
        Try
            ' Digit grouping with at least one digit, so 0 shows "0" and 1234567 shows
            ' "1,234,567". The shown value is cached for the tick's change check.
            LbTotalCt.Text = ClsData.lLifeCt.ToString("#,###,###,##0")
            lLifeCt = ClsData.lLifeCt
        Catch ex As Exception
        End Try
    End Sub
    Public Sub SolParaEiDi()
        Try
            ' The CYLINDER setting has no current or force values, so their labels are hidden.
            ' Every other name shows them.
            If ClsData.strSolName = "CYLINDER" Then         'CYLINDER 選択
                LbSolA.Visible = False
                LbA.Visible = False
                Lb_A.Visible = False
                LbN.Visible = False
                LbSolN.Visible = False
                Lb_N.Visible = False
            Else
                LbSolA.Visible = True
                LbA.Visible = True
                Lb_A.Visible = True
                LbN.Visible = True
                LbSolN.Visible = True
                Lb_N.Visible = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ParaDisp()
        LbKey.Text = ClsData.iKeyCt.ToString()
        LbHindo.Text = ClsData.fCountPSec.ToString("0.0")
        ' The current is formatted with the strSolADispPat pattern, while force and rate use one
        ' decimal.
        LbA.Text = ClsData.fSolA.ToString(strSolADispPat)
        LbN.Text = ClsData.fSolN.ToString("0.0")
        TbCount.Text = ClsData.lPresetCt.ToString("#,###,###,##0")
    End Sub
    '指定号機スイッチ 参加判定      0:参加無  0以上:号機No
    Public Function MoniEntryCheck(ByVal no As Integer) As Integer

        Dim bBit As Byte = (1 << (no Mod 8))

        If (ClsData.MoniBit And bBit) Then
            MoniEntryCheck = 1
        Else
            MoniEntryCheck = 0
        End If

    End Function

    '指定号機スイッチ   下位Error Bitチェック  0:正常  1:ON error  2:OFF error
    Public Function MoniErrBitCheck(ByVal no As Integer) As Integer

        Dim st As Integer = no \ 8

        Dim bBit As Byte = (1 << (no Mod 8))
        If ClsData.iSwMoniFl = 1 Then
            If (ClsData.MoniErrBit(st, 0) And bBit) Then
                Return 1        'ON error
            ElseIf (ClsData.MoniErrBit(st, 1) And bBit) Then
                Return 2        'Off error
            End If
        End If
        Return 0
    End Function

    '指定号機ソレノイド 上位Error Bitチェック  0:正常  1:ON error  2:OFF error
    Public Function SolErrBitCheck(ByVal no As Integer) As Integer

        Dim st As Integer = no \ 8

        Dim bBit As Byte = (1 << (no Mod 8))

        If (ClsData.SolErrBit(st, 0) And bBit) Then
            Return 1        'ON error
        ElseIf (ClsData.SolErrBit(st, 1) And bBit) Then
            Return 2        'Off error
        Else
            Return 0        'Error なし
        End If

    End Function

    ''' <summary>
    ''' Colours each solenoid marker i and its switch marker i+8. Markers beyond iKeyCt or
    ''' iSolEnable, or without a monitor entry bit, are hidden. A solenoid error shows black.
    ''' Otherwise the solenoid shows yellow-green, and the switch shows red for an ON error, orange
    ''' for an OFF error, or yellow-green/hidden depending on monitoring. i+8 assumes iSolMax is at
    ''' most 8.
    ''' </summary>
    Public Sub SolDisplay()
        Dim ErrSt As Integer
        Dim Errtx As String = ""

        For i = 0 To (ClsData.iSolMax - 1)
            If i < ClsData.iKeyCt And i < ClsData.iSolEnable Then            '参加無
                If MoniEntryCheck(i) Then                           '参加無
                    ErrSt = SolErrBitCheck(i)
                    If ErrSt = 1 Or ErrSt = 2 Then
                        LSolDisp(LSol(i), 6)
                        Errtx = "Sol Error"
                        ToolTipSet(i, Errtx)
                        ' With a solenoid error, the switch marker is refreshed only when the
                        ' switch itself has no error. Otherwise it keeps its previous look.
                        ErrSt = MoniErrBitCheck(i)
                        If ErrSt = 0 Then
                            'スイッチポート
                            If ClsData.iSwMoniFl Then           '参加無
                                LSolDisp(LSol(i + 8), 3)
                            Else
                                LSolDisp(LSol(i + 8), 0)
                            End If
                            ToolTipSet(i + 8, "")
                        End If
                    Else
                        LSolDisp(LSol(i), 3)
                        ToolTipSet(i, "")
                        'スイッチポート
                        ErrSt = MoniErrBitCheck(i)
                        If ErrSt = 1 Then
                            LSolDisp(LSol(i + 8), 4)
                            Errtx = "SW ON Error"
                            ToolTipSet(i + 8, Errtx)
                        ElseIf ErrSt = 2 Then
                            LSolDisp(LSol(i + 8), 5)
                            Errtx = "SW OFF Error"
                            ToolTipSet(i + 8, Errtx)
                        Else
                            If ClsData.iSwMoniFl Then           '参加無
                                LSolDisp(LSol(i + 8), 3)
                            Else
                                LSolDisp(LSol(i + 8), 0)
                            End If
                            ToolTipSet(i + 8, "")
                        End If
                    End If
                Else                                                '参加無
                    LSolDisp(LSol(i), 0)
                    ToolTipSet(i, "")
                    LSolDisp(LSol(i + 8), 0)
                    ToolTipSet(i + 8, "")
                End If
            Else
                LSolDisp(LSol(i), 0)
                ToolTipSet(i, "")
                LSolDisp(LSol(i + 8), 0)
                ToolTipSet(i + 8, "")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Display codes: 0 hides, 1 shows a hollow circle in the current colour, and 2–7 show a filled
    ''' circle in yellow, yellow-green, red, orange, black or gray. Any other code leaves the label
    ''' unchanged.
    ''' </summary>
    Private Sub LSolDisp(ByRef obj As System.Windows.Forms.Label, ByVal st As Integer)

        If st = 0 Then                    '非表示
            obj.Visible = False
        ElseIf st = 1 Then
            obj.Text = "○"
            obj.Visible = True
        ElseIf st = 2 Then                'ON
            obj.ForeColor = Color.Yellow
            obj.Text = "●"
            obj.Visible = True
        ElseIf st = 3 Then                'ON黄緑
            obj.ForeColor = Color.YellowGreen
            obj.Text = "●"
            obj.Visible = True
        ElseIf st = 4 Then                              'エラーOFF
            obj.ForeColor = Color.Red
            obj.Text = "●"
            obj.Visible = True
        ElseIf st = 5 Then                              'エラーON
            obj.ForeColor = Color.Orange
            obj.Text = "●"
            obj.Visible = True
        ElseIf st = 6 Then                              'エラーOFF
            obj.ForeColor = Color.Black
            obj.Text = "●"
            obj.Visible = True
        ElseIf st = 7 Then                              'エラーON
            obj.ForeColor = Color.Gray
            obj.Text = "●"
            obj.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' OvalShape counterpart of LSolDisp with the same codes 0–7. Code 1 turns the fill
    ''' transparent, and codes 4, 6 and 7 all fill red.
    ''' </summary>
    Private Sub SolDisp(ByRef obj As OvalShape, ByVal st As Integer)

        If st = 0 Then                    '非表示
            obj.Visible = False
        ElseIf st = 1 Then                '
            obj.FillStyle = FillStyle.Transparent
            obj.Visible = True
        ElseIf st = 2 Then                'ON
            obj.FillColor = Color.Yellow
            obj.FillStyle = FillStyle.Solid
            obj.Visible = True
        ElseIf st = 3 Then                'ON黄緑
            obj.FillColor = Color.YellowGreen
            obj.FillStyle = FillStyle.Solid
            obj.Visible = True
        ElseIf st = 4 Then                              'エラーOFF
            obj.FillColor = Color.Red
            obj.FillStyle = FillStyle.Solid
            obj.Visible = True
        ElseIf st = 5 Then                              'エラーON
            obj.FillColor = Color.Orange
            obj.FillStyle = FillStyle.Solid
            obj.Visible = True
        ElseIf st = 6 Then                              'エラーOFF
            obj.FillColor = Color.Red
            obj.FillStyle = FillStyle.Solid
            obj.Visible = True
        ElseIf st = 7 Then                              'エラーON
            obj.FillColor = Color.Red
            obj.FillStyle = FillStyle.Solid
            obj.Visible = True
        End If
    End Sub

    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    ''' <summary>
    ''' Shutdown path. It sets bit 0 of EndFl, which makes ContCheck abort every pending wait, stops
    ''' the tick, saves the INI data, and then asks the controller to close.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        EndFl = EndFl Or 1
        Try
            WindowsTimer.Stop()
        Catch ex As Exception
        End Try
        Try
            Ini.IniSaveComSw()      'ファイル保存
            Ini.IniSave()
        Catch ex As Exception
        End Try
        EndFl = EndFl Or 1
        Cont.CloseWait()
        ' This loop does not pump messages. It ends only if bit 1 of EndFl is already set or EndFl
        ' is changed from another thread.
        Do While EndFl <> 15
            If (EndFl And 2) = 2 Then Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' Runs once a second on the UI thread. It counts down the post-stop timer and refreshes only
    ''' what changed since the last tick: finish time, button states, status text, online indicator,
    ''' life count and station number. A full redisplay runs when a request has set iDispChangeFl.
    ''' </summary>
    Private Sub WindowsTimer_Tick(sender As Object, e As EventArgs) Handles WindowsTimer.Tick

        If lRunEndTimer Then lRunEndTimer -= 1
        If WinTimerFl = 0 Then
            WinTimerFl = 1
            Try
                EndDateTimeDisp()
                If StartDiEiFl <> ClsData.iStartFl Then DispStartDiEi(ClsData.iStartFl)
                If StartFlBk <> ClsData.iStartFl Then
                    StartFlBk = ClsData.iStartFl
                    ' On the transition into StsStop, fresh error data is fetched once. ComErrReq
                    ' pumps messages, hence the WinTimerFl guard.
                    If ClsData.iStartFl = StsStop Then ComErrReq()
                End If
                DispStatus()
                If OnLineBk <> COM_OBJ.ComOnline Then
                    ' A change in link state re-evaluates the Start, Clear and ErrClr buttons,
                    ' which depend on being online.
                    DispStartDiEi(ClsData.iStartFl)
                    OnlineDisp()
                    OnLineBk = COM_OBJ.ComOnline
                End If
                If lLifeCt <> ClsData.lLifeCt Then LifeCountDisp()
                If DSW_No <> (iSolDSW And 15) Then DswNoDisp()
                '
                If iDispChangeFl = 1 Then
                    AllDisplay()
                    iDispChangeFl = 0
                End If
            Catch ex As Exception
            End Try
            WinTimerFl = 0
        End If
    End Sub
    Private Sub ServerBaseTimer_Tick(ByVal source As Object, ByVal e As _
       System.Timers.ElapsedEventArgs)
    End Sub

    Private Sub ThreadTimer_Tick(ByVal source As Object)
    End Sub

    '     True:稼働中
    Public Sub DispStatus()
        If ClsData.iStartFl Then
            LbStatus.Text = "スイッチ" & ClsData.ModeStr(ClsData.iMultKeyMode) & "打鍵" & vbLf & "動作中"
        Else
            Select Case ClsData.iStsStatus
                Case StsStatus.StoTimeOut           '指定回数で停止
                    LbStatus.Text = "スイッチ" & ClsData.ModeStr(ClsData.iMultKeyMode) & "打鍵" & vbLf & "指定回数" & "　停止"
                Case StsStatus.StsErrStop
                    LbStatus.Text = "スイッチ" & ClsData.ModeStr(ClsData.iMultKeyMode) & "打鍵" & vbLf & "エラー発生" & "　停止"
                Case Else
                    LbStatus.Text = "スイッチ" & ClsData.ModeStr(ClsData.iMultKeyMode) & "打鍵" & vbLf & "停止中"
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reduces any nonzero iStartFl to 1 before updating the buttons.
    ''' </summary>
    Private Sub DispStart()

        If ClsData.iStartFl Then
            DispStartDiEi(1)
        Else
            DispStartDiEi(0)
        End If

    End Sub
    ''' <summary>
    ''' When running, the four action buttons are disabled. When stopped, Set is always enabled and
    ''' the others only while online. fl is recorded in StartDiEiFl so the tick can spot a mismatch
    ''' with iStartFl.
    ''' </summary>
    Private Sub DispStartDiEi(fl As Integer)

        If fl Then
            BtStart.Enabled = False
            BtSet.Enabled = False
            BtClear.Enabled = False
            BtErrClr.Enabled = False
        Else
            BtSet.Enabled = True
            If COM_OBJ.ComOnline = ComState.Online Then
                BtClear.Enabled = True
                BtErrClr.Enabled = True
                BtStart.Enabled = True
            Else
                BtClear.Enabled = False
                BtErrClr.Enabled = False
                BtStart.Enabled = False
            End If
        End If
        StartDiEiFl = fl

    End Sub
    Private Sub BtStart_Click(sender As Object, e As EventArgs) Handles BtStart.Click
        ' A click delivered by DoEventsJob while the start sequence still runs returns here.
        If btStartFl Then Exit Sub
        ' Every exit path below clears btStartFl again. A path that skipped this would leave Start
        ' ignored.
        btStartFl = 1
        If ClsData.iStartFl Then
            DispStartDiEi(1)
            btStartFl = 0
            Exit Sub
        End If
        '開始前動作中チェック
        ComStartReq()
        If ClsData.iStartFl Then
            DispStartDiEi(1)
            btStartFl = 0
            Exit Sub
        End If
        ' ParaCheck shows its own message. A nonzero result aborts the start.
        If ParaCheck() Then
            btStartFl = 0
            Exit Sub
        End If
        Do While SeqContFl <> SeqCont.ComExit
            DoEventsJob()
            If SeqContFl = SeqCont.SeqOff Then
                SeqContFl = SeqCont.ComInit
            End If
            If ContCheck() = -1 Then Exit Do
        Loop

        ' Issues the start command once the sequence is idle, then waits for it to return to
        ' ComExit or abort.
        SeqContFl = SeqCont.ComStart
        Do While SeqContFl <> SeqCont.ComExit
            DoEventsJob()
            If ContCheck() = -1 Then Exit Do
        Loop

        ' If the device now reports running, the flag is set to StsStart and the status is queried
        ' again to refresh the display.
        If ClsData.iStartFl Then
            DispStartDiEi(1)
            ClsData.iStartFl = StsStart
            ComStartReq()
        End If
        AllDisplay()
        btStartFl = 0
    End Sub

    ''' <summary>
    ''' Opens the port unless ComEnable already reads Online. Once open, it reloads all values from
    ''' the device and redraws.
    ''' </summary>
    Private Sub BtOnline_Click(sender As Object, e As EventArgs) Handles BtOnline.Click
        If COM_OBJ.ComEnable <> ComState.Online Then
            If Not COM_Port_init() Then
                MessBoxDisp("接続を確認してください。")
                OnlineDisp()
                Exit Sub
            End If
        End If
        ComAllRead()
        AllDisplay()
    End Sub
    ''' <summary>
    ''' Returns 1 with a message for the first failed rule: zero key count, zero preset count, or a
    ''' preset not above the life count. For example, preset 1000 with life count 1000 asks for a
    ''' clear first.
    ''' </summary>
    Private Function ParaCheck() As Integer
        If ClsData.iKeyCt = 0 Then
            MessBoxDisp("打鍵本数を設定してください。")
            Return 1
        ElseIf ClsData.lPresetCt = 0 Then
            MessBoxDisp("設定試験回数を設定してください。")
            Return 1
        ElseIf ClsData.lPresetCt <= ClsData.lLifeCt Then
            MessBoxDisp("試験回数をクリアしてください。")
            Return 1
        End If
        Return 0
    End Function
    '試験回数クリアファンクション
    Private Sub BtClear_Click(sender As Object, e As EventArgs) Handles BtClear.Click
        BtClear.Enabled = False
        ' If another message box is open, MessBoxDisp returns None and the clear is skipped.
        If MessBoxDisp("試験回数をクリアします。", "クリア確認", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            ' A running test cancels the clear. While it still runs, the button stays disabled
            ' until DispStartDiEi re-enables it after the run stops and while online.
            If ClsData.iStartFl = StsStart Then
                MessBoxDisp("動作中のためキャンセルします。", "クリア確認")
                If ClsData.iStartFl Then Exit Sub
                BtClear.Enabled = True
                Exit Sub
            End If
            ' Resets the device count, redraws it and re-queries status so the buttons match the
            ' device.
            CtClear()
            LifeCountDisp()
            ComStartReq()       'データ更新
        End If
        BtClear.Enabled = True
    End Sub

    ''' <summary>
    ''' Clears only the local life count and redraws. No device command is sent.
    ''' </summary>
    Public Sub TotalCountClear()
        ClsData.lLifeCt = 0
        AllDisplay()
    End Sub

    '試験停止ファンクション
    Private Sub BtStop_Click(sender As Object, e As EventArgs) Handles BtStop.Click
        Try
            ' Ignored when already stopped, or while a previous stop is still in progress.
            If ClsData.iStartFl = StsStop Then Exit Sub
            If BtStopEntry = 1 Then Exit Sub
            BtStopEntry = 1
            BtStop.Enabled = False
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If SeqContFl = SeqCont.SeqOff Then
                    SeqContFl = SeqCont.ComInit
                End If
                If ContCheck() = -1 Then Exit Do
            Loop

            SeqContFl = SeqCont.ComStop
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If ContCheck() = -1 Then Exit Do
            Loop
            ClsData.iStartFl = StsStop

            ' Wait in timer ticks after the stop, about one second each. The Double is rounded on
            ' assignment to Integer with ties to even, so a cycle time of 0.4 gives 1, 1.0 gives
            ' 2, 2.0 gives 2 and 0 gives no wait.
            lRunEndTimer = ClsData.fSolCyTime + 0.5
            cRunEndFl = 1
            ' DoEventsJob lets WindowsTimer_Tick run, and the tick is what decrements
            ' lRunEndTimer.
            Do While lRunEndTimer <> 0
                DoEventsJob()
            Loop
            ' Reloads the device values after the stop. The buttons are set to the stopped state
            ' whatever the read result is.
            If ComAllRead() Then
                DispStartDiEi(0)
            End If
            DispStartDiEi(0)
            BtStop.Enabled = True
            BtStopEntry = 0
        Catch ex As Exception
            BtStop.Enabled = True
            BtStopEntry = 0
        End Try
    End Sub
    ''' <summary>
    ''' Shared wait-loop test. It returns -1 when closing or in an error state, 0 when idle at
    ''' ComExit, and 1 to keep waiting. It also restarts an idle SeqOff as ComInit.
    ''' </summary>
    Private Function ContCheck() As Int16

        If EndFl Then Return -1
        If SeqContFl = SeqCont.ComExit Then Return 0
        If SeqContFl >= SeqCont.SeqErr Then Return -1
        If SeqContFl = SeqCont.SeqOff Then SeqContFl = SeqCont.ComInit
        Return 1
    End Function

    'Rs送信 受信関数
    '========================================================
    Public Function RsSendReceive(COMPort As SerialPort, tx As String, ByRef rx As String, del As String) As String
        Dim ErrorFl As Integer
        Dim errSt As String
        errSt = ""
        rx = ""
        ErrorFl = COM_OBJ.COM_Send_Receive(COMPort, tx, rx, del)
        If ErrorFl Then
            errSt &= "Sirial Interfase Error"
            COM_OBJ.ComOnline = ComState.Offline
            Return errSt            '送受信エラー
        End If
        If COM_OBJ.BccCheck(rx) Then
            COM_OBJ.ComOnline = ComState.Online     'データ受信成功
        Else
            errSt = "BCC CHECK ERROR"
        End If
        Return errSt            'ＢＣＣエラー
    End Function

    'Rs受信のみ関数
    '========================================================
    Public Function RsReceive(COMPort As SerialPort, ByRef rx As String, del As String) As String
        Dim errSt As String
        Dim retFl As Integer = 0
        errSt = ""
        rx = ""
        retFl = COM_OBJ.COM_Receiven(COMPort, rx, del)
        If retFl <> 0 And Not retFl = 3 Then
            errSt &= "Sirial Interfase Error"
            Return errSt
        ElseIf COM_OBJ.BccCheck(rx) = 0 Then
            errSt = "BCC CHECK ERROR"
        End If
        Return errSt
    End Function

    ''' <summary>
    ''' Sends every setting to the device. It refreshes status first, returns comErr if that reports
    ''' nonzero and comInAct if a test is running, and otherwise runs the write sequence. It returns
    ''' comOk after the wait even if ContCheck aborted it.
    ''' </summary>
    Public Function ComAllWr() As Int32          '一斉送信
        iComEntryFl = 1
        Try
            If ComStartReq() Then
                iComEntryFl = 0
                Return ComRet.comErr      'スタート送信
            End If
            If ClsData.iStartFl Then
                MessBoxDisp("動作中です。送信できません。")
                iComEntryFl = 0
                Return ComRet.comInAct      '動作中送信不可
            End If
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If SeqContFl = SeqCont.SeqOff Then
                    SeqContFl = SeqCont.ComInit
                End If
                If ContCheck() = -1 Then Exit Do
            Loop
            ' The write sequence is selected by the literal code 8 rather than a SeqCont name.
            SeqContFl = 8
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If ContCheck() = -1 Then Exit Do
            Loop
        Catch ex As Exception
        End Try
        iComEntryFl = 0
        Return ComRet.comOk
    End Function
    ''' <summary>
    ''' One-time startup read of the device settings. When the device is stopped and not finished by
    ''' count, it reads the parameters. If ParaRcvFl is "0" it pushes local settings instead and
    ''' flags a redisplay. It then checks status up to three times before reading everything.
    ''' </summary>
    Public Function IniParaRcv() As String          '全設定値読込
        Dim errSt As String = ""
        Dim i As Integer = 0
        If IniParaRcvFl <> 0 Then Return errSt
        IniParaRcvFl = 1
        'Com I/F未作成 Com Sw I/Fセット
        Try
            ' A port object without a name means no port was found. The message is returned and
            ' the latch stays set.
            If COM_OBJ.COMNum.PortName = Nothing Then
                Return "シリアルポートが接続されておりません。"
            End If
            ClsData.iSolUnit = 1         '1 Unit固定
            ClsData.iSolEnable = ClsData.iSolUnit * 8
            ComStartReq()
            If (ClsData.iStartFl = StsStop) AndAlso ClsData.iStsStatus <> StsStatus.StoTimeOut Then
                Do While SeqContFl <> SeqCont.ComExit
                    DoEventsJob()
                    If SeqContFl = SeqCont.SeqOff Then
                        SeqContFl = SeqCont.ComInit
                    End If
                    If ContCheck() = -1 Then Exit Do
                Loop

                SeqContFl = SeqCont.IniParaRcv
                Do While SeqContFl <> SeqCont.ComExit
                    DoEventsJob()
                    If ContCheck() = -1 Then Exit Do
                Loop
                If ParaRcvFl = "0" Then     'COM I/F未作成
                    ComAllWr()
                    iDispChangeFl = 1
                End If
            End If

            For i = 0 To 2      'リトライ　最大３回
                ComStartReq()
                Select Case ClsData.iStsStatus
                    ' Status 0 returns after a 200 ms pause with IniParaRcvFl still 1, so later
                    ' calls return at once.
                    Case 0          '動作中でないときステータス要求コマンド送信
                        System.Threading.Thread.Sleep(200)
                        Return "System Not Ready"
                    ' Statuses 3–6 trigger a full read. Success leaves the loop, and failure
                    ' resets the latch so a later call can try again. Other statuses repeat the
                    ' status check, and after three tries execution falls through to the display.
                    Case 3 To 6
                        If ComAllRead() = 0 Then Exit For
                        IniParaRcvFl = 0
                        Return "Sirial Interfase Error"
                End Select
            Next
            AllDisplay()
            IniParaRcvFl = 1
        Catch ex As Exception
            IniParaRcvFl = 0
            Return "シリアルポートが接続されておりません。"
        End Try
        Return ""
    End Function
    Public Function StateToInteger(str As String) As Integer      'COM デバイス状態変換関数
        Select Case str(0)
            Case "B"         '試験前   設定待機状態
                ClsData.iStsStatus = 0
            Case "R"         'Rup中
                ClsData.iStsStatus = 1
            Case "S"         '停止中
                ClsData.iStsStatus = 2
            Case "I"         '設定前
                ClsData.iStsStatus = 3
            Case "C"         '試験中
                ClsData.iStsStatus = 3
            Case "M"           '試験中
                ClsData.iStsStatus = 4
            Case "G"         '試験終了
                ClsData.iStsStatus = StsStatus.StoTimeOut
            Case "E"         'エラー発生中
                ClsData.iStsStatus = StsStatus.StsErrStop
        End Select
        Return ClsData.iStsStatus
    End Function
    'Startflag set
    Public Sub StateToStartfl()
        Select Case ClsData.iStsStatus
            Case 3          '設定前待機中Start不能
                ClsData.iStartFl = StsStop
            Case 4          '設定前待機中Start不能
                ClsData.iStartFl = StsStart
            Case StsStatus.StoTimeOut          '設定前待機中Start不能
                ClsData.iStartFl = StsStop
            Case StsStatus.StsErrStop          '試験中
                ClsData.iStartFl = StsStop
            Case Else           'それ以外
                ClsData.iStartFl = StsStop
        End Select
    End Sub
    '===================打鍵本数送信 参考用
    Public Function ComKctSet() As Int32                           'key count kctset
        Try
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If SeqContFl = SeqCont.SeqOff Then
                    SeqContFl = SeqCont.ComInit
                End If
                If ContCheck() = -1 Then Exit Do
            Loop
            SeqContFl = 19
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If ContCheck() = -1 Then Exit Do
            Loop
        Catch ex As Exception
            Return 1
        End Try
        Return 0
    End Function
    '===================打鍵数RD 参考用
    Public Function ComCtReq() As Int32
        Do While SeqContFl <> SeqCont.ComExit
            DoEventsJob()
            If SeqContFl = SeqCont.SeqOff Then
                SeqContFl = SeqCont.ComInit
            End If
            If ContCheck() = -1 Then Exit Do
        Loop
        SeqContFl = SeqCont.ComLifeCt
        Do While SeqContFl <> SeqCont.ComExit
            DoEventsJob()
            If ContCheck() = -1 Then Exit Do
        Loop
        LifeCountDisp()
        Return 0
    End Function


    '===================スタート特殊
    Public Function ComStartReq() As Int32
        Try
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If SeqContFl = SeqCont.SeqOff Then
                    SeqContFl = SeqCont.ComInit
                End If
                If ContCheck() = -1 Then Exit Do
            Loop
            SeqContFl = SeqCont.ComStartCmd
            Do While SeqContFl = SeqCont.ComStartCmd
                DoEventsJob()
                If EndFl Then Return ComRet.comOk
            Loop

            Select Case ClsData.iStsStatus      'ComDataMoni--○○○○チェック後ComMoniへTx 
                Case 3          '設定前待機中
                    ClsData.iStartFl = StsStop
                Case 4          '設定前待機中Start不能 
                    ClsData.iStartFl = StsStart
                Case StsStatus.StoTimeOut          '設定前待機中Start不能 
                    ClsData.iStartFl = StsStop
                Case StsStatus.StsErrStop          '試験中
                    ClsData.iStartFl = StsStop
                Case Else           'それ以外
                    ClsData.iStartFl = StsStop
            End Select
            DispStatus()
        Catch ex As Exception
        End Try
        Return ComRet.comOk         'OK
    End Function
    '===================Moni EN 3秒確定
    Public Function ComMoniEnReq() As Int32
        Try
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If SeqContFl = SeqCont.SeqOff Then
                    SeqContFl = SeqCont.ComInit
                End If
                If ContCheck() = -1 Then Exit Do
            Loop
            ' Same handshake as the other requests, selecting ComMnEnb.
            SeqContFl = SeqCont.ComMnEnb
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If ContCheck() = -1 Then Exit Do
            Loop
        Catch ex As Exception
        End Try
        Return ComRet.comOk
    End Function
    'エラークリア
    Public Function ComErrClr() As Int32
        iComEntryFl = 1

        Try         'ソレノイドアラームクリア
            For i As Integer = 0 To (ClsData.iSolMax - 1)
                ClsData.lErrCt(i) = 0
            Next
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If SeqContFl = SeqCont.SeqOff Then
                    SeqContFl = SeqCont.ComInit
                End If
                If ContCheck() = -1 Then Exit Do
            Loop
            SeqContFl = SeqCont.ComErrClr
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If ContCheck() = -1 Then Exit Do
            Loop
        Catch ex As Exception
        End Try
        iComEntryFl = 0
        Return 0
    End Function

    '- - - - - - - - - - - - - - - - - - - - - - - - - - -
    Public Function ComErrReq() As Int32
        Try
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If SeqContFl = SeqCont.SeqOff Then
                    SeqContFl = SeqCont.ComInit
                End If
                If ContCheck() = -1 Then Exit Do
            Loop
            SeqContFl = SeqCont.ComErrReq
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If ContCheck() = -1 Then Exit Do
            Loop
            ComErrCtJob(0)
            SolDisplay()
        Catch ex As Exception
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Runs the ComErrCtr sequence. SendFl has no effect on what is sent.
    ''' </summary>
    Public Function ComErrCtJob(ByVal SendFl As Integer) As Int32

        Try         '号機エラーカウント足し込み
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If SeqContFl = SeqCont.SeqOff Then
                    SeqContFl = SeqCont.ComInit
                End If
                If ContCheck() = -1 Then Exit Do
            Loop
            SeqContFl = SeqCont.ComErrCtr
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If ContCheck() = -1 Then Exit Do
            Loop
        Catch ex As Exception
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Runs the same ComErrCtr sequence as ComErrCtJob. no does not change the request. It returns
    ''' 2 only if an exception occurs.
    ''' </summary>
    Public Function ComErrCtRead(ByVal no As UInt16) As Integer

        Try
            '無限Loop回避用
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If SeqContFl = SeqCont.SeqOff Then
                    SeqContFl = SeqCont.ComInit
                End If
                If ContCheck() = -1 Then Exit Do
            Loop
            SeqContFl = SeqCont.ComErrCtr
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If ContCheck() = -1 Then Exit Do
            Loop
        Catch ex As Exception
            Return 2
        End Try
        Return 0
    End Function
    '===================No.3　号機スイッチ状態読込
    Public Function ComSvrq() As Integer
        Dim rx As String
        Dim MonErrTx() As String            'SOL エラーデータ
        Dim tmpData As UShort

        rx = ""
        Try
            '無限Loop回避用
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If SeqContFl = SeqCont.SeqOff Then
                    SeqContFl = SeqCont.ComInit
                End If
                If ContCheck() = -1 Then Exit Do
            Loop
            SeqContFl = SeqCont.ComEvMoni

            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If ContCheck() = -1 Then Exit Do
            Loop

            MonErrTx = Split(rx, ",")
            If rx <> "" Then
                tmpData = Convert.ToUInt16(MonErrTx(0).Substring(4, MonErrTx(0).Length - 4))     'B?データ
                ClsData.iSolMonV = Convert.ToUInt16(MonErrTx(1)) / 10       'SOL電圧データ

                iDispChangeFl = 1
            End If
        Catch ex As Exception
            Return 2
        End Try
        Return 0
    End Function
    Public Function ComSVer() As Integer
        Try
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If SeqContFl = SeqCont.SeqOff Then
                    SeqContFl = SeqCont.ComInit
                End If
                If ContCheck() = -1 Then Exit Do
            Loop
            SeqContFl = SeqCont.ComPlVerChk
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If ContCheck() = -1 Then Exit Do
            Loop
        Catch ex As Exception
            Return 2
        End Try
        Return 0
    End Function
    '===================No.6　号機スイッチ状態読込
    Public Function ComAllRead() As Integer

        Try
            iComEntryFl = 1
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If SeqContFl = SeqCont.SeqOff Then
                    SeqContFl = SeqCont.ComInit
                End If
                If ContCheck() = -1 Then Exit Do
            Loop
            SeqContFl = SeqCont.ComMoniJob
            Do While SeqContFl <> SeqCont.ComExit
                DoEventsJob()
                If ContCheck() = -1 Then Exit Do
            Loop
            iComEntryFl = 0
        Catch ex As Exception
            iComEntryFl = 0
            Return 1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Resets the device strike count. The port is reopened first if EI_Flag is off, and a failed
    ''' open returns 1 as the string "1". After the clear it flags a redisplay and returns "1" if
    ''' EI_Flag is still off, otherwise "0".
    ''' </summary>
    Public Function CtClear() As String            '試験回数クリア後データ更新
        If Not ClsData.EI_Flag Then
            If Not COM_Port_init() Then
                MessBoxDisp("COM ポートを空けることが出来ません。")
                Return 1
            End If
        End If
        Do While SeqContFl <> SeqCont.ComExit
            DoEventsJob()
            If SeqContFl = SeqCont.SeqOff Then
                SeqContFl = SeqCont.ComInit
            End If
            If ContCheck() = -1 Then Exit Do
        Loop

        SeqContFl = SeqCont.ComCtClr
        Do While SeqContFl <> SeqCont.ComExit
            DoEventsJob()
            If ContCheck() = -1 Then Exit Do
        Loop
        iDispChangeFl = 1
        OnlineDisp()
        If ClsData.EI_Flag = False Then Return "1"
        Return "0"          'OK
    End Function

    ''' <summary>
    ''' After a clear reported as comOk, the markers are redrawn and the button stays disabled until
    ''' DispStartDiEi enables it again.
    ''' </summary>
    Private Sub BtErrClr_Click(sender As Object, e As EventArgs) Handles BtErrClr.Click
        If ComErrClr() = ComRet.comOk Then
            SolDisplay()
            BtErrClr.Enabled = False
        End If
    End Sub

    ' WS   TextBox1用
    Public Delegate Sub myGetText(ByRef sb As System.Text.StringBuilder)
    ' 別のスレッドから呼び出された場合はInvokeを使用する
    Public Sub GetText(ByRef sb As System.Text.StringBuilder)
        ' InvokeRequiredがTrueの場合は別のスレッドから呼び出されたと判断する
        If TextBox1.InvokeRequired Then
            ' Invoke is synchronous, so sb already holds the text when this call returns to the
            ' worker thread.
            Dim d As New myGetText(AddressOf GetText)
            Me.Invoke(d, New Object() {sb})
        Else
            ' 現在のテキストボックスの値を取得する
            sb.Append(TextBox1.Text)
        End If
    End Sub

    Public Delegate Sub mySetText(ss As String)
    ' 別のスレッドから呼び出された場合はInvokeを使用する
    Public Sub SetText(ss As String)
        ' InvokeRequiredがTrueの場合は別のスレッドから呼び出されたと判断する
        If TextBox1.InvokeRequired Then
            Dim d As New mySetText(AddressOf SetText)
            ' Re-enters SetText on the UI thread through Invoke. The calling thread blocks until
            ' the text is set.
            Me.Invoke(d, New Object() {ss})
        Else
            ' テキストボックスに新しい値をセットする
            TextBox1.Text = ss
        End If
    End Sub

    'MessageBox対応　再入防止
    Public Function MessBoxDisp(str As String) As DialogResult
        ' A suppressed call returns the default DialogResult, which is None.
        If MessDiFl = 1 Then Exit Function
        MessDiFl = 1
        MessBoxDisp = MessageBox.Show(str)
        MessDiFl = 0
    End Function

    'MessageBox対応　再入防止
    Public Function MessBoxDisp(str As String, caption As String) As DialogResult
        If MessDiFl = 1 Then Exit Function
        MessDiFl = 1
        MessBoxDisp = MessageBox.Show(str, caption)
        MessDiFl = 0
    End Function

    'MessageBox対応　再入防止
    Public Function MessBoxDisp(mText As String, mCaption As String, mButtons As MessageBoxButtons) As DialogResult
        ' Unlike the other overloads, the suppressed result is returned explicitly as None.
        ' BtClear_Click relies on it not being Yes.
        Dim RetFl As DialogResult = DialogResult.None
        If MessDiFl = 1 Then Return RetFl
        MessDiFl = 1
        RetFl = MessageBox.Show(mText, mCaption, mButtons)
        MessDiFl = 0
        Return RetFl
    End Function

    '
    Public Function DoEventsJob() As String
        System.Windows.Forms.Application.DoEvents()
        Return ""
    End Function

End Class
