Imports System.IO
Imports System.Threading

''' <summary>
''' The program as it joins itself - Form1's default instance on its own thread, ClsCont's thread,
''' COMPort - started with SETTING.ini [COM] No naming its port.
''' </summary>
Public Class ProgramRun

    ''' <summary>
    ''' SETTING.ini, the pty links and Tester.exe's working folder all live in this one folder.
    ''' </summary>
    Public Shared ReadOnly Dir As String = Application.StartupPath
    ''' <summary>
    ''' Shared, so the port watcher is started once per process; each SerialHost.Watch call starts
    ''' another endless thread, and a second one would raise DataReceived twice.
    ''' </summary>
    Private Shared Watching As Boolean
    Public Main As Form1

    '//SETTING.ini の [COM] No にポートを書いて起動し、画面が出るまで待つ
    Public Sub Start(comNo As String)
        ' The watcher reads mdData.ComCont on every poll, so it follows the new SerialPort
        ' assigned below without being restarted.
        Watch()
        File.WriteAllText(Path.Combine(Dir, "SETTING.ini"), "[COM]" & vbCrLf & "No=" & comNo & vbCrLf & "[Folder]" & vbCrLf & "CSV=" & Dir & "\" & vbCrLf)
        EndFl = 0                               '前回の終了で立ったまま
        ' Cleared together with EndFl, so each Start begins from the same flag values.
        SeqContFl = 0
        StReadFl = 0
        ComCont = New IO.Ports.SerialPort       '前回の受信ハンドラを持たないポート
        Dim shown As Boolean = False
        ' Form1 runs its own message loop on this STA thread, so the test thread stays free to
        ' wait and to marshal calls in with Ui. MessDiFl is set before Application.Run, that is,
        ' before Form1_Load.
        Dim ui As New Thread(Sub()
                                 Main = STS.My.MyProject.Forms.Form1
                                 Main.MessDiFl = 1
                                 AddHandler Main.Shown, Sub() shown = True       'Form1_Load の後
                                 Application.Run(Main)
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ' Start returns only after Form1_Load is done; a form that never shows throws
        ' TimeoutException after 90 s.
        WaitFor(Function() shown, 90)
    End Sub

    '//mdData.ComCont の受信イベント (一本だけ)
    Public Shared Sub Watch()
        If Not Watching Then SerialHost.SerialHost.Watch()
        Watching = True
    End Sub

    Public Sub Close()
        ' Closing Form1 is what writes SETTING.ini, which the first test reads back; the wait ends
        ' once the form is disposed.
        Ui(Sub() Main.Close())
        WaitFor(Function() Main.IsDisposed, 30)
    End Sub

    Public Sub Ui(job As Action)
        ' Invoke runs the job on Form1's thread and blocks until it ends, so controls and ClsData
        ' are touched on the UI thread.
        Main.Invoke(job)
    End Sub

    Public Function Ui(Of T)(job As Func(Of T)) As T
        Return Main.Invoke(job)
    End Function

    ''' <summary>
    ''' cond is checked before any sleep, so a condition that already holds returns at once;
    ''' otherwise it is polled every 100 ms until the deadline. Until depends on the
    ''' TimeoutException thrown here.
    ''' </summary>
    Public Shared Sub WaitFor(cond As Func(Of Boolean), seconds As Integer)
        Dim tEnd As Date = Date.Now.AddSeconds(seconds)
        Do Until cond()
            If Date.Now > tEnd Then Throw New TimeoutException("wait over " & seconds & " s")
            Thread.Sleep(100)
        Loop
    End Sub

End Class

''' <summary>
''' The program on one end of a pty pair, the tester stand-in on the other.
''' </summary>
Public Class TesterLine
    Inherits ProgramRun
    Implements IDisposable

    ''' <summary>
    ''' The program's end of the pty pair; Plug links the Tester program to tty.tester on the other
    ''' end.
    ''' </summary>
    Public Shared ReadOnly Port As String = Path.Combine(Dir, "tty.sts")
    Public Tester As Process
    Private Cable As Process
    Private ReadOnly Log As New Text.StringBuilder

    ''' <summary>
    ''' Built once by xUnit as the class fixture for SerialLineTests. Plug runs first so the pty
    ''' exists when Form1 opens it.
    ''' </summary>
    Public Sub New()
        Plug()
        Start(Port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program is closed before socat and the Tester program are killed.
        Close()
        Unplug()
    End Sub

    '//ケーブルと試験機
    Public Sub Plug()
        Dim tty As String = Path.Combine(Dir, "tty.tester")
        ' Old links are deleted so that the File.Exists wait below sees only the link made by this
        ' socat.
        File.Delete(Port)
        File.Delete(tty)
        ' socat joins two raw ptys without echo, exposed as the Port and tty.tester symlinks.
        Cable = Process.Start("socat", $"pty,raw,echo=0,link={Port} pty,raw,echo=0,link={tty}")
        WaitFor(Function() File.Exists(tty), 10)
        ' The Tester program is started under mono with its standard input and output redirected:
        ' Operate writes to its input, and each output line goes to Log.
        Tester = New Process With {.StartInfo = New ProcessStartInfo("mono", $"Tester.exe {tty}") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .WorkingDirectory = Dir}}
        ' The handler runs off the test thread, so Log is locked both here and in TesterLog.
        AddHandler Tester.OutputDataReceived, Sub(s, e)
                                                  SyncLock Log
                                                      Log.AppendLine(e.Data)
                                                  End SyncLock
                                              End Sub
        Tester.Start()
        Tester.BeginOutputReadLine()
        ' The Tester program prints "tester on" only after it has opened both streams and started
        ' its threads, so the line is ready for requests once this wait ends.
        WaitFor(Function() TesterLog().Contains("tester on"), 20)
    End Sub

    Public Sub Unplug()
        For Each p As Process In {Tester, Cable}
            p.Kill()
            p.WaitForExit()
        Next
    End Sub

    Public Function TesterLog() As String
        SyncLock Log
            Return Log.ToString()
        End SyncLock
    End Function

    Public Sub Operate(line As String)
        ' Goes to the Tester program's operator input, which takes lines such as "sol 1 on" or "sw
        ' 2 off".
        Tester.StandardInput.WriteLine(line)
    End Sub

    '//試験機へ設定を書込み、カウンタをクリアする (Set と同じ ComAllWr)。回線が再接続中で届かなければやり直す
    Public Sub Settle(preset As UInteger, ctPSec As Single, Optional swMoni As Integer = 0)
        ' The request that proves the preset was written, for example "> SPCT00000008" for preset
        ' 8.
        Dim sent As String = "> SPCT" & preset.ToString("00000000")
        For tries As Integer = 1 To 3
            ' Only log text after mark counts, so lines from earlier tests or tries cannot satisfy
            ' the check.
            Dim mark As Integer = TesterLog().Length
            Ui(Sub()
                   ClsData.lPresetCt = preset
                   ClsData.iKeyCt = 8
                   ClsData.fCountPSec = ctPSec
                   ClsData.iSwMoniFl = swMoni
                   Main.SolCtPSecToPara()
                   Main.ComAllWr()
                   Main.CtClear()
                   Main.AllDisplay()
               End Sub)
            ' A try succeeds when the preset write and the counter clear both reach the tester and
            ' Set and Start are enabled again. Each of the 3 tries gets 10 s before Settle throws.
            Dim done As Func(Of Boolean) = Function() TesterLog().Substring(mark).Contains(sent) AndAlso TesterLog().Substring(mark).Contains("> SRCT00000000") AndAlso
                                                      Ui(Function() Main.BtSet.Enabled AndAlso Main.BtStart.Enabled)
            If Until(done, 10) Then Return
        Next
        Throw New TimeoutException("settings not written")
    End Sub

    '//押して結果を待つ。回線の再接続で要求が落ちたときは、もう一度押す
    Public Sub Click(bt As Button, cond As Func(Of Boolean), Optional seconds As Integer = 10)
        ' Clicks once. If cond fails within the given seconds, it clicks again and waits once
        ' more, so the call can take up to twice the seconds before it throws.
        Ui(Sub() bt.PerformClick())
        If Until(cond, seconds) Then Return
        Ui(Sub() bt.PerformClick())
        WaitFor(cond, seconds)
    End Sub

    ''' <summary>
    ''' Turns WaitFor's TimeoutException into False; any other exception still propagates.
    ''' </summary>
    Public Shared Function Until(cond As Func(Of Boolean), seconds As Integer) As Boolean
        Try
            WaitFor(cond, seconds)
            Return True
        Catch ex As TimeoutException
            Return False
        End Try
    End Function

End Class

''' <summary>
''' One TesterLine is shared by every test here. Each test that runs the tester first calls Settle
''' to set a known preset, rate and counter.
''' </summary>
Public Class SerialLineTests
    Implements IClassFixture(Of TesterLine)

    Private ReadOnly Line As TesterLine

    Public Sub New(line As TesterLine)
        Me.Line = line
    End Sub

    ''' <summary>
    ''' Read through Line on each use, because every Start replaces Main with the new form.
    ''' </summary>
    Private ReadOnly Property Main As Form1
        Get
            Return Line.Main
        End Get
    End Property

    Private Function Status() As String
        Return Line.Ui(Function() Main.LbStatus.Text)
    End Function

    Private Function Lamp(no As Integer) As Label
        ' Lamps are found by name with a two-digit number, so lamp 10 is LbSol10; a missing name
        ' gives Nothing.
        Return Main.Panel3.Controls("LbSol" & no.ToString("00"))
    End Function

    ' Jobs 1, 10 and 13: closing saves (the CSV folder read at the start with it), and the next
    ' start against a fresh tester writes the program's settings to it and shows them.
    <Fact>
    Public Sub StartConnectsAndAFreshTesterGetsTheProgramsSettings()
        ' Closing saves SETTING.ini; the asserts check that the port and the CSV folder written by
        ' Start come back under the keys the save uses.
        Line.Close()
        Assert.Contains("COMNo=" & TesterLine.Port, File.ReadAllText(Path.Combine(ProgramRun.Dir, "SETTING.ini")))
        Assert.Contains("CSV=" & ProgramRun.Dir & "\", File.ReadAllText(Path.Combine(ProgramRun.Dir, "SETTING.ini")))
        ' Killing the Tester program loses the settings it kept. The new one answers APARA0, and
        ' the asserts below check that the program then wrote SWR1 and its own preset.
        Line.Unplug()
        Line.Plug()
        Line.Start(TesterLine.Port)
        ' The log is taken as soon as Start returns, so the writes asserted from it must be done
        ' before Form1 is shown.
        Dim log As String = Line.TesterLog()
        Assert.Contains("< APARA0", log)
        Assert.Contains("> SWR1", log)
        Assert.Contains("> SPCT" & ClsData.lPresetCt.ToString("00000000"), log)
        ProgramRun.WaitFor(Function() Line.Ui(Function() Main.BtOnline.BackColor) = Color.Lime, 10)
        Assert.Equal(ClsData.iKeyCt.ToString(), Main.LbKey.Text)
        Assert.Equal(ClsData.lPresetCt.ToString("#,###,###,##0"), Main.TbCount.Text)
        ' The cycle time goes out in milliseconds as six digits, for example 0.4 s gives "000400".
        Assert.Contains("> SCYT" & (ClsData.fSolCyTime * 1000).ToString("000000"), log)
        Assert.Equal(ClsData.fCountPSec.ToString("0.0"), Main.LbHindo.Text)
        Assert.EndsWith("停止中", Status())
        Assert.True(Lamp(1).Visible)
    End Sub

    ' Job 2: the count and the status follow a run to the preset count.
    <Fact>
    Public Sub FollowsARunToThePresetCount()
        Line.Settle(8, 5.0)
        ' Either status is accepted, because a short run can already have reached the preset by
        ' the time the status is read.
        Line.Click(Main.BtStart, Function() Status().EndsWith("動作中") OrElse Status().EndsWith("指定回数　停止"))
        ProgramRun.WaitFor(Function() Status().EndsWith("指定回数　停止"), 20)
        ProgramRun.WaitFor(Function() Line.Ui(Function() Main.LbTotalCt.Text) = "8", 5)
        Assert.Equal(0, ClsData.iStartFl)
    End Sub

    ' Job 3: Set writes the dialog's values; they read back from the tester.
    <Fact>
    Public Sub SetWritesChangedValuesThatReadBack()
        Line.Settle(1000, 1.0)
        ' BeginInvoke, not Ui, because BtSet opens Form2 modally and Invoke would not return until
        ' the dialog closed.
        Main.BeginInvoke(Sub() Main.BtSet.PerformClick())
        ProgramRun.WaitFor(Function() Application.OpenForms.OfType(Of Form2).Any(), 30)
        Dim dlg As Form2 = Application.OpenForms.OfType(Of Form2).First()
        Line.Ui(Sub()
                    dlg.NudPreset.Value = 4321
                    dlg.NudKeyCt.Value = 6
                    dlg.CbHindo.SelectedIndex = 2           '2.5 回/秒
                    ' Form2 closing runs ParaSet; the waits below then see the values written to
                    ' the tester.
                    dlg.Close()
                End Sub)
        ProgramRun.WaitFor(Function() SettingFl = 0 AndAlso Line.TesterLog().Contains("> SKCT006"), 20)
        Assert.Contains("> SPCT00004321", Line.TesterLog())
        ' 2.5 presses per second is a 0.4 s cycle, so CYT goes out as 000400.
        Assert.Contains("> SCYT000400", Line.TesterLog())
        Line.Ui(Sub()
                    ' ClsData is zeroed first, so the asserts pass only if BtOnline's handler read
                    ' the values back from the tester before Invoke returned.
                    ClsData.lPresetCt = 0
                    ClsData.iKeyCt = 0
                    Main.BtOnline.PerformClick()
                End Sub)
        Assert.Equal(4321UI, ClsData.lPresetCt)
        Assert.Equal(6US, ClsData.iKeyCt)
        Assert.Equal("2.5", Main.LbHindo.Text)
        ' TbCount uses the format #,###,###,##0, so 4321 shows as 4,321.
        Assert.Equal("4,321", Main.TbCount.Text)
    End Sub

    ' Jobs 5 and 6: Start is refused at the preset count; then a run starts and stops.
    <Fact>
    Public Sub StartRefusedAtPresetThenStartAndStop()
        Line.Settle(2, 5.0)
        Line.Click(Main.BtStart, Function() Status().EndsWith("指定回数　停止"), 20)
        ' A Split on "> SRUN0" yields one more piece than there are occurrences, so equal counts
        ' before and after the click mean no run request was sent.
        Dim runs As Integer = Line.TesterLog().Split({"> SRUN0"}, StringSplitOptions.None).Length
        Line.Ui(Sub() Main.BtStart.PerformClick())
        Assert.Equal(runs, Line.TesterLog().Split({"> SRUN0"}, StringSplitOptions.None).Length)

        ' A preset of 1000 keeps the run going for the rest of the test.
        Line.Settle(1000, 5.0)
        Line.Click(Main.BtStart, Function() Status().EndsWith("動作中"))
        ' Or evaluates all four reads; each button has to be disabled while the run lasts.
        Assert.False(Main.BtStart.Enabled Or Main.BtSet.Enabled Or Main.BtClear.Enabled Or Main.BtErrClr.Enabled)
        Dim mark As Integer = Line.TesterLog().Length
        ' mark makes sure the SRUN1 that counts is one sent by this Stop click.
        Line.Click(Main.BtStop, Function() Line.TesterLog().Substring(mark).Contains("> SRUN1") AndAlso Status().EndsWith("停止中"))
        Assert.True(Main.BtStart.Enabled And Main.BtSet.Enabled And Main.BtClear.Enabled)
    End Sub

    ' Job 7: count clear asks, then clears the tester's counter.
    <Fact>
    Public Sub CountClearAsksThenClears()
        Line.Settle(3, 5.0)
        Line.Click(Main.BtStart, Function() Line.Ui(Function() Main.LbTotalCt.Text) = "3", 20)
        ' With MessDiFl at 0 the test expects the confirmation form titled クリア確認, which it then
        ' finds among the open forms; MessDiFl goes back to 1 afterwards.
        Main.MessDiFl = 0
        Main.BeginInvoke(Sub() Main.BtClear.PerformClick())
        ProgramRun.WaitFor(Function() Application.OpenForms.Cast(Of Form).Any(Function(f) f.Text = "クリア確認"), 10)
        Dim ask As Form = Application.OpenForms.Cast(Of Form).First(Function(f) f.Text = "クリア確認")
        ' Setting DialogResult on a modal form closes it, and ShowDialog returns Yes to the clear
        ' handler.
        Line.Ui(Sub() ask.DialogResult = DialogResult.Yes)
        ProgramRun.WaitFor(Function() Line.Ui(Function() Main.LbTotalCt.Text) = "0", 10)
        Main.MessDiFl = 1
        Assert.Contains("> SRCT00000000", Line.TesterLog())
        Assert.Equal(0UI, ClsData.lLifeCt)
    End Sub

    ' Job 8: errors raised at the tester show in the lamps and the status; Error clear clears them.
    <Fact>
    Public Sub OperatorErrorsShowThenErrorClearClearsThem()
        ' swMoni:=1 sets iSwMoniFl, so the switch errors below are raised with switch monitoring
        ' on.
        Line.Settle(1000, 5.0, swMoni:=1)
        Line.Click(Main.BtStart, Function() Status().EndsWith("動作中"))
        ' In the Tester program, each line sets one bit in unit 0's sol or switch error bytes and
        ' moves a running status to E.
        Line.Operate("sol 1 on")
        Line.Operate("sw 2 off")
        Line.Operate("sw 3 on")
        ProgramRun.WaitFor(Function() Status().EndsWith("エラー発生　停止"), 20)
        ProgramRun.WaitFor(Function() Lamp(1).ForeColor = Color.Black AndAlso Lamp(10).ForeColor = Color.Orange AndAlso
                                      Lamp(11).ForeColor = Color.Red, 20)
        ' Error clear has to write SSER00,00,00. Zeroing unit 0's bits is what returns the Tester
        ' program's status from E to stopped.
        Line.Click(Main.BtErrClr, Function() Status().EndsWith("停止中"), 20)
        Assert.Contains("> SSER00,00,00", Line.TesterLog())
        ' Lamp 2, which no error touched, must also be YellowGreen after the clear.
        For Each no As Integer In {1, 2, 10, 11}
            Assert.Equal(Color.YellowGreen, Lamp(no).ForeColor)
        Next
    End Sub

    ' Job 9: the tester goes away and comes back; the COM button reconnects.
    <Fact>
    Public Sub ReconnectAfterTheTesterWentAwayAndCameBack()
        ' Killing socat removes the program's pty; within 30 s the COM button has to turn red.
        Line.Unplug()
        ProgramRun.WaitFor(Function() Line.Ui(Function() Main.BtOnline.BackColor) = Color.Red, 30)
        Line.Plug()
        ' If the first click falls during the line coming back, Click presses COM a second time.
        Line.Click(Main.BtOnline, Function() Line.Ui(Function() Main.BtOnline.BackColor) = Color.Lime)
        Assert.Equal("8", Main.LbKey.Text)
    End Sub

    ' A tester that stops answering leaves the program offline; it comes back by itself.
    <Fact>
    Public Sub TesterThatStopsAnsweringLeavesTheProgramOffline()
        ' SIGSTOP freezes the Tester program while socat keeps the line up, so requests go
        ' unanswered instead of the port disappearing.
        Process.Start("kill", "-STOP " & Line.Tester.Id).WaitForExit()
        ProgramRun.WaitFor(Function() Line.Ui(Function() Main.BtOnline.BackColor) = Color.Red, 30)
        Assert.Equal(0, Main.COM_OBJ.ComOnline)
        Process.Start("kill", "-CONT " & Line.Tester.Id).WaitForExit()
        ' After SIGCONT the button turns back to Lime with no click, so the program reconnects on
        ' its own.
        ProgramRun.WaitFor(Function() Line.Ui(Function() Main.BtOnline.BackColor) = Color.Lime, 30)
    End Sub

End Class

Public Class NoTesterTests

    ' Job 1 without a tester: the port message, and the COM button stays red.
    <Fact>
    Public Sub StartWithoutTesterShowsThePortMessageAndRed()
        Dim seen As Boolean = False
        ' The watcher starts before the program because Start blocks until Form1 is shown. Any
        ' open form carrying the port message, at any time before then, sets seen.
        Dim look As New Thread(Sub()
                                   Do Until seen
                                       seen = Application.OpenForms.Cast(Of Form).Any(
                                           Function(f) f.Controls.Cast(Of Control).Any(Function(c) c.Text = "COM ポートを空けることが出来ません。"))
                                       Thread.Sleep(50)
                                   Loop
                               End Sub) With {.IsBackground = True}
        look.Start()
        Dim run As New ProgramRun()
        ' Nothing in these tests creates tty.none, so opening the port fails.
        run.Start(Path.Combine(ProgramRun.Dir, "tty.none"))
        Assert.True(seen)
        Assert.Equal(Color.Red, run.Main.BtOnline.BackColor)
        run.Close()
    End Sub

End Class

''' <summary>
''' The exchange rules of COMPort and ClsCont.ParaJob on a line whose far end the test answers
''' itself: replies the tester stand-in never gives, and a line that another exchange holds.
''' </summary>
Public Class ExchangeRuleTests
    Implements IDisposable

    Private ReadOnly Cable As Process
    Private ReadOnly Requests As New List(Of String)
    Private Answer As Func(Of String, String)
    Private ReadOnly Com As COMPort = STS.My.MyProject.Forms.Form1.COM_OBJ

    Public Sub New()
        Dim port As String = Path.Combine(ProgramRun.Dir, "tty.raw")
        Dim far As String = Path.Combine(ProgramRun.Dir, "tty.far")
        File.Delete(port)
        File.Delete(far)
        Cable = Process.Start("socat", $"pty,raw,echo=0,link={port} pty,raw,echo=0,link={far}")
        ProgramRun.WaitFor(Function() File.Exists(far), 10)
        ' A 200 ms ReadTimeout keeps the busy-line test short; Dispose sets it back to 1000.
        ClsCom.com = port : ClsCom.baud_rate = 38400 : ClsCom.parity = 0 : ClsCom.datalength = 8 : ClsCom.stopbit = 1 : ClsCom.ReadTimeout = 200
        ComCont = New IO.Ports.SerialPort
        ' The port takes its settings from ClsCom through Get_Com_Setting before it is opened;
        ' Watch supplies DataReceived for it.
        Com.Get_Com_Setting("STS", ComCont)
        ComCont.Open()
        ProgramRun.Watch()
        ' The far end uses separate read and write streams, as the Tester program does.
        Dim rd As New FileStream(far, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Dim wr As New FileStream(far, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        ' Each request ending in CR is recorded and answered with Answer plus CR. Unlike the
        ' Tester program, only CR ends a request here, and Answer must be set before the first
        ' request arrives.
        Dim th As New Thread(Sub()
                                 Dim sb As New Text.StringBuilder
                                 Try
                                     Do
                                         Dim b As Integer = rd.ReadByte()
                                         If b < 0 Then Thread.Sleep(10) : Continue Do
                                         If b <> 13 Then sb.Append(ChrW(b)) : Continue Do
                                         SyncLock Requests
                                             Requests.Add(sb.ToString())
                                         End SyncLock
                                         Dim tx() As Byte = Text.Encoding.ASCII.GetBytes(Answer(sb.ToString()) & vbCr)
                                         sb.Clear()
                                         wr.Write(tx, 0, tx.Length)
                                         wr.Flush()
                                     Loop
                                 Catch                                      'ケーブルを外した
                                 End Try
                             End Sub) With {.IsBackground = True}
        th.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ComCont.Close()
        Cable.Kill()
        Cable.WaitForExit()
        ClsData.Use_Flag = False
        MoniStr = ""
        ClsCom.ReadTimeout = 1000
    End Sub

    '//チェックサムを付けた応答
    Private Function Frame(text As String) As String
        ' The returned text is what BccSet leaves in text, so the reply carries its checksum only
        ' through BccSet changing the string it is given.
        Com.BccSet(text)
        Return text
    End Function

    '//ClsCont の要求を別スレッドで。20 秒で終わらなければ失敗
    Private Shared Function Job(req As Func(Of Integer)) As Integer
        Dim ret As Integer = -1
        ' ret stays -1 if req never returns. A request still running after 20 s fails the test,
        ' and the background thread is left to die with the process.
        Dim th As New Thread(Sub() ret = req()) With {.IsBackground = True}
        th.Start()
        Assert.True(th.Join(20000), "request never ended")
        Return ret
    End Function

    ' A reply that ParaJob can't read fails the request and leaves para; three replies whose
    ' checksum is in lower case (RxCalc takes them, BccCheck does not) end the retries.
    <Fact>
    Public Sub RepliesThatCannotBeTakenFailTheRequest()
        Dim strKey As String = "keep"
        ' x is not a digit, so the reply can't be read as a key count; ParaJob has to return
        ' nonzero and leave strKey untouched.
        Answer = Function(req) Frame("AKCTx08")
        Assert.NotEqual(0, Job(Function() ClsCont.ParaJob(6, 0, strKey)))
        Assert.Equal("keep", strKey)

        Requests.Clear()
        ' With the sum rule the Tester program uses, AKCT008 sums to 443, which is &H1BB, so bb is
        ' the right checksum in lower case. Three sends and a return of 2 are expected.
        Answer = Function(req) "AKCT008bb"
        Assert.Equal(2, Job(Function() ClsCont.ParaJob(6, 0, strKey)))
        Assert.Equal(3, Requests.Count)
    End Sub

    ' Job 8: the error count of a channel is eight decimal digits, as ComErrCtRead reads it.
    <Fact>
    Public Sub ErrorCountReplyReadsAsDecimal()
        ' Eight decimal digits, so 00000012 must read as 12, not as hex 18. lErrCt is shared, so
        ' it is reset afterwards.
        Answer = Function(req) Frame("AECT03,00000012")
        Assert.Equal(0, Job(Function() ClsCont.ParaJob(21, 0, "03,?")))
        Assert.Equal(12UI, ClsData.lErrCt(3))
        ClsData.lErrCt(3) = 0
    End Sub

    ' A line that another exchange holds past ReadTimeout: the request is not written, and that
    ' exchange keeps its flag and its pending command.
    <Fact>
    Public Sub BusyLineIsLeftToTheExchangeHoldingIt()
        Answer = Function(req) Frame("ASTI")
        ' Use_Flag and MoniStr stand for another exchange holding the line. SST?39 carries the
        ' checksum 39, the low byte of 83+83+84+63 = 313 = &H139.
        ClsData.Use_Flag = True
        MoniStr = "SRCT?7B"
        Dim rx As String = ""
        Assert.Equal(3, Com.COM_Send_Receive(ComCont, "SST?39", rx, vbCr))
        Assert.True(ClsData.Use_Flag)
        Assert.Equal("SRCT?7B", MoniStr)
        ' 300 ms is longer than the 200 ms ReadTimeout, so any request written would have reached
        ' the answer thread by now.
        Thread.Sleep(300)
        Assert.Empty(Requests)
    End Sub

End Class
