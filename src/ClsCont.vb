' Runs a background thread that talks to a controller over a serial port as a numbered sequence
' held in mdData.SeqContFl. The thread reads the port settings, opens the port and reads the DIP
' switches. It then polls status, the life counter, error bits and valve capacity in a loop, and
' runs single requests (write all, clears, start, stop, version, unit count) when another thread
' writes their step number. Every message goes through ParaJob, which builds the command from
' ClsData.arrCommand and sends it with RsSendReceive, and replies land in ClsData and mdData
' fields. Any failure leads to SeqErr, which closes the port and starts over from ComInit after
' five seconds. Every public method here enters the Form1.Cont monitor, and the control thread
' holds it until the low bit of mdData.EndFl ends its loop.
Imports System.IO.Ports
Public Class ClsCont
    '通訊制御スレッド指定位置
    Private ThreadCont As Threading.Thread
    ''' <summary>
    ''' Shared helper for the serial link. Init replaces it with Form1.COM_OBJ, so the thread and
    ''' the form work through the same object, including its ComOnline state.
    ''' </summary>
    Private Shared COM_OBJ As New COMPort

    Private Shared File_ As New FileIo

    Private Shared SubSeqFl As Integer = 0
    ''' <summary>
    ''' Set to 1 while DoContMain runs and back to 0 as it leaves. A second thread entering while it
    ''' is 1 returns at once.
    ''' </summary>
    Private Shared DoContMainFl As Int16 = 0

    '=====Ｅｎｄ==========================================================================================


    '=============================================================================
    '   通訊制御スレッド開始
    '=============================================================================
    Public Sub Init()
        ' COM_OBJ must be taken from the form before the thread starts, because the first step the
        ' thread runs may already call into it. Any exception is swallowed, so if starting fails,
        ' ThreadCont stays unset and no control loop runs.
        Try
            'COMPortインスタンス生成
            COM_OBJ = Form1.COM_OBJ
            '通訊制御スレッド指定位置
            ThreadCont = New System.Threading.Thread(AddressOf DoContMain)
            '通訊制御スレッド開始
            ThreadCont.Start()

        Catch ex As Exception

        End Try

    End Sub
    '-----Ｅｎｄ-------------------------------------------------------------------------

    '================================================================================
    '   通訊制御スレッド開放
    '================================================================================
    Public Function CloseWait() As Boolean

        ' Join returns only after DoContMain leaves its loop, which needs the low bit of
        ' mdData.EndFl to be set by someone else first; otherwise this call blocks the caller.
        ' Value 2 is OR-ed into EndFl only after the thread has finished. The result is True only
        ' when Join threw, for example when Init never created the thread, and False after a
        ' normal join.
        Try
            ' 処理の終了を待つ
            ThreadCont.Join()
            ' コントロールの終了要求
            mdData.EndFl = mdData.EndFl Or 2
        Catch ex As Exception
            ' コントロールの終了要求
            mdData.EndFl = mdData.EndFl Or 2
            Return True
        End Try
        Return False

    End Function
    '-----Ｅｎｄ--------------------------------------------------------------------


    '================================================================================
    '   通訊制御
    '================================================================================
    Private Shared Sub DoContMain()
        ' Unit index for step 21.
        Dim xx As Integer

        ' Result code from the request functions: 0 is success, 4 is a changed DIP switch value in
        ' step 3, and any other nonzero value is treated as an error.
        Dim ret As Int16
        ' Time the last step finished. The waiting steps ComExit, 51 and 91 measure their delays
        ' from it.
        Dim EdTime As Date


        Dim wTime As System.TimeSpan

        EdTime = System.DateTime.Now()
        '通訊制御スレッドが二重起動した場合、自動終了
        If DoContMainFl <> 0 Then
            Exit Sub
        End If
        DoContMainFl = 1
        ' Monitor locks are reentrant on the same thread, so the nested Enter calls in the request
        ' functions do not block this thread. All of them are released when the loop ends.
        System.Threading.Monitor.Enter(Form1.Cont)

        ' Each pass handles one step. Every step that talks to the controller checks SeqContFl
        ' again after the call, because another thread may write a new step number while the
        ' serial exchange runs. When the number has changed, the step leaves the new value alone
        ' and only resets EdTime, so the new request runs on the next pass.
        Do
            Try
                ' Cases use both SeqCont names and plain numbers (3, 51, 6, 8, 19, 21, 22, 91).
                ' Writers of SeqContFl must use these same values for a request to be picked up.
                Select Case mdData.SeqContFl       '工程
                    ' Idle: nothing happens until another thread writes a new step number.
                    Case SeqCont.SeqOff
                    ' Closes the port if it is open and ignores close errors, so the step always
                    ' advances. It clears StReadFl so the next connection does a full parameter
                    ' read, marks the link offline and drops to idle.
                    Case SeqCont.TimeWait     '通訊停止
                        Try
                            If mdData.ComCont.IsOpen = True Then
                                mdData.ComCont.Close()
                            End If
                        Catch ex As Exception
                        End Try
                        mdData.StReadFl = 0
                        COM_OBJ.ComOnline = ComState.Offline
                        mdData.SeqContFl = SeqCont.SeqOff
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' If COM_OBJ.Get_Com_Setting accepts ComContType and ComCont, the port is
                    ' opened next. Otherwise the step goes to SeqErr, which retries from here
                    ' after five seconds.
                    Case SeqCont.ComInit      'COM読出し

                        If COM_OBJ.Get_Com_Setting(mdData.ComContType, mdData.ComCont) = True Then
                            mdData.SeqContFl = SeqCont.ComEntry
                        Else
                            mdData.SeqContFl = SeqCont.SeqErr 'エラー
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    Case SeqCont.ComEntry      'COMセット
                        ' Open is skipped when the port is already open. An exception from Open,
                        ' such as a port that does not exist or is in use, routes to SeqErr.
                        Try
                            'COMポートが閉じている時
                            If mdData.ComCont.IsOpen = False Then
                                mdData.ComCont.Open() 'COMポートを開く
                            End If
                            mdData.SeqContFl = 3 '次へ
                        Catch ex As Exception
                            mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                        End Try
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' ComDSWReq returns 0 when the switch value matches mdData.iSolDSW and 4 when
                    ' it differs. On 4, StReadFl is cleared and the thread skips the status read
                    ' and goes straight to the full parameter read. Any other code is an error.
                    Case 3      'ＤＳＷ読出し
                        ret = ComDSWReq()
                        If mdData.SeqContFl = 3 Then
                            If ret = 0 Then
                                mdData.SeqContFl = SeqCont.ComStartCmd '次へ
                            ElseIf ret = 4 Then
                                mdData.StReadFl = 0
                                mdData.SeqContFl = SeqCont.ComMoniJob
                            Else
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            End If
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間

                    ' Reads the status once after connecting. On success the thread enters step
                    ' 51, which waits before regular polling starts.
                    Case SeqCont.ComStartCmd      '起動スイッチ状態読出し要求
                        ret = ComStartReq()
                        If mdData.SeqContFl = SeqCont.ComStartCmd Then
                            If ret = 0 Then
                                mdData.SeqContFl = 51 '次へ
                            Else
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            End If
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Landing step after each single request. When more than 500 ms have passed
                    ' since EdTime, it moves to 51 and resets EdTime, so 51 measures a fresh 500
                    ' ms.
                    Case SeqCont.ComExit      '処理待ち
                        wTime = System.DateTime.Now() - EdTime
                        If wTime.TotalMilliseconds > 500 Then
                            ' A request written during the wait must not be overwritten by the
                            ' move to 51.
                            If mdData.SeqContFl = SeqCont.ComExit Then
                                mdData.SeqContFl = 51 '次へ
                            End If
                            EdTime = System.DateTime.Now() '制御開始時間
                        End If
                    ' Example: a request ends at t=0 in ComExit, which moves to 51 after t>500 ms
                    ' and resets EdTime. Step 51 then moves to 6 once another 500 ms have passed,
                    ' so polling resumes about one second after the request.
                    Case 51     '処理待ち
                        '再接続時ループ抜け防止
                        wTime = System.DateTime.Now() - EdTime
                        If wTime.TotalMilliseconds > 500 Then
                            If mdData.SeqContFl = 51 Then
                                mdData.SeqContFl = 6 '次へ
                            End If
                        End If
                    ' Regular poll: status, life counter, error bits and valve capacity, in that
                    ' order. A nonzero result from any of them sends the loop to SeqErr. A changed
                    ' step number drops the rest of the poll, so a request written meanwhile is
                    ' served before polling goes on.
                    Case 6      '通常時
                        'スイッチ状態読出し
                        ret = ComStartReq()
                        If mdData.SeqContFl = 6 Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                                Exit Select
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        'カウンタ読込み
                        ret = ComCtReq()
                        If mdData.SeqContFl = 6 Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                                Exit Select
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        'エラーカウント読込み
                        ret = ComErrReq()
                        If mdData.SeqContFl = 6 Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                                Exit Select
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        'ソフト弁制御可能数要求
                        ret = ComSvrq()
                        If mdData.SeqContFl = 6 Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                ' A full poll goes on to ComLifeCt rather than straight back to 6,
                                ' so the counter is read a second time before the thread waits in
                                ' ComExit.
                                mdData.SeqContFl = SeqCont.ComLifeCt '次へ
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Reads the counter again. On success it goes to ComExit, or to ComMoniJob
                    ' when no full parameter read has been done since connecting (StReadFl 0).
                    ' Leaving through ComExit and 51 brings the thread back to step 6, which gives
                    ' one poll about every second plus the serial traffic.
                    Case SeqCont.ComLifeCt      'スタートイベント発生
                        'カウンタ読込み
                        ret = ComCtReq()
                        If mdData.SeqContFl = SeqCont.ComLifeCt Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                mdData.SeqContFl = SeqCont.ComExit '次へ
                                If mdData.StReadFl = 0 Then
                                    mdData.SeqContFl = SeqCont.ComMoniJob '次へ
                                End If
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' ComAllWr returns 2 while the controller reports running, and here that
                    ' counts like any failure. A write request made while running therefore ends
                    ' in SeqErr and a reconnect.
                    Case 8      '書込み
                        ret = ComAllWr()
                        If mdData.SeqContFl = 8 Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                mdData.SeqContFl = SeqCont.ComExit '次へ
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Full parameter read. Here the result code is tested before the step number,
                    ' with the same outcome as in the other steps. The first success after a
                    ' connect sets StReadFl to 1 and asks for a redraw, so later ComLifeCt passes
                    ' no longer come here.
                    Case SeqCont.ComMoniJob      '書込み後読込み

                        ret = ComAllRead()
                        If ret <> 0 Then
                            If mdData.SeqContFl = SeqCont.ComMoniJob Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            End If
                        Else
                            If mdData.SeqContFl = SeqCont.ComMoniJob Then
                                mdData.SeqContFl = SeqCont.ComExit '次へ
                            End If
                            If mdData.StReadFl = 0 Then
                                mdData.StReadFl = 1
                                mdData.iDispChangeFl = 1
                            End If
                            '-----Ｅｎｄ------------------------------------------------------------------------
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Clears the life counter on the controller; on success the local counter is
                    ' zeroed too.
                    Case SeqCont.ComCtClr     'カウンタクリア要求
                        ret = CtClear()
                        If mdData.SeqContFl = SeqCont.ComCtClr Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                mdData.SeqContFl = SeqCont.ComExit '次へ
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Clears the stored error counts and writes zero error bytes for unit 0.
                    Case SeqCont.ComErrClr     'エラークリア要求
                        ret = ComErrClr()
                        If mdData.SeqContFl = SeqCont.ComErrClr Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                mdData.SeqContFl = SeqCont.ComExit '次へ
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Rereads the monitor and solenoid error bytes of every unit, outside the
                    ' regular poll.
                    Case SeqCont.ComErrReq     'エラー読込み要求
                        ret = ComErrReq()
                        If mdData.SeqContFl = SeqCont.ComErrReq Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                mdData.SeqContFl = SeqCont.ComExit '次へ
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Reads the error count of each channel whose error bit has newly come on.
                    Case SeqCont.ComErrCtr     'エラーカウント
                        ret = ComErrCtJob()
                        If mdData.SeqContFl = SeqCont.ComErrCtr Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                mdData.SeqContFl = SeqCont.ComExit '次へ
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Checks the monitor enable bits of unit 0 against ClsData.MoniBit.
                    Case SeqCont.ComMnEnb     'モニタ要求
                        '設定用
                        ret = ComMoniEnReq()
                        If mdData.SeqContFl = SeqCont.ComMnEnb Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                mdData.SeqContFl = SeqCont.ComExit '次へ
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If

                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Reads the valve capacity value outside the regular poll.
                    Case SeqCont.ComEvMoni     'ソフト弁制御可能数要求
                        ret = ComSvrq()
                        If mdData.SeqContFl = SeqCont.ComEvMoni Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                mdData.SeqContFl = SeqCont.ComExit '次へ
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Reads the controller's software version into ClsData.strContVer.
                    Case SeqCont.ComPlVerChk     'ソフトVer読込み
                        ret = ComSVer()
                        If mdData.SeqContFl = SeqCont.ComPlVerChk Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                mdData.SeqContFl = SeqCont.ComExit '次へ
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' The SRUN case of ParaJob stores the controller's echoed digit in iStartFl.
                    ' On success this step overwrites it with StsStart and then rereads the
                    ' status, whose letter sets iStartFl once more, so the final value comes from
                    ' the status read.
                    Case SeqCont.ComStop
                        'ストップ要求
                        '設定用
                        ret = ParaJob(DtCnst.NoCommand.SRUN, 1, "1")
                        If mdData.SeqContFl = SeqCont.ComStop Then
                            If ret <> 0 Then
                                ' A failed stop request leaves iStartFl at StsStop before the
                                ' error path.
                                ClsData.iStartFl = StsStop
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                ClsData.iStartFl = StsStart
                                'スイッチ状態読出し
                                ret = ComStartReq()
                                If mdData.SeqContFl = SeqCont.ComStop Then
                                    If ret <> 0 Then
                                        mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                                    Else
                                        mdData.SeqContFl = SeqCont.ComExit
                                    End If
                                Else
                                    EdTime = System.DateTime.Now() '?追加20190319
                                    Exit Select
                                End If
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Same sequence as ComStop, but it sends "0" in place of "1".
                    Case SeqCont.ComStart
                        'スタート要求
                        '設定用
                        ret = ParaJob(DtCnst.NoCommand.SRUN, 1, "0")
                        If mdData.SeqContFl = SeqCont.ComStart Then
                            If ret <> 0 Then
                                ClsData.iStartFl = StsStop
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                ClsData.iStartFl = StsStart
                                'スイッチ状態読出し
                                ret = ComStartReq()
                                If mdData.SeqContFl = SeqCont.ComStart Then
                                    If ret <> 0 Then
                                        mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                                    Else
                                        mdData.SeqContFl = SeqCont.ComExit
                                    End If
                                Else
                                    EdTime = System.DateTime.Now() '?追加20190319
                                    Exit Select
                                End If
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Writes the local key count to the controller.
                    Case 19     '制御キー数設定
                        ret = ComKctSet()
                        If mdData.SeqContFl = 19 Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                mdData.SeqContFl = SeqCont.ComExit '次へ
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' fl 0 turns the command into a query: para is not appended, and the character
                    ' after the echoed command name is written back through para.
                    Case SeqCont.IniParaRcv     'パラメータ受信
                        ret = ParaJob(DtCnst.NoCommand.SPARA, 0, mdData.ParaRcvFl)
                        If mdData.SeqContFl = SeqCont.IniParaRcv Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                mdData.SeqContFl = SeqCont.ComExit '次へ
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Queries the monitor enable setting of each unit from 0 to iSolUnit-1,
                    ' sending the unit number in the SMEN format followed by ",?". Unlike the
                    ' other steps, a failure does not stop the loop: failures are counted, and any
                    ' count above zero gives SeqErr once all units have been tried. Failures after
                    ' the step number changed are not counted. With iSolUnit 0, nothing is sent
                    ' and the step succeeds.
                    Case 21
                        Dim StrData As String
                        Dim SendError As Int16
                        StrData = ""
                        SendError = 0

                        For xx = 0 To ClsData.iSolUnit - 1
                            StrData = xx.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SMEN, 0)) & ",?"
                            ret = ParaJob(DtCnst.NoCommand.SMEN, 0, StrData)
                            If mdData.SeqContFl = 21 Then
                                If ret <> 0 Then
                                    SendError += 1
                                End If
                            End If
                        Next
                        If mdData.SeqContFl = 21 Then
                            If SendError <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                mdData.SeqContFl = SeqCont.ComExit '次へ
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Reads the solenoid unit count and, through it, ClsData.iSolEnable.
                    Case 22

                        ret = IniParaRcv() '初期パラメータ取得
                        If mdData.SeqContFl = 22 Then
                            If ret <> 0 Then
                                mdData.SeqContFl = SeqCont.SeqErr 'エラー 
                            Else
                                mdData.SeqContFl = SeqCont.ComExit '次へ
                            End If
                        Else
                            EdTime = System.DateTime.Now() '?追加20190319
                            Exit Select
                        End If
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' Marks the link offline only when the port was open, because a port that
                    ' never opened never went online here. StReadFl is cleared so the next
                    ' connection does a full read, and EdTime starts the reconnect delay.
                    Case SeqCont.SeqErr     'エラー
                        Try
                            If mdData.ComCont.IsOpen = True Then
                                mdData.ComCont.Close()
                                COM_OBJ.ComOnline = ComState.Offline
                            End If
                        Catch ex As Exception
                        End Try
                        If mdData.StReadFl <> 0 Then
                            mdData.StReadFl = 0
                        End If
                        mdData.SeqContFl = 91
                        EdTime = System.DateTime.Now() '制御開始時間
                    ' More than 5000 ms after SeqErr, the thread starts over at ComInit and
                    ' rereads the port settings. Another failure comes back here, so a missing
                    ' port is retried about every five seconds.
                    Case 91     '再接続待ち
                        wTime = System.DateTime.Now() - EdTime
                        If wTime.TotalMilliseconds > 5000 Then
                            mdData.SeqContFl = SeqCont.ComInit
                        End If

                End Select


            Catch ex As Exception

            End Try
            '通訊停止？
        Loop Until (mdData.EndFl And 1) <> 0

        ' Reached once the low bit of EndFl is set. The flag is tested only at the end of a pass,
        ' so a step in progress, including its serial retries, finishes before the port is closed.
        If mdData.ComCont.IsOpen = True Then
            mdData.ComCont.Close()
        End If


        System.Console.WriteLine("終わりました")
        ' IsEntered stays true while this thread holds any count on the lock, so each pass of this
        ' loop removes one count until other threads can take Form1.Cont.
        Do While System.Threading.Monitor.IsEntered(Form1.Cont)
            System.Threading.Monitor.Exit(Form1.Cont)
        Loop
        ' Cleared last, so a later Init can start a new control thread.
        DoContMainFl = 0
    End Sub
    '-----Ｅｎｄ------------------------------------------------------------------------


    '================================================================================
    '   制御キー数設定
    '================================================================================
    Public Shared Function ComKctSet() As Integer
        ' Writes ClsData.iKeyCt, formatted with the SKCT format, as a set command (fl 1). An If on
        ' an Integer result is true for any nonzero code, so every ParaJob failure, and any
        ' exception from formatting, comes back as 1.
        System.Threading.Monitor.Enter(Form1.Cont)
        Dim StrData As String

        StrData = ""
        Try
            StrData = ClsData.iKeyCt.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SKCT, 0))
            If (ParaJob(DtCnst.NoCommand.SKCT, 1, StrData)) Then
                Return 1
            End If
        Catch ex As Exception
            Return 1
        End Try
        Return 0
    End Function
    '************************************************************************************************
    'ステータス変換
    '************************************************************************************************
    Public Shared Function StateToInteger(ByVal str As String) As Integer
        System.Threading.Monitor.Enter(Form1.Cont)
        Select Case (str.Chars(0))
            Case "B"
                ClsData.iStsStatus = 0
            Case "R"
                ClsData.iStsStatus = 1
            Case "S"
                ClsData.iStsStatus = 2
            Case "I"
                ClsData.iStsStatus = 3
            Case "C"
                ClsData.iStsStatus = 3
            Case "M"
                ClsData.iStsStatus = 4
            Case "G"
                ClsData.iStsStatus = StsStatus.StoTimeOut
            Case "E"
                ClsData.iStsStatus = StsStatus.StsErrStop
        End Select
        Return ClsData.iStsStatus

    End Function
    '-----End------------------------------------------------------------------------------------------
    '************************************************************************************************
    'スイッチ状態読出し要求
    '************************************************************************************************
    Public Shared Function ComStartReq() As Integer
        ' Sends the SST query; the status letter comes back through StatusWk. Only status 4 gives
        ' StsStart, and every other status gives StsStop. A ParaJob failure returns 1. An
        ' exception while mapping the letter, such as an empty reply, is swallowed, returns 0 and
        ' leaves iStartFl as it was.
        System.Threading.Monitor.Enter(Form1.Cont)
        Dim StatusWk As String
        StatusWk = ""
        Try
            If ParaJob(DtCnst.NoCommand.SST, 0, StatusWk) Then
                Return 1
            End If
            ' The return value is not used; the Select below reads the shared field this call
            ' sets.
            StateToInteger(StatusWk)

            Select Case (ClsData.iStsStatus)
                Case 3 '停止中
                    ClsData.iStartFl = StsStop
                Case 4 '制御開始中
                    ClsData.iStartFl = StsStart
                Case StsStatus.StoTimeOut '制御中
                    ClsData.iStartFl = StsStop
                Case StsStatus.StsErrStop 'エラー停止
                    ClsData.iStartFl = StsStop
                Case Else
                    ClsData.iStartFl = StsStop
            End Select

        Catch ex As Exception
        End Try
        Return 0

    End Function
    '-----End------------------------------------------------------------------------------------------

    '************************************************************************************************
    '制御カウンタ値読込み
    '************************************************************************************************
    Public Shared Function ComCtReq() As Integer
        ' Reads the life counter with the SRCT query. A failure sets iStartFl to StsStop and
        ' passes ParaJob's code on unchanged. There is no Try here, so a reply text that
        ' Convert.ToUInt32 rejects throws to the caller. In DoContMain that leaves the step number
        ' unchanged, and the read runs again on the next pass.
        System.Threading.Monitor.Enter(Form1.Cont)
        Dim iParaTemp As Integer = 0
        Dim StrParaTemp As String = ""


        iParaTemp = ParaJob(DtCnst.NoCommand.SRCT, 0, StrParaTemp)
        If iParaTemp <> 0 Then
            ClsData.iStartFl = StsStop
            Return iParaTemp
        Else
            ClsData.lLifeCt = Convert.ToUInt32(StrParaTemp)
        End If
        Return 0
    End Function
    '-----End------------------------------------------------------------------------------------------

    '************************************************************************************************
    'ソフトウエアVer読込み
    '************************************************************************************************
    Public Shared Function ComSVer() As Integer
        ' ParaJob's SVER case already drops four leading and three trailing characters of the
        ' reply; four more leading characters are dropped here. Example: a 20-character reply
        ' gives a 13-character para, and 9 characters are stored. A para shorter than four
        ' characters throws, and the method returns 2.
        System.Threading.Monitor.Enter(Form1.Cont)
        Dim VerWork As String
        VerWork = ""

        Try
            If ParaJob(DtCnst.NoCommand.SVER, 0, VerWork) Then
                Return 1
            End If
            ClsData.strContVer = VerWork.Substring(4, VerWork.Length - 4)
            mdData.iDispChangeFl = 1
        Catch ex As Exception
            Return 2
        End Try

        Return 0
    End Function
    '-----End------------------------------------------------------------------------------------------
    '************************************************************************************************
    'モニタ有効取得
    '************************************************************************************************
    Public Shared Function ComMoniEnReq() As Integer
        ' Queries the monitor enable bits of unit 0: the unit number in the SMEN format plus ",?".
        ' ParaJob puts this in place of the "?" a query would end with. Errors after a successful
        ' exchange are swallowed and return 0.
        System.Threading.Monitor.Enter(Form1.Cont)
        Dim StrData As String
        StrData = ""

        Try

            StrData = (0).ToString(ClsData.arrParaForm(DtCnst.NoCommand.SMEN, 0)) & ",?"

            If (ParaJob(DtCnst.NoCommand.SMEN, 0, StrData)) Then
                Return 1
            End If
            Dim Rx() As String
            ' The reply splits into the unit number and the bits. A differing bits field only
            ' raises the redraw flag; MoniBit itself is left as it is. A reply without a comma
            ' throws on Rx(1) and ends up returning 0.
            Rx = Split(StrData, ",")
            If ClsData.MoniBit.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SMEN, 1)) <> Rx(1) Then
                mdData.iDispChangeFl = 1
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function
    '-----End------------------------------------------------------------------------------------------
    '************************************************************************************************
    'エラークリア
    '************************************************************************************************
    Public Shared Function ComErrClr() As Integer
        ' Zeroes all iSolMax local error counts, then sends set commands (Fl 1) that write "00,00"
        ' for unit 0 with SMER and then with SSER. The echoed bytes are compared as two hex digits
        ' with unit 0's stored bytes. When either differs, every unit from 0 to iSolUnit-1 gets
        ' the echoed values, not only unit 0. The first ParaJob failure returns 1, and parse
        ' exceptions return 0.
        System.Threading.Monitor.Enter(Form1.Cont)
        Dim xx As Integer
        Dim StrData As String
        StrData = ""
        Dim Fl As Integer = 1
        Try
            For xx = 0 To ClsData.iSolMax - 1
                ClsData.lErrCt(xx) = 0
            Next
            xx = 0
            StrData = xx.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SMER, 0)) & ",00,00"

            If (ParaJob(DtCnst.NoCommand.SMER, Fl, StrData)) Then
                Return 1
            Else
                Dim Rx() As String
                Rx = Split(StrData, ",")
                ' Or is not short-circuit, so both fields are parsed even when the first already
                ' differs. A field shorter than two characters throws here.
                If ClsData.MoniErrBit(xx, 0).ToString("X2") <> Rx(1).Substring(0, 2) Or ClsData.MoniErrBit(xx, 1).ToString("X2") <> Rx(2).Substring(0, 2) Then
                    For xx = 0 To ClsData.iSolUnit - 1
                        ClsData.MoniErrBit(xx, 0) = Convert.ToByte(Rx(1).Substring(0, 2), 16)
                        ClsData.MoniErrBit(xx, 1) = Convert.ToByte(Rx(2).Substring(0, 2), 16)
                    Next
                    mdData.iDispChangeFl = 1
                End If
            End If
            ' The loop above may have left xx at iSolUnit, so it is reset for the unit 0 SSER
            ' command.
            xx = 0
            StrData = xx.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SSER, 0)) & ",00,00"
            If (ParaJob(DtCnst.NoCommand.SSER, Fl, StrData)) Then
                Return 1
            Else
                Dim Rx() As String
                Rx = Split(StrData, ",")
                If ClsData.SolErrBit(xx, 0).ToString("X2") <> Rx(1).Substring(0, 2) Or ClsData.SolErrBit(xx, 1).ToString("X2") <> Rx(2).Substring(0, 2) Then
                    For xx = 0 To ClsData.iSolUnit - 1
                        ClsData.SolErrBit(xx, 0) = Convert.ToByte(Rx(1).Substring(0, 2), 16)
                        ClsData.SolErrBit(xx, 1) = Convert.ToByte(Rx(2).Substring(0, 2), 16)
                    Next
                    mdData.iDispChangeFl = 1
                End If
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function
    '-----End------------------------------------------------------------------------------------------

    '************************************************************************************************
    'エラーデータを読み込む
    '************************************************************************************************
    Public Shared Function ComErrReq() As Integer
        ' Queries SMER for every unit, then SSER for every unit, each with the unit number and
        ' ",?". The second and third comma fields of each reply begin with two hex digits for byte
        ' 0 and byte 1. Example: "1A" gives Convert.ToByte("1A", 16) = 26. A changed pair replaces
        ' the stored bytes and raises redraw. The first ParaJob failure returns 1 and leaves later
        ' units unread; a parse exception ends the method with 0.
        System.Threading.Monitor.Enter(Form1.Cont)
        Dim xx As Integer
        Dim StrData As String
        StrData = ""

        Try
            For xx = 0 To ClsData.iSolUnit - 1

                StrData = xx.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SMER, 0)) & ",?"

                If (ParaJob(DtCnst.NoCommand.SMER, 0, StrData)) Then
                    Return 1
                Else
                    Dim Rx() As String
                    Rx = Split(StrData, ",")
                    If ClsData.MoniErrBit(xx, 0).ToString("X2") <> Rx(1).Substring(0, 2) Or ClsData.MoniErrBit(xx, 1).ToString("X2") <> Rx(2).Substring(0, 2) Then
                        ClsData.MoniErrBit(xx, 0) = Convert.ToByte(Rx(1).Substring(0, 2), 16)
                        ClsData.MoniErrBit(xx, 1) = Convert.ToByte(Rx(2).Substring(0, 2), 16)
                        mdData.iDispChangeFl = 1
                    End If
                End If
            Next
            For xx = 0 To ClsData.iSolUnit - 1
                StrData = xx.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SSER, 0)) & ",?"

                If (ParaJob(DtCnst.NoCommand.SSER, 0, StrData)) Then
                    Return 1
                Else
                    Dim Rx() As String
                    Rx = Split(StrData, ",")
                    If ClsData.SolErrBit(xx, 0).ToString("X2") <> Rx(1).Substring(0, 2) Or ClsData.SolErrBit(xx, 1).ToString("X2") <> Rx(2).Substring(0, 2) Then
                        ClsData.SolErrBit(xx, 0) = Convert.ToByte(Rx(1).Substring(0, 2), 16)
                        ClsData.SolErrBit(xx, 1) = Convert.ToByte(Rx(2).Substring(0, 2), 16)
                        mdData.iDispChangeFl = 1
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        Return 0
    End Function
    '-----End------------------------------------------------------------------------------------------


    '************************************************************************************************
    'エラーカウント
    '************************************************************************************************
    Public Shared Function ComErrCtJob() As Integer
        ' Scans the 8 bits of every unit. A bit set in any of the four error bytes marks that
        ' channel as in error. A channel newly in error, whose bit is not yet in MoniErrStBit, has
        ' its count read once and its bit recorded. A channel no longer in error has its
        ' MoniErrStBit bit cleared and its count zeroed. Channel number is unit*8+bit, so unit 1
        ' bit 2 is channel 10.
        System.Threading.Monitor.Enter(Form1.Cont)


        Dim bit As Byte
        bit = 1
        'ソレノイドオン時エラー(FLAG=E0:ソレノイドON指令とバックフローチェックバルブ圧力スイッチがONになるまでは遅れなし)
        'ソレノイドオン時のチェック無効(FLAG=01:ソレノイドON指令とバックフローチェックバルブ圧力スイッチがONになるまでは遅れなし)
        'ソレノイドオフ時のチェック無効(FLAG=02:バックフロー圧力スイッチの遅れなし)
        '+バックフロー圧力スイッチエラー(FLAG=20:バックフローチェックバルブ圧力スイッチONが全てのソレノイドOFF後5秒間連続)
        'ソレノイドオン＋バックフロー圧力スイッチエラー(FLAG=21:2種類のエラーが同時に発生した場合には、複合エラーとしてこのエラーに
        '                    置き換える。)
        Try

            For xx = 0 To ClsData.iSolUnit - 1
                bit = 1
                For loop1 = 0 To 7
                    ' Monitor and solenoid bytes, byte 0 and byte 1, are OR-ed together, so an
                    ' error of any kind on the bit counts.
                    If ((ClsData.MoniErrBit(xx, 0) Or ClsData.MoniErrBit(xx, 1) Or ClsData.SolErrBit(xx, 0) Or ClsData.SolErrBit(xx, 1)) And bit) <> 0 Then
                        If (ClsData.MoniErrStBit(xx) And bit) = 0 Then
                            If (ComErrCtRead(xx * 8 + loop1) <> 0) Then
                                ' A failed count read stops the scan. Channels not yet reached are
                                ' handled the next time this step runs, because their bits are
                                ' still missing from MoniErrStBit.
                                Return 1
                            End If
                            ClsData.MoniErrStBit(xx) = ClsData.MoniErrStBit(xx) Or bit
                            mdData.iDispChangeFl = 1
                        End If
                    Else
                        ' bit Xor &HFF has every bit set except this one: bit &H10 gives &HEF,
                        ' which clears only this channel's recorded state.
                        ClsData.MoniErrStBit(xx) = ClsData.MoniErrStBit(xx) And (bit Xor &HFF)
                        ClsData.lErrCt(xx * 8 + loop1) = 0
                    End If
                    ' Moves through &H01, &H02 up to &H80 over the eight passes.
                    bit = bit << 1
                Next
            Next
        Catch ex As Exception

        End Try
        Return 0
    End Function
    '-----End------------------------------------------------------------------------------------------


    '************************************************************************************************
    'エラーカウント読込み
    '************************************************************************************************
    Public Shared Function ComErrCtRead(ByVal no As UInt16) As Integer
        ' Queries the error count of channel no, written in the SECT format followed by ",?". The
        ' SECT case of ParaJob already parses the reply and updates lErrCt for the channel number
        ' the reply carries. Here the first eight characters of the second field are compared
        ' again with the stored count and stored when different. A failed exchange returns 1, and
        ' a parse exception returns 2.
        System.Threading.Monitor.Enter(Form1.Cont)
        Dim StrData As String
        Dim Rx() As String
        Dim iParaTemp As Integer = 0
        StrData = ""
        Try

            StrData = no.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SECT, 0)) & ",?"

            iParaTemp = ParaJob(DtCnst.NoCommand.SECT, 0, StrData)


            If iParaTemp <> 0 Then
                Return 1
            Else
                Rx = Split(StrData, ",")
                If ClsData.lErrCt(no).ToString(ClsData.arrParaForm(DtCnst.NoCommand.SECT, 0)) <> Rx(1).Substring(0, 8) Then
                    ClsData.lErrCt(no) = Convert.ToUInt32(Rx(1).Substring(0, 8))
                    mdData.iDispChangeFl = 1
                End If
            End If
        Catch ex As Exception
            Return 2
        End Try
        Return 0
    End Function
    '-----End------------------------------------------------------------------------------------------

    '************************************************************************************************
    'ソフト弁制御可能数要求
    '************************************************************************************************
    Public Shared Function ComSvrq() As Integer
        ' Sends SVRQ as a query, so the formatted zero is not appended, and ParaJob returns six
        ' characters of the reply from its fifth character on. The first comma field is a value in
        ' tenths: "125" gives iSolMonV 125 and fSolMonV 12.5. Redraw is raised on every successful
        ' read, changed or not.
        System.Threading.Monitor.Enter(Form1.Cont)
        Dim StrData As String
        Dim iParaTemp As Integer = 0

        StrData = ""
        Try
            StrData = (0).ToString(ClsData.arrParaForm(DtCnst.NoCommand.SVRQ, 0))

            iParaTemp = ParaJob(DtCnst.NoCommand.SVRQ, 0, StrData)

            If iParaTemp <> 0 Then
                Return 1
            Else

                Dim Rx() As String = Nothing
                Rx = Split(StrData, ",")
                ClsData.iSolMonV = Convert.ToUInt16(Rx(0))
                ClsData.fSolMonV = ClsData.iSolMonV / 10
                mdData.iDispChangeFl = 1
            End If
        Catch ex As Exception
            Return 2
        End Try
        Return 0
    End Function
    '-----End------------------------------------------------------------------------------------------
    '************************************************************************************************
    'ＤＳＷの状態を読込む
    '************************************************************************************************
    Public Shared Function ComDSWReq() As Integer
        ' Returns ParaJob's code unchanged, so 4 (switch value changed) reaches step 3 of
        ' DoContMain as is. When the value is unchanged (0), a redraw is still requested.
        System.Threading.Monitor.Enter(Form1.Cont)
        Dim iParaTemp As Integer = 0
        Dim StatusWk As String
        Dim Fl As Integer = 0

        StatusWk = ""
        Try
            iParaTemp = ParaJob(DtCnst.NoCommand.SDSW, Fl, StatusWk)
            If iParaTemp <> 0 Then
                Return iParaTemp
            End If

            mdData.iDispChangeFl = 1
        Catch ex As Exception

        End Try

        Return 0

    End Function
    '************************************************************************************************
    'パラメータを一括して読込む
    '************************************************************************************************
    Public Shared Function ComAllRead() As Integer
        ' Reads every setting in a fixed order: preset count, key count, multi-key mode,
        ' auto-monitor switch, monitor enable, on time, off time, backflow time, repeat count, the
        ' three error-stop values, cycle time, then the counter and error bytes. With Fl 0,
        ' ParaJob sends each item as a query and returns the controller's value in StrData. Each
        ' value is compared with the local one and replaces it when different, which raises
        ' redraw. The first failure returns 1 and leaves later items unread.
        System.Threading.Monitor.Enter(Form1.Cont)

        Dim StrData As String '読込み用文字列
        Dim Fl As Integer = 0


        StrData = ""

        Try

            ' iKey is chosen from the values held before this read, so a key count or mode changed
            ' below takes effect in iKey only on the next full read.
            If ClsData.iMultKeyMode = 1 Then '制御キー数変換
                ClsData.iKey = ClsData.iSolMultCt '制御キー数
            Else
                ClsData.iKey = ClsData.iKeyCt '制御キー数
            End If

            '記録予定カウント読込み要求
            StrData = ClsData.lPresetCt.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SPCT, 0))
            If (ParaJob(DtCnst.NoCommand.SPCT, Fl, StrData)) Then
                Return 1
            End If

            If ClsData.lPresetCt.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SPCT, 0)) <> StrData Then
                ClsData.lPresetCt = Convert.ToUInt32(StrData)
                mdData.iDispChangeFl = 1
            End If


            'キー数読込み要求
            StrData = ClsData.iKeyCt.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SKCT, 0))
            If (ParaJob(DtCnst.NoCommand.SKCT, Fl, StrData)) Then
                Return 1
            End If

            If ClsData.iKeyCt.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SKCT, 0)) <> StrData Then '制御キー数
                ClsData.iKeyCt = Convert.ToUInt16(StrData)
                mdData.iDispChangeFl = 1
            End If

            '倍制御中読込み要求
            StrData = ClsData.iMultKeyMode.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SDM, 0))
            If (ParaJob(DtCnst.NoCommand.SDM, Fl, StrData)) Then
                Return 1
            End If

            If ClsData.iMultKeyMode.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SDM, 0)) <> StrData Then '倍制御中
                ClsData.iMultKeyMode = Convert.ToUInt16(StrData)
                mdData.iDispChangeFl = 1
            End If

            '自動モニタースイッチ要求
            StrData = ClsData.iSwMoniFl.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SMON, 0))
            If (ParaJob(DtCnst.NoCommand.SMON, Fl, StrData)) Then
                Return 1
            End If

            If ClsData.iSwMoniFl.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SMON, 0)) <> StrData Then '自動モニタースイッチ
                ClsData.iSwMoniFl = Convert.ToUInt16(StrData)
                mdData.iDispChangeFl = 1
            End If
            ' The result is ignored, so a failed monitor enable query does not stop the rest of
            ' the read.
            ComMoniEnReq()

            'オン時間読込み要求
            StrData = (ClsData.fSolOnTime * 1000).ToString(ClsData.arrParaForm(DtCnst.NoCommand.SON, 0))
            If (ParaJob(DtCnst.NoCommand.SON, Fl, StrData)) Then
                Return 1
            End If

            If ClsData.fSolOnTime.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SON, 1)) <> StrData Then
                ClsData.fSolOnTime = Convert.ToSingle(StrData)
                mdData.iDispChangeFl = 1
            End If

            'オフ時間読込み要求
            StrData = (ClsData.fSolOffTime * 1000).ToString(ClsData.arrParaForm(DtCnst.NoCommand.SOF, 0))
            If (ParaJob(DtCnst.NoCommand.SOF, Fl, StrData)) Then
                Return 1
            End If

            If ClsData.fSolOffTime.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SOF, 1)) <> StrData Then
                ClsData.fSolOffTime = Convert.ToSingle(StrData)
                mdData.iDispChangeFl = 1
            End If

            'バックフロー設定時間要求
            StrData = (ClsData.fSolA * 1000).ToString(ClsData.arrParaForm(DtCnst.NoCommand.SA, 0))
            If (ParaJob(DtCnst.NoCommand.SA, Fl, StrData)) Then
                Return 1
            End If

            ' A new backflow time is followed by Form1.Calc.SolAToN, before the redraw request.
            If ClsData.fSolA.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SA, 1)) <> StrData Then
                ClsData.fSolA = Convert.ToSingle(StrData)
                Form1.Calc.SolAToN()
                mdData.iDispChangeFl = 1
            End If

            'ソフト弁繰り返し回数要求
            StrData = (ClsData.fSolR.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SRES, 0)))
            If (ParaJob(DtCnst.NoCommand.SRES, Fl, StrData)) Then
                Return 1
            End If

            If ClsData.fSolR.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SRES, 0)) <> StrData Then
                ClsData.fSolR = Convert.ToSingle(StrData)
                mdData.iDispChangeFl = 1
            End If
            ' The SETP query sends no data, so StrData is cleared to receive the three-field
            ' reply.
            StrData = ""
            'エラー停止モード、エラー制御連続回数、エラー判定カウント数
            If (ParaJob(DtCnst.NoCommand.SETP, Fl, StrData)) Then
                Return 1
            End If
            Dim Rx() As String
            ' ParaJob returns eight characters as three comma-separated two-digit hex fields.
            ' Example: "0A,03,01" gives iErrStopFl 10, iErrJudgeCt 3 and iContMode 1. The whole
            ' field is parsed as hex, but only its first two characters take part in the
            ' comparison.
            Rx = Split(StrData, ",")

            If ClsData.iErrStopFl.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SETP, 1)) <> Rx(0).Substring(0, 2) Then
                ClsData.iErrStopFl = Convert.ToUInt16(Rx(0), 16)
                mdData.iDispChangeFl = 1
            End If

            If ClsData.iErrJudgeCt.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SETP, 1)) <> Rx(1).Substring(0, 2) Then
                ClsData.iErrJudgeCt = Convert.ToUInt16(Rx(1), 16)
                mdData.iDispChangeFl = 1
            End If

            If ClsData.iContMode.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SETP, 1)) <> Rx(2).Substring(0, 2) Then
                ClsData.iContMode = Convert.ToUInt16(Rx(2), 16)
                mdData.iDispChangeFl = 1
            End If


            'CPS(サイクルタイム)秒：１秒に動作する回数
            StrData = (ClsData.fSolCyTime * 1000).ToString(ClsData.arrParaForm(DtCnst.NoCommand.SCYT, 0))
            If (ParaJob(DtCnst.NoCommand.SCYT, Fl, StrData)) Then
                Return 1
            End If

            If ClsData.fSolCyTime.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SCYT, 1)) <> StrData Then
                ClsData.fSolCyTime = Convert.ToSingle(StrData)
                ' Operations per second, rounded to one decimal place: a cycle time of 0.3 s gives
                ' 1/0.3 = 3.33, stored as 3.3. A cycle time of 0 is not guarded against here.
                ClsData.fCountPSec = (1 / ClsData.fSolCyTime).ToString("0.0")
                mdData.iDispChangeFl = 1
            End If
            '-----Ｅｎｄ------------------------------------------------------------------------
            'カウンタの読込み要求
            ComCtReq()


            ' The counter read just above is not checked, but a failed error byte read fails the
            ' whole read.
            If ComErrReq() Then
                Return 1
            End If
            '-----End------------------------------------------------------------------------
        Catch ex As Exception
            Return 1
        End Try
        Return 0
    End Function
    '-----End------------------------------------------------------------------------------------------

    '************************************************************************************************
    'パラメータのカウンタをクリアする
    '************************************************************************************************
    Public Shared Function CtClear() As Integer
        ' Sends SRCT as a set command. The data is the SRCT format entry itself, not a formatted
        ' number. On success the local life counter is zeroed at once, without a reread; the count
        ' the controller echoes changes only para.
        System.Threading.Monitor.Enter(Form1.Cont)

        Dim StrData As String
        StrData = ""

        StrData = ClsData.arrParaForm(DtCnst.NoCommand.SRCT, 0)
        If (ParaJob(DtCnst.NoCommand.SRCT, 1, StrData)) Then 'カウンタクリア
            Return 1
        End If

        ClsData.lLifeCt = 0


        Return 0
    End Function
    '-----End------------------------------------------------------------------------------------------

    '************************************************************************************************
    '初期パラメータを取得
    '************************************************************************************************
    Public Shared Function IniParaRcv() As Integer
        ' Reads the solenoid unit count with SUNIT as a query. ParaJob returns 4 and the new count
        ' text when the controller's count differs from iSolUnit, and the count is stored from
        ' that text. A result of 0 means unchanged, and any other code returns 1. In both good
        ' cases iSolEnable becomes 8 per unit, so 3 units give 24.
        System.Threading.Monitor.Enter(Form1.Cont)

        Dim ret As Integer = 0
        Dim StrData As String
        Dim Fl As Integer = 0


        StrData = ""
        Try

            StrData = ClsData.iSolUnit.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SUNIT, 0))
            'ソレノイドユニット数読込み要求
            ret = ParaJob(DtCnst.NoCommand.SUNIT, Fl, StrData)

            If ret = 4 Then
                ClsData.iSolUnit = Convert.ToInt16(StrData)
            ElseIf ret <> 0 Then
                Return 1
            End If

            ClsData.iSolEnable = ClsData.iSolUnit * 8


        Catch ex As Exception
            Return 1
        End Try
        Return 0
    End Function
    '-----End------------------------------------------------------------------------------------------

    '================================================================================
    '   通訊制御
    '================================================================================
    Public Shared Function ParaJob(ByVal no As Integer, ByVal fl As Integer, ByRef para As String) As Integer
        ' Builds, sends and parses one command. no indexes ClsData.arrCommand. fl 0 makes a query
        ' with "?" appended; a nonzero fl makes a set, where most cases append para. The command
        ' goes to COM_OBJ.BccSet, then to RsSendReceive, which reads up to a carriage return. Most
        ' cases return 5 unless the reply echoes the command name. Results come back through para.
        ' Codes: 0 success, 1 exception, 2 link failure, 4 changed value (SUNIT, SDSW), 5 wrong
        ' echo, 1460 SMEN link failure.
        System.Threading.Monitor.Enter(Form1.Cont)
        Dim Err As Integer = 0
        Dim Commnd As String = ""
        Dim data As UInt32 = 0
        Dim datafloat As Single = 0

        Dim Ret As String = ""
        Dim RtStr As String = ""
        Dim StWk As String = ""
        Dim ArrayData() As String

        Try
            ' Most cases send through COM_OBJ.COMNum; SPARA passes mdData.ComCont directly.
            COM_OBJ.COMNum = mdData.ComCont

            ' A command number of 0 leaves Commnd empty.
            If no <> 0 Then
                Commnd = ClsData.arrCommand(no)
                If fl = 0 Then
                    Commnd = Commnd + "?"
                End If
            End If
            Select Case no
                Case DtCnst.NoCommand.SPARA 'Set
                    If fl <> 0 Then '読込みでない場合
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(mdData.ComCont, Commnd, RtStr, vbCr)


                    ' RsSendReceive returns an empty string only for a good reply. Any text at all
                    ' means the link failed, and both branches give 2.
                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If


                    ' The echo check skips the first character of both strings and compares the
                    ' rest of the command name. For a 4-character name, Mid(…, 2, 3) takes
                    ' characters 2 to 4 of the command and of the reply.
                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If

                    ' The result is the single character right after the echoed name: the fifth
                    ' character for a 4-character name.
                    para = Mid(RtStr, ClsData.arrCommand(no).Length + 1, 1)

                ' A set request here appends "1" itself and ignores para; the result is the
                ' reply's fourth character.
                Case DtCnst.NoCommand.SWR

                    If fl <> 0 Then
                        Commnd = Commnd + "1"
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)


                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If


                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If

                    para = Mid(RtStr, 4, 1)

                ' A set request returns 0 without sending anything. The count is the two decimal
                ' digits at reply positions 6 and 7. A count different from iSolUnit is formatted
                ' into para and returned as 4. Example: "03" with iSolUnit 2 gives 4 and 3 in the
                ' index-1 format.
                Case DtCnst.NoCommand.SUNIT

                    If fl <> 0 Then
                        Return Err
                    End If
                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)

                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If


                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If

                    data = Convert.ToUInt32(Mid(RtStr, 2 + 4, 2))
                    If ClsData.iSolUnit <> data Then
                        para = data.ToString(ClsData.arrParaForm(no, 1))
                        Return 4
                    End If

                ' The count is the eight digits at reply positions 5 to 12. For a set, para keeps
                ' the text that was sent.
                Case DtCnst.NoCommand.SPCT
                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)

                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If


                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If
                    data = Convert.ToUInt32(Mid(RtStr, 2 + 3, 8))

                    If fl = 0 Then
                        para = data.ToString(ClsData.arrParaForm(no, 1))
                    End If
                ' Eight digits at positions 5 to 12. A set replaces para only when the echoed
                ' count differs from lLifeCt, and a query always returns it.
                Case DtCnst.NoCommand.SRCT
                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)

                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If


                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If
                    data = Convert.ToUInt32(Mid(RtStr, 2 + 3, 8))

                    If fl <> 0 Then
                        If ClsData.lLifeCt <> data Then
                            para = data.ToString(ClsData.arrParaForm(no, 1))
                        End If
                    Else
                        para = data.ToString(ClsData.arrParaForm(no, 1))
                    End If
                    '-----End------------------------------------------------------------------------
                Case DtCnst.NoCommand.SKCT
                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)


                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If
                    data = Convert.ToUInt32(Mid(RtStr, 2 + 3, 3))

                    If fl <> 0 Then

                        If ClsData.iKeyCt <> data Then
                            para = data.ToString(ClsData.arrParaForm(no, 1))
                        End If
                    Else
                        para = data.ToString(ClsData.arrParaForm(no, 1))
                    End If
                    '-----End------------------------------------------------------------------------

                Case DtCnst.NoCommand.SON 'オン時間

                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)


                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If
                    datafloat = Convert.ToSingle(Mid(RtStr, 4, 4))
                    datafloat = datafloat / 1000

                    If fl <> 0 Then

                        If ClsData.fSolOnTime.ToString(ClsData.arrParaForm(no, 1)) <> datafloat.ToString(ClsData.arrParaForm(no, 1)) Then
                            para = datafloat.ToString(ClsData.arrParaForm(no, 1))
                        End If
                    Else
                        para = datafloat.ToString(ClsData.arrParaForm(no, 1))
                    End If
                    '-----End------------------------------------------------------------------------
                Case DtCnst.NoCommand.SOF 'オフ時間

                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)


                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If
                    datafloat = Convert.ToSingle(Mid(RtStr, 4, 4))
                    datafloat = datafloat / 1000

                    If fl <> 0 Then

                        If ClsData.fSolOffTime.ToString(ClsData.arrParaForm(no, 1)) <> datafloat.ToString(ClsData.arrParaForm(no, 1)) Then
                            para = datafloat.ToString(ClsData.arrParaForm(no, 1))
                        End If
                    Else
                        para = datafloat.ToString(ClsData.arrParaForm(no, 1))
                    End If
                    '-----End------------------------------------------------------------------------
                Case DtCnst.NoCommand.SCYT 'サイクルタイム

                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)


                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If
                    datafloat = Convert.ToSingle(Mid(RtStr, 4 + 1, 6))
                    datafloat = datafloat / 1000

                    If fl <> 0 Then

                        If ClsData.fSolCyTime.ToString(ClsData.arrParaForm(no, 1)) <> datafloat.ToString(ClsData.arrParaForm(no, 1)) Then
                            para = datafloat.ToString(ClsData.arrParaForm(no, 1))
                        End If
                    Else
                        para = datafloat.ToString(ClsData.arrParaForm(no, 1))
                    End If
                    '-----End------------------------------------------------------------------------
                Case DtCnst.NoCommand.SRES
                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)


                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If

                    datafloat = Convert.ToSingle(Mid(RtStr, 4 + 1, 3))
                    If fl <> 0 Then
                        If ClsData.fSolR.ToString(ClsData.arrParaForm(no, 1)) <> datafloat.ToString(ClsData.arrParaForm(no, 1)) Then
                            para = datafloat.ToString(ClsData.arrParaForm(no, 1))
                        End If
                    Else
                        para = datafloat.ToString("000")
                    End If
                    '-----End------------------------------------------------------------------------
                Case DtCnst.NoCommand.SA 'バックフロー設定時間
                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)

                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If

                    datafloat = Convert.ToSingle(Mid(RtStr, 2 + 1, 4))
                    datafloat = datafloat / 1000
                    If fl <> 0 Then
                        If ClsData.fSolA.ToString(ClsData.arrParaForm(no, 1)) <> datafloat.ToString(ClsData.arrParaForm(no, 1)) Then
                            para = datafloat.ToString(ClsData.arrParaForm(no, 1))
                        End If
                    Else
                        para = datafloat.ToString("0.000")
                    End If
                    '-----End------------------------------------------------------------------------
                Case DtCnst.NoCommand.SDM
                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)


                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If
                    data = Convert.ToUInt32(Mid(RtStr, 2 + 2, 1))

                    If fl <> 0 Then
                        If ClsData.iMultKeyMode <> data Then
                            para = data.ToString(ClsData.arrParaForm(no, 1))
                        End If
                    Else
                        para = data.ToString(ClsData.arrParaForm(no, 1))
                    End If
                    '-----End------------------------------------------------------------------------
                Case DtCnst.NoCommand.SMON '自動モニタースイッチ
                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)


                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If

                    data = Convert.ToUInt32(Mid(RtStr, 2 + 3, 1))
                    If fl <> 0 Then

                        If ClsData.iSwMoniFl <> data Then
                            para = data.ToString(ClsData.arrParaForm(no, 1))
                        End If
                    Else
                        para = data.ToString(ClsData.arrParaForm(no, 1))
                    End If
                ' For a query, the "?" added above is dropped and para (unit number plus ",?")
                ' takes its place, so para is part of the command in both modes. A link failure
                ' here returns 1460, not 2. The five characters from position 5 are the result.
                Case DtCnst.NoCommand.SMEN 'モニター有効・禁止
                    If fl <> 0 Then
                        Commnd = Commnd + para
                    Else
                        Commnd = Mid(Commnd, 1, Commnd.Length - 1) & para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)

                    If Ret <> "" Then
                        Err = 1460
                        Return Err
                    End If

                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If


                    StWk = Mid(RtStr, 2 + 3, 5)

                    If fl <> 0 Then
                        If StWk <> para Then
                            para = StWk
                        End If
                    Else
                        para = StWk
                    End If
                ' Builds the command the same way as SMEN. Returns eight characters from position
                ' 5, which callers split into the unit number and two hex bytes.
                Case DtCnst.NoCommand.SMER 'エラーカウントクリア（エラーポートごと）,エラーカウント読込み（単数）ﾎﾟｰﾄエラー
                    If fl <> 0 Then
                        Commnd = Commnd + para
                    Else
                        Commnd = Mid(Commnd, 1, Commnd.Length - 1) & para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)


                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If
                    StWk = Mid(RtStr, 2 + 3, 8)

                    If fl <> 0 Then
                        If StWk <> para Then
                            para = StWk
                        End If
                    Else
                        para = StWk
                    End If

                ' Same command building and eight-character result as SMER.
                Case DtCnst.NoCommand.SSER 'エラーカウントクリア（エラーソレノイドごと）,エラーカウント読込み（単数）ｿﾚﾉｲﾄﾞｴﾗｰ
                    If fl <> 0 Then
                        Commnd = Commnd + para
                    Else
                        Commnd = Mid(Commnd, 1, Commnd.Length - 1) & para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)


                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then

                        Return 5
                    End If
                    StWk = Mid(RtStr, 2 + 3, 8)

                    If fl <> 0 Then
                        If StWk <> para Then
                            para = StWk
                        End If
                    Else
                        para = StWk
                    End If
                    '-----End------------------------------------------------------------------------
                Case DtCnst.NoCommand.SRUN

                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)


                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If
                    data = Convert.ToUInt32(Mid(RtStr, 2 + 3, 1))

                    If fl <> 0 Then
                        If ClsData.iStartFl <> data Then
                            para = data.ToString(ClsData.arrParaForm(no, 1))
                        End If
                        ClsData.iStartFl = data
                    Else
                        para = data.ToString(ClsData.arrParaForm(no, 1))
                        ClsData.iStartFl = data
                    End If

                ' There is no echo check. The character after the command name is the status
                ' letter that StateToInteger maps.
                Case DtCnst.NoCommand.SST

                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)


                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    para = Mid(RtStr, ClsData.arrCommand(no).Length + 1, 1)

                ' Eight characters from position 5: three two-digit hex fields separated by
                ' commas.
                Case DtCnst.NoCommand.SETP

                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)

                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If
                    StWk = Mid(RtStr, 2 + 3, 8)

                    If fl <> 0 Then

                        If StWk <> para Then
                            para = StWk
                        End If
                    Else
                        para = StWk
                    End If

                ' This case also stores the count. The first comma field, from its fifth character
                ' on, gives the channel number, which replaces no. The second field holds the
                ' count. For a query, the "?" is replaced by para, as for SMEN. para returns the
                ' whole reply.
                Case DtCnst.NoCommand.SECT 'エラーカウント読込み（複数）ﾎﾟｰﾄエラー,その他
                    If fl <> 0 Then
                        Commnd = Commnd + para
                    Else
                        Commnd = Mid(Commnd, 1, Commnd.Length - 1) & para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)


                    If Ret <> "" Then
                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If
                    ArrayData = Split(RtStr, ",")
                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If
                    ' Example: a first field of a 4-character name followed by "012" gives channel
                    ' 12.
                    no = Convert.ToUInt16(ArrayData(0).Substring(4, ArrayData(0).Length - 4))

                    If ClsData.lErrCt(no).ToString(ClsData.arrParaForm(DtCnst.NoCommand.SECT, 0)) <> ArrayData(1) Then
                        ' Eight decimal digits, the checksum after them left out, as ComErrCtRead
                        ' reads them. Example: "00000031" gives 31.
                        ClsData.lErrCt(no) = Convert.ToUInt32(ArrayData(1).Substring(0, 8))
                        mdData.iDispChangeFl = 1
                    End If
                    para = RtStr

                ' There is no echo check. Substring(4, 6) is zero-based, so the fifth to tenth
                ' characters are returned, and a reply shorter than ten characters throws and
                ' gives 1.
                Case DtCnst.NoCommand.SVRQ 'ソフト弁制御可能数要求
                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)

                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    para = RtStr.Substring(4, 6)

                ' Drops the first four and the last three characters: a 20-character reply keeps
                ' characters 5 to 17.
                Case DtCnst.NoCommand.SVER 'ソフトVer読込み
                    If fl <> 0 Then
                        Commnd = Commnd + para
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)

                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    para = RtStr.Substring(4, RtStr.Length - 5 - 2)

                ' A set request returns 0 without sending anything. Two hex digits at positions 5
                ' and 6 give the switch byte. When it differs from iSolDSW, the whole byte is
                ' stored, but para gets only its low four bits, and 4 is returned. Example: "3A"
                ' stores 58 and returns 10.
                Case DtCnst.NoCommand.SDSW 'ＤＳＷの状態を読込む
                    If fl <> 0 Then
                        Return Err
                    End If

                    COM_OBJ.BccSet(Commnd)
                    Ret = RsSendReceive(COM_OBJ.COMNum, Commnd, RtStr, vbCr)


                    If Ret <> "" Then

                        If Ret = "Sirial Interfase Error" Then
                            Err = 2
                        Else
                            Err = 2
                        End If
                        Return Err
                    End If

                    If (Mid(Commnd, 2, ClsData.arrCommand(no).Length - 1) <> Mid(RtStr, 2, ClsData.arrCommand(no).Length - 1)) Then
                        Return 5
                    End If

                    data = Convert.ToUInt32(Mid(RtStr, 2 + 3, 2), 16)

                    If mdData.iSolDSW <> data Then

                        mdData.iSolDSW = data
                        data = data And &HF
                        para = data.ToString(ClsData.arrParaForm(no, 1))

                        Return 4
                    End If

            End Select
        Catch ex As Exception
            ' A reply that can't be parsed fails the request, and para is left as it was.
            Return 1
        End Try

        ' A command number with no matching case is neither sent nor parsed, and the result is 0.
        Return 0
    End Function
    '************************************************************************************************
    'パラメータを一括して書込む
    '************************************************************************************************
    Public Shared Function ComAllWr() As Integer
        ' Reads the status first and returns 2 without writing while iStartFl is nonzero. It then
        ' writes each setting in this order: preset count, key count, multi-key mode, auto-monitor
        ' switch, monitor enable for unit 0, on time, cycle time, off time, backflow time, repeat
        ' count and the error-stop values. The first failure stops it with 1. Last it sends SWR
        ' and polls the status.
        System.Threading.Monitor.Enter(Form1.Cont)

        Dim StrData As String '書込み用文字列
        Dim Fl As Integer = 1
        Dim No As Integer = 0


        StrData = ""
        Try

            If ComStartReq() Then '起動スイッチ状態読込み
                Return 1
            End If

            ' Any nonzero iStartFl counts as running and blocks the write.
            If ClsData.iStartFl Then
                Return 2
            End If

            '記録予定カウント書込み要求
            StrData = (ClsData.lPresetCt.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SPCT, 0)))
            If (ParaJob(DtCnst.NoCommand.SPCT, Fl, StrData)) Then
                Return 1
            End If

            'キー数書込み要求
            StrData = (ClsData.iKeyCt.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SKCT, 0)))
            If (ParaJob(DtCnst.NoCommand.SKCT, Fl, StrData)) Then
                Return 1
            End If

            '倍制御中書込み要求
            StrData = (ClsData.iMultKeyMode.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SDM, 0)))
            If (ParaJob(DtCnst.NoCommand.SDM, Fl, StrData)) Then
                Return 1
            End If

            '自動モニタースイッチ要求
            StrData = (ClsData.iSwMoniFl.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SMON, 0)))
            If (ParaJob(DtCnst.NoCommand.SMON, Fl, StrData)) Then
                Return 1
            End If

            'モニタ有効・禁止要求
            No = (0)
            ' Unit 0 and MoniBit joined by a comma, each in its SMEN format.
            StrData = No.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SMEN, 0)) & "," & ClsData.MoniBit.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SMEN, 1))
            If (ParaJob(DtCnst.NoCommand.SMEN, Fl, StrData)) Then
                Return 1
            End If


            'オン時間書込み要求
            StrData = (ClsData.fSolOnTime * 1000).ToString(ClsData.arrParaForm(DtCnst.NoCommand.SON, 0))
            If (ParaJob(DtCnst.NoCommand.SON, Fl, StrData)) Then
                Return 1
            End If

            'CPS(サイクルタイム)秒：１秒に動作する回数
            StrData = (ClsData.fSolCyTime * 1000).ToString(ClsData.arrParaForm(DtCnst.NoCommand.SCYT, 0))
            If (ParaJob(DtCnst.NoCommand.SCYT, Fl, StrData)) Then
                Return 1
            End If

            'オフ時間書込み要求
            StrData = (ClsData.fSolOffTime * 1000).ToString(ClsData.arrParaForm(DtCnst.NoCommand.SOF, 0))
            If (ParaJob(DtCnst.NoCommand.SOF, Fl, StrData)) Then
                Return 1
            End If

            'バックフロー設定時間書込み要求
            StrData = (ClsData.fSolA * 1000).ToString(ClsData.arrParaForm(DtCnst.NoCommand.SA, 0))
            If (ParaJob(DtCnst.NoCommand.SA, Fl, StrData)) Then
                Return 1
            End If

            'ソフト弁繰り返し回数書込み要求
            StrData = (ClsData.fSolR.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SRES, 0)))
            If (ParaJob(DtCnst.NoCommand.SRES, Fl, StrData)) Then
                Return 1
            End If

            'エラー停止モード、エラー制御連続回数、エラー判定カウント数
            StrData = (ClsData.iErrStopFl.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SETP, 1))) & ","
            StrData = StrData & (ClsData.iErrJudgeCt.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SETP, 1))) & ","
            StrData = StrData & (ClsData.iContMode.ToString(ClsData.arrParaForm(DtCnst.NoCommand.SETP, 1)))
            If (ParaJob(DtCnst.NoCommand.SETP, Fl, StrData)) Then
                Return 1
            End If

            'スタート要求
            StrData = "1"   'スタート
            ' The SWR case ignores para and appends "1" itself.
            If (ParaJob(DtCnst.NoCommand.SWR, Fl, StrData)) Then
                Return 1
            End If
            ' Gives the controller time before the status polling starts.
            Threading.Thread.Sleep(200)
            'スイッチ状態読出し
            For No = 0 To 100  '最大１０秒
                ' Polls until iStsStatus leaves 2 (status letter S), for up to 101 passes of at
                ' least 100 ms each. The result is 0 even if the status is still 2 when the passes
                ' run out.
                If ComStartReq() Then
                    Return 1
                End If
                If ClsData.iStsStatus <> 2 Then
                    Exit For
                End If
                Threading.Thread.Sleep(100)
            Next

        Catch ex As Exception

        End Try
        Return 0
    End Function
    '-----End------------------------------------------------------------------------------------------

    Private Shared Function RsSendReceive(ByRef COMPort As System.IO.Ports.SerialPort, ByVal Tx As String, ByRef Rx As String, ByVal del As String) As String
        ' Sends Tx and reads a reply ending in del through COM_OBJ.COM_Send_Receive, with up to
        ' three tries and 300 ms between them. A good reply (result 0 and BccCheck true) sets the
        ' link online and returns an empty string. BCC mismatches and send failures share one
        ' counter, so the text of the last failure decides the result. Example: a BCC error and
        ' then two send failures return the timeout text and mark the link offline, while three
        ' BCC errors return "BCC CHECK ERROR" and leave the online state unchanged.
        System.Threading.Monitor.Enter(Form1.Cont)
        RsSendReceive = ""
        Dim Error_cnt As Int16 = 0

        Do
            ' Cleared before each try, so data from a failed try is not passed back.
            Rx = ""
            If COM_OBJ.COM_Send_Receive(COMPort, Tx, Rx, del) = 0 Then
                If COM_OBJ.BccCheck(Rx) Then
                    COM_OBJ.ComOnline = ComState.Online
                    Error_cnt = 0
                    RsSendReceive = ""
                    Exit Do
                Else
                    RsSendReceive = "BCC CHECK ERROR"
                    ' A BCC mismatch counts as a failure too.
                    Error_cnt = Error_cnt + 1
                    If Error_cnt >= 3 Then Exit Do
                End If
            Else
                Error_cnt = Error_cnt + 1
                ' Three failures end the loop, and a transport failure marks the link offline.
                ' With the 300 ms pause after the first two, that adds 600 ms on top of three send
                ' timeouts.
                If Error_cnt >= 3 Then
                    RsSendReceive = RsSendReceive + "Sirial Interfase Error"
                    COM_OBJ.ComOnline = ComState.Offline
                    RsSendReceive = "タイムアウト"
                    Exit Do
                End If
            End If
            Threading.Thread.Sleep(300)
        Loop
    End Function
End Class
