Partial Class KMU701
#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Note: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KMU701))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.btnUL = New System.Windows.Forms.MenuItem
        Me.btnExit = New System.Windows.Forms.MenuItem
        Me.btnCancel = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.U52_04 = New System.Windows.Forms.TextBox
        Me.loadstatus = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Grid1 = New System.Windows.Forms.DataGrid
        Me.U54_02A = New System.Windows.Forms.TextBox
        Me.U54_02D = New System.Windows.Forms.TextBox
        Me.U54_02E = New System.Windows.Forms.TextBox
        Me.U54_02B = New System.Windows.Forms.TextBox
        Me.U54_02F = New System.Windows.Forms.TextBox
        Me.U54_02C = New System.Windows.Forms.TextBox
        Me.U54_02A_chk = New System.Windows.Forms.CheckBox
        Me.U54_02B_chk = New System.Windows.Forms.CheckBox
        Me.U54_02C_chk = New System.Windows.Forms.CheckBox
        Me.U54_02D_chk = New System.Windows.Forms.CheckBox
        Me.U54_02E_chk = New System.Windows.Forms.CheckBox
        Me.U54_02F_chk = New System.Windows.Forms.CheckBox
        Me.U54_02 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.U54_01 = New System.Windows.Forms.TextBox
        Me.btnRe = New System.Windows.Forms.PictureBox
        Me.btnOpWin = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MenuItem3)
        Me.MainMenu1.MenuItems.Add(Me.btnCancel)
        '
        'MenuItem3
        '
        Me.MenuItem3.MenuItems.Add(Me.btnUL)
        Me.MenuItem3.MenuItems.Add(Me.btnExit)
        Me.MenuItem3.Text = "功能表"
        '
        'btnUL
        '
        Me.btnUL.Text = "上傳資料"
        '
        'btnExit
        '
        Me.btnExit.Text = "離開"
        '
        'btnCancel
        '
        Me.btnCancel.Text = "清除資料"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(237, 24)
        Me.Label1.Text = "貨品旅程表作業"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.HotTrack
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(8, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(224, 2)
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(13, 34)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 20)
        Me.Label4.Text = "條碼"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'U52_04
        '
        Me.U52_04.BackColor = System.Drawing.Color.White
        Me.U52_04.Location = New System.Drawing.Point(66, 32)
        Me.U52_04.Name = "U52_04"
        Me.U52_04.Size = New System.Drawing.Size(112, 21)
        Me.U52_04.TabIndex = 4
        '
        'loadstatus
        '
        Me.loadstatus.Enabled = False
        Me.loadstatus.Location = New System.Drawing.Point(0, 4)
        Me.loadstatus.Name = "loadstatus"
        Me.loadstatus.Size = New System.Drawing.Size(18, 20)
        Me.loadstatus.Text = "0"
        Me.loadstatus.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.HotTrack
        Me.Label3.Enabled = False
        Me.Label3.Location = New System.Drawing.Point(28, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 1)
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(30, 101)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(170, 20)
        Me.ProgressBar1.Value = 1
        Me.ProgressBar1.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(240, 268)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Grid1
        '
        Me.Grid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Grid1.Location = New System.Drawing.Point(0, 64)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.RowHeadersVisible = False
        Me.Grid1.Size = New System.Drawing.Size(240, 95)
        Me.Grid1.TabIndex = 20
        '
        'U54_02A
        '
        Me.U54_02A.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.U54_02A.BackColor = System.Drawing.Color.Gainsboro
        Me.U54_02A.Location = New System.Drawing.Point(15, 193)
        Me.U54_02A.Name = "U54_02A"
        Me.U54_02A.ReadOnly = True
        Me.U54_02A.Size = New System.Drawing.Size(73, 21)
        Me.U54_02A.TabIndex = 28
        '
        'U54_02D
        '
        Me.U54_02D.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.U54_02D.BackColor = System.Drawing.Color.Gainsboro
        Me.U54_02D.Location = New System.Drawing.Point(132, 193)
        Me.U54_02D.Name = "U54_02D"
        Me.U54_02D.ReadOnly = True
        Me.U54_02D.Size = New System.Drawing.Size(73, 21)
        Me.U54_02D.TabIndex = 29
        '
        'U54_02E
        '
        Me.U54_02E.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.U54_02E.BackColor = System.Drawing.Color.Gainsboro
        Me.U54_02E.Location = New System.Drawing.Point(132, 218)
        Me.U54_02E.Name = "U54_02E"
        Me.U54_02E.ReadOnly = True
        Me.U54_02E.Size = New System.Drawing.Size(73, 21)
        Me.U54_02E.TabIndex = 31
        '
        'U54_02B
        '
        Me.U54_02B.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.U54_02B.BackColor = System.Drawing.Color.Gainsboro
        Me.U54_02B.Location = New System.Drawing.Point(15, 218)
        Me.U54_02B.Name = "U54_02B"
        Me.U54_02B.ReadOnly = True
        Me.U54_02B.Size = New System.Drawing.Size(73, 21)
        Me.U54_02B.TabIndex = 30
        '
        'U54_02F
        '
        Me.U54_02F.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.U54_02F.BackColor = System.Drawing.Color.Gainsboro
        Me.U54_02F.Location = New System.Drawing.Point(132, 243)
        Me.U54_02F.Name = "U54_02F"
        Me.U54_02F.ReadOnly = True
        Me.U54_02F.Size = New System.Drawing.Size(73, 21)
        Me.U54_02F.TabIndex = 33
        '
        'U54_02C
        '
        Me.U54_02C.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.U54_02C.BackColor = System.Drawing.Color.Gainsboro
        Me.U54_02C.Location = New System.Drawing.Point(15, 243)
        Me.U54_02C.Name = "U54_02C"
        Me.U54_02C.ReadOnly = True
        Me.U54_02C.Size = New System.Drawing.Size(73, 21)
        Me.U54_02C.TabIndex = 32
        '
        'U54_02A_chk
        '
        Me.U54_02A_chk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.U54_02A_chk.Enabled = False
        Me.U54_02A_chk.Location = New System.Drawing.Point(90, 195)
        Me.U54_02A_chk.Name = "U54_02A_chk"
        Me.U54_02A_chk.Size = New System.Drawing.Size(16, 16)
        Me.U54_02A_chk.TabIndex = 41
        Me.U54_02A_chk.Text = "CheckBox1"
        '
        'U54_02B_chk
        '
        Me.U54_02B_chk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.U54_02B_chk.Enabled = False
        Me.U54_02B_chk.Location = New System.Drawing.Point(90, 220)
        Me.U54_02B_chk.Name = "U54_02B_chk"
        Me.U54_02B_chk.Size = New System.Drawing.Size(15, 16)
        Me.U54_02B_chk.TabIndex = 42
        Me.U54_02B_chk.Text = "CheckBox2"
        '
        'U54_02C_chk
        '
        Me.U54_02C_chk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.U54_02C_chk.Enabled = False
        Me.U54_02C_chk.Location = New System.Drawing.Point(90, 246)
        Me.U54_02C_chk.Name = "U54_02C_chk"
        Me.U54_02C_chk.Size = New System.Drawing.Size(15, 16)
        Me.U54_02C_chk.TabIndex = 43
        Me.U54_02C_chk.Text = "CheckBox3"
        '
        'U54_02D_chk
        '
        Me.U54_02D_chk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.U54_02D_chk.Enabled = False
        Me.U54_02D_chk.Location = New System.Drawing.Point(207, 196)
        Me.U54_02D_chk.Name = "U54_02D_chk"
        Me.U54_02D_chk.Size = New System.Drawing.Size(16, 16)
        Me.U54_02D_chk.TabIndex = 44
        Me.U54_02D_chk.Text = "CheckBox4"
        '
        'U54_02E_chk
        '
        Me.U54_02E_chk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.U54_02E_chk.Enabled = False
        Me.U54_02E_chk.Location = New System.Drawing.Point(207, 221)
        Me.U54_02E_chk.Name = "U54_02E_chk"
        Me.U54_02E_chk.Size = New System.Drawing.Size(16, 16)
        Me.U54_02E_chk.TabIndex = 45
        Me.U54_02E_chk.Text = "CheckBox5"
        '
        'U54_02F_chk
        '
        Me.U54_02F_chk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.U54_02F_chk.Enabled = False
        Me.U54_02F_chk.Location = New System.Drawing.Point(207, 246)
        Me.U54_02F_chk.Name = "U54_02F_chk"
        Me.U54_02F_chk.Size = New System.Drawing.Size(16, 16)
        Me.U54_02F_chk.TabIndex = 46
        Me.U54_02F_chk.Text = "CheckBox6"
        '
        'U54_02
        '
        Me.U54_02.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.U54_02.BackColor = System.Drawing.Color.White
        Me.U54_02.Location = New System.Drawing.Point(83, 164)
        Me.U54_02.Name = "U54_02"
        Me.U54_02.Size = New System.Drawing.Size(78, 21)
        Me.U54_02.TabIndex = 54
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.Color.DarkRed
        Me.Label5.Location = New System.Drawing.Point(23, 166)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 20)
        Me.Label5.Text = "新儲位"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'U54_01
        '
        Me.U54_01.BackColor = System.Drawing.Color.White
        Me.U54_01.Location = New System.Drawing.Point(6, 32)
        Me.U54_01.Name = "U54_01"
        Me.U54_01.Size = New System.Drawing.Size(12, 21)
        Me.U54_01.TabIndex = 63
        Me.U54_01.Visible = False
        '
        'btnRe
        '
        Me.btnRe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRe.Image = CType(resources.GetObject("btnRe.Image"), System.Drawing.Image)
        Me.btnRe.Location = New System.Drawing.Point(212, 162)
        Me.btnRe.Name = "btnRe"
        Me.btnRe.Size = New System.Drawing.Size(24, 24)
        Me.btnRe.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'btnOpWin
        '
        Me.btnOpWin.Image = CType(resources.GetObject("btnOpWin.Image"), System.Drawing.Image)
        Me.btnOpWin.Location = New System.Drawing.Point(189, 30)
        Me.btnOpWin.Name = "btnOpWin"
        Me.btnOpWin.Size = New System.Drawing.Size(24, 24)
        Me.btnOpWin.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'KMU701
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnOpWin)
        Me.Controls.Add(Me.btnRe)
        Me.Controls.Add(Me.U54_02F)
        Me.Controls.Add(Me.U54_02C)
        Me.Controls.Add(Me.U54_02E)
        Me.Controls.Add(Me.U54_02B)
        Me.Controls.Add(Me.U54_02D)
        Me.Controls.Add(Me.U54_02A)
        Me.Controls.Add(Me.U54_01)
        Me.Controls.Add(Me.U54_02)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.U54_02F_chk)
        Me.Controls.Add(Me.U54_02E_chk)
        Me.Controls.Add(Me.U54_02D_chk)
        Me.Controls.Add(Me.U54_02C_chk)
        Me.Controls.Add(Me.U54_02B_chk)
        Me.Controls.Add(Me.U54_02A_chk)
        Me.Controls.Add(Me.Grid1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.loadstatus)
        Me.Controls.Add(Me.U52_04)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Menu = Me.MainMenu1
        Me.Name = "KMU701"
        Me.Text = "KMJ701"
        Me.ResumeLayout(False)

    End Sub
#End Region
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.MenuItem
    Friend WithEvents U52_04 As System.Windows.Forms.TextBox
    Friend WithEvents loadstatus As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents Grid1 As System.Windows.Forms.DataGrid
    Friend WithEvents U54_02A As System.Windows.Forms.TextBox
    Friend WithEvents U54_02D As System.Windows.Forms.TextBox
    Friend WithEvents U54_02E As System.Windows.Forms.TextBox
    Friend WithEvents U54_02B As System.Windows.Forms.TextBox
    Friend WithEvents U54_02F As System.Windows.Forms.TextBox
    Friend WithEvents U54_02C As System.Windows.Forms.TextBox
    Friend WithEvents U54_02A_chk As System.Windows.Forms.CheckBox
    Friend WithEvents U54_02B_chk As System.Windows.Forms.CheckBox
    Friend WithEvents U54_02C_chk As System.Windows.Forms.CheckBox
    Friend WithEvents U54_02D_chk As System.Windows.Forms.CheckBox
    Friend WithEvents U54_02E_chk As System.Windows.Forms.CheckBox
    Friend WithEvents U54_02F_chk As System.Windows.Forms.CheckBox
    Friend WithEvents U54_02 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents U54_01 As System.Windows.Forms.TextBox
    Friend WithEvents btnRe As System.Windows.Forms.PictureBox
    Friend WithEvents btnOpWin As System.Windows.Forms.PictureBox
    Friend WithEvents btnUL As System.Windows.Forms.MenuItem
    Friend WithEvents btnExit As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
End Class
