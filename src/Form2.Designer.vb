<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LbPreset = New System.Windows.Forms.Label
        Me.NudPreset = New System.Windows.Forms.NumericUpDown
        Me.LbKeyCt = New System.Windows.Forms.Label
        Me.NudKeyCt = New System.Windows.Forms.NumericUpDown
        Me.LbHindo = New System.Windows.Forms.Label
        Me.CbHindo = New System.Windows.Forms.ComboBox
        Me.LbSolA = New System.Windows.Forms.Label
        Me.NudSolA = New System.Windows.Forms.NumericUpDown
        Me.CbSwMoni = New System.Windows.Forms.CheckBox
        Me.BtMoni = New System.Windows.Forms.Button
        Me.BtClose = New System.Windows.Forms.Button
        Me.BtFileSave = New System.Windows.Forms.Button
        Me.BtFileRead = New System.Windows.Forms.Button
        CType(Me.NudPreset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudKeyCt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudSolA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LbPreset
        '
        Me.LbPreset.AutoSize = True
        Me.LbPreset.Location = New System.Drawing.Point(12, 16)
        Me.LbPreset.Name = "LbPreset"
        Me.LbPreset.Text = "設定試験回数"
        '
        'NudPreset
        '
        Me.NudPreset.Location = New System.Drawing.Point(120, 12)
        Me.NudPreset.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.NudPreset.Name = "NudPreset"
        Me.NudPreset.Size = New System.Drawing.Size(120, 19)
        Me.NudPreset.TabIndex = 0
        Me.NudPreset.ThousandsSeparator = True
        '
        'LbKeyCt
        '
        Me.LbKeyCt.AutoSize = True
        Me.LbKeyCt.Location = New System.Drawing.Point(12, 46)
        Me.LbKeyCt.Name = "LbKeyCt"
        Me.LbKeyCt.Text = "打鍵本数"
        '
        'NudKeyCt
        '
        Me.NudKeyCt.Location = New System.Drawing.Point(120, 42)
        Me.NudKeyCt.Name = "NudKeyCt"
        Me.NudKeyCt.Size = New System.Drawing.Size(120, 19)
        Me.NudKeyCt.TabIndex = 1
        '
        'LbHindo
        '
        Me.LbHindo.AutoSize = True
        Me.LbHindo.Location = New System.Drawing.Point(12, 76)
        Me.LbHindo.Name = "LbHindo"
        Me.LbHindo.Text = "打鍵頻度"
        '
        'CbHindo
        '
        Me.CbHindo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbHindo.Location = New System.Drawing.Point(120, 72)
        Me.CbHindo.Name = "CbHindo"
        Me.CbHindo.Size = New System.Drawing.Size(120, 20)
        Me.CbHindo.TabIndex = 2
        '
        'LbSolA
        '
        Me.LbSolA.AutoSize = True
        Me.LbSolA.Location = New System.Drawing.Point(12, 106)
        Me.LbSolA.Name = "LbSolA"
        Me.LbSolA.Text = "SOL電流"
        '
        'NudSolA
        '
        Me.NudSolA.DecimalPlaces = 3
        Me.NudSolA.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.NudSolA.Location = New System.Drawing.Point(120, 102)
        Me.NudSolA.Name = "NudSolA"
        Me.NudSolA.Size = New System.Drawing.Size(120, 19)
        Me.NudSolA.TabIndex = 3
        '
        'CbSwMoni
        '
        Me.CbSwMoni.AutoSize = True
        Me.CbSwMoni.Location = New System.Drawing.Point(14, 134)
        Me.CbSwMoni.Name = "CbSwMoni"
        Me.CbSwMoni.TabIndex = 4
        Me.CbSwMoni.Text = "スイッチモニタ"
        Me.CbSwMoni.UseVisualStyleBackColor = True
        '
        'BtMoni
        '
        Me.BtMoni.Location = New System.Drawing.Point(12, 164)
        Me.BtMoni.Name = "BtMoni"
        Me.BtMoni.Size = New System.Drawing.Size(110, 28)
        Me.BtMoni.TabIndex = 5
        Me.BtMoni.Text = "モニタビット設定"
        Me.BtMoni.UseVisualStyleBackColor = True
        '
        'BtClose
        '
        Me.BtClose.Location = New System.Drawing.Point(150, 164)
        Me.BtClose.Name = "BtClose"
        Me.BtClose.Size = New System.Drawing.Size(90, 28)
        Me.BtClose.TabIndex = 6
        Me.BtClose.Text = "閉じる"
        Me.BtClose.UseVisualStyleBackColor = True
        '
        'BtFileSave
        '
        Me.BtFileSave.Location = New System.Drawing.Point(12, 198)
        Me.BtFileSave.Name = "BtFileSave"
        Me.BtFileSave.Size = New System.Drawing.Size(110, 28)
        Me.BtFileSave.TabIndex = 7
        Me.BtFileSave.Text = "ファイル保存"
        Me.BtFileSave.UseVisualStyleBackColor = True
        '
        'BtFileRead
        '
        Me.BtFileRead.Location = New System.Drawing.Point(130, 198)
        Me.BtFileRead.Name = "BtFileRead"
        Me.BtFileRead.Size = New System.Drawing.Size(110, 28)
        Me.BtFileRead.TabIndex = 8
        Me.BtFileRead.Text = "ファイル読込"
        Me.BtFileRead.UseVisualStyleBackColor = True
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(254, 240)
        Me.Controls.Add(Me.LbPreset)
        Me.Controls.Add(Me.NudPreset)
        Me.Controls.Add(Me.LbKeyCt)
        Me.Controls.Add(Me.NudKeyCt)
        Me.Controls.Add(Me.LbHindo)
        Me.Controls.Add(Me.CbHindo)
        Me.Controls.Add(Me.LbSolA)
        Me.Controls.Add(Me.NudSolA)
        Me.Controls.Add(Me.CbSwMoni)
        Me.Controls.Add(Me.BtMoni)
        Me.Controls.Add(Me.BtClose)
        Me.Controls.Add(Me.BtFileSave)
        Me.Controls.Add(Me.BtFileRead)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form2"
        Me.Text = "設定"
        CType(Me.NudPreset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudKeyCt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudSolA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LbPreset As System.Windows.Forms.Label
    Friend WithEvents NudPreset As System.Windows.Forms.NumericUpDown
    Friend WithEvents LbKeyCt As System.Windows.Forms.Label
    Friend WithEvents NudKeyCt As System.Windows.Forms.NumericUpDown
    Friend WithEvents LbHindo As System.Windows.Forms.Label
    Friend WithEvents CbHindo As System.Windows.Forms.ComboBox
    Friend WithEvents LbSolA As System.Windows.Forms.Label
    Friend WithEvents NudSolA As System.Windows.Forms.NumericUpDown
    Friend WithEvents CbSwMoni As System.Windows.Forms.CheckBox
    Friend WithEvents BtMoni As System.Windows.Forms.Button
    Friend WithEvents BtClose As System.Windows.Forms.Button
    Friend WithEvents BtFileSave As System.Windows.Forms.Button
    Friend WithEvents BtFileRead As System.Windows.Forms.Button
End Class
