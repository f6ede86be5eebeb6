Partial Public Class KMU700
    Inherits System.Windows.Forms.Form

    '覆寫 Dispose 以清除元件清單。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents btnSave As System.Windows.Forms.MenuItem
    Friend WithEvents U50_03 As System.Windows.Forms.TextBox
    Friend WithEvents U50_01 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents U50_02 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents msg1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents U50_06 As System.Windows.Forms.CheckBox
    Friend WithEvents flength As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents U50_04 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents U50_05 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents U50_00A As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnUpU51 As System.Windows.Forms.MenuItem
    Friend WithEvents btnUpU52 As System.Windows.Forms.MenuItem
    Friend WithEvents btnUpU53 As System.Windows.Forms.MenuItem
    Friend WithEvents btnExit As System.Windows.Forms.MenuItem
    Friend WithEvents OpenLog As System.Windows.Forms.MenuItem
    Friend WithEvents ClearLog As System.Windows.Forms.MenuItem
    Friend WithEvents U50_00 As System.Windows.Forms.ComboBox
    Friend WithEvents lab As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具修改。
    '請不要使用程式碼編輯器進行修改。
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KMU700))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.btnUpU51 = New System.Windows.Forms.MenuItem
        Me.btnUpU52 = New System.Windows.Forms.MenuItem
        Me.btnUpU53 = New System.Windows.Forms.MenuItem
        Me.OpenLog = New System.Windows.Forms.MenuItem
        Me.ClearLog = New System.Windows.Forms.MenuItem
        Me.btnExit = New System.Windows.Forms.MenuItem
        Me.btnSave = New System.Windows.Forms.MenuItem
        Me.U50_03 = New System.Windows.Forms.TextBox
        Me.U50_01 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.U50_02 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.msg1 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.U50_06 = New System.Windows.Forms.CheckBox
        Me.flength = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.U50_04 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.U50_05 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.U50_00A = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.U50_00 = New System.Windows.Forms.ComboBox
        Me.lab = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.MainMenu1.MenuItems.Add(Me.btnSave)
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.btnUpU51)
        Me.MenuItem1.MenuItems.Add(Me.btnUpU52)
        Me.MenuItem1.MenuItems.Add(Me.btnUpU53)
        Me.MenuItem1.MenuItems.Add(Me.OpenLog)
        Me.MenuItem1.MenuItems.Add(Me.ClearLog)
        Me.MenuItem1.MenuItems.Add(Me.btnExit)
        Me.MenuItem1.Text = "功能表"
        '
        'btnUpU51
        '
        Me.btnUpU51.Text = "更新帳號資料"
        '
        'btnUpU52
        '
        Me.btnUpU52.Text = "更新成品資料"
        '
        'btnUpU53
        '
        Me.btnUpU53.Text = "更新廠商資料"
        '
        'OpenLog
        '
        Me.OpenLog.Text = "開啟記錄檔"
        '
        'ClearLog
        '
        Me.ClearLog.Text = "清除記錄檔"
        '
        'btnExit
        '
        Me.btnExit.Text = "離開"
        '
        'btnSave
        '
        Me.btnSave.Text = "存檔"
        '
        'U50_03
        '
        Me.U50_03.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.U50_03.Location = New System.Drawing.Point(124, 177)
        Me.U50_03.Name = "U50_03"
        Me.U50_03.ReadOnly = True
        Me.U50_03.Size = New System.Drawing.Size(90, 21)
        Me.U50_03.TabIndex = 2
        Me.U50_03.TabStop = False
        '
        'U50_01
        '
        Me.U50_01.BackColor = System.Drawing.Color.White
        Me.U50_01.Location = New System.Drawing.Point(97, 46)
        Me.U50_01.Name = "U50_01"
        Me.U50_01.Size = New System.Drawing.Size(117, 21)
        Me.U50_01.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(18, 179)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(126, 19)
        Me.Label5.Text = "帳號最近更新日期"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(19, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(92, 20)
        Me.Label4.Text = "主機 IP"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.HotTrack
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(8, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(224, 2)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(240, 24)
        Me.Label1.Text = "系統設定"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(1, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(239, 20)
        Me.Label3.Text = "*欲連線，主機 IP、資料庫，請勿空白!!"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'U50_02
        '
        Me.U50_02.BackColor = System.Drawing.Color.White
        Me.U50_02.Location = New System.Drawing.Point(97, 68)
        Me.U50_02.Name = "U50_02"
        Me.U50_02.Size = New System.Drawing.Size(117, 21)
        Me.U50_02.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(19, 71)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(92, 20)
        Me.Label6.Text = "主機資料庫"
        '
        'msg1
        '
        Me.msg1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.msg1.Location = New System.Drawing.Point(35, 28)
        Me.msg1.Name = "msg1"
        Me.msg1.Size = New System.Drawing.Size(170, 20)
        Me.msg1.Text = "初次使用系統請先設定連線"
        Me.msg1.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(36, 244)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(93, 20)
        Me.Label9.Text = "偵錯模式"
        '
        'U50_06
        '
        Me.U50_06.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.U50_06.Location = New System.Drawing.Point(16, 243)
        Me.U50_06.Name = "U50_06"
        Me.U50_06.Size = New System.Drawing.Size(20, 20)
        Me.U50_06.TabIndex = 30
        '
        'flength
        '
        Me.flength.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.flength.Location = New System.Drawing.Point(167, 243)
        Me.flength.Name = "flength"
        Me.flength.ReadOnly = True
        Me.flength.Size = New System.Drawing.Size(47, 21)
        Me.flength.TabIndex = 34
        Me.flength.TabStop = False
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(98, 244)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 20)
        Me.Label10.Text = "記錄檔大小"
        '
        'U50_04
        '
        Me.U50_04.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.U50_04.Location = New System.Drawing.Point(124, 199)
        Me.U50_04.Name = "U50_04"
        Me.U50_04.ReadOnly = True
        Me.U50_04.Size = New System.Drawing.Size(90, 21)
        Me.U50_04.TabIndex = 47
        Me.U50_04.TabStop = False
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(18, 200)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(126, 19)
        Me.Label7.Text = "成品最近更新日期"
        '
        'U50_05
        '
        Me.U50_05.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.U50_05.Location = New System.Drawing.Point(124, 221)
        Me.U50_05.Name = "U50_05"
        Me.U50_05.ReadOnly = True
        Me.U50_05.Size = New System.Drawing.Size(90, 21)
        Me.U50_05.TabIndex = 60
        Me.U50_05.TabStop = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(18, 222)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(126, 19)
        Me.Label8.Text = "廠商最近更新日期"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(47, 127)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(158, 20)
        Me.ProgressBar1.Value = 1
        Me.ProgressBar1.Visible = False
        '
        'U50_00A
        '
        Me.U50_00A.Location = New System.Drawing.Point(65, 153)
        Me.U50_00A.Name = "U50_00A"
        Me.U50_00A.Size = New System.Drawing.Size(149, 22)
        Me.U50_00A.TabIndex = 76
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(18, 155)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(92, 20)
        Me.Label11.Text = "營業所"
        '
        'U50_00
        '
        Me.U50_00.Location = New System.Drawing.Point(65, 112)
        Me.U50_00.Name = "U50_00"
        Me.U50_00.Size = New System.Drawing.Size(149, 22)
        Me.U50_00.TabIndex = 91
        '
        'lab
        '
        Me.lab.Location = New System.Drawing.Point(18, 112)
        Me.lab.Name = "lab"
        Me.lab.Size = New System.Drawing.Size(92, 20)
        Me.lab.Text = "公司別"
        '
        'Label12
        '
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(1, 134)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(237, 20)
        Me.Label12.Text = "欲修改公司別，請登入系統初始資料庫"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'KMU700
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.U50_00A)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.U50_06)
        Me.Controls.Add(Me.U50_00)
        Me.Controls.Add(Me.lab)
        Me.Controls.Add(Me.U50_01)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.U50_05)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.U50_04)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.flength)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.msg1)
        Me.Controls.Add(Me.U50_02)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.U50_03)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Menu = Me.MainMenu1
        Me.Name = "KMU700"
        Me.Text = "KMI700"
        Me.ResumeLayout(False)

    End Sub

End Class
