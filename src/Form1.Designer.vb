Partial Class Form1
    Inherits System.Windows.Forms.Form

    '表單覆寫 Dispose 以清除元件清單。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    '注意: 以下為 Windows 表單設計工具所需的程序
    '可以使用 Windows 表單設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    Friend WithEvents BtnExit As System.Windows.Forms.MenuItem
    Friend WithEvents KMJ700 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents KMU701 As System.Windows.Forms.Button
    Friend WithEvents KMU702 As System.Windows.Forms.Button
    Friend WithEvents KMU703 As System.Windows.Forms.Button
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents UserID As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents loginDate As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Inc As System.Windows.Forms.Label
    Friend WithEvents U50_00A As System.Windows.Forms.Label
    Friend WithEvents UserID2 As System.Windows.Forms.Label
    Friend WithEvents KMU705 As System.Windows.Forms.Button
    Friend WithEvents KMU706 As System.Windows.Forms.Button
    Friend WithEvents KMU704 As System.Windows.Forms.Button
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.BtnExit = New System.Windows.Forms.MenuItem
        Me.KMJ700 = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.KMU701 = New System.Windows.Forms.Button
        Me.KMU702 = New System.Windows.Forms.Button
        Me.KMU703 = New System.Windows.Forms.Button
        Me.KMU704 = New System.Windows.Forms.Button
        Me.UserID = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.loginDate = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Inc = New System.Windows.Forms.Label
        Me.U50_00A = New System.Windows.Forms.Label
        Me.UserID2 = New System.Windows.Forms.Label
        Me.KMU705 = New System.Windows.Forms.Button
        Me.KMU706 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.BtnExit)
        Me.MainMenu1.MenuItems.Add(Me.KMJ700)
        '
        'BtnExit
        '
        Me.BtnExit.Text = "離開系統"
        '
        'KMJ700
        '
        Me.KMJ700.MenuItems.Add(Me.MenuItem1)
        Me.KMJ700.MenuItems.Add(Me.MenuItem3)
        Me.KMJ700.Text = "系統維護"
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "系統設定"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "初始資料庫"
        '
        'KMU701
        '
        Me.KMU701.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.KMU701.Location = New System.Drawing.Point(15, 22)
        Me.KMU701.Name = "KMU701"
        Me.KMU701.Size = New System.Drawing.Size(212, 33)
        Me.KMU701.TabIndex = 0
        Me.KMU701.Text = "貨品旅程表作業"
        '
        'KMU702
        '
        Me.KMU702.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.KMU702.Location = New System.Drawing.Point(15, 56)
        Me.KMU702.Name = "KMU702"
        Me.KMU702.Size = New System.Drawing.Size(212, 33)
        Me.KMU702.TabIndex = 1
        Me.KMU702.Text = "儲位庫存檢視表"
        '
        'KMU703
        '
        Me.KMU703.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.KMU703.Location = New System.Drawing.Point(15, 180)
        Me.KMU703.Name = "KMU703"
        Me.KMU703.Size = New System.Drawing.Size(212, 33)
        Me.KMU703.TabIndex = 2
        Me.KMU703.Text = "架上貨品缺貨作業"
        '
        'KMU704
        '
        Me.KMU704.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.KMU704.Location = New System.Drawing.Point(15, 233)
        Me.KMU704.Name = "KMU704"
        Me.KMU704.Size = New System.Drawing.Size(212, 33)
        Me.KMU704.TabIndex = 3
        Me.KMU704.Text = "廠商進貨點收作業"
        '
        'UserID
        '
        Me.UserID.Enabled = False
        Me.UserID.Location = New System.Drawing.Point(0, 4)
        Me.UserID.Name = "UserID"
        Me.UserID.Size = New System.Drawing.Size(8, 10)
        Me.UserID.Visible = False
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
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.ForeColor = System.Drawing.Color.Brown
        Me.Label4.Location = New System.Drawing.Point(30, 2)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(178, 20)
        Me.Label4.Text = "貨品儲位管理系統"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'loginDate
        '
        Me.loginDate.Location = New System.Drawing.Point(3, 247)
        Me.loginDate.Name = "loginDate"
        Me.loginDate.Size = New System.Drawing.Size(9, 21)
        Me.loginDate.TabIndex = 32
        Me.loginDate.Visible = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.Brown
        Me.Label1.Location = New System.Drawing.Point(30, 160)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(178, 20)
        Me.Label1.Text = "缺補貨管理系統"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.ForeColor = System.Drawing.Color.Brown
        Me.Label2.Location = New System.Drawing.Point(30, 213)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(178, 20)
        Me.Label2.Text = "廠商進貨點收系統"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Inc
        '
        Me.Inc.Enabled = False
        Me.Inc.Location = New System.Drawing.Point(9, 4)
        Me.Inc.Name = "Inc"
        Me.Inc.Size = New System.Drawing.Size(8, 10)
        Me.Inc.Visible = False
        '
        'U50_00A
        '
        Me.U50_00A.Enabled = False
        Me.U50_00A.Location = New System.Drawing.Point(18, 4)
        Me.U50_00A.Name = "U50_00A"
        Me.U50_00A.Size = New System.Drawing.Size(8, 10)
        Me.U50_00A.Visible = False
        '
        'UserID2
        '
        Me.UserID2.Enabled = False
        Me.UserID2.Location = New System.Drawing.Point(1, 14)
        Me.UserID2.Name = "UserID2"
        Me.UserID2.Size = New System.Drawing.Size(8, 10)
        Me.UserID2.Visible = False
        '
        'KMU705
        '
        Me.KMU705.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.KMU705.Location = New System.Drawing.Point(15, 90)
        Me.KMU705.Name = "KMU705"
        Me.KMU705.Size = New System.Drawing.Size(212, 33)
        Me.KMU705.TabIndex = 36
        Me.KMU705.Text = "儲位庫存移轉"
        '
        'KMU706
        '
        Me.KMU706.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.KMU706.Location = New System.Drawing.Point(15, 124)
        Me.KMU706.Name = "KMU706"
        Me.KMU706.Size = New System.Drawing.Size(212, 33)
        Me.KMU706.TabIndex = 45
        Me.KMU706.Text = "成品揀貨儲位查詢"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.KMU706)
        Me.Controls.Add(Me.KMU705)
        Me.Controls.Add(Me.UserID2)
        Me.Controls.Add(Me.U50_00A)
        Me.Controls.Add(Me.Inc)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.loginDate)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.UserID)
        Me.Controls.Add(Me.KMU704)
        Me.Controls.Add(Me.KMU703)
        Me.Controls.Add(Me.KMU702)
        Me.Controls.Add(Me.KMU701)
        Me.Controls.Add(Me.PictureBox1)
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.Text = "使用者:尚未登入"
        Me.ResumeLayout(False)

    End Sub

End Class
