<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KMU704
    Inherits System.Windows.Forms.Form

    '覆寫 Dispose 以清除元件清單。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents btnUp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnOpWin As System.Windows.Forms.PictureBox
    Friend WithEvents U56_04 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents U56_04A As System.Windows.Forms.TextBox
    Friend WithEvents Grid1 As System.Windows.Forms.DataGrid
    Friend WithEvents U56_08 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents U52_04 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents U52_05 As System.Windows.Forms.TextBox
    Friend WithEvents U52_02 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents U57_52 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnUL As System.Windows.Forms.MenuItem
    Friend WithEvents btnChg As System.Windows.Forms.MenuItem
    Friend WithEvents btnExit As System.Windows.Forms.MenuItem
    Friend WithEvents U52_01 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents IsDelete As System.Windows.Forms.TextBox
    Friend WithEvents btnOpWin2 As System.Windows.Forms.PictureBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KMU704))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.btnUL = New System.Windows.Forms.MenuItem()
        Me.btnChg = New System.Windows.Forms.MenuItem()
        Me.btnExit = New System.Windows.Forms.MenuItem()
        Me.btnUp = New System.Windows.Forms.MenuItem()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnOpWin = New System.Windows.Forms.PictureBox()
        Me.U56_04 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.U56_04A = New System.Windows.Forms.TextBox()
        Me.Grid1 = New System.Windows.Forms.DataGrid()
        Me.U56_08 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.U52_04 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.U52_05 = New System.Windows.Forms.TextBox()
        Me.U52_02 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.U57_52 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.U52_01 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.IsDelete = New System.Windows.Forms.TextBox()
        Me.btnOpWin2 = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MenuItem2)
        Me.MainMenu1.MenuItems.Add(Me.btnUp)
        '
        'MenuItem2
        '
        Me.MenuItem2.MenuItems.Add(Me.btnUL)
        Me.MenuItem2.MenuItems.Add(Me.btnChg)
        Me.MenuItem2.MenuItems.Add(Me.btnExit)
        Me.MenuItem2.Text = "功能表"
        '
        'btnUL
        '
        Me.btnUL.Text = "開始上傳"
        '
        'btnChg
        '
        Me.btnChg.Text = "更換廠商"
        '
        'btnExit
        '
        Me.btnExit.Text = "離開"
        '
        'btnUp
        '
        Me.btnUp.Text = "更新"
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
        Me.Label1.Text = "廠商進貨點收作業"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(39, 177)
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
        'btnOpWin
        '
        Me.btnOpWin.Image = CType(resources.GetObject("btnOpWin.Image"), System.Drawing.Image)
        Me.btnOpWin.Location = New System.Drawing.Point(213, 30)
        Me.btnOpWin.Name = "btnOpWin"
        Me.btnOpWin.Size = New System.Drawing.Size(24, 24)
        Me.btnOpWin.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'U56_04
        '
        Me.U56_04.Location = New System.Drawing.Point(37, 31)
        Me.U56_04.Name = "U56_04"
        Me.U56_04.Size = New System.Drawing.Size(55, 21)
        Me.U56_04.TabIndex = 23
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(-14, 33)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 20)
        Me.Label6.Text = "廠商"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'U56_04A
        '
        Me.U56_04A.BackColor = System.Drawing.Color.Gainsboro
        Me.U56_04A.Location = New System.Drawing.Point(96, 31)
        Me.U56_04A.Name = "U56_04A"
        Me.U56_04A.ReadOnly = True
        Me.U56_04A.Size = New System.Drawing.Size(112, 21)
        Me.U56_04A.TabIndex = 26
        '
        'Grid1
        '
        Me.Grid1.BackgroundColor = System.Drawing.Color.FromArgb(128, 128, 128)
        Me.Grid1.Location = New System.Drawing.Point(0, 140)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.RowHeadersVisible = False
        Me.Grid1.Size = New System.Drawing.Size(240, 128)
        Me.Grid1.TabIndex = 28
        '
        'U56_08
        '
        Me.U56_08.BackColor = System.Drawing.Color.Gainsboro
        Me.U56_08.Location = New System.Drawing.Point(37, 113)
        Me.U56_08.Name = "U56_08"
        Me.U56_08.ReadOnly = True
        Me.U56_08.Size = New System.Drawing.Size(55, 21)
        Me.U56_08.TabIndex = 30
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(-14, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 20)
        Me.Label4.Text = "點收"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'U52_04
        '
        Me.U52_04.Location = New System.Drawing.Point(37, 63)
        Me.U52_04.Name = "U52_04"
        Me.U52_04.Size = New System.Drawing.Size(104, 21)
        Me.U52_04.TabIndex = 33
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(-14, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 20)
        Me.Label5.Text = "條碼"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'U52_05
        '
        Me.U52_05.BackColor = System.Drawing.Color.Gainsboro
        Me.U52_05.Location = New System.Drawing.Point(214, 113)
        Me.U52_05.Name = "U52_05"
        Me.U52_05.ReadOnly = True
        Me.U52_05.Size = New System.Drawing.Size(21, 21)
        Me.U52_05.TabIndex = 35
        '
        'U52_02
        '
        Me.U52_02.BackColor = System.Drawing.Color.Gainsboro
        Me.U52_02.Location = New System.Drawing.Point(37, 88)
        Me.U52_02.Name = "U52_02"
        Me.U52_02.ReadOnly = True
        Me.U52_02.Size = New System.Drawing.Size(196, 21)
        Me.U52_02.TabIndex = 36
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(-14, 89)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(68, 20)
        Me.Label7.Text = "品名"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'U57_52
        '
        Me.U57_52.Location = New System.Drawing.Point(127, 113)
        Me.U57_52.Name = "U57_52"
        Me.U57_52.Size = New System.Drawing.Size(55, 21)
        Me.U57_52.TabIndex = 39
        Me.U57_52.Text = "0"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(77, 115)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 20)
        Me.Label3.Text = "數量"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(165, 115)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(68, 20)
        Me.Label8.Text = "單位"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'U52_01
        '
        Me.U52_01.Location = New System.Drawing.Point(141, 63)
        Me.U52_01.Name = "U52_01"
        Me.U52_01.ReadOnly = True
        Me.U52_01.Size = New System.Drawing.Size(10, 21)
        Me.U52_01.TabIndex = 50
        Me.U52_01.Visible = False
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.DarkGray
        Me.Label9.Enabled = False
        Me.Label9.Location = New System.Drawing.Point(11, 57)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(219, 1)
        '
        'IsDelete
        '
        Me.IsDelete.Location = New System.Drawing.Point(210, 64)
        Me.IsDelete.Name = "IsDelete"
        Me.IsDelete.ReadOnly = True
        Me.IsDelete.Size = New System.Drawing.Size(10, 21)
        Me.IsDelete.TabIndex = 62
        Me.IsDelete.Text = "0"
        Me.IsDelete.Visible = False
        '
        'btnOpWin2
        '
        Me.btnOpWin2.Image = CType(resources.GetObject("btnOpWin2.Image"), System.Drawing.Image)
        Me.btnOpWin2.Location = New System.Drawing.Point(147, 61)
        Me.btnOpWin2.Name = "btnOpWin2"
        Me.btnOpWin2.Size = New System.Drawing.Size(24, 24)
        Me.btnOpWin2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'KMU704
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.btnOpWin2)
        Me.Controls.Add(Me.IsDelete)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.U57_52)
        Me.Controls.Add(Me.U56_08)
        Me.Controls.Add(Me.U52_01)
        Me.Controls.Add(Me.U52_04)
        Me.Controls.Add(Me.U52_05)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.U52_02)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Grid1)
        Me.Controls.Add(Me.U56_04A)
        Me.Controls.Add(Me.btnOpWin)
        Me.Controls.Add(Me.U56_04)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Menu = Me.MainMenu1
        Me.Name = "KMU704"
        Me.Text = "KMJ704"
        Me.ResumeLayout(False)

    End Sub

End Class
