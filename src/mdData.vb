''' <summary>
''' Global state shared by the forms, the INI loader and the serial code.
''' </summary>
Module mdData

    ''' <summary>
    ''' Starts empty. IniComLoad grows it to 16 unit entries (indexes 0 to 15).
    ''' </summary>
    Public SwComPara() As ClsSwPara = {}
    Public Const strCylinder = "CYLINDER"


    '=============串口設定開始=============================
    Public ComCont As New System.IO.Ports.SerialPort
    ''' <summary>
    ''' Selects the device type when commands are built. The values are listed in the comment below.
    ''' </summary>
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
    ''' Unit number for per-unit saves. Only its low four bits are used when choosing the section.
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
    ''' <summary>
    ''' Three states, so a value can be left undecided instead of being forced to true or false.
    ''' </summary>
    Enum ChkVal As Integer
        False_ = 0
        True_ = 1
        Non_ = 2
    End Enum

    ''' <summary>
    ''' Per-unit settings, one for each STSnn section.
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
        ''' <summary>
        ''' These defaults stay in place whenever the file lacks a key or holds "", "none" or "0".
        ''' </summary>
        Public Sub New(ByVal no As String)
            Me.ComNo = no
            Me.iKeyCt = 8
            Me.fCountPSec = 1.0
            Me.fSolA = 0.3
            Me.strSolName = ""
            Me.strSolFileName = ""
            Me.lPresetCt = 200
            Me.iSwMoniFl = 0
            ' &HFF sets all eight monitor bits.
            Me.MoniBit = &HFF
        End Sub
    End Class
    ''' <summary>
    ''' Plain value holder. The constructor stores its arguments unchanged.
    ''' </summary>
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
