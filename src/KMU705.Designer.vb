<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KMU705
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KMU705))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.U54_02 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.U54_02B = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Grid1 = New System.Windows.Forms.DataGrid
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.btnExit = New System.Windows.Forms.MenuItem
        Me.btnUL = New System.Windows.Forms.MenuItem
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.RowIndex = New System.Windows.Forms.Label
        Me.U54_02A = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnRe = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(240, 24)
        Me.Label1.Text = "儲位庫存移轉"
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
        'U54_02
        '
        Me.U54_02.BackColor = System.Drawing.Color.White
        Me.U54_02.Location = New System.Drawing.Point(76, 29)
        Me.U54_02.Name = "U54_02"
        Me.U54_02.Size = New System.Drawing.Size(89, 21)
        Me.U54_02.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 31)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 20)
        Me.Label4.Text = "輸入儲位"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'U54_02B
        '
        Me.U54_02B.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.U54_02B.Location = New System.Drawing.Point(68, 244)
        Me.U54_02B.Name = "U54_02B"
        Me.U54_02B.Size = New System.Drawing.Size(103, 21)
        Me.U54_02B.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Maroon
        Me.Label3.Location = New System.Drawing.Point(68, 223)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 20)
        Me.Label3.Text = "移轉儲位"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Grid1
        '
        Me.Grid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Grid1.Location = New System.Drawing.Point(-1, 79)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.RowHeadersVisible = False
        Me.Grid1.Size = New System.Drawing.Size(240, 141)
        Me.Grid1.TabIndex = 11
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
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.btnExit)
        Me.MainMenu1.MenuItems.Add(Me.btnUL)
        '
        'btnExit
        '
        Me.btnExit.Text = "離開"
        '
        'btnUL
        '
        Me.btnUL.Text = "開始移轉"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(33, 138)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(170, 20)
        Me.ProgressBar1.Value = 1
        Me.ProgressBar1.Visible = False
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(3, 29)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(28, 44)
        Me.ListBox1.TabIndex = 73
        Me.ListBox1.Visible = False
        '
        'RowIndex
        '
        Me.RowIndex.Enabled = False
        Me.RowIndex.Location = New System.Drawing.Point(226, 0)
        Me.RowIndex.Name = "RowIndex"
        Me.RowIndex.Size = New System.Drawing.Size(16, 20)
        Me.RowIndex.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.RowIndex.Visible = False
        '
        'U54_02A
        '
        Me.U54_02A.BackColor = System.Drawing.Color.Gainsboro
        Me.U54_02A.Location = New System.Drawing.Point(76, 54)
        Me.U54_02A.Name = "U54_02A"
        Me.U54_02A.ReadOnly = True
        Me.U54_02A.Size = New System.Drawing.Size(89, 21)
        Me.U54_02A.TabIndex = 75
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 20)
        Me.Label5.Text = "目前儲位"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.Location = New System.Drawing.Point(15, 247)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 20)
        Me.Label6.Text = "移轉至"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnRe
        '
        Me.btnRe.Image = CType(resources.GetObject("btnRe.Image"), System.Drawing.Image)
        Me.btnRe.Location = New System.Drawing.Point(210, 52)
        Me.btnRe.Name = "btnRe"
        Me.btnRe.Size = New System.Drawing.Size(24, 24)
        Me.btnRe.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'KMU705
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.btnRe)
        Me.Controls.Add(Me.U54_02B)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.U54_02A)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.U54_02)
        Me.Controls.Add(Me.RowIndex)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Grid1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ListBox1)
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu1
        Me.Name = "KMU705"
        Me.Text = "KMJ705"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents U54_02 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents U54_02B As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Grid1 As System.Windows.Forms.DataGrid
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents btnUL As System.Windows.Forms.MenuItem
    Friend WithEvents btnExit As System.Windows.Forms.MenuItem
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents RowIndex As System.Windows.Forms.Label
    Friend WithEvents U54_02A As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnRe As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
