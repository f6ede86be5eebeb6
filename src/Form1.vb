' Main menu form: on load it shows a modal login dialog, copies the signed-in user's details into
' its own controls and closes itself when the login status is "0". Each menu button opens a new,
' non-modal instance of a function form. Database reset deletes the local database file after
' confirmation, then runs the login again.
Imports System.Data.SqlServerCe
Imports System.drawing.Font
Imports System.Drawing

Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        '這個呼叫是 Windows 表單設計工具所要求的。
        InitializeComponent()

    End Sub

    '系統首頁

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CHECUSER()
    End Sub

    'LOGIN相關程式
    Sub CHECUSER()
        Dim login As New login
        ' ShowDialog blocks until the login form closes; it is disposed only at the end, so its
        ' controls can still be read below.
        login.ShowDialog()
        Me.Text = "使用者：" & login.user_name.Text
        UserID.Text = login.TextBox1.Text.Trim
        ' Single quotes in the user ID are doubled so the value stays inside the SQL string
        ' literal, e.g. O'Neil becomes O''Neil.
        UserID2.Text = String_ReturnCe("select U51_12 from U51 where U51_00='1' and U51_01='" & UserID.Text.Trim.Replace("'", "''") & "'")
        Inc.Text = login.Inc.Text.Trim
        U50_00A.Text = login.U50_00A.Text.Trim
        ' Status "0" from the login dialog ends the session; the dialog is still disposed below
        ' because Close does not leave this method.
        If login.status.Text.Trim() = "0" Then
            Me.Close()
        End If
        login.Dispose()
    End Sub

    'LOG OUT
    Private Sub BtnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExit.Click
        Me.Close()
    End Sub

    '貨品旅程查詢
    Private Sub KMU701_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KMU701.Click
        ' A new form object is created on each click, so repeated clicks open separate windows
        ' rather than reusing one.
        Dim KMU701 As New KMU701
        KMU701.Show()
    End Sub

    '儲位庫存檢視
    Private Sub KMU702_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KMU702.Click
        Dim KMU702 As New KMU702
        KMU702.Show()
    End Sub

    '缺貨點驗
    Private Sub KMU703_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KMU703.Click
        Dim KMU703 As New KMU703
        KMU703.Show()
    End Sub

    '廠商進貨點驗
    Private Sub KMU704_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KMU704.Click
        Dim KMU704 As New KMU704
        KMU704.Show()
    End Sub

    '儲位庫存移轉
    Private Sub KMU705_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KMU705.Click
        Dim KMU705 As New KMU705
        KMU705.Show()
    End Sub

    '成品揀貨儲位查詢
    Private Sub KMU706_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KMU706.Click
        Dim KMU706 As New KMU706
        KMU706.Show()
    End Sub

    '系統設定
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Dim KMU700 As New KMU700
        KMU700.Show()
    End Sub

    '初始資料庫
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim REQUEST As New request
        REQUEST.Msg.Text = "確定要初始資料庫?(資料庫將會完全清空)"
        REQUEST.ShowDialog()
        ' Only an exact "Y" (after trimming) confirms; any other value leaves the file untouched.
        If REQUEST.YN.Text.Trim = "Y" Then
            If (System.IO.File.Exists("\program files\fenleLor\cwmsmb.sdf") = True) Then
                System.IO.File.Delete("\program files\fenleLor\cwmsmb.sdf")
            End If
            ' The dialog is disposed before the message box so it is gone while the user reads the
            ' result.
            REQUEST.Dispose()
            MsgBox("初始資料庫完成!!")
            ralmevoPDA_log("初始資料庫", 0)
            ' The user must sign in again after the reset.
            CHECUSER()
        Else
            REQUEST.Dispose()
        End If
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' Call our Drawing Method
        DrawLabelOnPictureBox(PictureBox1, e.Graphics)
    End Sub
End Class
