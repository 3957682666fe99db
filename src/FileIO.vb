' Reads and writes the tester's comma-separated text files: the settings file, the solenoid table,
' the strike-frequency table, and timestamped CSV logs in a DATA folder next to the executable.
' Every write goes through DataWrite, which either overwrites or appends one string and then
' closes the file again. Each reader checks the first field of the first line for a tag, then
' parses key,value lines into shared settings variables until it reaches a line whose first field
' is blank. Readers return a message string when they fail; writers return False. FileCheck must
' run before logging because it sets DirectryName and SaveFileName.
Imports System.IO          'StreamWriter, StreamReader
Imports System.Text        'Encoding

Public Class FileIo
    ''' <summary>
    ''' SaveFileName is set by FileCheck, and DirectryName is replaced by DirectoriMake with a path
    ''' that ends in a backslash.
    ''' </summary>
    Public SaveFileName As String
    Public DirectryName As String = ""
    Public strTime As String

    Public Sub Initialize()
    End Sub

    ''' <summary>
    ''' Returns True when the folder already exists or has just been created, and returns False only
    ''' if the check or the creation throws.
    ''' </summary>
    Public Function DirectryMake(ByRef FolderName As String) As Boolean                 'フォルダー作成
        Try
            If Directory.Exists(FolderName) = False Then                    'フォルダーあるか確認
                Directory.CreateDirectory(FolderName)                       'フォルダー作成
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Always targets DATA under the startup path and stores that path in DirectryName as a side
    ''' effect, so FileCheck can append a file name directly.
    ''' </summary>
    Public Function DirectoriMake() As Boolean        'Folder make
        Try
            DirectryName = Application.StartupPath & "\DATA\"
            If Directory.Exists(DirectryName) = False Then
                Directory.CreateDirectory(DirectryName)
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Writes str as the first line only when the file is absent, so an existing file keeps its
    ''' header; strTime is refreshed in both cases.
    ''' </summary>
    Public Function FileMake(ByRef FileName As String, ByVal str As String) As Boolean
        Try
            If File.Exists(FileName) = False Then      'file make
                If DataWrite(FileName, str & vbCrLf, 1) = False Then Return False
            End If
            strTime = TimeString()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    Public Function FileCheck() As Boolean
        Dim d As DateTime = DateTime.Now            'test flag
        If DirectoriMake() = True Then   'checking of Floder
            ' The name is taken from the clock to the second, so a call at 14:05:09 gives a name
            ' ending in 140509.csv; two calls in the same second get the same name and reuse the
            ' file.
            SaveFileName = DirectryName & d.ToString("yyyyMMddHHmmss") & ".csv"  'csv file name 
        Else
            Return False
        End If
        Try
            If File.Exists(SaveFileName) = False Then      'converting file checking
                ' A new log starts with just a line break.
                If DataWrite(SaveFileName, vbCrLf, 1) = False Then Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' An fl of 1 creates or truncates the file, and any other value appends to it. Both modes use
    ''' the system default ANSI encoding, which the readers must match so that the Japanese keys
    ''' survive the round trip.
    ''' </summary>
    Public Function DataWrite(ByVal sName As String, ByVal str As String, ByVal fl As Integer) As Boolean
        Try
            If fl = 1 Then
                Dim sw_1 As IO.StreamWriter = New IO.StreamWriter(sName, False, System.Text.Encoding.Default)
                sw_1.Write(str)
                sw_1.Close()
            Else
                Dim sw_1 As IO.StreamWriter = New IO.StreamWriter(sName, True, System.Text.Encoding.Default)
                sw_1.Write(str)
                sw_1.Close()
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    Public Function TimeString() As String
        Return DateTime.Now.ToString("HH:mm:ss")
    End Function
    ''' <summary>
    ''' The comma inside this string makes the date and the time fill two CSV columns.
    ''' </summary>
    Public Function DateTimeString() As String
        Return DateTime.Now.ToString("yyyy/MM/dd,HH:mm:ss")
    End Function
    Public Function FileDataRead(ByVal FileName As String) As String
        FileDataRead = ""
        Dim strData() As String
        ' The reader is opened before the Try, so a missing or locked file throws to the caller
        ' instead of producing a message.
        Dim sr As New System.IO.StreamReader(FileName, System.Text.Encoding.Default)
        Try
            ' Only the first field is compared, because SettingDataSave writes "STS, " followed by
            ' the version.
            strData = Split(sr.ReadLine, ",")
            If strData(0) = "STS" Then
                ' Keys may appear in any order, and unmatched lines such as the saved timestamp
                ' are skipped. At end of file ReadLine gives Nothing, which Split turns into one
                ' blank field, so the loop also ends there.
                Do
                    strData = Split(sr.ReadLine, ",")
                    If strData(0) = "試験回数" Then
                        ' A negative or non-numeric count throws, which ends parsing with "異常終了";
                        ' values parsed before that point stay assigned.
                        lPresetCt = Convert.ToUInt32(strData(1))
                    ElseIf strData(0) = "キー数" Then
                        iKeyCt = Convert.ToUInt16(strData(1))
                    ElseIf strData(0) = "Sol選択" Then
                        iSolSelFl = Convert.ToInt16(strData(1))
                    ElseIf strData(0) = "Sol抵抗値" Then
                        fSolR = Convert.ToSingle(strData(1))
                    ElseIf strData(0) = "Sol押し圧力" Then
                        fSolN = Convert.ToSingle(strData(1))
                    ElseIf strData(0) = "Sol_mA" Then
                        fSolA = Convert.ToSingle(strData(1))
                    ElseIf strData(0) = "SolOnTime" Then
                        fSolOnTime = Convert.ToSingle(strData(1))
                    ElseIf strData(0) = "SolCycleTime" Then
                        fSolCyTime = Convert.ToSingle(strData(1))
                    ElseIf strData(0) = "打鍵頻度" Then
                        fCountPSec = Convert.ToSingle(strData(1))
                    ElseIf strData(0) = "SolOffMinTime" Then
                        fSolOffMin = Convert.ToSingle(strData(1))
                    ElseIf strData(0) = "打鍵モード" Then
                        iMultKeyMode = Convert.ToInt16(strData(1))
                    ElseIf strData(0) = "スイッチモニタモード" Then
                        iSwMoniFl = Convert.ToInt16(strData(1))
                    ElseIf strData(0) = "モニタ動作モード" Then
                        iErrRunFl = Convert.ToInt16(strData(1))
                    ElseIf strData(0) = "エラー停止モード" Then
                        ' SettingDataSave writes it as two hex digits.
                        iErrStopFl = Convert.ToInt16(strData(1), 16)
                    ElseIf strData(0) = "ソレノイドモニタビット" Then
                        ' Val skips the leading space and reads the &h prefix, so " &h1F" gives
                        ' 31; anything above 255 overflows Convert.ToByte.
                        MoniBit = Convert.ToByte(Val(strData(1)))
                    ElseIf strData(0) = "" Then
                        Exit Do
                    End If
                Loop
            Else
                FileDataRead = "対象のファイルでありません。"
            End If
        Catch ex As Exception
            FileDataRead = "異常終了"
        End Try
        sr.Close()                                          'close
    End Function
    Public Function SolDataRead(ByVal FileName As String) As String
        SolDataRead = ""
        Dim strData() As String
        Dim i As Integer = 0        '0-DIM変更時に使用
        Dim j As Integer = 0        '0-DIM変更時に使用
        Try
            ' Here the open is inside the outer Try, so an open failure returns its own message
            ' instead of throwing.
            Dim sr As New System.IO.StreamReader(FileName, System.Text.Encoding.Default)
            Try
                strData = Split(sr.ReadLine, ",")
                If strData(0) = "STSソレノイドテーブル" Then   '//file ver
                    ' The table is reset on every read to 2 rows by 1 column. Row 0 holds pressure
                    ' and row 1 holds current, so nothing from an earlier read is kept.
                    ReDim CaSol(1, 0)
                    Do
                        strData = Split(sr.ReadLine, ",")
                        If strData(0) = "型名" Then
                            strSolName = strData(1)                            'solenoid model name  
                        ElseIf strData(0) = "抵抗値" Then                                       'solenoid resistance
                            fSolR = Convert.ToSingle(strData(1))
                            ' This scales the resistance by 339.5/254.5, so a value of 10 gives
                            ' about 13.34.
                            fSolTempR = fSolR * 339.5 / 254.5                                   '//high temp solenoid resistance
                        ElseIf strData(0) = "温度上昇計数" Then                                  '//high temp solenoid count
                            fTempLimitW = Convert.ToSingle(strData(1))
                        ElseIf strData(0) = "電流[A]" Then                                      '//mA data
                            ' Here i steps over the values after the key, and the table is widened
                            ' one column at a time. ReDim Preserve may resize only the last
                            ' dimension, which is the column dimension here.
                            For i = 0 To UBound(strData) - 1
                                Try
                                    If i >= CaSol.GetLength(1) Then    'データサイズ外再設定
                                        ReDim Preserve CaSol(1, i)
                                    End If
                                Catch ex As Exception
                                End Try
                                ' A trailing comma gives a blank field, which stores 0 and ends
                                ' the row. For "電流[A],0.1,0.2," the fields are 0.1, then 0.2, then
                                ' a blank field stored as 0 in column 2.
                                If strData(i + 1) = "" Then
                                    CaSol(1, i) = 0
                                    Exit For
                                Else
                                    CaSol(1, i) = Convert.ToSingle(strData(i + 1))            '//MA param
                                End If
                            Next
                        ElseIf strData(0) = "圧力[N]" Then                                      '//press data
                            ' The pressure row shares its columns with the current row, so the
                            ' longer row sets the width and the shorter row's extra cells stay 0.
                            For j = 0 To UBound(strData) - 1
                                Try
                                    If j >= CaSol.GetLength(1) Then    'データサイズ外再設定
                                        ReDim Preserve CaSol(1, j)
                                    End If
                                Catch ex As Exception
                                End Try
                                If strData(j + 1) = "" Then
                                    CaSol(0, j) = 0
                                    Exit For
                                Else
                                    CaSol(0, j) = Convert.ToSingle(strData(j + 1))            '//press param
                                End If
                            Next
                        ElseIf strData(0) = "" Then
                            Exit Do
                        End If
                    Loop
                Else
                    SolDataRead = "対象のファイルでありません。"
                End If
            Catch ex As Exception
                SolDataRead = "異常終了"
            End Try
            sr.Close()
        Catch ex As Exception
            SolDataRead = "ファイルオープン異常終了"
        End Try
    End Function
    ''' <summary>
    ''' The first write truncates the file and every later line is appended through a fresh open. A
    ''' failure returns False at once and leaves only the lines written so far.
    ''' </summary>
    Public Function SettingDataSave(ByVal FileName As String) As Boolean
        Dim str As String = ""
        Dim frmSetting As Form2 = My.Forms.Form2
        str = "STS, " & strVer & vbCrLf             'File ID
        If DataWrite(FileName, str, 1) = False Then Return False
        ' The hh format is 12-hour with no AM/PM marker; FileDataRead skips this line.
        str = Now.ToString("yyyy/MM/dd hh:mm:ss") & vbCrLf      'New Time
        If DataWrite(FileName, str, 0) = False Then Return False
        str = "試験回数," & lPresetCt.ToString & vbCrLf               'life test count data
        If DataWrite(FileName, str, 0) = False Then Return False
        str = "キー数," & iKeyCt.ToString & vbCrLf                   'key count data
        If DataWrite(FileName, str, 0) = False Then Return False
        str = "Sol選択," & iSolSelFl.ToString & vbCrLf               'solenoid select data
        If DataWrite(FileName, str, 0) = False Then Return False
        str = "Sol抵抗値," & fSolR.ToString & vbCrLf
        If DataWrite(FileName, str, 0) = False Then Return False
        ' One decimal place is kept, so 1.234 is saved as "1.2" and reloads as 1.2.
        str = "Sol押し圧力," & fSolN.ToString("0.0") & vbCrLf
        If DataWrite(FileName, str, 0) = False Then Return False
        str = "Sol_mA," & fSolA.ToString("0.000") & vbCrLf
        If DataWrite(FileName, str, 0) = False Then Return False
        str = "SolOnTime," & fSolOnTime.ToString("0.000") & vbCrLf
        If DataWrite(FileName, str, 0) = False Then Return False
        str = "SolCycleTime," & fSolCyTime.ToString("0.000") & vbCrLf
        If DataWrite(FileName, str, 0) = False Then Return False
        str = "打鍵頻度," & fCountPSec.ToString("0.000") & vbCrLf
        If DataWrite(FileName, str, 0) = False Then Return False
        str = "SolOffMinTime," & fSolOffMin.ToString("0.000") & vbCrLf
        If DataWrite(FileName, str, 0) = False Then Return False
        str = "打鍵モード," & iMultKeyMode.ToString & vbCrLf
        If DataWrite(FileName, str, 0) = False Then Return False
        str = "スイッチモニタモード," & iSwMoniFl.ToString & vbCrLf
        If DataWrite(FileName, str, 0) = False Then Return False
        str = "モニタ動作モード," & iErrRunFl.ToString & vbCrLf
        If DataWrite(FileName, str, 0) = False Then Return False
        ' The value is written as hex, so 10 becomes "0A", and FileDataRead parses it back in base
        ' 16.
        str = "エラー停止モード," & iErrStopFl.ToString("X2") & vbCrLf
        If DataWrite(FileName, str, 0) = False Then Return False
        str = "ソレノイドモニタビット"
        ' The space and the &h prefix are read back through Val.
        str &= ", &h" & MoniBit.ToString("X2")
        str &= vbCrLf                       'monitor bit data
        If DataWrite(FileName, str, 0) = False Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Expects the tag 打鍵頻度表 on the first line, skips the second line, and then reads rows of five
    ''' fields into SolSet by row index until the end of the file or a row with a blank first field.
    ''' </summary>
    Public Function SolSetJob(ByVal FileName As String) As String
        SolSetJob = ""
        Dim strData() As String
        Dim i As Integer = 0
        Try
            Dim sr As New System.IO.StreamReader(FileName, System.Text.Encoding.Default)
            Try
                strData = Split(sr.ReadLine, ",")               'ファイル指定名
                If strData(0) = "打鍵頻度表" Then
                    If strData(1) = "V1.00" Then
                    End If
                    strData = Split(sr.ReadLine, ",")           'ファイル読みとばし
                    While sr.EndOfStream = False
                        strData = Split(sr.ReadLine, ",")
                        If strData(0) = "" Then Exit While
                        ' The array grows by one slot only when the row index passes its end, and
                        ' a slot that already holds an object is left unchanged, so reloading does
                        ' not overwrite rows that were loaded before. SolSet must already exist,
                        ' otherwise reading Length throws and the result is "異常終了".
                        If i >= SolSet.Length Then
                            ReDim Preserve SolSet(i)
                            ' The first four fields are parsed as Single and the fifth as Int32,
                            ' and any bad field throws and stops the load.
                            SolSet(i) = New ClsSolSet(Convert.ToSingle(strData(0)), Convert.ToSingle(strData(1)), Convert.ToSingle(strData(2)), Convert.ToSingle(strData(3)), Convert.ToInt32(strData(4)))
                        ElseIf IsNothing(SolSet(i)) = True Then
                            SolSet(i) = New ClsSolSet(Convert.ToSingle(strData(0)), Convert.ToSingle(strData(1)), Convert.ToSingle(strData(2)), Convert.ToSingle(strData(3)), Convert.ToInt32(strData(4)))
                        End If
                        i = i + 1
                    End While
                Else
                    SolSetJob = "対象のファイルでありません。"
                End If
            Catch ex As Exception
                SolSetJob = "異常終了"
            End Try
            sr.Close()
        Catch ex As Exception
            SolSetJob = "ファイルオープン異常終了"
        End Try
    End Function
    Public Class clsLineData
        Public strTime As String
    End Class
End Class
