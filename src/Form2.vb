''' <summary>
''' Settings dialog. It edits ClsData in place and has no cancel: BtSet_Click sends ClsData with
''' ComAllWr however the dialog was closed.
''' </summary>
Public Class Form2

    ''' <summary>
    ''' CbHindo gets one row per SolSet entry, in SolSet's order, so a row index is also a SolSet
    ''' index: ParaDisp selects row SolSetNo and ParaSet reads SolSet at the selected index. The
    ''' rows must exist before ParaDisp sets SelectedIndex.
    ''' </summary>
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '打鍵頻度表の行
        For Each ss As ClsSolSet In SolSet
            CbHindo.Items.Add(ss.CtPSec.ToString(DtCnst.Hindo))
        Next
        ParaDisp()
    End Sub

    'ClsData を画面へ
    Private Sub ParaDisp()
        NudPreset.Value = ClsData.lPresetCt
        ' Maximum is set before Value, and Value is capped with Math.Min, because a NumericUpDown
        ' throws on a value above its Maximum. With iSolMax 8 and iKeyCt 12 the box shows 8, and
        ' closing writes 8 back to iKeyCt.
        NudKeyCt.Maximum = ClsData.iSolMax
        NudKeyCt.Value = Math.Min(ClsData.iKeyCt, ClsData.iSolMax)
        CbHindo.SelectedIndex = SolSetNo
        NudSolA.Maximum = ClsData.fSolAMax
        NudSolA.Value = Math.Min(ClsData.fSolA, ClsData.fSolAMax)
        'CYLINDER は電流なし
        LbSolA.Visible = ClsData.strSolName <> strCylinder
        NudSolA.Visible = LbSolA.Visible
        CbSwMoni.Checked = (ClsData.iSwMoniFl = 1)
    End Sub

    Private Sub BtMoni_Click(sender As Object, e As EventArgs) Handles BtMoni.Click
        Dim winMoni As New Form3()
        winMoni.ShowDialog(Me)
        winMoni.Dispose()
    End Sub

    Private Sub BtClose_Click(sender As Object, e As EventArgs) Handles BtClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Runs however the dialog is closed, so ClsData always takes the screen values; SettingFl is
    ''' raised only after ParaSet has stored them.
    ''' </summary>
    Private Sub Form2_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ParaSet()
        SettingFl = 1
    End Sub

    '画面を ClsData へ
    Private Sub ParaSet()
        ClsData.lPresetCt = NudPreset.Value
        ClsData.iKeyCt = NudKeyCt.Value
        ClsData.fCountPSec = SolSet(CbHindo.SelectedIndex).CtPSec
        ClsData.fSolA = NudSolA.Value
        ClsData.iSwMoniFl = If(CbSwMoni.Checked, 1, 0)
        '選択行の時間・モード、電流制限、押し圧力
        Form1.SolCtPSecToPara()
        Form1.Calc.SolACheck()
        Form1.Calc.SolAToN()
    End Sub

    Private Sub BtFileSave_Click(sender As Object, e As EventArgs) Handles BtFileSave.Click
        Dim strFile As String = FileSelect(New SaveFileDialog())
        If strFile = "" Then Return
        ' ParaSet runs before the save so the file holds what is on screen, and ClsData changes
        ' now, while the dialog stays open.
        ParaSet()
        If Not Form1.File_.SettingDataSave(strFile) Then Form1.MessBoxDisp("ファイル保存が出来ません。")
    End Sub

    Private Sub BtFileRead_Click(sender As Object, e As EventArgs) Handles BtFileRead.Click
        Dim strFile As String = FileSelect(New OpenFileDialog())
        If strFile = "" Then Return
        Dim strRet As String = Form1.File_.FileDataRead(strFile)
        If strRet <> "" Then Form1.MessBoxDisp(strRet)
        '読んだ頻度の行と電流制限
        Form1.SolCtPSecToPara()
        Form1.Calc.SolACheck()
        ParaDisp()
    End Sub

    'CSV ファイルを選ぶ。保存フォルダから始め、選んだフォルダを次の保存フォルダにする
    Private Function FileSelect(dlg As FileDialog) As String
        FileSelect = ""
        dlg.Filter = "CSV ファイル (*.csv)|*.csv"
        If Form1.File_.DirectryName <> "" Then dlg.InitialDirectory = Form1.File_.DirectryName
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            FileSelect = dlg.FileName
            ' The folder is kept with a trailing backslash: picking C:\data\a.csv stores C:\data\,
            ' while C:\a.csv gives C:\, which already ends in one.
            Form1.File_.DirectryName = IO.Path.GetDirectoryName(FileSelect)
            If Not Form1.File_.DirectryName.EndsWith("\") Then Form1.File_.DirectryName &= "\"
        End If
        dlg.Dispose()
    End Function

End Class
