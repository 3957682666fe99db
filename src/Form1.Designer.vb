<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.LbStatus = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TbCount = New System.Windows.Forms.TextBox()
        Me.LbTotalCt = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtSet = New System.Windows.Forms.Button()
        Me.BtStop = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.LbN = New System.Windows.Forms.Label()
        Me.Lb_N = New System.Windows.Forms.Label()
        Me.LbSolN = New System.Windows.Forms.Label()
        Me.LbA = New System.Windows.Forms.Label()
        Me.Lb_A = New System.Windows.Forms.Label()
        Me.LbSolA = New System.Windows.Forms.Label()
        Me.LbHindo = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.LbKey = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.LbDateTime = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.BtStart = New System.Windows.Forms.Button()
        Me.BtClear = New System.Windows.Forms.Button()
        Me.BtOnline = New System.Windows.Forms.Button()
        Me.TbStatus = New System.Windows.Forms.TextBox()
        Me.BtErrClr = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.LbDSW = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'LbStatus
        '
        Me.LbStatus.BackColor = System.Drawing.Color.Cyan
        Me.LbStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LbStatus.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LbStatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LbStatus.Location = New System.Drawing.Point(114, 44)
        Me.LbStatus.Name = "LbStatus"
        Me.LbStatus.Size = New System.Drawing.Size(161, 41)
        Me.LbStatus.TabIndex = 0
        Me.LbStatus.Text = "スイッチ打鍵" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "停止中"
        Me.LbStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel1.Controls.Add(Me.TbCount)
        Me.Panel1.Controls.Add(Me.LbTotalCt)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(287, 44)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(357, 109)
        Me.Panel1.TabIndex = 1
        '
        'TbCount
        '
        Me.TbCount.BackColor = System.Drawing.Color.Fuchsia
        Me.TbCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TbCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.TbCount.Font = New System.Drawing.Font("MS UI Gothic", 27.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TbCount.ForeColor = System.Drawing.Color.Lime
        Me.TbCount.Location = New System.Drawing.Point(161, 56)
        Me.TbCount.MaxLength = 10
        Me.TbCount.Name = "TbCount"
        Me.TbCount.ReadOnly = True
        Me.TbCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TbCount.ShortcutsEnabled = False
        Me.TbCount.Size = New System.Drawing.Size(188, 44)
        Me.TbCount.TabIndex = 3
        Me.TbCount.TabStop = False
        Me.TbCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LbTotalCt
        '
        Me.LbTotalCt.Font = New System.Drawing.Font("MS UI Gothic", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LbTotalCt.ForeColor = System.Drawing.Color.Yellow
        Me.LbTotalCt.Location = New System.Drawing.Point(130, 5)
        Me.LbTotalCt.Name = "LbTotalCt"
        Me.LbTotalCt.Size = New System.Drawing.Size(232, 48)
        Me.LbTotalCt.TabIndex = 2
        Me.LbTotalCt.Text = "0"
        Me.LbTotalCt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Yellow
        Me.Label3.Location = New System.Drawing.Point(5, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(154, 24)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "設定試験回数"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Yellow
        Me.Label2.Location = New System.Drawing.Point(6, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 24)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "試験回数"
        '
        'BtSet
        '
        Me.BtSet.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtSet.Font = New System.Drawing.Font("MS UI Gothic", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtSet.Location = New System.Drawing.Point(7, 254)
        Me.BtSet.Name = "BtSet"
        Me.BtSet.Size = New System.Drawing.Size(100, 69)
        Me.BtSet.TabIndex = 5
        Me.BtSet.Text = "設定"
        Me.BtSet.UseVisualStyleBackColor = False
        '
        'BtStop
        '
        Me.BtStop.BackColor = System.Drawing.Color.Red
        Me.BtStop.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtStop.Location = New System.Drawing.Point(509, 253)
        Me.BtStop.Name = "BtStop"
        Me.BtStop.Size = New System.Drawing.Size(117, 69)
        Me.BtStop.TabIndex = 1
        Me.BtStop.Text = "打鍵停止"
        Me.BtStop.UseVisualStyleBackColor = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel2.Controls.Add(Me.LbN)
        Me.Panel2.Controls.Add(Me.Lb_N)
        Me.Panel2.Controls.Add(Me.LbSolN)
        Me.Panel2.Controls.Add(Me.LbA)
        Me.Panel2.Controls.Add(Me.Lb_A)
        Me.Panel2.Controls.Add(Me.LbSolA)
        Me.Panel2.Controls.Add(Me.LbHindo)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.LbKey)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Location = New System.Drawing.Point(6, 95)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(274, 146)
        Me.Panel2.TabIndex = 7
        '
        'LbN
        '
        Me.LbN.Font = New System.Drawing.Font("MS UI Gothic", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LbN.ForeColor = System.Drawing.Color.Yellow
        Me.LbN.Location = New System.Drawing.Point(128, 106)
        Me.LbN.Name = "LbN"
        Me.LbN.Size = New System.Drawing.Size(78, 32)
        Me.LbN.TabIndex = 11
        Me.LbN.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_N
        '
        Me.Lb_N.AutoSize = True
        Me.Lb_N.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_N.ForeColor = System.Drawing.Color.Yellow
        Me.Lb_N.Location = New System.Drawing.Point(226, 113)
        Me.Lb_N.Name = "Lb_N"
        Me.Lb_N.Size = New System.Drawing.Size(28, 24)
        Me.Lb_N.TabIndex = 10
        Me.Lb_N.Text = "Ｎ"
        '
        'LbSolN
        '
        Me.LbSolN.AutoSize = True
        Me.LbSolN.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LbSolN.ForeColor = System.Drawing.Color.Yellow
        Me.LbSolN.Location = New System.Drawing.Point(8, 111)
        Me.LbSolN.Name = "LbSolN"
        Me.LbSolN.Size = New System.Drawing.Size(111, 24)
        Me.LbSolN.TabIndex = 9
        Me.LbSolN.Text = "押し圧力："
        '
        'LbA
        '
        Me.LbA.Font = New System.Drawing.Font("MS UI Gothic", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LbA.ForeColor = System.Drawing.Color.Yellow
        Me.LbA.Location = New System.Drawing.Point(128, 72)
        Me.LbA.Name = "LbA"
        Me.LbA.Size = New System.Drawing.Size(78, 32)
        Me.LbA.TabIndex = 8
        Me.LbA.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_A
        '
        Me.Lb_A.AutoSize = True
        Me.Lb_A.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_A.ForeColor = System.Drawing.Color.Yellow
        Me.Lb_A.Location = New System.Drawing.Point(227, 79)
        Me.Lb_A.Name = "Lb_A"
        Me.Lb_A.Size = New System.Drawing.Size(27, 24)
        Me.Lb_A.TabIndex = 7
        Me.Lb_A.Text = "Ａ"
        '
        'LbSolA
        '
        Me.LbSolA.AutoSize = True
        Me.LbSolA.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LbSolA.ForeColor = System.Drawing.Color.Yellow
        Me.LbSolA.Location = New System.Drawing.Point(8, 79)
        Me.LbSolA.Name = "LbSolA"
        Me.LbSolA.Size = New System.Drawing.Size(114, 24)
        Me.LbSolA.TabIndex = 6
        Me.LbSolA.Text = "SOL電流："
        '
        'LbHindo
        '
        Me.LbHindo.Font = New System.Drawing.Font("MS UI Gothic", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LbHindo.ForeColor = System.Drawing.Color.Yellow
        Me.LbHindo.Location = New System.Drawing.Point(128, 40)
        Me.LbHindo.Name = "LbHindo"
        Me.LbHindo.Size = New System.Drawing.Size(78, 32)
        Me.LbHindo.TabIndex = 5
        Me.LbHindo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Yellow
        Me.Label9.Location = New System.Drawing.Point(205, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(70, 24)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "回/秒"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Yellow
        Me.Label10.Location = New System.Drawing.Point(8, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(118, 24)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "打鍵頻度："
        '
        'LbKey
        '
        Me.LbKey.Font = New System.Drawing.Font("MS UI Gothic", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LbKey.ForeColor = System.Drawing.Color.Yellow
        Me.LbKey.Location = New System.Drawing.Point(128, 8)
        Me.LbKey.Name = "LbKey"
        Me.LbKey.Size = New System.Drawing.Size(78, 32)
        Me.LbKey.TabIndex = 2
        Me.LbKey.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Yellow
        Me.Label6.Location = New System.Drawing.Point(210, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 24)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "ＫＥＹ"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Yellow
        Me.Label5.Location = New System.Drawing.Point(8, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(118, 24)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "打鍵本数："
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel4.Controls.Add(Me.LbDateTime)
        Me.Panel4.Controls.Add(Me.Label42)
        Me.Panel4.Location = New System.Drawing.Point(381, 7)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(260, 29)
        Me.Panel4.TabIndex = 12
        '
        'LbDateTime
        '
        Me.LbDateTime.AutoSize = True
        Me.LbDateTime.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LbDateTime.ForeColor = System.Drawing.Color.Yellow
        Me.LbDateTime.Location = New System.Drawing.Point(132, 4)
        Me.LbDateTime.Name = "LbDateTime"
        Me.LbDateTime.Size = New System.Drawing.Size(119, 21)
        Me.LbDateTime.TabIndex = 1
        Me.LbDateTime.Text = "10/12 12:13"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label42.ForeColor = System.Drawing.Color.Yellow
        Me.Label42.Location = New System.Drawing.Point(3, 4)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(123, 19)
        Me.Label42.TabIndex = 0
        Me.Label42.Text = "終了予定時刻"
        '
        'BtStart
        '
        Me.BtStart.BackColor = System.Drawing.Color.Blue
        Me.BtStart.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtStart.Location = New System.Drawing.Point(376, 253)
        Me.BtStart.Name = "BtStart"
        Me.BtStart.Size = New System.Drawing.Size(117, 69)
        Me.BtStart.TabIndex = 2
        Me.BtStart.Text = "打鍵開始"
        Me.BtStart.UseVisualStyleBackColor = False
        '
        'BtClear
        '
        Me.BtClear.BackColor = System.Drawing.Color.Blue
        Me.BtClear.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtClear.Location = New System.Drawing.Point(119, 253)
        Me.BtClear.Name = "BtClear"
        Me.BtClear.Size = New System.Drawing.Size(106, 69)
        Me.BtClear.TabIndex = 4
        Me.BtClear.Text = "試験回数" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "クリア"
        Me.BtClear.UseVisualStyleBackColor = False
        '
        'BtOnline
        '
        Me.BtOnline.BackColor = System.Drawing.Color.Red
        Me.BtOnline.Font = New System.Drawing.Font("MS UI Gothic", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtOnline.ForeColor = System.Drawing.Color.Black
        Me.BtOnline.Location = New System.Drawing.Point(3, 40)
        Me.BtOnline.Name = "BtOnline"
        Me.BtOnline.Size = New System.Drawing.Size(105, 44)
        Me.BtOnline.TabIndex = 14
        Me.BtOnline.TabStop = False
        Me.BtOnline.Text = "COM"
        Me.BtOnline.UseVisualStyleBackColor = False
        '
        'TbStatus
        '
        Me.TbStatus.Location = New System.Drawing.Point(18, 353)
        Me.TbStatus.Multiline = True
        Me.TbStatus.Name = "TbStatus"
        Me.TbStatus.Size = New System.Drawing.Size(558, 66)
        Me.TbStatus.TabIndex = 18
        Me.TbStatus.TabStop = False
        Me.TbStatus.Text = Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'BtErrClr
        '
        Me.BtErrClr.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtErrClr.Enabled = False
        Me.BtErrClr.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtErrClr.Location = New System.Drawing.Point(244, 254)
        Me.BtErrClr.Name = "BtErrClr"
        Me.BtErrClr.Size = New System.Drawing.Size(101, 69)
        Me.BtErrClr.TabIndex = 3
        Me.BtErrClr.Text = "エラー" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "クリア"
        Me.BtErrClr.UseVisualStyleBackColor = False
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.TextBox1)
        Me.Panel5.Location = New System.Drawing.Point(717, 2)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(264, 394)
        Me.Panel5.TabIndex = 20
        Me.Panel5.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(15, 14)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(127, 66)
        Me.TextBox1.TabIndex = 22
        Me.TextBox1.TabStop = False
        Me.TextBox1.Text = Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel3.Controls.Add(Me.Label49)
        Me.Panel3.Controls.Add(Me.Label48)
        Me.Panel3.Controls.Add(Me.Label50)
        Me.Panel3.Controls.Add(Me.Label57)
        Me.Panel3.Controls.Add(Me.Label51)
        Me.Panel3.Controls.Add(Me.Label56)
        Me.Panel3.Controls.Add(Me.Label52)
        Me.Panel3.Controls.Add(Me.Label55)
        Me.Panel3.Controls.Add(Me.Label53)
        Me.Panel3.Controls.Add(Me.Label54)
        Me.Panel3.Location = New System.Drawing.Point(287, 159)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(357, 82)
        Me.Panel3.TabIndex = 21
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label49.ForeColor = System.Drawing.Color.Yellow
        Me.Label49.Location = New System.Drawing.Point(326, 5)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(21, 21)
        Me.Label49.TabIndex = 8
        Me.Label49.Text = "8"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label48.ForeColor = System.Drawing.Color.Yellow
        Me.Label48.Location = New System.Drawing.Point(14, 55)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(69, 21)
        Me.Label48.TabIndex = 10
        Me.Label48.Text = "スイッチ"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label50.ForeColor = System.Drawing.Color.Yellow
        Me.Label50.Location = New System.Drawing.Point(294, 5)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(21, 21)
        Me.Label50.TabIndex = 7
        Me.Label50.Text = "7"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label57.ForeColor = System.Drawing.Color.Yellow
        Me.Label57.Location = New System.Drawing.Point(10, 31)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(86, 21)
        Me.Label57.TabIndex = 0
        Me.Label57.Text = "ソレノイド"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label51.ForeColor = System.Drawing.Color.Yellow
        Me.Label51.Location = New System.Drawing.Point(262, 5)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(21, 21)
        Me.Label51.TabIndex = 6
        Me.Label51.Text = "6"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label56.ForeColor = System.Drawing.Color.Yellow
        Me.Label56.Location = New System.Drawing.Point(102, 5)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(21, 21)
        Me.Label56.TabIndex = 1
        Me.Label56.Text = "1"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label52.ForeColor = System.Drawing.Color.Yellow
        Me.Label52.Location = New System.Drawing.Point(230, 5)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(21, 21)
        Me.Label52.TabIndex = 5
        Me.Label52.Text = "5"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label55.ForeColor = System.Drawing.Color.Yellow
        Me.Label55.Location = New System.Drawing.Point(134, 5)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(21, 21)
        Me.Label55.TabIndex = 2
        Me.Label55.Text = "2"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label53.ForeColor = System.Drawing.Color.Yellow
        Me.Label53.Location = New System.Drawing.Point(198, 5)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(21, 21)
        Me.Label53.TabIndex = 4
        Me.Label53.Text = "4"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label54.ForeColor = System.Drawing.Color.Yellow
        Me.Label54.Location = New System.Drawing.Point(166, 5)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(21, 21)
        Me.Label54.TabIndex = 3
        Me.Label54.Text = "3"
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("MS UI Gothic", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(2, 2)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(359, 32)
        Me.Label13.TabIndex = 23
        Me.Label13.Text = "STS-2020C　動作モニタ画面"
        '
        'LbDSW
        '
        Me.LbDSW.AutoSize = True
        Me.LbDSW.Font = New System.Drawing.Font("MS UI Gothic", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LbDSW.ForeColor = System.Drawing.Color.Black
        Me.LbDSW.Location = New System.Drawing.Point(346, 3)
        Me.LbDSW.Name = "LbDSW"
        Me.LbDSW.Size = New System.Drawing.Size(29, 27)
        Me.LbDSW.TabIndex = 24
        Me.LbDSW.Text = "A"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(981, 432)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.LbDSW)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.BtErrClr)
        Me.Controls.Add(Me.TbStatus)
        Me.Controls.Add(Me.BtOnline)
        Me.Controls.Add(Me.BtClear)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.BtStop)
        Me.Controls.Add(Me.BtStart)
        Me.Controls.Add(Me.BtSet)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.LbStatus)
        Me.Controls.Add(Me.Panel5)
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "STS-2020C  動作モニタ"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LbStatus As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TbCount As System.Windows.Forms.TextBox
    Friend WithEvents LbTotalCt As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BtSet As System.Windows.Forms.Button
    Friend WithEvents BtStop As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LbN As System.Windows.Forms.Label
    Friend WithEvents Lb_N As System.Windows.Forms.Label
    Friend WithEvents LbSolN As System.Windows.Forms.Label
    Friend WithEvents LbA As System.Windows.Forms.Label
    Friend WithEvents Lb_A As System.Windows.Forms.Label
    Friend WithEvents LbSolA As System.Windows.Forms.Label
    Friend WithEvents LbHindo As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents LbKey As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents LbDateTime As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents BtStart As System.Windows.Forms.Button
    Friend WithEvents BtClear As System.Windows.Forms.Button
    Friend WithEvents BtOnline As System.Windows.Forms.Button
    Friend WithEvents TbStatus As System.Windows.Forms.TextBox
    Friend WithEvents BtErrClr As System.Windows.Forms.Button
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents LbDSW As System.Windows.Forms.Label

End Class
