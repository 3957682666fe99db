''' <summary>
''' Keeps the program's shared state as module-level fields: the per-unit parameter array SwComPara,
''' one SerialPort, communication and status flags, and enums that number sequence steps, port
''' states and results. ClsSwPara carries one unit's parameters, and its constructor supplies the
''' defaults that stay in place when the ini loader finds no value. ClsSolSet groups four timing
''' values with a flag. ClsCom holds serial settings as shared fields, which the ini load and save
''' methods fill and read.
''' </summary>
Module mdData

    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so its Length is 0 until IniComLoad grows it
    ''' to 16 entries.
    ''' </summary>
    Public SwComPara() As ClsSwPara = {}
    Public Const strCylinder = "CYLINDER"


    '=============串口設定開始=============================
    Public ComCont As New System.IO.Ports.SerialPort
    Public ComContType As String = "STS" '//ソレノイドorシリンダー用
    '送信装置分類
    '送信コマンド作成時，種別指定で使用
    '   　"CA174709",     0 LCD,LED用
    '   　"CA134807",     1 LCD,LED用
    '   　"SDCS17PH",     2 出力箱用
    '   　"CYLINDER",     3 円筒箱用

    Public ComStr() As String
    Public StReadFl As Short = 0
    ''' <summary>
    ''' IniSaveComSw uses only its low four bits to pick which section, STS00 to STS15, to write.
    ''' </summary>
    Public iSolDSW As Integer = 0
    '//FORM2カウント用
    Public Form2TabNo As Integer = 0
    '//パラメータセットフラグ
    Public SettingFl As Short = 0
    Public RcvOkFl As Integer = 0
    Public REQ As Integer = 0
    Public SETT As Integer = 1
    Public DayCount As UInt16 = 0 '//1日カウント数

    Public MoniStr As String = ""
    Public iDispChangeFl As Integer = 0
    Public OffTimeAdjFl As Integer = 0
    Public EndFl As Short = 0
    Public SeqContFl As Short = 0 '//シーケンス制御フラグ
    Public ParaRcvFl As String = "" '//パラメータ要求中でTRUE

    Public SolVMoniMin As Single = 24 '//抵抗値－1Ω判断値
    Public Const UNIT_MAX As Short = 1
    Public SolVMax As Single = 34

    Public SolSet() As ClsSolSet = {}
    Public SolSetNo As Short

    Public SolPath As String
    Public strSolADispPat As String = "0.0"

    '//通訊制御シーケンス (ClsCont.DoContMain の工程)
    Enum SeqCont As Integer
        ''' <summary>
        ''' The values are not consecutive (3, 6 and 8 are unused), so adding 1 to one step does not
        ''' always give the next step.
        ''' </summary>
        SeqOff = 0          '停止
        ComInit = 1         'COM設定読出し
        ComEntry = 2        'COMポートオープン
        ComStartCmd = 4     '状態読出し
        ComExit = 5         '処理待ち
        ComLifeCt = 7       'カウンタ読込み
        ComMoniJob = 9      '全パラメータ読込み
        ComCtClr = 10       'カウンタクリア
        ComErrClr = 11      'エラークリア
        ComErrReq = 12      'エラー読込み
        ComErrCtr = 13      'エラーカウント
        ComMnEnb = 14       'モニタ有効
        ComEvMoni = 15      '電圧読込み
        ComPlVerChk = 16    'Ver読込み
        ComStop = 17        'ストップ要求
        ComStart = 18       'スタート要求
        IniParaRcv = 20     'パラメータ受信
        TimeWait = 30       '通訊停止
        SeqErr = 90         'エラー
    End Enum
    '//COMPort.ComOnline / ComEnable
    Enum ComState As Integer
        ''' <summary>
        ''' Offline and Disable share the value 0, so a 0 compares equal to both, and converting it
        ''' to text can give either name.
        ''' </summary>
        Offline = 0
        Disable = 0
        Online = 1
    End Enum
    '//一斉送信結果
    Enum ComRet As Integer
        comOk = 0
        comErr = 1
        comInAct = 2        '動作中
    End Enum
    '//ClsData.iStsStatus
    Enum StsStatus As Integer
        StoTimeOut = 5      '指定回数停止 (G)
        StsErrStop = 6      'エラー停止 (E)
    End Enum
    '//ClsData.iStartFl
    Public Const StsStop As Integer = 0
    Public Const StsStart As Integer = 1

    Enum DgvSettei As Integer
        No = 0
        Sol1 = 1
        Sol2 = 2
        Sol3 = 3
        Sol4 = 4
        Sol5 = 5
        Sol6 = 6
        Sol7 = 7
        Sol8 = 8
    End Enum
    Enum ChkVal As Integer
        False_ = 0
        True_ = 1
        Non_ = 2
    End Enum

    ''' <summary>
    ''' One unit's parameters, filled by IniComLoad from one of the sections STS00 to STS15.
    ''' </summary>
    Public Class ClsSwPara
        Public ComNo As String
        Public iKeyCt As UInt16
        Public fCountPSec As Single
        Public fSolA As Single
        Public strSolName As String
        Public strSolFileName As String
        Public lPresetCt As UInt32
        Public iSwMoniFl As Integer
        Public MoniBit As Byte
        Public Sub New(ByVal no As String)
            Me.ComNo = no
            Me.iKeyCt = 8
            Me.fCountPSec = 1.0
            Me.fSolA = 0.3
            Me.strSolName = ""
            Me.strSolFileName = ""
            Me.lPresetCt = 200
            Me.iSwMoniFl = 0
            ' All eight bits are set.
            Me.MoniBit = &HFF
        End Sub
    End Class
    Public Class ClsSolSet
        Public CtPSec As Single
        Public CycleTime As Single
        Public OnTime As Single
        Public DelTime As Single
        Public ParaFl As Integer
        Public Sub New(ByVal ct_sec As Single, ByVal cycle_Time As Single, ByVal on_time As Single, ByVal del_time As Single, ByVal para_fl As Integer)
            Me.CtPSec = ct_sec
            Me.CycleTime = cycle_Time
            Me.OnTime = on_time
            Me.DelTime = del_time
            Me.ParaFl = para_fl
        End Sub
    End Class
End Module
''' <summary>
''' Serial port settings: InitPort fills them, IniData loads and saves them, and
''' COMPort.Get_Com_Setting applies them to the port.
''' </summary>
Public Class ClsCom
    Public Shared com As String = ""
    ''' <summary>
    ''' The Integer fields start at 0. Both loaders skip a stored "0", so a 0 in the file never
    ''' replaces a value that is already set.
    ''' </summary>
    Public Shared baud_rate As Integer
    Public Shared parity As Integer
    Public Shared datalength As Integer
    Public Shared stopbit As Integer
    Public Shared ReadTimeout As Integer
End Class
