Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Jobs 3, 4, 11 and 13 without a tester: the settings dialog, the monitor bits, the rate and
''' solenoid tables, the settings file, and the rules they rest on.
''' </summary>
Public Class SettingsTests
    Implements IDisposable

    ''' <summary>
    ''' Application folder with a trailing backslash; the table paths below are built on it, and the
    ''' file test expects the loaded folder to end up equal to it.
    ''' </summary>
    Private ReadOnly Dir As String = Application.StartupPath & "\"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from freshly read rate and
    ''' solenoid tables; this matters because one test overwrites ClsData.CaSol.
    ''' </summary>
    Public Sub New()
        ReloadTables()
    End Sub

    ''' <summary>
    ''' All tests share ClsData and module flags and run one at a time, so each test puts back fixed
    ''' counts, rate, current, monitor mask and status, and clears both error arrays so lamp colours
    ''' cannot carry into the next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ClsData.lPresetCt = 100000 : ClsData.iKeyCt = 8 : ClsData.fCountPSec = 1.0 : ClsData.fSolA = 0.3
        ClsData.iSwMoniFl = 0 : ClsData.MoniBit = &HFF : ClsData.iStartFl = 0 : ClsData.iStsStatus = -1
        Array.Clear(ClsData.SolErrBit, 0, ClsData.SolErrBit.Length)
        Array.Clear(ClsData.MoniErrBit, 0, ClsData.MoniErrBit.Length)
        SettingFl = 0
    End Sub

    '打鍵頻度表とソレノイドテーブルを読み直す
    Private Sub ReloadTables()
        ' SolSet is emptied first so the rate table is read into an empty array; both reads must
        ' return an empty message for the tests to go on.
        SolSet = {}
        Dim fio As New FileIo
        Assert.Equal("", fio.SolSetJob(Dir & "sys\打鍵頻度表.csv"))
        Assert.Equal("", fio.SolDataRead(Dir & "SOL\CA-174709.csv"))
    End Sub

    Private Shared Sub Pump()
        ' Lets the newly shown form handle its pending messages, such as Load, before the test
        ' sets its controls.
        Application.DoEvents()
    End Sub

    ' Job 3: the dialog opened and closed writes its values into ClsData.
    <Fact>
    Public Sub SettingsDialogWritesClsDataOnClose()
        Dim frm As New Form2()
        frm.Show()
        Pump()
        ' The values are set while the form is open; only Close copies them into ClsData.
        frm.NudPreset.Value = 1234
        frm.NudKeyCt.Value = 5
        frm.CbHindo.SelectedIndex = 5           '5.0 回/秒
        frm.NudSolA.Value = frm.NudSolA.Maximum
        frm.CbSwMoni.Checked = True
        frm.Close()
        Assert.Equal(1234UI, ClsData.lPresetCt)
        Assert.Equal(5US, ClsData.iKeyCt)
        Assert.Equal(5.0F, ClsData.fCountPSec)
        ' Cycle, on and off times come from the rate-table row for 5.0 per second.
        Assert.Equal(0.2F, ClsData.fSolCyTime)
        Assert.Equal(0.04F, ClsData.fSolOnTime)
        Assert.Equal(0.01F, ClsData.fSolOffTime)
        Assert.Equal(1, ClsData.iMultKeyMode)
        ' The slider asks for its maximum, but the current limit of the 5.0 row caps it at 0.63 A,
        ' and the force 2.78 is looked up for that capped current.
        Assert.Equal(0.63F, ClsData.fSolA)      '新しい行の電流制限で抑えられる
        Assert.Equal(2.78F, ClsData.fSolN)
        Assert.Equal(1, ClsData.iSwMoniFl)
        Assert.Equal(1S, SettingFl)
    End Sub

    ' Job 4: Form3 shows MoniBit and takes it back; the lamp of a cleared channel disappears.
    <Fact>
    Public Sub MonitorBitsRoundTripAndHideLamps()
        ' &HA5 is binary 1010 0101, so channels 0, 2, 5 and 7 start checked and channel 1 does
        ' not.
        ClsData.MoniBit = &HA5
        Dim frm As New Form3()
        frm.Show()
        Pump()
        Assert.True(frm.CBMoni00.Checked)
        Assert.False(frm.CbMoni01.Checked)
        Assert.True(frm.CbMoni07.Checked)
        Assert.False(frm.GroupBox1.Enabled)
        frm.CBMoni00.Checked = False
        frm.CbMoni01.Checked = True
        frm.Close()
        ' Clearing bit 0 and setting bit 1 turns 1010 0101 into 1010 0110, which is &HA6.
        Assert.Equal(CByte(&HA6), ClsData.MoniBit)

        ' Lamps 1 to 8 are solenoids and 9 to 16 are switches, so lamps 1 and 9 belong to the
        ' cleared channel 1 and lamp 2 to the now set channel 2.
        Dim main As Form1 = ShownLamps()
        main.SolDisplay()
        Assert.False(Lamp(main, 1).Visible)      'チャンネル1 ソレノイド
        Assert.False(Lamp(main, 9).Visible)      'チャンネル1 スイッチ
        Assert.True(Lamp(main, 2).Visible)
    End Sub

    ' Job 11: the shipped rate table picks the next row up, or the last row above the table.
    <Fact>
    Public Sub RateTablePicksNextRowUp()
        Dim main As New Form1()
        ' 2.2 lies between rows, so the row above it, 2.5 per second, is taken and the rate itself
        ' is rounded up to 2.5.
        ClsData.fCountPSec = 2.2
        main.SolCtPSecToPara()
        Assert.Equal(2.5F, ClsData.fCountPSec)
        Assert.Equal(0.4F, ClsData.fSolCyTime)
        Assert.Equal(0.05F, ClsData.fSolOnTime)
        Assert.Equal(0.05F, ClsData.fSolOffTime)
        ' 9 is above the top row, so the last row, 5.0 per second, is used.
        ClsData.fCountPSec = 9
        main.SolCtPSecToPara()
        Assert.Equal(5.0F, ClsData.fCountPSec)
        Assert.Equal(0.2F, ClsData.fSolCyTime)
    End Sub

    ' Job 11: the shipped solenoid table gives the force by interpolation and the current limit.
    <Fact>
    Public Sub SolenoidTableGivesForceAndLimit()
        Dim calc As New CalcSub()
        ' 0.25 A falls between two table currents, and the force 0.7 is interpolated between them.
        ClsData.fSolA = 0.25
        calc.SolAToN()
        Assert.Equal(0.7F, ClsData.fSolN)
        ClsData.fCountPSec = 5
        ' The on time and cycle for 5 per second set the current limit that SolACheck applies, so
        ' 0.8 A is brought down to 0.63.
        Call New Form1().SolCtPSecToPara()       'on 0.04 / cycle 0.2
        ClsData.fSolA = 0.8
        calc.SolACheck()
        Assert.Equal(0.63F, ClsData.fSolAMax)
        Assert.Equal(0.63F, ClsData.fSolA)

        ' ReDim without Preserve discards the loaded table. Currents 0.1 to 0.8 go in row 1 and
        ' forces i squared in row 0. For 0.9 A, past the last current, the last segment from (0.7,
        ' 36) to (0.8, 49) rises 130 per amp, giving 49 + 13 = 62.
        ReDim ClsData.CaSol(13, 7)              '宣言どおりの 14 行 8 列: 最後の区間から外挿する
        For i As Integer = 0 To 7
            ClsData.CaSol(1, i) = (i + 1) / 10
            ClsData.CaSol(0, i) = i * i
        Next
        ClsData.fSolA = 0.9
        calc.SolAToN()
        Assert.Equal(62.0F, ClsData.fSolN)
    End Sub

    ' Job 13: ファイル保存 writes the dialog's values; ファイル読込 puts them back into the dialog and
    ' ClsData and keeps the folder; a file that isn't a settings file changes nothing.
    <Fact>
    Public Sub SettingsFileSavesAndLoadsBack()
        Dim strFile As String = Path.Combine(Application.StartupPath, "設定.csv")
        ' Any file left from an earlier run is removed, so the save must create it.
        File.Delete(strFile)
        Dim frm As New Form2()
        frm.Show()
        Pump()
        frm.NudPreset.Value = 2345
        frm.NudKeyCt.Value = 3
        frm.CbHindo.SelectedIndex = 2           '2.5 回/秒
        frm.CbSwMoni.Checked = True
        ' The folder starts at sys\, so the final check shows that the load replaced it with the
        ' folder of the chosen file.
        STS.My.MyProject.Forms.Form1.File_.DirectryName = Dir & "sys\"    '[Folder] CSV から始める
        Assert.Equal("", Pick(frm.BtFileSave, strFile))
        ' Both the dialog and ClsData are changed away from the saved values, so only the load can
        ' bring them back.
        frm.NudPreset.Value = 10
        frm.CbHindo.SelectedIndex = 0
        ClsData.lPresetCt = 10 : ClsData.iKeyCt = 8 : ClsData.fCountPSec = 1.0 : ClsData.iSwMoniFl = 0
        Assert.Equal("", Pick(frm.BtFileRead, strFile))
        Assert.Equal(2345D, frm.NudPreset.Value)
        Assert.Equal(3D, frm.NudKeyCt.Value)
        Assert.Equal(2, frm.CbHindo.SelectedIndex)
        Assert.True(frm.CbSwMoni.Checked)
        Assert.Equal(2345UI, ClsData.lPresetCt)
        Assert.Equal(3US, ClsData.iKeyCt)
        ' Index 2 is the 2.5 per second row, whose cycle is 0.4.
        Assert.Equal(0.4F, ClsData.fSolCyTime)
        Assert.Equal(Dir, STS.My.MyProject.Forms.Form1.File_.DirectryName)

        ' 77 marks the stored preset. Reading the rate table is rejected with a message and leaves
        ' the stored rate 2.5 as it was, and the dialog ends up showing ClsData's 77.
        ClsData.lPresetCt = 77
        Assert.Equal("対象のファイルでありません。", Pick(frm.BtFileRead, Path.Combine(Application.StartupPath, "sys", "打鍵頻度表.csv")))
        Assert.Equal(77UI, ClsData.lPresetCt)
        Assert.Equal(2.5F, ClsData.fCountPSec)
        Assert.Equal(77D, frm.NudPreset.Value)
        frm.Close()
        ' The folder and the file are reset because they outlive the test.
        STS.My.MyProject.Forms.Form1.File_.DirectryName = ""
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub ChecksumMarksAGoodFrameAndRejectsAChangedOne()
        Dim com As New COMPort()
        Dim tx As String = "SST?"
        ' BccSet appends two checksum characters in place and returns the new length, here 4 + 2 =
        ' 6.
        Assert.Equal(6, com.BccSet(tx))
        Assert.Equal("SST?39", tx)
        Dim rx As String = "AKCT008"
        com.BccSet(rx)
        Assert.Equal(1, com.BccCheck(rx))
        ' Changing a single digit after the checksum is set makes BccCheck return 0 instead of 1.
        Assert.Equal(0, com.BccCheck(rx.Replace("8", "9")))
    End Sub

    <Fact>
    Public Sub UnsolicitedStatusFrameUpdatesStatusAndStartFlag()
        Dim com As New COMPort()
        Dim frame As String = "ASTM"
        com.BccSet(frame)
        ' With no command text held in MoniStr, the status frame arrives unsolicited.
        MoniStr = ""
        Feed(com, frame)
        Assert.Equal(4, ClsData.iStsStatus)
        Assert.Equal(1, ClsData.iStartFl)
    End Sub

    <Fact>
    Public Sub ReplyWithBadChecksumIsNotTakenAndTheNextOneIs()
        Dim com As New COMPort()
        Dim bad As String = "ARCT00000005"
        Dim good As String = "ARCT00000007"
        com.BccSet(good)
        ' MoniStr holds the sent query, so frames are taken as its reply. The first frame carries
        ' a wrong checksum "00": it is left in strRx, but the wait flag stays 0, and only the
        ' properly checked frame sets it.
        MoniStr = "SRCT?7B"
        RcvOkFl = 0
        Feed(com, bad & "00")
        Assert.Equal(0, RcvOkFl)                        'RcvWait は取らない
        Assert.Equal(0, com.BccCheck(ClsData.strRx))    'RsSendReceive は取らずに再送する
        Feed(com, good)
        MoniStr = ""
        Assert.Equal(1, RcvOkFl)
        Assert.Equal(good, ClsData.strRx)
        Assert.Equal(1, com.BccCheck(ClsData.strRx))
    End Sub

    <Fact>
    Public Sub LampColoursShowSolenoidAndSwitchErrors()
        Dim main As Form1 = ShownLamps()
        ' Switch monitoring is turned on so switch errors are coloured. Bit n of an error byte is
        ' channel n + 1, and column 0 of MoniErrBit is the ON error (red) while column 1 is the
        ' OFF error (orange).
        ClsData.iSwMoniFl = 1
        ClsData.SolErrBit(0, 0) = &H1           'チャンネル1 ソレノイド
        ClsData.MoniErrBit(0, 0) = &H2          'チャンネル2 スイッチON
        ClsData.MoniErrBit(0, 1) = &H4          'チャンネル3 スイッチOFF
        main.SolDisplay()
        Assert.Equal(Color.Black, Lamp(main, 1).ForeColor)
        Assert.Equal(Color.Red, Lamp(main, 10).ForeColor)
        Assert.Equal(Color.Orange, Lamp(main, 11).ForeColor)
        ' Channels without an error stay yellow-green.
        Assert.Equal(Color.YellowGreen, Lamp(main, 4).ForeColor)
        Assert.Equal(Color.YellowGreen, Lamp(main, 12).ForeColor)
    End Sub

    <Fact>
    Public Sub StatusTextFollowsRunPresetAndErrorStop()
        Dim main As New Form1()
        ' While the start flag is set the text reads running; once it is cleared the text follows
        ' iStsStatus.
        ClsData.iStartFl = 1
        main.DispStatus()
        Assert.EndsWith("動作中", main.LbStatus.Text)
        ClsData.iStartFl = 0
        ClsData.iStsStatus = StsStatus.StoTimeOut
        main.DispStatus()
        Assert.EndsWith("指定回数　停止", main.LbStatus.Text)
        ClsData.iStsStatus = StsStatus.StsErrStop
        main.DispStatus()
        Assert.EndsWith("エラー発生　停止", main.LbStatus.Text)
    End Sub

    '//ファイル選択 (Mono ではフォーム) にファイル名を入れて答え、出たメッセージを閉じてその文を返す
    Private Shared Function Pick(bt As Button, strFile As String) As String
        Dim strMsg As String = ""
        ' PerformClick opens a modal dialog whose own message loop keeps this Windows Forms timer
        ' ticking, so the tick handler can answer it every 100 ms.
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                    ' A form with a private msgbox_text field is taken as a
                                    ' message box: its text is kept and the box closed. The file
                                    ' form gets the name typed into its editable combo box, and
                                    ' its Save or Open button is pressed.
                                    Dim fText = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                    If fText IsNot Nothing Then
                                        strMsg = fText.GetValue(f)
                                        f.Close()
                                    ElseIf f.GetType().Name = "DialogForm" Then
                                        f.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
                                        f.Controls.OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                                    End If
                                Next
                            End Sub
        tm.Start()
        bt.PerformClick()
        tm.Dispose()
        ' Returns "" when no message box appeared.
        Return strMsg
    End Function

    '//受信データを1バイトずつ、CR まで
    Private Shared Sub Feed(com As COMPort, frame As String)
        ' Each character goes in as its code, and the closing CR ends the frame.
        For Each c As Char In frame & vbCr
            com.RxTextJob(AscW(c))
        Next
    End Sub

    '//ランプ (LbSol01～16) を持つ Form1。ランプ盤を表示中のフォームに移して Visible を読めるようにする
    Private Shared Function ShownLamps() As Form1
        Dim main As New Form1()
        ' IniPara runs before the panel is moved. A control reports Visible as False while its
        ' parent is hidden, so the lamp panel is placed on a shown host form.
        main.IniPara()
        Dim host As New Form()
        host.Controls.Add(main.Panel3)
        host.Show()
        Return main
    End Function

    Private Shared Function Lamp(main As Form1, no As Integer) As Label
        ' The lamp number is formatted to two digits, so 1 looks up "LbSol01".
        Return main.Panel3.Controls("LbSol" & no.ToString("00"))
    End Function

End Class
