''' <summary>
''' Login form for a handheld device that checks an account and password against a local SQL Server
''' Compact table and can refresh that table from a central SQL Server. The login button and the
''' Enter key in the password box both call Verify and write its code into the status label. On a
''' success code they copy two U50 values into the Inc and U50_00A labels and close the form. The
''' load handler shows when account data was last refreshed. MenuItem2 rebuilds the local U51, U50A
''' and U55 tables from V02, V01 and V08, then stamps U50_03 with the refresh time.
''' </summary>
Public Class login

    Public Sub New()
        MyBase.New()

        '此為 Windows Form 設計工具所需的呼叫。
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何初始設定

    End Sub

    Private Sub btnlogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnlogin.Click

        ' Verify returns 0 for an unknown account, 2 for a matched password and 3 for a wrong
        ' password; only "1" or "2" count as success here, so 0 or 3 leaves the form open for
        ' another try.
        status.Text = Verify().ToString
        If status.Text.Trim() = "1" Or status.Text.Trim() = "2" Then
            ' user_name was filled by Verify with the stored display name, so the level 4 log
            ' entry names the logged-in user.
            ralmevoPDA_log(user_name.Text.Trim & " 登入系統", 4)
            Inc.Text = String_ReturnCe("select U50_00 from U50 where 1=1 ")
            U50_00A.Text = String_ReturnCe("select U50_00A from U50 where 1=1 ")
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Returns 0, 2 or 3 and shows a message box only on failure; on success it also sets user_name
    ''' as a side effect.
    ''' </summary>
    Public Function Verify() As Integer

        Dim result As Integer = 0
        Dim account As String

        Try
            ' The account is looked up on its own first, with quotes doubled so a name like O'Neil
            ' stays inside the literal; an empty result exits the Try with result still 0, which
            ' selects the account error message below.
            account = String_ReturnCe("select U51_01 from U51 where U51_01='" & TextBox1.Text.Trim.Replace("'", "''") & "' ")
            If account = "" Then
                Exit Try
            End If

            Dim myconnect As New SqlServerCe.SqlCeConnection(ConnectStringCe())
            ' The stored U51_03 is compared with kmConvertPwd of the typed text, so it must hold
            ' the same converted form; the sync fills U51_03 from V02_03 unchanged.
            Dim mycommand As New SqlServerCe.SqlCeCommand("select U51_02 from U51 where U51_01=@U51_01 and U51_03=@U51_03 ", myconnect)
            mycommand.Parameters.Add("@U51_01", Data.SqlDbType.NVarChar).Value = TextBox1.Text.Trim
            mycommand.Parameters.Add("@U51_03", Data.SqlDbType.NVarChar).Value = kmConvertPwd(TextBox2.Text.Trim)
            myconnect.Open()
            Dim dr As SqlServerCe.SqlCeDataReader
            dr = mycommand.ExecuteReader
            ' On a match the method returns 2 at once, skipping the failure messages below, so the
            ' reader and connection are closed first.
            If dr.Read Then
                user_name.Text = dr.Item(0).ToString
                dr.Close()
                myconnect.Close()
                Return 2
            Else
                ' Account found but no row for that password.
                result = 3
            End If
            dr.Close()
            myconnect.Close()
        Catch ex As Exception

        End Try

        ' Any exception in the Try is swallowed; if it is raised before result becomes 3 it is
        ' reported as an account error. Example: account A1 exists but the password is wrong, so
        ' the first query returns A1, the second reads no row, result is 3 and 3 is returned.
        If result = 0 Then
            MsgBox("帳號輸入錯誤!!")
            ralmevoPDA_log("帳號輸入錯誤", 0)
            Return 0
        Else
            MsgBox("密碼輸入錯誤!!")
            ralmevoPDA_log("密碼輸入錯誤", 0)
            Return 3
        End If

    End Function

    Private Sub login_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When the local database file is absent, KMU700 opens modally, so the U50 check below
        ' runs only after that dialog closes.
        If System.IO.File.Exists("\program files\fenleLor\cwmsmb.sdf") = False Then
            msg1.Text = "* 初次使用系統請先更新帳號資料"
            Dim mydialog As New KMU700
            mydialog.ShowDialog()
        End If
        ' A missing update date reads as "", which shows the first-use message.
        If String_ReturnCe("select U50_03 from U50 where 1=1 ") = "" Then
            msg1.Text = "* 初次使用系統請先更新帳號資料"
        Else
            TextBox1.Focus()
            ' Convert style 111 formats the date as year/month/day separated by slashes.
            msg1.Text = "帳號最近更新日期：" & String_ReturnCe("select convert(nvarchar,U50_03,111) from U50 where 1=1")
        End If


        ' Scan2Key.exe is started on every load; a failure to start it is ignored so login still
        ' proceeds.
        Try

            Dim myprocess As New Process
            Dim myInfo As New ProcessStartInfo
            myInfo.FileName = "\Windows\Scan2Key.exe"
            myprocess.StartInfo = myInfo
            myprocess.Start()

        Catch ex As Exception

        End Try

    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

        ' Enter moves to the password box, whose own Enter handler runs Verify.
        If e.KeyCode = Keys.Enter Then
            TextBox2.Focus()
        End If

    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown

        If e.KeyCode = Keys.Enter Then
            status.Text = Verify().ToString
            If status.Text.Trim() = "1" Or status.Text.Trim() = "2" Then
                ' Unlike the button path, the Enter path first writes an empty log entry at level
                ' 5.
                ralmevoPDA_log("", 5)
                ralmevoPDA_log(user_name.Text.Trim & " 登入系統", 4)
                Inc.Text = String_ReturnCe("select U50_00 from U50 where 1=1 ")
                U50_00A.Text = String_ReturnCe("select U50_00A from U50 where 1=1 ")
                Me.Close()
            End If

        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' "0" matches Verify's unknown-account code, so a cancel leaves the same status as a
        ' failed login.
        status.Text = "0"
        Me.Close()

    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

        Dim mydialog As KMU700
        mydialog = New KMU700
        ' Show is non-modal, so the login form stays usable while KMU700 is open.
        mydialog.Show()

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click


        ralmevoPDA_log("帳號資料更新開始", 0)
        ' The form stays disabled during the sync; the success path and both catch handlers
        ' re-enable it.
        Me.Enabled = False
        ProgressBar1.Visible = True
        ProgressBar1.Maximum = 100
        ProgressBar1.Value = 0

        Dim myconnect1 As SqlClient.SqlConnection
        Dim myconnect2 As SqlServerCe.SqlCeConnection
        ' The device code from U50 selects which V08 rows are copied.
        Dim mypda As String = String_ReturnCe("select U50_00 from U50 where 1=1")
        Dim myadapter1 As SqlClient.SqlDataAdapter
        Dim mydataset1 As New DataSet
        Dim mydr As DataRow

        myconnect1 = New SqlClient.SqlConnection(ConnectString)

        Try
            myconnect1.Open()

            ' One adapter serves all three reads; changing CommandText fills a new table, and the
            ' parameter is added only before the V08 query because the first two take none.
            myadapter1 = New SqlClient.SqlDataAdapter("select V02_00A,V02_01,V02_02,V02_03,V02_12 from V02 ", myconnect1)
            myadapter1.Fill(mydataset1, "V02")

            myadapter1.SelectCommand.CommandText = "select V01_00,V01_01 from V01 where 1=1 "
            myadapter1.Fill(mydataset1, "V01")

            myadapter1.SelectCommand.CommandText = "select V08_00,V08_01,V08_02 from V08 where V08_00=@V08_00 "
            myadapter1.SelectCommand.Parameters.Add("@V08_00", Data.SqlDbType.NVarChar).Value = mypda
            myadapter1.Fill(mydataset1, "V08")

        Catch ex As Exception
            ' A server failure happens before any local table is touched, so the old local data
            ' stays and the method exits.
            Me.Enabled = True
            ProgressBar1.Visible = False
            ProgressBar1.Value = 1
            MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
            ralmevoPDA_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
            myconnect1.Close()
            Exit Sub
        End Try

        myconnect1.Close()

        myconnect2 = New SqlServerCe.SqlCeConnection(ConnectStringCe)

        Try
            myconnect2.Open()
            Dim mycommand As New SqlServerCe.SqlCeCommand("", myconnect2)

            ' A True result leads to creating the table, so here True means it is missing;
            ' otherwise all rows are deleted so the inserts below replace the contents.
            If ChkTableExists("U51", mycommand) = True Then '用戶檔
                mycommand.CommandText = "create table U51 (  " & _
                 "U51_00  " & "nvarchar(1)  , " & _
                  "U51_00A " & "nvarchar(1)  , " & _
                "U51_01  " & "nvarchar(8)  , " & _
                "U51_02  " & "nvarchar(10) , " & _
                "U51_03  " & "nvarchar(12) , " & _
                "U51_12  " & "nvarchar(8)   " & _
                ") "
                mycommand.ExecuteNonQuery()

                ' Every inserted U51 row gets U51_00 "1", so two V02 rows with the same trimmed
                ' V02_01 break this unique index and raise SqlCeException.
                mycommand.CommandText = "CREATE UNIQUE INDEX U51_K ON U51 (U51_00,U51_01)  "
                mycommand.ExecuteNonQuery()
            Else
                mycommand.CommandText = "DELETE U51 "
                mycommand.ExecuteNonQuery()
            End If

            If ChkTableExists("U50A", mycommand) = True Then '功能檔
                mycommand.CommandText = "create table U50A (  " & _
                 "U50A_00  " & "nvarchar(1)  , " & _
                 "U50A_01  " & "nvarchar(40)  " & _
                 ") "
                mycommand.ExecuteNonQuery()
                mycommand.CommandText = "CREATE UNIQUE INDEX U50A_K ON U50A (U50A_00)  "
                mycommand.ExecuteNonQuery()
            Else
                mycommand.CommandText = "DELETE U50A "
                mycommand.ExecuteNonQuery()
            End If

            If ChkTableExists("U55", mycommand) = True Then '賦權檔
                mycommand.CommandText = "create table U55 (  " & _
                "U55_00  " & "nvarchar(1)  , " & _
                "U55_01  " & "nvarchar(2)  , " & _
                "U55_02  " & "nvarchar(40)  " & _
                ") "
                mycommand.ExecuteNonQuery()
                mycommand.CommandText = "CREATE UNIQUE INDEX U55_K ON U55 (U55_00,U55_01)  "
                mycommand.ExecuteNonQuery()
            Else
                mycommand.CommandText = "DELETE U55 "
                mycommand.ExecuteNonQuery()
            End If

            ' Maximum is the total row count and each insert adds 1; 5 users, 3 functions and 2
            ' grants give Maximum 10 and a final Value of 10.
            ProgressBar1.Maximum = mydataset1.Tables("V02").Rows.Count + mydataset1.Tables("V01").Rows.Count + mydataset1.Tables("V08").Rows.Count

            mycommand.CommandText = "insert U51 values(@U51_00,@U51_00A,@U51_01,@U51_02,@U51_03,@U51_12) "
            For Each mydr In mydataset1.Tables("V02").Rows
                ' Parameters are cleared on each pass because the same names are added again.
                mycommand.Parameters.Clear()
                mycommand.Parameters.Add("@U51_00", Data.SqlDbType.NVarChar).Value = "1"
                mycommand.Parameters.Add("@U51_00A", Data.SqlDbType.NVarChar).Value = mydr("V02_00A").ToString.Trim
                mycommand.Parameters.Add("@U51_01", Data.SqlDbType.NVarChar).Value = mydr("V02_01").ToString.Trim
                mycommand.Parameters.Add("@U51_02", Data.SqlDbType.NVarChar).Value = mydr("V02_02").ToString.Trim
                mycommand.Parameters.Add("@U51_03", Data.SqlDbType.NVarChar).Value = mydr("V02_03").ToString.Trim
                mycommand.Parameters.Add("@U51_12", Data.SqlDbType.NVarChar).Value = mydr("V02_12").ToString.Trim

                mycommand.ExecuteNonQuery()
                ProgressBar1.Value += 1
            Next

            mycommand.CommandText = "insert U50A values(@U50A_00,@U50A_01) "
            For Each mydr In mydataset1.Tables("V01").Rows

                mycommand.Parameters.Clear()
                mycommand.Parameters.Add("@U50A_00", Data.SqlDbType.NVarChar).Value = mydr("V01_00").ToString.Trim
                mycommand.Parameters.Add("@U50A_01", Data.SqlDbType.NVarChar).Value = mydr("V01_01").ToString.Trim

                mycommand.ExecuteNonQuery()
                ProgressBar1.Value += 1
            Next

            mycommand.CommandText = "insert U55 values(@U55_00,@U55_01,@U55_02) "
            For Each mydr In mydataset1.Tables("V08").Rows

                mycommand.Parameters.Clear()
                mycommand.Parameters.Add("@U55_00", Data.SqlDbType.NVarChar).Value = mydr("V08_00").ToString.Trim
                mycommand.Parameters.Add("@U55_01", Data.SqlDbType.NVarChar).Value = mydr("V08_01").ToString.Trim
                mycommand.Parameters.Add("@U55_02", Data.SqlDbType.NVarChar).Value = mydr("V08_02").ToString.Trim

                mycommand.ExecuteNonQuery()
                ProgressBar1.Value += 1
            Next

            ' Without a WHERE clause every U50 row gets the current time, which the load handler
            ' shows as the last refresh date.
            mycommand.CommandText = "update U50 set U50_03=getdate() "
            mycommand.ExecuteNonQuery()


            ProgressBar1.Visible = False
            Me.Enabled = True
            MsgBox("帳號資料更新完成!!")
            msg1.Text = "帳號最近更新日期：" & String_ReturnCe("select convert(nvarchar,U50_03,111) from U50 where U50_00='" & mypda.Replace("'", "''") & "'")
            ralmevoPDA_log("帳號資料更新完成", 0)
            ' Invalidate raises Paint, which redraws the picture box label.
            PictureBox1.Invalidate()

        Catch ex As SqlServerCe.SqlCeException
            ShowCEErrors(ex)
            ProgressBar1.Visible = False
            Me.Enabled = True
        Finally
            ' Runs on success and failure, releasing the local connection and emptying the
            ' downloaded rows.
            myconnect2.Close()
            mydataset1.Clear()
            myconnect2.Dispose()
            GC.Collect()
        End Try


    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' Called on every repaint, including the one forced after a sync.
        DrawLabelOnPictureBox(PictureBox1, e.Graphics)
    End Sub
End Class
