''' <summary>
''' Holds the constants shared across the key tester: command numbers, output and step enums, the
''' key names used in the settings file, solenoid table cell values, interface error codes, and the
''' key and judge status codes with their display strings. Every member is either a constant or an
''' enum, so nothing here holds state.
''' </summary>
Public Class DtCnst
    ''' <summary>
    ''' Only SPARA is given a value and each later member counts up by one, so SVER ends at 24;
    ''' inserting or reordering a member renumbers every member after it.
    ''' </summary>
    Enum NoCommand As Integer
        SPARA = 1
        SWR
        SUNIT
        SPCT
        SRCT
        SKCT
        SON
        SOF
        SCYT
        SRES
        SA
        SPWM
        SDM
        SMON
        SMEN
        SMER
        SRUN
        SST
        SSER
        SETP
        SECT
        SVRQ
        SDSW
        SVER
    End Enum
    ''' <summary>
    ''' These values are set explicitly from 0 to 4, so reordering the members does not change their
    ''' numbers.
    ''' </summary>
    Enum PC_P0 As Integer
        OK_LED = 0
        NG_LED = 1
        BZ_OUT = 2
        INIT_LED = 3
        TEST_LED = 4
    End Enum
    Enum KOUTEI_Step As Integer
        K_INIT = 1
        K_VER = 2
    End Enum
    ''' <summary>
    ''' Busy is 0 and each later member counts up by one, so Err is 6.
    ''' </summary>
    Enum iSt As Integer               'key  status
        Busy = 0
        Ready
        Setting
        Idle
        Moving
        Good
        Err
    End Enum
    Public Const Dat_File As String = "Data.ini"                'Data file name
    Public Const Sys_File As String = "System.ini"              'System file Name
    ''' <summary>
    ''' These key names are the same text that FileIo reads and writes as the first field of each
    ''' settings line, but FileIo spells the keys out as literals, so editing a constant here does
    ''' not change the file format.
    ''' </summary>
    Public Const strBoardCt As String = "ボード数"
    Public Const strSolSelName As String = "Sol選択"
    Public Const strSTSName As String = "STS設定"
    Public Const strPresetName As String = "試験回数"
    Public Const strKeyCtName As String = "キー数"
    Public Const strSolRName As String = "Sol抵抗値"                            '2008/11/06
    Public Const strSolNName As String = "Sol押し圧力"
    Public Const strSolAName As String = "Sol_mA"
    Public Const strSolOnTimeName As String = "SolOnTime"
    Public Const strSolCyTimeName As String = "SolCycleTime"
    Public Const strSolCtPSName As String = "打鍵頻度"
    Public Const strSolOffMinName As String = "SolOffMinTime"
    Public Const strMultKeyModeName As String = "打鍵モード"
    Public Const strSwMoniFlName As String = "スイッチモニタモード"
    Public Const strErrRunFName As String = "モニタ動作モード"
    Public Const strErrStopName As String = "エラー停止モード"
    Public Const strMoniBitName As String = "ソレノイドモニタビット"
    Public Const strSolRowName As String = "ソレノイドテーブル行"
    Public Const strSolColName As String = "ソレノイドテーブル列"
    Public Const strCa174709_3st As String = "ソレノイドテーブル"
    ''' <summary>
    ''' The solenoid states run from 0 to 3 and the error flags continue from 4 to 7, so one table
    ''' cell can hold either kind of value without the two overlapping.
    ''' </summary>
    Public Const SOL_NON As Integer = 0                 'solenoid non    'solenoid counter table
    Public Const SOL_ENABLE As Integer = 1
    Public Const SOL_SELECT As Integer = 2
    Public Const SOL_MONI As Integer = 3
    Public Const SW_ERR As Integer = 4                  'error Flag
    Public Const SW_OFF_ERR As Integer = 5
    Public Const SOL_MONI_ERR As Integer = 6
    Public Const SOL_OPEN_ERR As Integer = 7
    Public Const Delimita As String = vbCr  'for LCD unit
    ''' <summary>
    ''' These return codes and the serial and interface codes below share some values, such as 2 for
    ''' ERROR_SIRIAL_BCC and ERROR_TUUSIN, so a code has to be read within its own group.
    ''' </summary>
    Public Const INVALID_HANDLE_VALUE As Integer = -1       'For usb handle
    Public Const ERROR_SUCCESS As Integer = 0
    Public Const ERROR_INVALID_HANDLE As Integer = 6
    Public Const ERROR_NOT_ENOUGH_MEMORY As Integer = 8
    Public Const ERROR_HANDLE_EOF As Integer = 38
    Public Const ERROR_BUSY As Integer = 170
    Public Const ERROR_DEVICE_NOT_CONNECTED As Integer = 1167
    Public Const ERROR_NO_MORE_DEVICES As Integer = 1248
    Public Const ERROR_TIMEOUT As Integer = 1460
    Public Const ERROR_SIRIAL_BCC As Integer = 2            'for sirial error code
    Public Const ERROR_SIRIAL_SHU As Integer = 5
    Public Const ERROR_OPEN As Integer = 1                  'interface error
    Public Const ERROR_TUUSIN As Integer = 2
    ''' <summary>
    ''' ONN and HI are both 1, and OFF, LOW and PW_ON are all 0.
    ''' </summary>
    Public Const ONN As Byte = 1           'for IO
    Public Const OFF As Byte = 0
    Public Const HI As Byte = 1             'high bit
    Public Const LOW As Byte = 0            'low bit
    Public Const PW_ON As Byte = 0
    'for key state display DT_Pnl_Good or Err or break Lamp
    Public Const TEST_NON As Integer = 0    'key state  start
    ''' <summary>
    ''' Each integer key state pairs with the *_STR text of the same suffix, but TEST_START_STR has
    ''' no integer partner.
    ''' </summary>
    Public Const TEST_PASS As Integer = 1   'key state  pass (No error)
    Public Const TEST_FALSE As Integer = 2  'key state false (Some error conditon)
    Public Const TEST_STOP As Integer = 3   'key state     stop
    Public Const TEST_NOCHECK As Integer = 4   'key state     no check
    Public Const TEST_START_STR As String = "Start"
    Public Const TEST_NON_STR As String = ""
    Public Const TEST_PASS_STR As String = "Pass"
    Public Const TEST_FALSE_STR As String = "False"
    Public Const TEST_STOP_STR As String = "Stop"

    Public Const TEST_NOCHECK_STR As String = "NoCheck"
    'for Switch
    Public Const TEST_TURN_STR As String = "TurnError"
    Public Const TEST_NON_TURN_STR As String = "NonTurnError"
    Public Const TEST_LOCK_STR As String = "LOCKError"

    '//Common
    Public Const ERROR_SIRIAL_STR As String = "Sirial Interfase Error"
    Public Const ERROR_NOTREADY_STR As String = "System Not Ready"
    Public Const CHECK_POWER_STR As String = "Power Switch On Error"
    Public Const CABLE_CHECK_STR As String = "Please confirm a cable."             '//030609
    'interval
    Public Const AGING_CHECK_INTERVAL As Integer = 100
    Public Const MEASURE_CHECK_INTERVAL As Integer = 100
    'judge status
    Public Const JDG_NON As Integer = 0     'back ground  green
    Public Const JDG_TEST As Integer = 1    'back ground  yellow
    Public Const JDG_PASS As Integer = 2    'back ground  green
    Public Const JDG_FAILE As Integer = 3   'back ground  red
    Public Const JDG_STOP As Integer = 4    'back ground  blue
    Public Const JDG_READY As Integer = 5    'back ground  blue
    'file head
    Public Const COM_Type As String = "STS"
    Public Const Hindo As String = "0.0"
End Class
