''' <summary>
''' Settings dialog. It edits ClsData in place and has no cancel: BtSet_Click sends ClsData with
''' ComAllWr however the dialog was closed.
''' </summary>
Public Class Form2

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        NudPreset.Value = ClsData.lPresetCt
        NudKeyCt.Maximum = ClsData.iSolMax
        NudKeyCt.Value = Math.Min(ClsData.iKeyCt, ClsData.iSolMax)
        '打鍵頻度表の行
        For Each ss As ClsSolSet In SolSet
            CbHindo.Items.Add(ss.CtPSec.ToString(DtCnst.Hindo))
        Next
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

    Private Sub Form2_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ClsData.lPresetCt = NudPreset.Value
        ClsData.iKeyCt = NudKeyCt.Value
        ClsData.fCountPSec = SolSet(CbHindo.SelectedIndex).CtPSec
        ClsData.fSolA = NudSolA.Value
        ClsData.iSwMoniFl = If(CbSwMoni.Checked, 1, 0)
        '選択行の時間・モード、電流制限、押し圧力
        Form1.SolCtPSecToPara()
        Form1.Calc.SolACheck()
        Form1.Calc.SolAToN()
        SettingFl = 1
    End Sub

End Class
