<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class request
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

    '注意: 以下為 Windows 表單設計工具所需的程序
    '可以使用 Windows 表單設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Msg2 = New System.Windows.Forms.Label
        Me.Msg = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.YN = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Msg2
        '
        Me.Msg2.ForeColor = System.Drawing.Color.Maroon
        Me.Msg2.Location = New System.Drawing.Point(8, 60)
        Me.Msg2.Name = "Msg2"
        Me.Msg2.Size = New System.Drawing.Size(224, 40)
        Me.Msg2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Msg
        '
        Me.Msg.Location = New System.Drawing.Point(8, 104)
        Me.Msg.Name = "Msg"
        Me.Msg.Size = New System.Drawing.Size(224, 40)
        Me.Msg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(124, 160)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 26)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "取消"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(38, 160)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(72, 26)
        Me.Button2.TabIndex = 0
        Me.Button2.Text = "確定"
        '
        'YN
        '
        Me.YN.Enabled = False
        Me.YN.Location = New System.Drawing.Point(3, 3)
        Me.YN.Name = "YN"
        Me.YN.Size = New System.Drawing.Size(10, 21)
        Me.YN.Text = "N"
        Me.YN.Visible = False
        '
        'request
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.YN)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Msg)
        Me.Controls.Add(Me.Msg2)
        Me.Name = "request"
        Me.Text = "request"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Msg2 As System.Windows.Forms.Label
    Friend WithEvents Msg As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents YN As System.Windows.Forms.Label
End Class
