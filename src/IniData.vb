' Loads and saves the program's settings in SETTING.ini, in the application's startup folder,
' through the Windows profile string API. Initialize must run first, because it sets MyPath.
' IniComLoad or IniLoad then build IniFileName from MyPath, and IniRead and IniWrite pass
' IniFileName on to IniReadFile and IniWriteFile. IniComLoad fills the sixteen unit records in
' SwComPara, plus ClsCom and the CSV folder, while IniLoad fills ClsData instead. Loads skip blank
' values, "none" and, for most keys, "0", so each target keeps the value it already holds. IniSave
' and IniSaveComSw write the current ClsData, ClsCom and Form1 values back.
Option Strict Off
Option Explicit On

Imports System.Text
Imports STS.mdData

Public Class IniData
    Public iConvertTime As Single
    Public IniPath As String
    Public IniFileName As String
    ''' <summary>
    ''' Startup folder, ending in a backslash once Initialize has run; both load methods prefix it
    ''' to SETTING.ini.
    ''' </summary>
    Private MyPath As String
    Public FileCA174709 As String   '//LCD表示
    Public FileCA134807 As String   '//LCD表示
    Public FileSDCS17PH As String   '//出力画面表示
    Public FileCYLINDER As String   '//出力画面表示
    ''' <summary>
    ''' Declared Auto, so strings are marshalled as Unicode on NT-based Windows and the Japanese
    ''' section and key names pass through unchanged.
    ''' </summary>
    Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    ''' <summary>
    ''' Has no Auto, so Visual Basic marshals these strings as ANSI, in the system code page.
    ''' </summary>
    Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32
    Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Int32, ByVal lpFileName As String) As Int32

    ''' <summary>
    ''' Prepares MyPath, then runs IniComLoad and discards any exception, so startup goes on with
    ''' whatever values were already set.
    ''' </summary>
    Sub Initialize()
        MyPath = System.Windows.Forms.Application.StartupPath
        ' StartupPath usually has no trailing separator, for example C:\App, so one is added to
        ' give C:\App\SETTING.ini.
        If MyPath.EndsWith("\") = False Then
            MyPath = MyPath & "\"
        End If
        Try
            IniComLoad()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Reads sections STS00 to STS15 into SwComPara, then the COM section into ClsCom and the
    ''' Folder section into Form1. Each read overwrites strVal, so every check tests only the latest
    ''' value.
    ''' </summary>
    Sub IniComLoad()
        Dim strVal As String = ""
        Dim iSw As Integer
        Dim DSW As String
        Dim varstr As String() = Nothing


        DSW = ""
        IniFileName = MyPath & "SETTING.ini"

        ' One Try covers the units. A value that fails conversion, such as "abc" or "-1" for an
        ' unsigned field, stops every later key and unit, without reporting an error. The COM and
        ' Folder sections have a Try of their own.
        Try
            '///スイッチモニター台数分 各パラメータ読込
            '//初期化第一引数でアレイの広さが判別できない為処理を一時的に変更　2015/02/13
            ReDim Preserve SwComPara(15)


            ' The ReDim before the loop gives indices 0 to 15 and keeps records from an earlier
            ' load. Only empty slots get a new ClsSwPara, and its constructor defaults survive any
            ' key that is absent or skipped.
            For iSw = 0 To 15
                If IsNothing(SwComPara(iSw)) Then
                    SwComPara(iSw) = New ClsSwPara("")
                End If

                '//DSW設定値の読み込み　2015/02/03
                DSW = "STS" & iSw.ToString("00")
                '//COM
                IniRead(DSW, "COMNo", strVal)
                ' A missing key comes back as an empty string. COMNo, unlike the numeric keys,
                ' accepts "0" as a value.
                If strVal = "" Or strVal = "none" Then
                Else
                    SwComPara(iSw).ComNo = strVal
                End If
                '//SOL名称
                IniRead(DSW, "SOL名称", strVal)
                If strVal = "" Or strVal = "none" Or strVal = "0" Then
                Else
                    SwComPara(iSw).strSolName = strVal
                End If
                '//試験回数
                IniRead(DSW, "試験回数", strVal)
                If strVal = "" Or strVal = "none" Or strVal = "0" Then
                Else
                    SwComPara(iSw).lPresetCt = Convert.ToUInt32(strVal)
                End If

                '//キー数
                IniRead(DSW, "キー数", strVal)
                If strVal = "" Or strVal = "none" Or strVal = "0" Then
                Else
                    SwComPara(iSw).iKeyCt = Convert.ToUInt16(strVal)
                End If

                '//抵抗値
                IniRead(DSW, "Sol_mA", strVal)
                If strVal = "" Or strVal = "none" Or strVal = "0" Then
                Else
                    ' Convert.ToSingle parses with the current culture, so the decimal separator
                    ' in the file must match that culture.
                    SwComPara(iSw).fSolA = Convert.ToSingle(strVal)
                End If


                '//打鍵頻度
                IniRead(DSW, "打鍵頻度", strVal)
                If strVal = "" Or strVal = "none" Or strVal = "0" Then
                Else
                    SwComPara(iSw).fCountPSec = Convert.ToSingle(strVal)
                End If

                '//スイッチモニタモード
                IniRead(DSW, "スイッチモニタモード", strVal)
                If strVal = "" Or strVal = "none" Or strVal = "0" Then
                Else
                    ' iSwMoniFl is Integer, but the value passes through Convert.ToUInt16, so only
                    ' 1 to 65535 is taken here.
                    SwComPara(iSw).iSwMoniFl = Convert.ToUInt16(strVal)
                End If

                '//ソレノイドモニタビット
                IniRead(DSW, "ソレノイドモニタビット", strVal)
                If strVal = "" Or strVal = "none" Or strVal = "0" Then
                Else
                    ' Each comma-separated item is converted and assigned in turn, so MoniBit
                    ' keeps only the last one: "1,2,4" leaves 4. Val reads the &h prefix written
                    ' by the save methods, so "&hFF" gives 255. "&h00" passes the "0" check and
                    ' sets 0. An item above 255 makes Convert.ToByte throw.
                    varstr = Split(strVal, ",")
                    For i As Int16 = 0 To varstr.Length - 1
                        SwComPara(iSw).MoniBit = Convert.ToByte(Val(varstr(i)))
                    Next
                End If

            Next
        Catch ex As Exception
        End Try
        ' String values go into Integer fields of ClsCom, and Option Strict Off converts them
        ' implicitly, so "9600" becomes 9600. Text such as "abc" throws, and every later key is
        ' skipped, including the CSV folder.
        Try

            '///COMパラメータ読込///
            '///COMNo読込
            IniRead("COM", "No", strVal)
            If strVal = "" Or strVal = "none" Then
            Else
                ClsCom.com = strVal
            End If
            '///Bps読込
            IniRead("COM", "Bps", strVal)
            If strVal = "" Or strVal = "none" Or strVal = "0" Then
            Else
                ClsCom.baud_rate = strVal
            End If

            '///ParityBit読込
            IniRead("COM", "ParityBit", strVal)
            If strVal = "" Or strVal = "none" Or strVal = "0" Then
            Else
                ClsCom.parity = strVal
            End If

            '///DataLength読込
            IniRead("COM", "DataLength", strVal)
            If strVal = "" Or strVal = "none" Or strVal = "0" Then
            Else
                ClsCom.datalength = strVal
            End If

            '///StopBit読込
            IniRead("COM", "StopBit", strVal)
            If strVal = "" Or strVal = "none" Or strVal = "0" Then
            Else
                ClsCom.stopbit = strVal
            End If

            '///ReadTimeout読込
            IniRead("COM", "ReadTimeout", strVal)
            If strVal = "" Or strVal = "none" Or strVal = "0" Then
            Else
                ClsCom.ReadTimeout = strVal
            End If

            '///CSV保存フォルダ
            IniRead("Folder", "CSV", strVal)
            If strVal = "" Or strVal = "none" Then
            Else
                Form1.File_.DirectryName = strVal
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads the Folder, COM, STS and SOLENOID sections into Form1, ClsCom and ClsData. With no
    ''' Try, a failed conversion passes its exception to the caller and leaves the later keys
    ''' unread. iSolUnit is set to 1 here rather than read from the file.
    ''' </summary>
    Sub IniLoad()
        Dim strval As String = ""
        '/'/'//初期データーセット
        '///CSV保存フォルダ///
        IniFileName = MyPath & "SETTING.ini"

        IniRead("Folder", "CSV", strval)
        If strval = "" Or strval = "none" Then
        Else
            Form1.File_.DirectryName = strval
        End If

        '///COMパラメータ読込///
        '///COMNo読込
        IniRead("COM", "No", strval)
        If strval = "" Or strval = "none" Then
        Else
            ClsCom.com = strval
        End If
        '///Bps読込
        IniRead("COM", "Bps", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else
            ClsCom.baud_rate = strval
        End If

        '///ParityBit読込
        IniRead("COM", "ParityBit", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else
            ClsCom.parity = strval
        End If

        '///DataLength読込
        IniRead("COM", "DataLength", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else
            ClsCom.datalength = strval
        End If

        '///StopBit読込
        IniRead("COM", "StopBit", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else
            ClsCom.stopbit = strval
        End If

        '///ReadTimeout読込
        IniRead("COM", "ReadTimeout", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else
            ClsCom.ReadTimeout = strval
        End If

        '///ソレノイド制御パネル表示・非表示
        IniRead("STS", "SOL選択パネル", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else
            ClsData.iSolSelDspFl = Convert.ToInt32(strval)
        End If

        '///ソレノイド名称
        IniRead("SOLENOID", "SOL名称", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else
            ClsData.strSolName = strval
        End If

        '// 2013/06/27 追加
        '// ボード数の変更有効

        'ソレノイドのユニット数　初期値1
        ClsData.iSolUnit = 1


        '///試験回数
        IniRead("STS", "試験回数", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else
            ClsData.lPresetCt = Convert.ToUInt32(strval)
        End If

        '///キー数
        IniRead("STS", "キー数", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else
            ClsData.iKeyCt = Convert.ToUInt16(strval)
        End If

        '///抵抗値
        IniRead("STS", "Sol_mA", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else
            ClsData.fSolA = Convert.ToSingle(strval)
        End If

        '///OFF時間adjust入力
        IniRead("STS", "SolOffMinTime", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else

            ClsData.fSolOffMin = Convert.ToSingle(strval)
        End If

        '///打鍵モード
        IniRead("STS", "打鍵モード", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else
            ClsData.iMultKeyMode = Convert.ToUInt16(strval)
        End If

        '///スイッチモニタモード
        IniRead("STS", "スイッチモニタモード", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else
            ClsData.iSwMoniFl = Convert.ToUInt16(strval)
        End If

        '///モニタ動作モード
        IniRead("STS", "モニタ動作モード", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else
            ClsData.iErrRunFl = Convert.ToUInt16(strval)
        End If

        '//ソレノイドモニタビット
        IniRead("STS", "ソレノイドモニタビット", strval)
        If strval = "" Or strval = "none" Or strval = "0" Then
        Else
            Dim varstr As String() = Split(strval, ",")

            ' Only the first comma-separated item is used, whereas IniComLoad keeps the last, so
            ' "&h0F,&hF0" gives 15 here.
            ClsData.MoniBit = Convert.ToByte(Val(varstr(0)))

        End If

    End Sub

    ''' <summary>
    ''' Saves the current ClsData values into one unit section, plus the COM section. Title and
    ''' Folder are written before the Try, so they are stored even if a later step throws.
    ''' </summary>
    Public Sub IniSaveComSw()
        Dim val_str As String = ""
        IniWrite("Title", "Ver", Form1.Text)
        IniWrite("Folder", "CSV", Form1.File_.DirectryName)
        Try
            ' And 15 keeps the low four bits, so the section always falls in STS00 to STS15, the
            ' range IniComLoad reads; an iSolDSW of 18 writes STS02.
            Dim strSec As String = "STS" & (iSolDSW And 15).ToString("00")
            '//DSW設定値の書き込み　2015/02/03
            IniWrite(strSec, "COMNo", ClsCom.com)
            IniWrite(strSec, "試験回数", ClsData.lPresetCt.ToString)
            IniWrite(strSec, "キー数", ClsData.iKeyCt.ToString)
            ' Written with three decimals in the current culture, so 0.3 is stored as "0.300",
            ' which the loads parse back with Convert.ToSingle.
            IniWrite(strSec, "Sol_mA", ClsData.fSolA.ToString("0.000"))
            IniWrite(strSec, "打鍵頻度", ClsData.fCountPSec.ToString("0.0"))
            IniWrite(strSec, "打鍵モード", ClsData.iMultKeyMode.ToString)
            IniWrite(strSec, "スイッチモニタモード", ClsData.iSwMoniFl.ToString)
            ' Stored as &h plus two hex digits, so 255 becomes "&hFF"; the loads turn it back into
            ' a number with Val.
            val_str = "&h" & ClsData.MoniBit.ToString("X2")
            IniWrite(strSec, "ソレノイドモニタビット", val_str)
            IniWrite(strSec, "SOL選択", ClsData.iSolSelFl.ToString)
            IniWrite(strSec, "SOL名称", ClsData.strSolName)
            ' InterLockFl is converted to text implicitly. Neither load method reads this key or
            ' SOL選択 back.
            IniWrite(strSec, "焼損防止モード", ClsData.InterLockFl)

            '///COMNo
            IniWrite("COM", "No", ClsCom.com)
            '///Bps
            IniWrite("COM", "Bps", ClsCom.baud_rate)
            '///ParityBit
            IniWrite("COM", "ParityBit", ClsCom.parity.ToString())
            '///DataLength
            IniWrite("COM", "DataLength", ClsCom.datalength.ToString())
            '///StopBit
            IniWrite("COM", "StopBit", ClsCom.stopbit.ToString())
            '///ReadTimeout
            IniWrite("COM", "ReadTimeout", ClsCom.ReadTimeout.ToString())

        Catch ex As Exception


        End Try


    End Sub
    ''' <summary>
    ''' Writes the Title, Folder, COM, STS and SOLENOID sections from Form1, ClsCom and ClsData.
    ''' Keys such as ボード数, Sol抵抗値 and SolOnTime are written here, but IniLoad does not read them.
    ''' </summary>
    Sub IniSave()
        Dim val_str As String = ""
        IniWrite("Title", "Ver", Form1.Text)
        IniWrite("Folder", "CSV", Form1.File_.DirectryName)
        '///COMNo
        IniWrite("COM", "No", ClsCom.com)
        '///Bps
        IniWrite("COM", "Bps", ClsCom.baud_rate)
        '///ParityBit
        IniWrite("COM", "ParityBit", ClsCom.parity.ToString())
        '///DataLength
        IniWrite("COM", "DataLength", ClsCom.datalength.ToString())
        '///StopBit
        IniWrite("COM", "StopBit", ClsCom.stopbit.ToString())
        '///ReadTimeout
        IniWrite("COM", "ReadTimeout", ClsCom.ReadTimeout.ToString())

        '///ソレノイドパネル表示非表示
        IniWrite("STS", "SOL選択パネル", ClsData.iSolSelDspFl.ToString())
        'ボード数
        IniWrite("STS", "ボード数", ClsData.iSolUnit.ToString())
        '///試験回数
        IniWrite("STS", "試験回数", ClsData.lPresetCt.ToString())
        '///キー数
        IniWrite("STS", "キー数", ClsData.iKeyCt.ToString())
        '///ソレノイド選択
        IniWrite("STS", "Sol選択", ClsData.iSolSelFl.ToString())
        '///抵抗値
        IniWrite("STS", "Sol抵抗値", ClsData.fSolR.ToString())
        '///押し圧力
        IniWrite("STS", "Sol押し圧力", ClsData.fSolN.ToString("0.00"))
        '///抵抗値
        IniWrite("STS", "Sol_mA", ClsData.fSolA.ToString("0.000"))
        '///On時間
        IniWrite("STS", "SolOnTime", ClsData.fSolOnTime.ToString("0.000"))
        '///サイクルタイム
        IniWrite("STS", "SolCycleTime", ClsData.fSolCyTime.ToString("0.000"))
        '///打鍵頻度
        IniWrite("STS", "打鍵頻度", ClsData.fCountPSec.ToString("0.0"))
        '///OFF時間adjust入力
        IniWrite("STS", "SolOffMinTime", ClsData.fSolOffMin.ToString("0.000"))
        '///打鍵モード
        IniWrite("STS", "打鍵モード", ClsData.iMultKeyMode.ToString())
        ''///モニタモード
        IniWrite("STS", "スイッチモニタモード", ClsData.iSwMoniFl.ToString())
        '///モニタ動作モード
        IniWrite("STS", "モニタ動作モード", ClsData.iErrRunFl.ToString())
        '//ソレノイドモニタビット
        val_str = "&h" & ClsData.MoniBit.ToString("X2")
        IniWrite("STS", "ソレノイドモニタビット", val_str)

        IniWrite("SOLENOID", "SOL選択", ClsData.iSolSelFl.ToString())
        '///ソレノイド名称 
        IniWrite("SOLENOID", "SOL名称", ClsData.strSolName)

        '///焼損防止モード
        IniWrite("STS", "焼損防止モード", ClsData.InterLockFl)

    End Sub
    ''' <summary>
    ''' RetVal is ByRef, so the caller's variable is overwritten with the value, or with an empty
    ''' string when the key is missing.
    ''' </summary>
    Sub IniRead(ByVal strSec As String, ByVal strKey As String, ByRef RetVal As String)
        IniReadFile(RetVal, strSec, strKey, IniFileName)
    End Sub
    Sub IniReadFile(ByRef RetVal As String, ByVal strSec As String, ByVal strKey As String, ByVal strFile As String)
        Dim Moji As New StringBuilder(1024)

        RetVal = ""
        GetPrivateProfileString(strSec, strKey, "<none>", Moji, Moji.Capacity, strFile)
        If Moji.ToString <> "<none>" Then
            RetVal = Moji.ToString
        End If
    End Sub
    Function IniReadStr(ByVal strSec As String, ByVal strKey As String) As String
        Dim OutVal As String
        OutVal = ""
        IniReadFile(OutVal, strSec, strKey, IniFileName)

        IniReadStr = OutVal
    End Function
    Sub IniWrite(ByVal strSec As String, ByVal strKey As String, ByVal SetVal As String)
        IniWriteFile(strSec, strKey, SetVal, IniFileName)
    End Sub
    ''' <summary>
    ''' The API creates the file, section or key when it is absent. A Nothing value, passed as a
    ''' null pointer, deletes the key instead. The return code is not checked.
    ''' </summary>
    Sub IniWriteFile(ByVal strSec As String, ByVal strKey As String, ByVal SetVal As String, ByVal strFile As String)
        WritePrivateProfileString(strSec, strKey, SetVal, strFile)
    End Sub
    Public Class clsKoutei
    End Class
End Class
