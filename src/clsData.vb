' Holds the program's shared state in ClsData and writes timestamped log lines to rotating
' numbered CSV files through clsLog. ClsData groups everything in Shared fields: the serial port
' and its byte buffers, the solenoid valve settings and limits, the command and parameter format
' tables, and the status and error flags. clsLog keeps the current file number in point.csv inside
' a Log folder located from the executable path. DirectryEntry creates that folder and pointer
' file. log_write_seq then takes the shared Log_Use_Flag lock, chooses the file, rewrites the
' pointer and appends the line.
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.PowerPacks

Public Class ClsData

    Public Shared InterLockFl As Integer = 1
    Public Shared MaxSpeedFl As Integer = 0

    Public Shared Log_Use_Flag As Boolean = False
    Public Shared Use_Flag As Boolean = False
    Public Shared EI_Flag As Boolean = False

    Public Shared ERR_Flag As Integer = 0                                                           ' 0: NOERR  其他: 错误
    ''' <summary>
    ''' One SerialPort instance shared by every caller, so its settings and open state are common to
    ''' the whole program.
    ''' </summary>
    Public Shared STSCOM As New System.IO.Ports.SerialPort()
    ''' <summary>
    ''' Declared with upper bound 1000, so it holds 1001 bytes, indexes 0 to 1000.
    ''' </summary>
    Public Shared RxBufs(1000) As Byte
    Public Shared RxBuf() As Byte
    Public Shared TxBuf() As Byte
    Public Shared TxBufs() As Byte
    Public Shared RcvOkFl As Integer
    Public Shared iKey As Integer
    Public Shared TestTimer1 As Integer

    ''' <summary>
    ''' The eight values run from 0 to 7, which matches the size of CaSol's second dimension.
    ''' </summary>
    Public Enum CAL_SOL
        N
        A
        INI_PWM_DUTY
        INI_W
        SAT_PWM_DUTY
        SAT_W
        CYCLE_DUTY
        INI_CYCLE_DUTY
    End Enum

    ''电磁阀数据结构
    Public Structure SwSt
        Public St As Integer
        Public Real As Byte
        Public Ct As Integer
        Public Count As Integer
        Public Neg As Integer
    End Structure

    ''' <summary>
    ''' Upper bounds 13 and 7 give a 14 by 8 table of Single values.
    ''' </summary>
    Public Shared CaSol(13, 7) As Single                                ''电磁阀的计算参数
    Public Shared ModeStr() As String = {"順次", "同時"}      ''电磁阀驱动模式名称
    ''命令表
    Public Shared arrCommand() As String = {"", "SPARA", "SWR", "SUNIT", "SPCT", "SRCT", "SKCT", "SON", "SOF", "SCYT", "SRES",
                                            "SA", "SPWM", "SDM", "SMON", "SMEN", "SMER", "SRUN", "SST", "SSER",
                                            "SETP", "SECT", "SVRQ", "SDSW", "SVER"}
    ''命令格式表**
    Public Shared arrParaForm(,) As String = {{"", ""}, {"0", "0"}, {"0", "0"}, {"00", "00"}, {"00000000", "00000000"}, {"00000000", "00000000"}, {"000", "000"}, {"0000", "0.000"},
                                              {"0000", "0.000"}, {"000000", "0.000"}, {"000", "0"}, {"0000", "0.000"}, {"00", "X2"}, {"0", "0"}, {"0", "0"}, {"00", "X2"},
                                              {"00", "X2"}, {"0", "0"}, {"0", "0"}, {"00", "X2"}, {"X2", "X2"}, {"00", "00000000"}, {"00", "000"}, {"00", "00"}, {"", ""}, {"", ""}}

    Public Shared iSolSelDspFl As Integer = 0                                                       'Sel Show Start Flag
    Public Shared iStsStatus As Integer = -1                                                        'Status  0: Started  other: Stoped
    Public Shared iSolMultCt As Integer = 4                                                         ''可同时驱动电磁阀数
    Public Shared iSolUnit As Integer = 2                                                           ''电磁阀的组数
    ''' <summary>
    ''' Computed once when the class is initialized, from iSolUnit's initial value (2 * 8 = 16).
    ''' Assigning iSolUnit later does not update this field.
    ''' </summary>
    Public Shared iSolEnable As Integer = iSolUnit * 8                                              ''测试阀的个数
    Public Shared iSolMax As Integer = 8
    Public Shared fSolOnMin As Single = 0.04                                                        ''电磁阀驱动时间下限
    Public Shared fSolOnMax As Single = 1.0                                                         ''电磁阀驱动时间上限
    Public Shared fSolR As Single = 27                                                              ''动作电阻
    Public Shared fPwmDuty As Single = 0.2                                                         '*******PWM减压比*******
    Public Shared fCycleDuty As Single = 0.08                                                       '反复动作减压比*********
    Public Shared fSolN As Single = 1                                                               'Nの初期设定值
    Public Shared fSolA As Single = 0.3                                                             'Aの初期设定值
    Public Shared fSolOnTime As Single = 0.05                                                       ''t1の初期设定值
    Public Shared fSolOffTime As Single = 0.05                                                      ''t2の初期设定值
    Public Shared fIncOffTime As Single = 0.01                                                      'OFF延时设定值
    Public Shared fSolCyTime As Single = 0.18                                                       '动作周期T
    Public Shared fSolOffMin As Single = 0.005                                                      ''-t2の初期设定值
    Public Shared iMultKeyMode As Integer = 1                                                       ''Key差利用时1
    Public Shared iKeyCt As UShort = 8                                                         ''key's number
    Public Shared lPresetCt As UInt32 = 100000                                                      'Preset Count
    Public Shared lLifeCt As UInt32 = 0                                                             'OnCount
    Public Shared fCountPSec As Single = 1.0                                                        'Count/Sec
    Public Shared lLifeTime As UInt64 = 0                                                           'LifeTime
    ''' <summary>
    ''' Upper bound 63 gives 64 counters.
    ''' </summary>
    Public Shared lErrCt(63) As UInt32                                                              ''4*16
    Public Shared iErrJudgeCt As UShort = 3
    ''--------------------------电磁阀电压-----------------------------------------------
    Public Shared fSolV As Single = 24                                                              ''电磁阀工作电压
    Public Shared iSolMonV As UShort = 360                                                     '4:6 估算Voltage
    Public Shared fSolMonV As Single = 24                                                           '实测Voltage
    Public Shared iSaftyMode As UShort = 1                                                             'Class C 2：Class D
    ''---------------------------------------------------------------------------------------
    Public Shared strContVer As String = "" ''Controller Version
    Public Shared iContMode As UShort = 1                                                              ''Controller mode 1：Production
    ''' <summary>
    ''' Upper bound 15 gives 16 entries.
    ''' </summary>
    Public Shared MoniErrStBit(15) As Byte
    Public Shared iSwMoniFl As Integer = 0                                                             'Sw&Moni Sel
    Public Shared iErrRunFl As Integer = 0                                                          'Error Run No
    Public Shared iErrStopFl As Integer = 3                                                         'Error Stop No
    Public Shared iStartFl As Integer = 0
    Public Shared fCtPSecMax As Single = 5.0                                                        'On
    Public Shared fCtPSecMin As Single = 0.01                                                       'Off
    Public Shared fSolAMax As Single = 1.1                                                          '*******限制 电磁阀为5A 下的A
    Public Shared iSolSelFl As Integer = 0
    Public Shared fSolNMax As Single = 6                                                           ''N的最大限制
    Public Shared strSolName As String = "CA-174709"                                               ''指定的电磁阀名
    Public Shared fTempLimitW As Single = 2.88                                                     '*******制限温度条件（电装）
    Public Shared fSolTempR As Single = 36                                                         'Sol线圈的温度规格（两种电磁阀）
    Public Shared fDuty As Single = 0.2                                                            'Pwm比  （动作的阀（PWM或反复动作）比）
    Public Shared strSolFileNames() As String = {"CA-174709.csv", "CA-134807.csv", "SDC-S17PH.csv", "CYLINDER.csv"}
    Public Shared strSolFileName As String = ""


    ''' <summary>
    ''' Upper bounds 15 and 1 give a 16 by 2 table; SolErrBit below has the same shape.
    ''' </summary>
    Public Shared MoniErrBit(15, 1) As Byte
    Public Shared SolErrBit(15, 1) As Byte
    ''' <summary>
    ''' &amp;HFF sets all eight bits.
    ''' </summary>
    Public Shared MoniBit As Byte = &HFF
    Public Shared strRx As String = ""
    Public Shared strTx As String = ""
    Public Shared strVer As String = "STS"


End Class

Public Class clsLog

    ''' <summary>
    ''' Set by log_file_name_get and then read by log_write, so a name must be chosen before
    ''' anything is appended.
    ''' </summary>
    Public file_path As String
    ''' <summary>
    ''' Current log file number, kept in the range 0 to 999 by the wrap in log_file_name_get.
    ''' </summary>
    Public file_no As Integer
    Public DirMain As String = "STS"

    Sub New()
    End Sub


    ''' <summary>
    ''' Returns False without writing if another writer still holds Log_Use_Flag after 20 waits of
    ''' 100 ms (about 2 s). Otherwise it returns True, including when an error jumps to l_end.
    ''' </summary>
    Public Function log_write_seq(ByVal str As String)
        Dim c1 As Integer = 0

        On Error GoTo l_end

        While ClsData.Log_Use_Flag = True
            System.Threading.Thread.Sleep(100)
            c1 = c1 + 1
            If c1 = 20 Then
                Return False
            End If
        End While

        ' Claims the shared flag so that other callers wait in the loop above.
        ClsData.Log_Use_Flag = True

        ' Order matters: choosing the file may advance file_no, the pointer then records that
        ' number, and log_write appends to file_path.
        log_file_name_get()
        point_file_write()
        log_write(str)

l_end:

        ' Reached both after success and after any error raised in this method, so the flag is
        ' released either way.
        ClsData.Log_Use_Flag = False

        Return True

    End Function

    ''' <summary>
    ''' Takes file_no from the last non-empty line of point.csv, then sets file_path to that number
    ''' formatted as three digits. Example: 7 gives "...\Log\007.csv".
    ''' </summary>
    Public Function log_file_name_get()
        Dim log_file As String = ""
        Dim stream_read As IO.StreamReader

        On Error GoTo l_end

        ' If point.csv cannot be opened, control jumps to l_end, and file_no and file_path keep
        ' their previous values.
        stream_read = New IO.StreamReader(Make_log_Path & "point.csv")

try_label_1:
        log_file = stream_read.ReadLine()

        ' In VB string comparison Nothing equals "", so the end-of-file Nothing does not reset
        ' file_no.
        If log_file <> "" Then
            file_no = Val(log_file)
        End If

        ' Loops until ReadLine returns Nothing, so only the last line that was read counts.
        If log_file IsNot Nothing Then GoTo try_label_1

        stream_read.Close()

        file_path = Make_log_Path() & Format(file_no, "000") & ".csv"

        If IO.File.Exists(file_path) = True Then
            ' Once the current file grows past 500000 bytes, logging moves to the next number.
            If My.Computer.FileSystem.GetFileInfo(file_path).Length > 500000 Then
                ' Wraps from 999 back to 0, so numbering cycles through 000 to 999.
                If file_no = 999 Then
                    file_no = 0
                Else
                    file_no += 1
                End If

                file_path = Make_log_Path() & Format(file_no, "000") & ".csv"
                If IO.File.Exists(file_path) = True Then
                    ' Deletes the old file that had this number, so the reused file starts empty.
                    IO.File.Delete(file_path)
                End If
            End If
        End If

l_end:

    End Function

    ''' <summary>
    ''' Overwrites point.csv with file_no on a single line. The file is opened before On Error takes
    ''' effect, so a failure to open it is raised to the caller.
    ''' </summary>
    Public Function point_file_write()
        Dim stream_write As New IO.StreamWriter(Make_log_Path & "point.csv")

        On Error GoTo l_end

        stream_write.WriteLine(file_no)

        stream_write.Close()

l_end:
    End Function

    ''' <summary>
    ''' Appends the text, a comma and a timestamp with milliseconds, then ends the line with a
    ''' carriage return only. For example, "SON" becomes "SON,&lt;timestamp&gt;" followed by CR. The
    ''' text is encoded with the Shift-JIS code page 932.
    ''' </summary>
    Public Function log_write(ByVal str As String)
        Dim sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)

        On Error GoTo l_end

        str = str & "," & Format(DateTime.Now, "yyyy/MM/dd_HH:mm:ss.fff") & vbCr

        IO.File.AppendAllText(file_path, str, sjis)

l_end:

    End Function

    ''' <summary>
    ''' Keeps the executable path up to and including the first "\STS" folder and appends "\Log\".
    ''' Example: for "C:\a\STS\bin\x.exe", "\STS\" starts at position 5, Mid takes 5 + 3 = 8
    ''' characters ("C:\a\STS"), and the result is "C:\a\STS\Log\". When "\STS\" is absent, iRet is
    ''' 0 and only the first three characters are kept.
    ''' </summary>
    Public Function Make_log_Path() As String

        Dim iRet As Short = InStr(Application.ExecutablePath, "\STS\")
        Make_log_Path = Mid(Application.ExecutablePath, 1, iRet + Len("STS")) & "\Log\"

    End Function

    ''' <summary>
    ''' Creates the Log folder and a point.csv holding 0 when they are missing, so that
    ''' log_file_name_get has a pointer to read. Returns False if any step throws.
    ''' </summary>
    Function DirectryEntry() As Boolean
        Try
            If Not System.IO.Directory.Exists(Make_log_Path) Then
                System.IO.Directory.CreateDirectory(Make_log_Path)
            End If

            If Not System.IO.File.Exists(Make_log_Path & "point.csv") Then
                file_no = 0
                point_file_write()
            End If

            Return True

        Catch ex As Exception

            Return False

        End Try
    End Function
End Class
