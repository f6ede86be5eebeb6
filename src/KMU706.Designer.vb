<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KMU706
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式代碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KMU706))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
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
        Me.U54_01 = New System.Windows.Forms.TextBox
        Me.btnRe = New System.Windows.Forms.PictureBox
        Me.btnOpWin = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.btnExit)
        Me.MainMenu1.MenuItems.Add(Me.btnCancel)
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
        Me.Label1.Text = "成品揀貨儲位查詢"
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
        Me.ProgressBar1.Location = New System.Drawing.Point(36, 141)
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
        Me.Grid1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Grid1.Location = New System.Drawing.Point(0, 64)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.RowHeadersVisible = False
        Me.Grid1.Size = New System.Drawing.Size(240, 204)
        Me.Grid1.TabIndex = 20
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
        Me.btnRe.Location = New System.Drawing.Point(213, 30)
        Me.btnRe.Name = "btnRe"
        Me.btnRe.Size = New System.Drawing.Size(24, 24)
        Me.btnRe.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'btnOpWin
        '
        Me.btnOpWin.Image = CType(resources.GetObject("btnOpWin.Image"), System.Drawing.Image)
        Me.btnOpWin.Location = New System.Drawing.Point(183, 30)
        Me.btnOpWin.Name = "btnOpWin"
        Me.btnOpWin.Size = New System.Drawing.Size(24, 24)
        Me.btnOpWin.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'KMU706
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnOpWin)
        Me.Controls.Add(Me.btnRe)
        Me.Controls.Add(Me.U54_01)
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
        Me.Name = "KMU706"
        Me.Text = "KMJ706"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.MenuItem
    Friend WithEvents U52_04 As System.Windows.Forms.TextBox
    Friend WithEvents loadstatus As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Grid1 As System.Windows.Forms.DataGrid
    Friend WithEvents U54_01 As System.Windows.Forms.TextBox
    Friend WithEvents btnRe As System.Windows.Forms.PictureBox
    Friend WithEvents btnOpWin As System.Windows.Forms.PictureBox
    Friend WithEvents btnExit As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
End Class
