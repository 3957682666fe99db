<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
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
        Me.Label24 = New System.Windows.Forms.Label
        Me.GbUnit1 = New System.Windows.Forms.GroupBox
        Me.CbMoni07 = New System.Windows.Forms.CheckBox
        Me.CbMoni06 = New System.Windows.Forms.CheckBox
        Me.CbMoni05 = New System.Windows.Forms.CheckBox
        Me.CbMoni04 = New System.Windows.Forms.CheckBox
        Me.CbMoni03 = New System.Windows.Forms.CheckBox
        Me.CbMoni02 = New System.Windows.Forms.CheckBox
        Me.CbMoni01 = New System.Windows.Forms.CheckBox
        Me.CBMoni00 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CBMoni17 = New System.Windows.Forms.CheckBox
        Me.CBMoni16 = New System.Windows.Forms.CheckBox
        Me.CBMoni15 = New System.Windows.Forms.CheckBox
        Me.CBMoni14 = New System.Windows.Forms.CheckBox
        Me.CBMoni13 = New System.Windows.Forms.CheckBox
        Me.CBMoni12 = New System.Windows.Forms.CheckBox
        Me.CBMoni11 = New System.Windows.Forms.CheckBox
        Me.CBMoni10 = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CBMoni27 = New System.Windows.Forms.CheckBox
        Me.CBMoni26 = New System.Windows.Forms.CheckBox
        Me.CBMoni25 = New System.Windows.Forms.CheckBox
        Me.CBMoni24 = New System.Windows.Forms.CheckBox
        Me.CBMoni23 = New System.Windows.Forms.CheckBox
        Me.CBMoni22 = New System.Windows.Forms.CheckBox
        Me.CBMoni21 = New System.Windows.Forms.CheckBox
        Me.CBMoni20 = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.CheckBox17 = New System.Windows.Forms.CheckBox
        Me.CheckBox18 = New System.Windows.Forms.CheckBox
        Me.CheckBox19 = New System.Windows.Forms.CheckBox
        Me.CheckBox20 = New System.Windows.Forms.CheckBox
        Me.CheckBox21 = New System.Windows.Forms.CheckBox
        Me.CheckBox22 = New System.Windows.Forms.CheckBox
        Me.CheckBox23 = New System.Windows.Forms.CheckBox
        Me.CheckBox24 = New System.Windows.Forms.CheckBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.CheckBox25 = New System.Windows.Forms.CheckBox
        Me.CheckBox26 = New System.Windows.Forms.CheckBox
        Me.CheckBox27 = New System.Windows.Forms.CheckBox
        Me.CheckBox28 = New System.Windows.Forms.CheckBox
        Me.CheckBox29 = New System.Windows.Forms.CheckBox
        Me.CheckBox30 = New System.Windows.Forms.CheckBox
        Me.CheckBox31 = New System.Windows.Forms.CheckBox
        Me.CheckBox32 = New System.Windows.Forms.CheckBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.CheckBox33 = New System.Windows.Forms.CheckBox
        Me.CheckBox34 = New System.Windows.Forms.CheckBox
        Me.CheckBox35 = New System.Windows.Forms.CheckBox
        Me.CheckBox36 = New System.Windows.Forms.CheckBox
        Me.CheckBox37 = New System.Windows.Forms.CheckBox
        Me.CheckBox38 = New System.Windows.Forms.CheckBox
        Me.CheckBox39 = New System.Windows.Forms.CheckBox
        Me.CheckBox40 = New System.Windows.Forms.CheckBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.CheckBox41 = New System.Windows.Forms.CheckBox
        Me.CheckBox42 = New System.Windows.Forms.CheckBox
        Me.CheckBox43 = New System.Windows.Forms.CheckBox
        Me.CheckBox44 = New System.Windows.Forms.CheckBox
        Me.CheckBox45 = New System.Windows.Forms.CheckBox
        Me.CheckBox46 = New System.Windows.Forms.CheckBox
        Me.CheckBox47 = New System.Windows.Forms.CheckBox
        Me.CheckBox48 = New System.Windows.Forms.CheckBox
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.CheckBox49 = New System.Windows.Forms.CheckBox
        Me.CheckBox50 = New System.Windows.Forms.CheckBox
        Me.CheckBox51 = New System.Windows.Forms.CheckBox
        Me.CheckBox52 = New System.Windows.Forms.CheckBox
        Me.CheckBox53 = New System.Windows.Forms.CheckBox
        Me.CheckBox54 = New System.Windows.Forms.CheckBox
        Me.CheckBox55 = New System.Windows.Forms.CheckBox
        Me.CheckBox56 = New System.Windows.Forms.CheckBox
        Me.GbUnit1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(128, 9)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(78, 12)
        Me.Label24.TabIndex = 3
        Me.Label24.Text = "モニタビット設定"
        '
        'GbUnit1
        '
        Me.GbUnit1.Controls.Add(Me.CbMoni07)
        Me.GbUnit1.Controls.Add(Me.CbMoni06)
        Me.GbUnit1.Controls.Add(Me.CbMoni05)
        Me.GbUnit1.Controls.Add(Me.CbMoni04)
        Me.GbUnit1.Controls.Add(Me.CbMoni03)
        Me.GbUnit1.Controls.Add(Me.CbMoni02)
        Me.GbUnit1.Controls.Add(Me.CbMoni01)
        Me.GbUnit1.Controls.Add(Me.CBMoni00)
        Me.GbUnit1.Location = New System.Drawing.Point(12, 24)
        Me.GbUnit1.Name = "GbUnit1"
        Me.GbUnit1.Size = New System.Drawing.Size(300, 42)
        Me.GbUnit1.TabIndex = 17
        Me.GbUnit1.TabStop = False
        Me.GbUnit1.Text = "ユニット№ １　（マスタ）"
        '
        'CbMoni07
        '
        Me.CbMoni07.AutoSize = True
        Me.CbMoni07.Location = New System.Drawing.Point(262, 18)
        Me.CbMoni07.Name = "CbMoni07"
        Me.CbMoni07.Size = New System.Drawing.Size(32, 16)
        Me.CbMoni07.TabIndex = 24
        Me.CbMoni07.Text = "８"
        Me.CbMoni07.UseVisualStyleBackColor = True
        '
        'CbMoni06
        '
        Me.CbMoni06.AutoSize = True
        Me.CbMoni06.Location = New System.Drawing.Point(226, 18)
        Me.CbMoni06.Name = "CbMoni06"
        Me.CbMoni06.Size = New System.Drawing.Size(32, 16)
        Me.CbMoni06.TabIndex = 23
        Me.CbMoni06.Text = "７"
        Me.CbMoni06.UseVisualStyleBackColor = True
        '
        'CbMoni05
        '
        Me.CbMoni05.AutoSize = True
        Me.CbMoni05.Location = New System.Drawing.Point(190, 18)
        Me.CbMoni05.Name = "CbMoni05"
        Me.CbMoni05.Size = New System.Drawing.Size(32, 16)
        Me.CbMoni05.TabIndex = 22
        Me.CbMoni05.Text = "６"
        Me.CbMoni05.UseVisualStyleBackColor = True
        '
        'CbMoni04
        '
        Me.CbMoni04.AutoSize = True
        Me.CbMoni04.Location = New System.Drawing.Point(154, 18)
        Me.CbMoni04.Name = "CbMoni04"
        Me.CbMoni04.Size = New System.Drawing.Size(32, 16)
        Me.CbMoni04.TabIndex = 21
        Me.CbMoni04.Text = "５"
        Me.CbMoni04.UseVisualStyleBackColor = True
        '
        'CbMoni03
        '
        Me.CbMoni03.AutoSize = True
        Me.CbMoni03.Location = New System.Drawing.Point(118, 18)
        Me.CbMoni03.Name = "CbMoni03"
        Me.CbMoni03.Size = New System.Drawing.Size(32, 16)
        Me.CbMoni03.TabIndex = 20
        Me.CbMoni03.Text = "４"
        Me.CbMoni03.UseVisualStyleBackColor = True
        '
        'CbMoni02
        '
        Me.CbMoni02.AutoSize = True
        Me.CbMoni02.Location = New System.Drawing.Point(82, 18)
        Me.CbMoni02.Name = "CbMoni02"
        Me.CbMoni02.Size = New System.Drawing.Size(32, 16)
        Me.CbMoni02.TabIndex = 19
        Me.CbMoni02.Text = "３"
        Me.CbMoni02.UseVisualStyleBackColor = True
        '
        'CbMoni01
        '
        Me.CbMoni01.AutoSize = True
        Me.CbMoni01.Location = New System.Drawing.Point(46, 18)
        Me.CbMoni01.Name = "CbMoni01"
        Me.CbMoni01.Size = New System.Drawing.Size(32, 16)
        Me.CbMoni01.TabIndex = 18
        Me.CbMoni01.Text = "２"
        Me.CbMoni01.UseVisualStyleBackColor = True
        '
        'CBMoni00
        '
        Me.CBMoni00.AutoSize = True
        Me.CBMoni00.Location = New System.Drawing.Point(10, 18)
        Me.CBMoni00.Name = "CBMoni00"
        Me.CBMoni00.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni00.TabIndex = 17
        Me.CBMoni00.Text = "１"
        Me.CBMoni00.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CBMoni17)
        Me.GroupBox1.Controls.Add(Me.CBMoni16)
        Me.GroupBox1.Controls.Add(Me.CBMoni15)
        Me.GroupBox1.Controls.Add(Me.CBMoni14)
        Me.GroupBox1.Controls.Add(Me.CBMoni13)
        Me.GroupBox1.Controls.Add(Me.CBMoni12)
        Me.GroupBox1.Controls.Add(Me.CBMoni11)
        Me.GroupBox1.Controls.Add(Me.CBMoni10)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 72)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(300, 42)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "ユニット№ 2　（スレーブ）"
        '
        'CBMoni17
        '
        Me.CBMoni17.AutoSize = True
        Me.CBMoni17.Location = New System.Drawing.Point(262, 18)
        Me.CBMoni17.Name = "CBMoni17"
        Me.CBMoni17.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni17.TabIndex = 24
        Me.CBMoni17.Text = "８"
        Me.CBMoni17.UseVisualStyleBackColor = True
        '
        'CBMoni16
        '
        Me.CBMoni16.AutoSize = True
        Me.CBMoni16.Location = New System.Drawing.Point(226, 18)
        Me.CBMoni16.Name = "CBMoni16"
        Me.CBMoni16.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni16.TabIndex = 23
        Me.CBMoni16.Text = "７"
        Me.CBMoni16.UseVisualStyleBackColor = True
        '
        'CBMoni15
        '
        Me.CBMoni15.AutoSize = True
        Me.CBMoni15.Location = New System.Drawing.Point(190, 18)
        Me.CBMoni15.Name = "CBMoni15"
        Me.CBMoni15.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni15.TabIndex = 22
        Me.CBMoni15.Text = "６"
        Me.CBMoni15.UseVisualStyleBackColor = True
        '
        'CBMoni14
        '
        Me.CBMoni14.AutoSize = True
        Me.CBMoni14.Location = New System.Drawing.Point(154, 18)
        Me.CBMoni14.Name = "CBMoni14"
        Me.CBMoni14.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni14.TabIndex = 21
        Me.CBMoni14.Text = "５"
        Me.CBMoni14.UseVisualStyleBackColor = True
        '
        'CBMoni13
        '
        Me.CBMoni13.AutoSize = True
        Me.CBMoni13.Location = New System.Drawing.Point(118, 18)
        Me.CBMoni13.Name = "CBMoni13"
        Me.CBMoni13.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni13.TabIndex = 20
        Me.CBMoni13.Text = "４"
        Me.CBMoni13.UseVisualStyleBackColor = True
        '
        'CBMoni12
        '
        Me.CBMoni12.AutoSize = True
        Me.CBMoni12.Location = New System.Drawing.Point(82, 18)
        Me.CBMoni12.Name = "CBMoni12"
        Me.CBMoni12.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni12.TabIndex = 19
        Me.CBMoni12.Text = "３"
        Me.CBMoni12.UseVisualStyleBackColor = True
        '
        'CBMoni11
        '
        Me.CBMoni11.AutoSize = True
        Me.CBMoni11.Location = New System.Drawing.Point(46, 18)
        Me.CBMoni11.Name = "CBMoni11"
        Me.CBMoni11.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni11.TabIndex = 18
        Me.CBMoni11.Text = "２"
        Me.CBMoni11.UseVisualStyleBackColor = True
        '
        'CBMoni10
        '
        Me.CBMoni10.AutoSize = True
        Me.CBMoni10.Location = New System.Drawing.Point(10, 18)
        Me.CBMoni10.Name = "CBMoni10"
        Me.CBMoni10.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni10.TabIndex = 17
        Me.CBMoni10.Text = "１"
        Me.CBMoni10.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CBMoni27)
        Me.GroupBox2.Controls.Add(Me.CBMoni26)
        Me.GroupBox2.Controls.Add(Me.CBMoni25)
        Me.GroupBox2.Controls.Add(Me.CBMoni24)
        Me.GroupBox2.Controls.Add(Me.CBMoni23)
        Me.GroupBox2.Controls.Add(Me.CBMoni22)
        Me.GroupBox2.Controls.Add(Me.CBMoni21)
        Me.GroupBox2.Controls.Add(Me.CBMoni20)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 120)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(300, 42)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "ユニット№ ３　（スレーブ）"
        '
        'CBMoni27
        '
        Me.CBMoni27.AutoSize = True
        Me.CBMoni27.Location = New System.Drawing.Point(262, 18)
        Me.CBMoni27.Name = "CBMoni27"
        Me.CBMoni27.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni27.TabIndex = 24
        Me.CBMoni27.Text = "８"
        Me.CBMoni27.UseVisualStyleBackColor = True
        '
        'CBMoni26
        '
        Me.CBMoni26.AutoSize = True
        Me.CBMoni26.Location = New System.Drawing.Point(226, 18)
        Me.CBMoni26.Name = "CBMoni26"
        Me.CBMoni26.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni26.TabIndex = 23
        Me.CBMoni26.Text = "７"
        Me.CBMoni26.UseVisualStyleBackColor = True
        '
        'CBMoni25
        '
        Me.CBMoni25.AutoSize = True
        Me.CBMoni25.Location = New System.Drawing.Point(190, 18)
        Me.CBMoni25.Name = "CBMoni25"
        Me.CBMoni25.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni25.TabIndex = 22
        Me.CBMoni25.Text = "６"
        Me.CBMoni25.UseVisualStyleBackColor = True
        '
        'CBMoni24
        '
        Me.CBMoni24.AutoSize = True
        Me.CBMoni24.Location = New System.Drawing.Point(154, 18)
        Me.CBMoni24.Name = "CBMoni24"
        Me.CBMoni24.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni24.TabIndex = 21
        Me.CBMoni24.Text = "５"
        Me.CBMoni24.UseVisualStyleBackColor = True
        '
        'CBMoni23
        '
        Me.CBMoni23.AutoSize = True
        Me.CBMoni23.Location = New System.Drawing.Point(118, 18)
        Me.CBMoni23.Name = "CBMoni23"
        Me.CBMoni23.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni23.TabIndex = 20
        Me.CBMoni23.Text = "４"
        Me.CBMoni23.UseVisualStyleBackColor = True
        '
        'CBMoni22
        '
        Me.CBMoni22.AutoSize = True
        Me.CBMoni22.Location = New System.Drawing.Point(82, 18)
        Me.CBMoni22.Name = "CBMoni22"
        Me.CBMoni22.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni22.TabIndex = 19
        Me.CBMoni22.Text = "３"
        Me.CBMoni22.UseVisualStyleBackColor = True
        '
        'CBMoni21
        '
        Me.CBMoni21.AutoSize = True
        Me.CBMoni21.Location = New System.Drawing.Point(46, 18)
        Me.CBMoni21.Name = "CBMoni21"
        Me.CBMoni21.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni21.TabIndex = 18
        Me.CBMoni21.Text = "２"
        Me.CBMoni21.UseVisualStyleBackColor = True
        '
        'CBMoni20
        '
        Me.CBMoni20.AutoSize = True
        Me.CBMoni20.Location = New System.Drawing.Point(10, 18)
        Me.CBMoni20.Name = "CBMoni20"
        Me.CBMoni20.Size = New System.Drawing.Size(32, 16)
        Me.CBMoni20.TabIndex = 17
        Me.CBMoni20.Text = "１"
        Me.CBMoni20.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CheckBox17)
        Me.GroupBox3.Controls.Add(Me.CheckBox18)
        Me.GroupBox3.Controls.Add(Me.CheckBox19)
        Me.GroupBox3.Controls.Add(Me.CheckBox20)
        Me.GroupBox3.Controls.Add(Me.CheckBox21)
        Me.GroupBox3.Controls.Add(Me.CheckBox22)
        Me.GroupBox3.Controls.Add(Me.CheckBox23)
        Me.GroupBox3.Controls.Add(Me.CheckBox24)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 168)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(300, 42)
        Me.GroupBox3.TabIndex = 20
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "ユニット№ ４　（スレーブ）"
        '
        'CheckBox17
        '
        Me.CheckBox17.AutoSize = True
        Me.CheckBox17.Location = New System.Drawing.Point(262, 18)
        Me.CheckBox17.Name = "CheckBox17"
        Me.CheckBox17.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox17.TabIndex = 24
        Me.CheckBox17.Text = "８"
        Me.CheckBox17.UseVisualStyleBackColor = True
        '
        'CheckBox18
        '
        Me.CheckBox18.AutoSize = True
        Me.CheckBox18.Location = New System.Drawing.Point(226, 18)
        Me.CheckBox18.Name = "CheckBox18"
        Me.CheckBox18.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox18.TabIndex = 23
        Me.CheckBox18.Text = "７"
        Me.CheckBox18.UseVisualStyleBackColor = True
        '
        'CheckBox19
        '
        Me.CheckBox19.AutoSize = True
        Me.CheckBox19.Location = New System.Drawing.Point(190, 18)
        Me.CheckBox19.Name = "CheckBox19"
        Me.CheckBox19.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox19.TabIndex = 22
        Me.CheckBox19.Text = "６"
        Me.CheckBox19.UseVisualStyleBackColor = True
        '
        'CheckBox20
        '
        Me.CheckBox20.AutoSize = True
        Me.CheckBox20.Location = New System.Drawing.Point(154, 18)
        Me.CheckBox20.Name = "CheckBox20"
        Me.CheckBox20.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox20.TabIndex = 21
        Me.CheckBox20.Text = "５"
        Me.CheckBox20.UseVisualStyleBackColor = True
        '
        'CheckBox21
        '
        Me.CheckBox21.AutoSize = True
        Me.CheckBox21.Location = New System.Drawing.Point(118, 18)
        Me.CheckBox21.Name = "CheckBox21"
        Me.CheckBox21.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox21.TabIndex = 20
        Me.CheckBox21.Text = "４"
        Me.CheckBox21.UseVisualStyleBackColor = True
        '
        'CheckBox22
        '
        Me.CheckBox22.AutoSize = True
        Me.CheckBox22.Location = New System.Drawing.Point(82, 18)
        Me.CheckBox22.Name = "CheckBox22"
        Me.CheckBox22.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox22.TabIndex = 19
        Me.CheckBox22.Text = "３"
        Me.CheckBox22.UseVisualStyleBackColor = True
        '
        'CheckBox23
        '
        Me.CheckBox23.AutoSize = True
        Me.CheckBox23.Location = New System.Drawing.Point(46, 18)
        Me.CheckBox23.Name = "CheckBox23"
        Me.CheckBox23.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox23.TabIndex = 18
        Me.CheckBox23.Text = "２"
        Me.CheckBox23.UseVisualStyleBackColor = True
        '
        'CheckBox24
        '
        Me.CheckBox24.AutoSize = True
        Me.CheckBox24.Location = New System.Drawing.Point(10, 18)
        Me.CheckBox24.Name = "CheckBox24"
        Me.CheckBox24.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox24.TabIndex = 17
        Me.CheckBox24.Text = "１"
        Me.CheckBox24.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CheckBox25)
        Me.GroupBox4.Controls.Add(Me.CheckBox26)
        Me.GroupBox4.Controls.Add(Me.CheckBox27)
        Me.GroupBox4.Controls.Add(Me.CheckBox28)
        Me.GroupBox4.Controls.Add(Me.CheckBox29)
        Me.GroupBox4.Controls.Add(Me.CheckBox30)
        Me.GroupBox4.Controls.Add(Me.CheckBox31)
        Me.GroupBox4.Controls.Add(Me.CheckBox32)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 216)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(300, 42)
        Me.GroupBox4.TabIndex = 25
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "ユニット№ ５　（スレーブ）"
        '
        'CheckBox25
        '
        Me.CheckBox25.AutoSize = True
        Me.CheckBox25.Location = New System.Drawing.Point(262, 18)
        Me.CheckBox25.Name = "CheckBox25"
        Me.CheckBox25.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox25.TabIndex = 24
        Me.CheckBox25.Text = "８"
        Me.CheckBox25.UseVisualStyleBackColor = True
        '
        'CheckBox26
        '
        Me.CheckBox26.AutoSize = True
        Me.CheckBox26.Location = New System.Drawing.Point(226, 18)
        Me.CheckBox26.Name = "CheckBox26"
        Me.CheckBox26.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox26.TabIndex = 23
        Me.CheckBox26.Text = "７"
        Me.CheckBox26.UseVisualStyleBackColor = True
        '
        'CheckBox27
        '
        Me.CheckBox27.AutoSize = True
        Me.CheckBox27.Location = New System.Drawing.Point(190, 18)
        Me.CheckBox27.Name = "CheckBox27"
        Me.CheckBox27.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox27.TabIndex = 22
        Me.CheckBox27.Text = "６"
        Me.CheckBox27.UseVisualStyleBackColor = True
        '
        'CheckBox28
        '
        Me.CheckBox28.AutoSize = True
        Me.CheckBox28.Location = New System.Drawing.Point(154, 18)
        Me.CheckBox28.Name = "CheckBox28"
        Me.CheckBox28.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox28.TabIndex = 21
        Me.CheckBox28.Text = "５"
        Me.CheckBox28.UseVisualStyleBackColor = True
        '
        'CheckBox29
        '
        Me.CheckBox29.AutoSize = True
        Me.CheckBox29.Location = New System.Drawing.Point(118, 18)
        Me.CheckBox29.Name = "CheckBox29"
        Me.CheckBox29.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox29.TabIndex = 20
        Me.CheckBox29.Text = "４"
        Me.CheckBox29.UseVisualStyleBackColor = True
        '
        'CheckBox30
        '
        Me.CheckBox30.AutoSize = True
        Me.CheckBox30.Location = New System.Drawing.Point(82, 18)
        Me.CheckBox30.Name = "CheckBox30"
        Me.CheckBox30.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox30.TabIndex = 19
        Me.CheckBox30.Text = "３"
        Me.CheckBox30.UseVisualStyleBackColor = True
        '
        'CheckBox31
        '
        Me.CheckBox31.AutoSize = True
        Me.CheckBox31.Location = New System.Drawing.Point(46, 18)
        Me.CheckBox31.Name = "CheckBox31"
        Me.CheckBox31.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox31.TabIndex = 18
        Me.CheckBox31.Text = "２"
        Me.CheckBox31.UseVisualStyleBackColor = True
        '
        'CheckBox32
        '
        Me.CheckBox32.AutoSize = True
        Me.CheckBox32.Location = New System.Drawing.Point(10, 18)
        Me.CheckBox32.Name = "CheckBox32"
        Me.CheckBox32.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox32.TabIndex = 17
        Me.CheckBox32.Text = "１"
        Me.CheckBox32.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CheckBox33)
        Me.GroupBox5.Controls.Add(Me.CheckBox34)
        Me.GroupBox5.Controls.Add(Me.CheckBox35)
        Me.GroupBox5.Controls.Add(Me.CheckBox36)
        Me.GroupBox5.Controls.Add(Me.CheckBox37)
        Me.GroupBox5.Controls.Add(Me.CheckBox38)
        Me.GroupBox5.Controls.Add(Me.CheckBox39)
        Me.GroupBox5.Controls.Add(Me.CheckBox40)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 264)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(300, 42)
        Me.GroupBox5.TabIndex = 26
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "ユニット№ ６　（スレーブ）"
        '
        'CheckBox33
        '
        Me.CheckBox33.AutoSize = True
        Me.CheckBox33.Location = New System.Drawing.Point(262, 18)
        Me.CheckBox33.Name = "CheckBox33"
        Me.CheckBox33.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox33.TabIndex = 24
        Me.CheckBox33.Text = "８"
        Me.CheckBox33.UseVisualStyleBackColor = True
        '
        'CheckBox34
        '
        Me.CheckBox34.AutoSize = True
        Me.CheckBox34.Location = New System.Drawing.Point(226, 18)
        Me.CheckBox34.Name = "CheckBox34"
        Me.CheckBox34.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox34.TabIndex = 23
        Me.CheckBox34.Text = "７"
        Me.CheckBox34.UseVisualStyleBackColor = True
        '
        'CheckBox35
        '
        Me.CheckBox35.AutoSize = True
        Me.CheckBox35.Location = New System.Drawing.Point(190, 18)
        Me.CheckBox35.Name = "CheckBox35"
        Me.CheckBox35.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox35.TabIndex = 22
        Me.CheckBox35.Text = "６"
        Me.CheckBox35.UseVisualStyleBackColor = True
        '
        'CheckBox36
        '
        Me.CheckBox36.AutoSize = True
        Me.CheckBox36.Location = New System.Drawing.Point(154, 18)
        Me.CheckBox36.Name = "CheckBox36"
        Me.CheckBox36.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox36.TabIndex = 21
        Me.CheckBox36.Text = "５"
        Me.CheckBox36.UseVisualStyleBackColor = True
        '
        'CheckBox37
        '
        Me.CheckBox37.AutoSize = True
        Me.CheckBox37.Location = New System.Drawing.Point(118, 18)
        Me.CheckBox37.Name = "CheckBox37"
        Me.CheckBox37.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox37.TabIndex = 20
        Me.CheckBox37.Text = "４"
        Me.CheckBox37.UseVisualStyleBackColor = True
        '
        'CheckBox38
        '
        Me.CheckBox38.AutoSize = True
        Me.CheckBox38.Location = New System.Drawing.Point(82, 18)
        Me.CheckBox38.Name = "CheckBox38"
        Me.CheckBox38.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox38.TabIndex = 19
        Me.CheckBox38.Text = "３"
        Me.CheckBox38.UseVisualStyleBackColor = True
        '
        'CheckBox39
        '
        Me.CheckBox39.AutoSize = True
        Me.CheckBox39.Location = New System.Drawing.Point(46, 18)
        Me.CheckBox39.Name = "CheckBox39"
        Me.CheckBox39.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox39.TabIndex = 18
        Me.CheckBox39.Text = "２"
        Me.CheckBox39.UseVisualStyleBackColor = True
        '
        'CheckBox40
        '
        Me.CheckBox40.AutoSize = True
        Me.CheckBox40.Location = New System.Drawing.Point(10, 18)
        Me.CheckBox40.Name = "CheckBox40"
        Me.CheckBox40.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox40.TabIndex = 17
        Me.CheckBox40.Text = "１"
        Me.CheckBox40.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.CheckBox41)
        Me.GroupBox6.Controls.Add(Me.CheckBox42)
        Me.GroupBox6.Controls.Add(Me.CheckBox43)
        Me.GroupBox6.Controls.Add(Me.CheckBox44)
        Me.GroupBox6.Controls.Add(Me.CheckBox45)
        Me.GroupBox6.Controls.Add(Me.CheckBox46)
        Me.GroupBox6.Controls.Add(Me.CheckBox47)
        Me.GroupBox6.Controls.Add(Me.CheckBox48)
        Me.GroupBox6.Location = New System.Drawing.Point(12, 312)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(300, 42)
        Me.GroupBox6.TabIndex = 25
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "ユニット№ 7　（スレーブ）"
        '
        'CheckBox41
        '
        Me.CheckBox41.AutoSize = True
        Me.CheckBox41.Location = New System.Drawing.Point(262, 18)
        Me.CheckBox41.Name = "CheckBox41"
        Me.CheckBox41.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox41.TabIndex = 24
        Me.CheckBox41.Text = "８"
        Me.CheckBox41.UseVisualStyleBackColor = True
        '
        'CheckBox42
        '
        Me.CheckBox42.AutoSize = True
        Me.CheckBox42.Location = New System.Drawing.Point(226, 18)
        Me.CheckBox42.Name = "CheckBox42"
        Me.CheckBox42.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox42.TabIndex = 23
        Me.CheckBox42.Text = "７"
        Me.CheckBox42.UseVisualStyleBackColor = True
        '
        'CheckBox43
        '
        Me.CheckBox43.AutoSize = True
        Me.CheckBox43.Location = New System.Drawing.Point(190, 18)
        Me.CheckBox43.Name = "CheckBox43"
        Me.CheckBox43.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox43.TabIndex = 22
        Me.CheckBox43.Text = "６"
        Me.CheckBox43.UseVisualStyleBackColor = True
        '
        'CheckBox44
        '
        Me.CheckBox44.AutoSize = True
        Me.CheckBox44.Location = New System.Drawing.Point(154, 18)
        Me.CheckBox44.Name = "CheckBox44"
        Me.CheckBox44.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox44.TabIndex = 21
        Me.CheckBox44.Text = "５"
        Me.CheckBox44.UseVisualStyleBackColor = True
        '
        'CheckBox45
        '
        Me.CheckBox45.AutoSize = True
        Me.CheckBox45.Location = New System.Drawing.Point(118, 18)
        Me.CheckBox45.Name = "CheckBox45"
        Me.CheckBox45.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox45.TabIndex = 20
        Me.CheckBox45.Text = "４"
        Me.CheckBox45.UseVisualStyleBackColor = True
        '
        'CheckBox46
        '
        Me.CheckBox46.AutoSize = True
        Me.CheckBox46.Location = New System.Drawing.Point(82, 18)
        Me.CheckBox46.Name = "CheckBox46"
        Me.CheckBox46.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox46.TabIndex = 19
        Me.CheckBox46.Text = "３"
        Me.CheckBox46.UseVisualStyleBackColor = True
        '
        'CheckBox47
        '
        Me.CheckBox47.AutoSize = True
        Me.CheckBox47.Location = New System.Drawing.Point(46, 18)
        Me.CheckBox47.Name = "CheckBox47"
        Me.CheckBox47.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox47.TabIndex = 18
        Me.CheckBox47.Text = "２"
        Me.CheckBox47.UseVisualStyleBackColor = True
        '
        'CheckBox48
        '
        Me.CheckBox48.AutoSize = True
        Me.CheckBox48.Location = New System.Drawing.Point(10, 18)
        Me.CheckBox48.Name = "CheckBox48"
        Me.CheckBox48.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox48.TabIndex = 17
        Me.CheckBox48.Text = "１"
        Me.CheckBox48.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.CheckBox49)
        Me.GroupBox7.Controls.Add(Me.CheckBox50)
        Me.GroupBox7.Controls.Add(Me.CheckBox51)
        Me.GroupBox7.Controls.Add(Me.CheckBox52)
        Me.GroupBox7.Controls.Add(Me.CheckBox53)
        Me.GroupBox7.Controls.Add(Me.CheckBox54)
        Me.GroupBox7.Controls.Add(Me.CheckBox55)
        Me.GroupBox7.Controls.Add(Me.CheckBox56)
        Me.GroupBox7.Location = New System.Drawing.Point(12, 360)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(300, 42)
        Me.GroupBox7.TabIndex = 27
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "ユニット№ 8　（スレーブ）"
        '
        'CheckBox49
        '
        Me.CheckBox49.AutoSize = True
        Me.CheckBox49.Location = New System.Drawing.Point(262, 18)
        Me.CheckBox49.Name = "CheckBox49"
        Me.CheckBox49.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox49.TabIndex = 24
        Me.CheckBox49.Text = "８"
        Me.CheckBox49.UseVisualStyleBackColor = True
        '
        'CheckBox50
        '
        Me.CheckBox50.AutoSize = True
        Me.CheckBox50.Location = New System.Drawing.Point(226, 18)
        Me.CheckBox50.Name = "CheckBox50"
        Me.CheckBox50.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox50.TabIndex = 23
        Me.CheckBox50.Text = "７"
        Me.CheckBox50.UseVisualStyleBackColor = True
        '
        'CheckBox51
        '
        Me.CheckBox51.AutoSize = True
        Me.CheckBox51.Location = New System.Drawing.Point(190, 18)
        Me.CheckBox51.Name = "CheckBox51"
        Me.CheckBox51.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox51.TabIndex = 22
        Me.CheckBox51.Text = "６"
        Me.CheckBox51.UseVisualStyleBackColor = True
        '
        'CheckBox52
        '
        Me.CheckBox52.AutoSize = True
        Me.CheckBox52.Location = New System.Drawing.Point(154, 18)
        Me.CheckBox52.Name = "CheckBox52"
        Me.CheckBox52.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox52.TabIndex = 21
        Me.CheckBox52.Text = "５"
        Me.CheckBox52.UseVisualStyleBackColor = True
        '
        'CheckBox53
        '
        Me.CheckBox53.AutoSize = True
        Me.CheckBox53.Location = New System.Drawing.Point(118, 18)
        Me.CheckBox53.Name = "CheckBox53"
        Me.CheckBox53.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox53.TabIndex = 20
        Me.CheckBox53.Text = "４"
        Me.CheckBox53.UseVisualStyleBackColor = True
        '
        'CheckBox54
        '
        Me.CheckBox54.AutoSize = True
        Me.CheckBox54.Location = New System.Drawing.Point(82, 18)
        Me.CheckBox54.Name = "CheckBox54"
        Me.CheckBox54.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox54.TabIndex = 19
        Me.CheckBox54.Text = "３"
        Me.CheckBox54.UseVisualStyleBackColor = True
        '
        'CheckBox55
        '
        Me.CheckBox55.AutoSize = True
        Me.CheckBox55.Location = New System.Drawing.Point(46, 18)
        Me.CheckBox55.Name = "CheckBox55"
        Me.CheckBox55.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox55.TabIndex = 18
        Me.CheckBox55.Text = "２"
        Me.CheckBox55.UseVisualStyleBackColor = True
        '
        'CheckBox56
        '
        Me.CheckBox56.AutoSize = True
        Me.CheckBox56.Location = New System.Drawing.Point(10, 18)
        Me.CheckBox56.Name = "CheckBox56"
        Me.CheckBox56.Size = New System.Drawing.Size(32, 16)
        Me.CheckBox56.TabIndex = 17
        Me.CheckBox56.Text = "１"
        Me.CheckBox56.UseVisualStyleBackColor = True
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(342, 484)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GbUnit1)
        Me.Controls.Add(Me.Label24)
        Me.Name = "Form3"
        Me.Text = "ソレノイド動作選択"
        Me.GbUnit1.ResumeLayout(False)
        Me.GbUnit1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents GbUnit1 As System.Windows.Forms.GroupBox
    Friend WithEvents CbMoni07 As System.Windows.Forms.CheckBox
    Friend WithEvents CbMoni06 As System.Windows.Forms.CheckBox
    Friend WithEvents CbMoni05 As System.Windows.Forms.CheckBox
    Friend WithEvents CbMoni04 As System.Windows.Forms.CheckBox
    Friend WithEvents CbMoni03 As System.Windows.Forms.CheckBox
    Friend WithEvents CbMoni02 As System.Windows.Forms.CheckBox
    Friend WithEvents CbMoni01 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni00 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CBMoni17 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni16 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni15 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni14 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni13 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni12 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni11 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni10 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CBMoni27 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni26 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni25 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni24 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni23 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni22 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni21 As System.Windows.Forms.CheckBox
    Friend WithEvents CBMoni20 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox17 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox18 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox19 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox20 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox21 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox22 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox23 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox24 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox25 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox26 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox27 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox28 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox29 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox30 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox31 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox32 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox33 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox34 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox35 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox36 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox37 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox38 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox39 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox40 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox41 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox42 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox43 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox44 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox45 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox46 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox47 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox48 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox49 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox50 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox51 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox52 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox53 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox54 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox55 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox56 As System.Windows.Forms.CheckBox
End Class
