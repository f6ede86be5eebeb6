<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class openwin
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows 表單設計工具的必要項
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    '注意: 以下為 Windows 表單設計工具所需的程序
    '可以使用 Windows 表單設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(openwin))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.btnY = New System.Windows.Forms.MenuItem
        Me.btnN = New System.Windows.Forms.MenuItem
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Grid1 = New System.Windows.Forms.DataGrid
        Me.btnQry = New System.Windows.Forms.Button
        Me.QryValue1 = New System.Windows.Forms.TextBox
        Me.QryValue2 = New System.Windows.Forms.TextBox
        Me.MutiSelect = New System.Windows.Forms.TextBox
        Me.YN = New System.Windows.Forms.Label
        Me.QryTxt1 = New System.Windows.Forms.Label
        Me.QryTxt2 = New System.Windows.Forms.Label
        Me.QryValue3 = New System.Windows.Forms.TextBox
        Me.QryTxt3 = New System.Windows.Forms.Label
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel(Me.components)
        Me.Key = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.btnY)
        Me.mainMenu1.MenuItems.Add(Me.btnN)
        '
        'btnY
        '
        Me.btnY.Text = "確定"
        '
        'btnN
        '
        Me.btnN.Text = "取消"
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
        Me.Grid1.Location = New System.Drawing.Point(0, 72)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.RowHeadersVisible = False
        Me.Grid1.Size = New System.Drawing.Size(240, 196)
        Me.Grid1.TabIndex = 12
        '
        'btnQry
        '
        Me.btnQry.Location = New System.Drawing.Point(176, 3)
        Me.btnQry.Name = "btnQry"
        Me.btnQry.Size = New System.Drawing.Size(61, 20)
        Me.btnQry.TabIndex = 13
        Me.btnQry.Text = "查詢"
        '
        'QryValue1
        '
        Me.QryValue1.Location = New System.Drawing.Point(73, 3)
        Me.QryValue1.Name = "QryValue1"
        Me.QryValue1.Size = New System.Drawing.Size(100, 21)
        Me.QryValue1.TabIndex = 14
        '
        'QryValue2
        '
        Me.QryValue2.Location = New System.Drawing.Point(73, 26)
        Me.QryValue2.Name = "QryValue2"
        Me.QryValue2.Size = New System.Drawing.Size(100, 21)
        Me.QryValue2.TabIndex = 15
        '
        'MutiSelect
        '
        Me.MutiSelect.Location = New System.Drawing.Point(3, 3)
        Me.MutiSelect.Name = "MutiSelect"
        Me.MutiSelect.Size = New System.Drawing.Size(10, 21)
        Me.MutiSelect.TabIndex = 17
        Me.MutiSelect.Text = "Y"
        Me.MutiSelect.Visible = False
        '
        'YN
        '
        Me.YN.Enabled = False
        Me.YN.Location = New System.Drawing.Point(19, 3)
        Me.YN.Name = "YN"
        Me.YN.Size = New System.Drawing.Size(10, 21)
        Me.YN.Text = "N"
        Me.YN.Visible = False
        '
        'QryTxt1
        '
        Me.QryTxt1.Location = New System.Drawing.Point(8, 4)
        Me.QryTxt1.Name = "QryTxt1"
        Me.QryTxt1.Size = New System.Drawing.Size(60, 20)
        Me.QryTxt1.Text = "品號"
        Me.QryTxt1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'QryTxt2
        '
        Me.QryTxt2.Location = New System.Drawing.Point(8, 27)
        Me.QryTxt2.Name = "QryTxt2"
        Me.QryTxt2.Size = New System.Drawing.Size(60, 20)
        Me.QryTxt2.Text = "品名"
        Me.QryTxt2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'QryValue3
        '
        Me.QryValue3.Location = New System.Drawing.Point(73, 49)
        Me.QryValue3.Name = "QryValue3"
        Me.QryValue3.Size = New System.Drawing.Size(100, 21)
        Me.QryValue3.TabIndex = 25
        '
        'QryTxt3
        '
        Me.QryTxt3.Location = New System.Drawing.Point(8, 50)
        Me.QryTxt3.Name = "QryTxt3"
        Me.QryTxt3.Size = New System.Drawing.Size(60, 20)
        Me.QryTxt3.Text = "卡號"
        Me.QryTxt3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Key
        '
        Me.Key.Location = New System.Drawing.Point(3, 26)
        Me.Key.Name = "Key"
        Me.Key.Size = New System.Drawing.Size(10, 21)
        Me.Key.TabIndex = 31
        Me.Key.Visible = False
        '
        'openwin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.QryValue3)
        Me.Controls.Add(Me.QryValue2)
        Me.Controls.Add(Me.QryValue1)
        Me.Controls.Add(Me.QryTxt3)
        Me.Controls.Add(Me.QryTxt1)
        Me.Controls.Add(Me.QryTxt2)
        Me.Controls.Add(Me.Key)
        Me.Controls.Add(Me.YN)
        Me.Controls.Add(Me.MutiSelect)
        Me.Controls.Add(Me.btnQry)
        Me.Controls.Add(Me.Grid1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Menu = Me.mainMenu1
        Me.Name = "openwin"
        Me.Text = "openwin"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Grid1 As System.Windows.Forms.DataGrid
    Friend WithEvents btnQry As System.Windows.Forms.Button
    Friend WithEvents QryValue1 As System.Windows.Forms.TextBox
    Friend WithEvents QryValue2 As System.Windows.Forms.TextBox
    Friend WithEvents MutiSelect As System.Windows.Forms.TextBox
    Friend WithEvents btnY As System.Windows.Forms.MenuItem
    Friend WithEvents btnN As System.Windows.Forms.MenuItem
    Friend WithEvents YN As System.Windows.Forms.Label
    Friend WithEvents QryTxt1 As System.Windows.Forms.Label
    Friend WithEvents QryTxt2 As System.Windows.Forms.Label
    Friend WithEvents QryValue3 As System.Windows.Forms.TextBox
    Friend WithEvents QryTxt3 As System.Windows.Forms.Label
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents Key As System.Windows.Forms.TextBox
End Class
