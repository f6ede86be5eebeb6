' Drives a settings form backed by a local SQL Server Compact database. The form shows the stored
' U50 settings, lets the user pick a company and branch, and saves them back. Three update buttons
' each copy server tables into local tables: each first creates the local table or empties it,
' then inserts the server rows and stamps a date column in U50. The branch list is filtered by the
' company already stored in U50, so a newly picked company changes the branch choices only after a
' save. Each server read finishes and its connection closes before any local table is touched, so
' a failed connection leaves local data unchanged.
Imports System.Data.SqlServerCe
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text

Public Class KMU700

    Public Sub New()
        MyBase.New()

        '這項呼叫為 Windows Form 設計工具所需要的。
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何初始設定
    End Sub

    Dim ds As New DataSet


    ''' <summary>
    ''' Loading the form and finishing a save both go through LoadData, so at those points the
    ''' screen shows what is stored locally.
    ''' </summary>
    Private Sub KMU700_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call LoadData()
    End Sub
    ''' <summary>
    ''' Refreshes every control from local data: the first-run hint, both drop-down lists, the
    ''' stored settings and the log-file size. The drop-downs are filled first because assigning
    ''' SelectedValue below can only match codes that their DataSource already holds.
    ''' </summary>
    Private Sub LoadData()

        '是否第一次使用點選系統設定
        If File.Exists("\program files\fenlelor\cwmsmb.sdf") = False Then
            msg1.Visible = True
        Else
            msg1.Visible = False
        End If
        Call CreateU50()
        '公司別下拉是選單填入資料
        CreateU50_00()
        '營業所下拉是選單填入資料
        CreateU50_00A()
        '系統設定帶值
        Try
            Dim cn As New SqlCeConnection(ConnectStringCe)
            Dim da As SqlCeDataAdapter
            Dim sqlstr As String
            Dim ds As New DataSet

            cn.Open()
            ' Convert style 111 renders each date as yyyy/mm/dd text, so the three date labels
            ' need no further formatting. A null date comes back as DBNull, which ToString turns
            ' into an empty label.
            sqlstr = "select U50_00,U50_00A,U50_01,U50_02,U50_06,convert(nvarchar,U50_03,111) U50_03,convert(nvarchar,U50_04,111) U50_04,convert(nvarchar,U50_05,111) U50_05 from U50 where 1=1 "
            da = New SqlCeDataAdapter(sqlstr, cn)
            da.Fill(ds, "U50")
            cn.Close()
            '新增完資料回值到畫面上
            Dim row As DataRow = ds.Tables("U50").Rows(0)
            U50_00.SelectedValue = row.Item("U50_00").ToString.Trim 'U50_00 顯示第一筆
            '只有在輸入公司別的時候，才可將表頭設定為可編輯，有值就會設定為僅可於初始時設定
            If U50_00.SelectedValue <> "" Then
                U50_00.Enabled = False
            End If
            U50_00A.SelectedValue = row.Item("U50_00A").ToString.Trim 'U50_00A 顯示第一筆
            U50_01.Text = row.Item("U50_01").ToString.Trim
            U50_02.Text = row.Item("U50_02").ToString.Trim
            U50_03.Text = row.Item("U50_03").ToString.Trim
            U50_04.Text = row.Item("U50_04").ToString.Trim
            U50_05.Text = row.Item("U50_05").ToString.Trim
            Dim str_Check As String = row.Item("U50_06").ToString.Trim 'U50_06
            ' Only an exact "Y" checks the box; "N", an empty value or anything else leaves it
            ' unchecked.
            If str_Check = "Y" Then
                U50_06.Checked = True
            Else
                U50_06.Checked = False
            End If
            '離開釋放記憶體
            If Not ds.Tables("U50") Is Nothing Then '針對新增資料
                ds.Tables("U50").Clear()
            End If
        Catch ex As Exception
        End Try

        ' The size is shown in whole kilobytes through CInt, which rounds half to even. For
        ' example, 1536 bytes gives 1.5 and shows 2KB, 2560 bytes gives 2.5 and shows 2KB, and
        ' anything up to 512 bytes shows 0KB.
        If File.Exists("\Program Files\fenleLor\cwmslog.txt") = True Then
            Dim f As New FileInfo("\Program Files\fenleLor\cwmslog.txt")
            flength.Text = CInt(f.Length() / 1024).ToString.Trim + "KB"
        Else
            flength.Text = "0KB"
        End If

    End Sub

    ''' <summary>
    ''' Writes the text fields, checkbox, branch and company into U50. Then, only when a non-empty
    ''' company differs from the one stored before this save, it replaces the local U55 branch list
    ''' with that company's V08 rows from the server. The previous company is read before the
    ''' update, so the comparison sees the old value; read afterwards, it would always equal the new
    ''' one.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim U50_00 As String = Convert.ToString(Me.U50_00.SelectedValue).Trim
        Dim U50_00_1 As String = DataModule.String_ReturnCe("select U50_00 from U50 where 1=1 ")
        ' A stored value missing from the reloaded list leaves the combo with no selection, saved as "".
        Dim str_U50_00A As String = Convert.ToString(Me.U50_00A.SelectedValue).Trim


        '存檔
        DataChang("update U50 set U50_01=@key1,U50_02=@key2,U50_06=@key3,U50_00A='" + str_U50_00A + "',U50_00='" + U50_00 + "' where 1=1 ", U50_01.Text.Trim, U50_02.Text.Trim, IIf(Me.U50_06.Checked = True, "Y", "N"))
        '更新V08資料至U55,單頭有更新公司別,第一次設定的時候在做更新
        If U50_00 <> "" And U50_00 <> U50_00_1 Then
            ' The form is disabled during the transfer. It is re-enabled when the server read
            ' fails, when the copy finishes, or when a SqlCeException is handled.
            Me.Enabled = False
            ProgressBar1.Visible = True
            Me.ProgressBar1.Maximum = 100
            Me.ProgressBar1.Value = 0
            '更新回到PDA 公司代號
            Dim ds As New DataSet
            Dim cn_Server As New SqlConnection(ConnectString)
            Try
                cn_Server.Open()

                Dim da As New SqlDataAdapter("select V08_01,V08_02 from V08 where V08_00=@V08_00 ", cn_Server)
                da.SelectCommand.Parameters.Add("@V08_00", SqlDbType.NVarChar).Value = U50_00
                da.Fill(ds, "V08")
            Catch ex As Exception
                Me.Enabled = True
                ProgressBar1.Visible = False
                ProgressBar1.Value = 1
                MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
                cn_Server.Close()
                Exit Sub
            End Try
            cn_Server.Close()
            Dim cn_Ce As New SqlCeConnection(DataModule.ConnectStringCe)
            cn_Ce.Open()
            Try
                Dim cmd As New SqlCeCommand("", cn_Ce)
                '營業所代號
                If DataModule.ChkTableExists("U55", cmd) Then
                    cmd.CommandText = "create table U55 (" & _
                                      "  U55_00  nvarchar(1)  , " & _
                                      "U55_01  nvarchar(2)  , " & _
                                      "U55_02  nvarchar(40)  " & _
                                      ") "
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "CREATE UNIQUE INDEX U55_K ON U55 (U55_00,U55_01) " & _
                                                              " "
                    cmd.ExecuteNonQuery()
                Else
                    cmd.CommandText = "DELETE U55 "
                    cmd.ExecuteNonQuery()
                End If
                '.........................................................................
                Me.ProgressBar1.Maximum = ds.Tables("V08").Rows.Count
                ' Each branch is stored under the newly chosen company code rather than V08_00,
                ' which is valid because the query already filtered V08 to that company.
                cmd.CommandText = "insert U55 values(@U55_00,@U55_01,@U55_02) "
                For Each row As DataRow In ds.Tables("V08").Rows
                    cmd.Parameters.Clear()
                    cmd.Parameters.Add("@U55_00", SqlDbType.NVarChar).Value = U50_00
                    cmd.Parameters.Add("@U55_01", SqlDbType.NVarChar).Value = row.Item("V08_01").ToString.Trim 'U55_01
                    cmd.Parameters.Add("@U55_02", SqlDbType.NVarChar).Value = row.Item("V08_02").ToString.Trim 'U55_02
                    cmd.ExecuteNonQuery()

                    Me.ProgressBar1.Value += 1
                Next
                ProgressBar1.Visible = False
                Me.Enabled = True
            Catch ex As SqlCeException
                ' A local failure here skips the success message and LoadData. Finally still
                ' closes and disposes the local connection.
                ShowCEErrors(ex)
                ProgressBar1.Visible = False
                Me.Enabled = True
                Exit Sub
            Finally
                cn_Ce.Close()
                ds.Clear()
                cn_Ce.Dispose()
                System.GC.Collect()
            End Try
        End If
        ' Reached both with and without a branch refresh. LoadData then rebuilds the branch list
        ' filtered by the company just saved.
        MsgBox("存檔完成!!")
        Call LoadData()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs on every repaint of PictureBox1; each update button calls Invalidate after a successful
    ''' copy to trigger it.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DrawLabelOnPictureBox(PictureBox1, e.Graphics)
    End Sub


    ''' <summary>
    ''' Asks for confirmation through the request form, which reports the answer in its YN text;
    ''' only "Y" clears the log.
    ''' </summary>
    Private Sub ClearLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearLog.Click
        Dim frmRequest As New request
        frmRequest.Msg.Text = "確定要清除記錄檔?"

        frmRequest.ShowDialog()
        If frmRequest.YN.Text.Trim = "Y" Then
            ' Passing False for append truncates the file, creating it if it is absent, before the
            ' empty string is written.
            Dim sw As StreamWriter = New StreamWriter("\Program Files\fenleLor\cwmslog.txt", False, Encoding.Unicode)
            sw.Write("")
            sw.Close()
            sw.Dispose()
            MsgBox("清除記錄檔完成!!")
            '重新取得長度
            If File.Exists("\Program Files\fenleLor\cwmslog.txt") = True Then
                Dim f As New FileInfo("\Program Files\fenleLor\cwmslog.txt")
                flength.Text = CInt(f.Length() / 1024).ToString.Trim + "KB"
            Else
                flength.Text = "0KB"
            End If
        End If
    End Sub

    Private Sub OpenLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenLog.Click
        Dim frmLog As New cmartlog

        ' ShowDialog is modal, so this handler returns only after the log viewer closes.
        frmLog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Refreshes three local tables in one pass and then stamps U50_03. V02 accounts go into U51,
    ''' V01 entries other than '0' go into U50A (the source of the company drop-down), and the
    ''' stored company's V08 branches go into U55. Because U50A and U55 are replaced, both
    ''' drop-downs are rebuilt after the date label is refreshed.
    ''' </summary>
    Private Sub btnUpU51_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpU51.Click
        ralmevoPDA_log("帳號資料更新開始", 0)
        '更新帳號資料
        Me.Enabled = False
        ProgressBar1.Visible = True
        Me.ProgressBar1.Maximum = 100
        Me.ProgressBar1.Value = 0
        Dim ds As New DataSet
        Dim cn_Server As New SqlConnection(ConnectString)
        ' The company comes from U50, not from the combo, so the branches follow the last saved
        ' choice. An empty stored company matches only V08 rows whose V08_00 equals an empty
        ' string.
        Dim U50_00 As String = String_ReturnCe("select U50_00 from U50 where 1=1")
        Try
            '更新帳號資料
            cn_Server.Open()

            ' V02 is read without a filter, so accounts for all companies are copied, each keeping
            ' its V02_00A in U51_00A.
            Dim da As New SqlDataAdapter("select V02_00A,V02_01,V02_02,V02_03,V02_12 from V02 ", cn_Server)
            da.Fill(ds, "V02")
            da.SelectCommand.CommandText = "select V01_00,V01_01 from V01 where V01_00<>'0' "
            da.Fill(ds, "V01")
            ' The parameter is added after the first two fills and stays on the command; only the
            ' V08 query refers to it.
            da.SelectCommand.Parameters.Add("@V08_00", SqlDbType.NVarChar).Value = U50_00
            da.SelectCommand.CommandText = "select V08_00,V08_01,V08_02 from V08 where V08_00=@V08_00 "
            da.Fill(ds, "V08")
        Catch ex As Exception
            Me.Enabled = True
            ProgressBar1.Visible = False
            ProgressBar1.Value = 1
            MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
            ralmevoPDA_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
            cn_Server.Close()
            Exit Sub
        End Try

        cn_Server.Close()

        Dim cn_Ce As New SqlCeConnection(DataModule.ConnectStringCe)
        cn_Ce.Open()

        Try
            Dim cmd As New SqlCeCommand("", cn_Ce)

            '資料庫更新
            '帳號主檔
            If DataModule.ChkTableExists("U51", cmd) Then
                cmd.CommandText = "create table U51 (" & _
                                  "  U51_00  nvarchar(1)  , " & _
                                  "U51_00A nvarchar(1)  , " & _
                                  "U51_01  nvarchar(8)  , " & _
                                  "U51_02  nvarchar(10) , " & _
                                  "U51_03  nvarchar(12) , " & _
                                  "U51_12  nvarchar(8)   " & _
                                  ") "
                cmd.ExecuteNonQuery()
                cmd.CommandText = "CREATE UNIQUE INDEX U51_K ON U51 (U51_00,U51_01) " & _
                                                          " "
                cmd.ExecuteNonQuery()
            Else
                cmd.CommandText = "DELETE U51 "
                cmd.ExecuteNonQuery()
            End If
            If DataModule.ChkTableExists("U50A", cmd) Then
                cmd.CommandText = "create table U50A (" & _
                                  "  U50A_00  nvarchar(1)  , " & _
                                  "U50A_01  nvarchar(40)  " & _
                                  ") "
                cmd.ExecuteNonQuery()
                cmd.CommandText = "CREATE UNIQUE INDEX U50A_K ON U50A (U50A_00) " & _
                                                          " "
                cmd.ExecuteNonQuery()
            Else
                cmd.CommandText = "DELETE U50A "
                cmd.ExecuteNonQuery()
            End If
            '營業所代號
            If DataModule.ChkTableExists("U55", cmd) Then
                cmd.CommandText = "create table U55 (" & _
                                  "  U55_00  nvarchar(1)  , " & _
                                  "U55_01  nvarchar(2)  , " & _
                                  "U55_02  nvarchar(40)  " & _
                                  ") "
                cmd.ExecuteNonQuery()
                cmd.CommandText = "CREATE UNIQUE INDEX U55_K ON U55 (U55_00,U55_01) " & _
                                                          " "
                cmd.ExecuteNonQuery()
            Else
                cmd.CommandText = "DELETE U55 "
                cmd.ExecuteNonQuery()
            End If
            '.........................................................................

            Me.ProgressBar1.Maximum = ds.Tables("V02").Rows.Count + ds.Tables("V01").Rows.Count + ds.Tables("V08").Rows.Count
            cmd.CommandText = "insert U51 values(@U51_00,@U51_00A,@U51_01,@U51_02,@U51_03,@U51_12) "
            For Each row As DataRow In ds.Tables("V02").Rows
                cmd.Parameters.Clear()
                ' Every account gets the constant "1" in U51_00, so the unique index on (U51_00,
                ' U51_01) in effect requires distinct U51_01 values. A repeated V02_01 raises a
                ' SqlCeException here.
                cmd.Parameters.Add("@U51_00", SqlDbType.NVarChar).Value = "1"
                cmd.Parameters.Add("@U51_00A", SqlDbType.NVarChar).Value = row.Item("V02_00A").ToString.Trim 'U51_00A
                cmd.Parameters.Add("@U51_01", SqlDbType.NVarChar).Value = row.Item("V02_01").ToString.Trim 'U51_01
                cmd.Parameters.Add("@U51_02", SqlDbType.NVarChar).Value = row.Item("V02_02").ToString.Trim 'U51_02
                cmd.Parameters.Add("@U51_03", SqlDbType.NVarChar).Value = row.Item("V02_03").ToString.Trim 'U51_03
                cmd.Parameters.Add("@U51_12", SqlDbType.NVarChar).Value = row.Item("V02_12").ToString.Trim 'U51_12
                cmd.ExecuteNonQuery()

                Me.ProgressBar1.Value += 1
            Next
            cmd.CommandText = "insert U50A values(@U50A_00,@U50A_01) "
            For Each row As DataRow In ds.Tables("V01").Rows
                cmd.Parameters.Clear()
                cmd.Parameters.Add("@U50A_00", SqlDbType.NVarChar).Value = row.Item("V01_00").ToString.Trim 'U50A_00
                cmd.Parameters.Add("@U50A_01", SqlDbType.NVarChar).Value = row.Item("V01_01").ToString.Trim 'U50A_01
                cmd.ExecuteNonQuery()

                Me.ProgressBar1.Value += 1
            Next
            '營業所代號
            cmd.CommandText = "insert U55 values(@U55_00,@U55_01,@U55_02) "
            For Each row As DataRow In ds.Tables("V08").Rows
                cmd.Parameters.Clear()
                cmd.Parameters.Add("@U55_00", SqlDbType.NVarChar).Value = row.Item("V08_00").ToString.Trim 'U55_00
                cmd.Parameters.Add("@U55_01", SqlDbType.NVarChar).Value = row.Item("V08_01").ToString.Trim 'U55_01
                cmd.Parameters.Add("@U55_02", SqlDbType.NVarChar).Value = row.Item("V08_02").ToString.Trim 'U55_02
                cmd.ExecuteNonQuery()

                Me.ProgressBar1.Value += 1
            Next
            'U50 只更新一筆資料沒有新增
            cmd.CommandText = "update U50 set U50_03=getdate() "
            cmd.ExecuteNonQuery()
            ProgressBar1.Visible = False
            Me.Enabled = True
            MsgBox("帳號資料更新完成!!")
            ralmevoPDA_log("帳號資料更新完成", 0)
            PictureBox1.Invalidate()
        Catch ex As SqlCeException
            ShowCEErrors(ex)
            ProgressBar1.Visible = False
            Me.Enabled = True
        Finally
            cn_Ce.Close()
            ds.Clear()
            cn_Ce.Dispose()
            System.GC.Collect()
        End Try


        '回值
        U50_03.Text = DataModule.String_ReturnCe("select convert(nvarchar,U50_03,111) from U50 where 1=1 ")

        '公司別下拉是選單填入資料
        CreateU50_00()
        '營業所下拉是選單填入資料
        CreateU50_00A()

    End Sub

    ''' <summary>
    ''' Replaces local U52 with the I04 rows whose I04_21 is 'P', joined to details for the stored
    ''' company. It then stamps U50_04 and refreshes that date label.
    ''' </summary>
    Private Sub btnUpU52_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpU52.Click
        ralmevoPDA_log("成品資料更新開始", 0)
        '更新成品資料
        Me.Enabled = False
        ProgressBar1.Visible = True
        Me.ProgressBar1.Maximum = 100
        Me.ProgressBar1.Value = 0
        Dim ds As New DataSet
        Dim cn_Server As New SqlConnection(ConnectString)
        Dim U50_00 As String = String_ReturnCe("select U50_00 from U50 where 1=1")

        Try
            cn_Server.Open()

            ' The left join keeps products that have no I09 row with I09_11='Y' for the stored
            ' company. For those, I09_12 and I09_51 come back null, and ToString turns them into "".
            ' A product with more than one such I09 row appears more than once, and the unique index
            ' on U52_01 rejects the repeat. I09_12 is aliased to I04_12 and is read under that name
            ' below.
            Dim da As New SqlDataAdapter("select I04_01,I04_02,I04_03,I04_08,I09_12 I04_12,I04_15,I04_18,I04_22,I09_51 from I04 left join I09 on I09_01=I04_01 and I09_00=@I09_00 and I09_11='Y' where I04_21='P' ", cn_Server)
            ' The company again comes from U50, so the product details follow the last saved
            ' company, not the current combo selection.
            da.SelectCommand.Parameters.Add("@I09_00", SqlDbType.NVarChar).Value = U50_00
            da.Fill(ds, "I04")
        Catch ex As Exception
            Me.Enabled = True
            ProgressBar1.Visible = False
            ProgressBar1.Value = 1
            MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
            ralmevoPDA_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
            cn_Server.Close()
            Exit Sub
        End Try
        cn_Server.Close()

        Dim cn_Ce As New SqlCeConnection(DataModule.ConnectStringCe)
        cn_Ce.Open()

        Try
            Dim cmd As New SqlCeCommand("", cn_Ce)
            '更新成品資料
            If DataModule.ChkTableExists("U52", cmd) Then
                cmd.CommandText = "create table U52 (" & _
                                  "  U52_01  nvarchar(20) , " & _
                                  "U52_02  nvarchar(60) , " & _
                                  "U52_03  nvarchar(30) , " & _
                                  "U52_04  nvarchar(16) , " & _
                                  "U52_05  nvarchar(1)  , " & _
                                  "U52_05A nvarchar(6)  , " & _
                                  "U52_06  nvarchar(8)  , " & _
                                  "U52_07  nvarchar(10) , " & _
                                  "U52_08  nvarchar(1)   " & _
                                  ") "
                cmd.ExecuteNonQuery()
                ' U52_01 is unique, and the non-unique U52_K2 index covers U52_04, which holds
                ' I04_08.
                cmd.CommandText = "CREATE UNIQUE INDEX U52_K ON U52 (U52_01) " & _
                                                          " "
                cmd.ExecuteNonQuery()
                cmd.CommandText = "CREATE INDEX U52_K2 ON U52 (U52_04) "
                cmd.ExecuteNonQuery()
            Else
                cmd.CommandText = "DELETE U52 "
                cmd.ExecuteNonQuery()
            End If
            '.........................................................................
            Me.ProgressBar1.Maximum = ds.Tables("I04").Rows.Count
            cmd.CommandText = "insert U52 " & _
                              "values(@U52_01,@U52_02,@U52_03,@U52_04,@U52_05,@U52_05A,@U52_06,@U52_07,@U52_08) "
            ' Columns do not map in name order: U52_04 takes I04_08, U52_05 takes I09_51, U52_05A
            ' takes the aliased I09_12, U52_07 takes I04_22 and U52_08 takes I04_18.
            For Each row As DataRow In ds.Tables("I04").Rows
                cmd.Parameters.Clear()
                cmd.Parameters.Add("@U52_01", SqlDbType.NVarChar).Value = row.Item("I04_01").ToString.Trim 'U52_01
                cmd.Parameters.Add("@U52_02", SqlDbType.NVarChar).Value = row.Item("I04_02").ToString.Trim 'U52_02
                cmd.Parameters.Add("@U52_03", SqlDbType.NVarChar).Value = row.Item("I04_03").ToString.Trim 'U52_03
                cmd.Parameters.Add("@U52_04", SqlDbType.NVarChar).Value = row.Item("I04_08").ToString.Trim 'U52_04
                cmd.Parameters.Add("@U52_05", SqlDbType.NVarChar).Value = row.Item("I09_51").ToString.Trim 'U52_05 I09_51
                cmd.Parameters.Add("@U52_05A", SqlDbType.NVarChar).Value = row.Item("I04_12").ToString.Trim 'U52_05A  I09_12
                cmd.Parameters.Add("@U52_06", SqlDbType.NVarChar).Value = row.Item("I04_15").ToString.Trim 'U52_06
                cmd.Parameters.Add("@U52_07", SqlDbType.NVarChar).Value = row.Item("I04_22").ToString.Trim 'U52_07
                cmd.Parameters.Add("@U52_08", SqlDbType.NVarChar).Value = row.Item("I04_18").ToString.Trim 'U52_08
                cmd.ExecuteNonQuery()

                Me.ProgressBar1.Value += 1
            Next

            'U50 只更新一筆資料沒有新增
            cmd.CommandText = "update U50 set U50_04=getdate() "
            ' The date is stamped only after every insert succeeds. A SqlCeException skips it, and
            ' the label refreshed afterwards then shows the previous date.
            cmd.ExecuteNonQuery()
            ProgressBar1.Visible = False
            Me.Enabled = True
            MsgBox("成品資料更新完成!!")
            ralmevoPDA_log("成品資料更新完成", 0)
            PictureBox1.Invalidate()
        Catch ex As SqlCeException
            ShowCEErrors(ex)
            ProgressBar1.Visible = False
            Me.Enabled = True
        Finally
            cn_Ce.Close()
            ds.Clear()
            cn_Ce.Dispose()
            System.GC.Collect()
        End Try


        '回值
        U50_04.Text = DataModule.String_ReturnCe("select convert(nvarchar,U50_04,111) from U50 where 1=1 ")

    End Sub

    ''' <summary>
    ''' Copies V34 rows whose V34_04 is '2' into local U53 and stamps U50_05. Unlike the other
    ''' updates, it reads no company from U50, so the copy is the same for any company setting.
    ''' </summary>
    Private Sub btnUpU53_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpU53.Click
        ralmevoPDA_log("廠商資料更新開始", 0)
        '更新廠商資料
        Me.Enabled = False
        ProgressBar1.Visible = True
        Me.ProgressBar1.Maximum = 100
        Me.ProgressBar1.Value = 0
        Dim ds As New DataSet
        Dim cn_Server As New SqlConnection(ConnectString)

        Try
            '更新廠商資料
            cn_Server.Open()

            Dim da As New SqlDataAdapter("select V34_00A,V34_01,V34_02,V34_03 from V34 where V34_04='2' ", cn_Server)
            da.Fill(ds, "V34")
        Catch ex As Exception
            Me.Enabled = True
            ProgressBar1.Visible = False
            ProgressBar1.Value = 1
            MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
            ralmevoPDA_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
            cn_Server.Close()
            Exit Sub
        End Try
        cn_Server.Close()

        Dim cn_Ce As New SqlCeConnection(DataModule.ConnectStringCe)
        cn_Ce.Open()

        Try
            Dim cmd As New SqlCeCommand("", cn_Ce)
            ' U53 is created without an index, so repeated V34 keys are all inserted.
            If DataModule.ChkTableExists("U53", cmd) Then
                cmd.CommandText = "create table U53 (" & _
                                  "  U53_00A nvarchar(2)  , " & _
                                  "U53_01  nvarchar(8) , " & _
                                  "U53_02  nvarchar(50) , " & _
                                  "U53_03  nvarchar(16)  " & _
                                  ") "
                cmd.ExecuteNonQuery()
            Else
                cmd.CommandText = "DELETE U53 "
                cmd.ExecuteNonQuery()
            End If
            '.........................................................................
            Me.ProgressBar1.Maximum = ds.Tables("V34").Rows.Count
            cmd.CommandText = "insert U53 " & _
                              "values(@U53_00A,@U53_01,@U53_02,@U53_03) "
            For Each row As DataRow In ds.Tables("V34").Rows
                cmd.Parameters.Clear()
                cmd.Parameters.Add("@U53_00A", SqlDbType.NVarChar).Value = row.Item("V34_00A").ToString.Trim 'U53_00A
                cmd.Parameters.Add("@U53_01", SqlDbType.NVarChar).Value = row.Item("V34_01").ToString.Trim 'U53_01
                cmd.Parameters.Add("@U53_02", SqlDbType.NVarChar).Value = row.Item("V34_02").ToString.Trim 'U53_02
                cmd.Parameters.Add("@U53_03", SqlDbType.NVarChar).Value = row.Item("V34_03").ToString.Trim 'U53_03
                cmd.ExecuteNonQuery()

                Me.ProgressBar1.Value += 1
            Next
            'U50 只更新一筆資料沒有新增
            cmd.CommandText = "update U50 set U50_05=getdate() "
            cmd.ExecuteNonQuery()
            ProgressBar1.Visible = False
            Me.Enabled = True
            MsgBox("廠商資料更新完成!!")
            ralmevoPDA_log("廠商資料更新完成", 0)
            PictureBox1.Invalidate()
        Catch ex As SqlCeException
            ShowCEErrors(ex)
            ProgressBar1.Visible = False
            Me.Enabled = True
        Finally
            cn_Ce.Close()
            ds.Clear()
            cn_Ce.Dispose()
            System.GC.Collect()
        End Try


        '回值
        U50_05.Text = DataModule.String_ReturnCe("select convert(nvarchar,U50_05,111) from U50 where 1=1 ")

    End Sub

    ''' <summary>
    ''' Rebinds the company drop-down to a fresh table of U50A codes and names. When U50A is empty,
    ''' it binds a single row with an empty code and a prompt to update accounts first, so the list
    ''' always has at least one entry.
    ''' </summary>
    Public Sub CreateU50_00()
        Me.U50_00.SelectedIndex = -1 '是下拉是選單『空白』
        Dim da As SqlCeDataAdapter
        Dim sqlstr As String
        Dim d_row As Integer
        Dim dt As New DataTable
        '設定下拉是選單
        dt.Columns.Add(New DataColumn("U50A_00", System.Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("U50A_01", System.Type.GetType("System.String")))
        Dim cn As New SqlCeConnection(ConnectStringCe)
        Dim ds As New DataSet
        If Not ds.Tables("U50A") Is Nothing Then
            ds.Tables("U50A").Clear()
        End If
        cn.Open()
        sqlstr = "select U50A_00,U50A_01 from U50A where 1=1 "
        da = New SqlCeDataAdapter(sqlstr, cn)
        da.Fill(ds, "U50A")
        cn.Close()
        d_row = 0
        If ds.Tables("U50A").Rows.Count > 0 Then
            For Each row As DataRow In ds.Tables("U50A").Rows
                ' d_row tracks the index of the row just added, because each row is appended
                ' before its cells are set.
                dt.Rows.Add(dt.NewRow)
                dt.Rows(d_row).Item(0) = row.Item("U50A_00").ToString.Trim 'U50A_00
                dt.Rows(d_row).Item(1) = row.Item("U50A_01").ToString.Trim 'U50A_01
                d_row = d_row + 1
            Next
        Else
            dt.Rows.Add(dt.NewRow)
            dt.Rows(0).Item(0) = ""
            dt.Rows(0).Item(1) = "請先更新帳號後再做設定!!"
        End If
        U50_00.DataSource = dt
        U50_00.DisplayMember = "U50A_01"
        U50_00.ValueMember = "U50A_00"
    End Sub
    ''' <summary>
    ''' Builds the branch list from U55 rows whose U55_00 equals the company stored in U50, not the
    ''' one currently picked in the company combo. With no match, it binds one placeholder row
    ''' asking for a company first. For example, a stored company of "" with U55 filled for "1"
    ''' gives only the placeholder.
    ''' </summary>
    Public Sub CreateU50_00A()
        Me.U50_00A.SelectedIndex = -1 '是下拉是選單『空白』
        Dim da As SqlCeDataAdapter
        Dim sqlstr As String
        Dim d_row As Integer
        Dim dt As New DataTable
        '設定下拉是選單
        dt.Columns.Add(New DataColumn("U55_01", System.Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("U55_02", System.Type.GetType("System.String")))
        Dim U50_00 As String = String_ReturnCe("select U50_00 from U50 where 1=1 ")
        Dim cn As New SqlCeConnection(ConnectStringCe)
        Dim ds As New DataSet
        If Not ds.Tables("U55") Is Nothing Then
            ds.Tables("U55").Clear()
        End If
        cn.Open()
        sqlstr = "select U55_01,U55_02 from U55 where U55_00=@U55_00 "
        da = New SqlCeDataAdapter(sqlstr, cn)
        da.SelectCommand.Parameters.Add("@U55_00", SqlDbType.NVarChar).Value = U50_00
        da.Fill(ds, "U55")
        cn.Close()
        d_row = 0
        If ds.Tables("U55").Rows.Count > 0 Then
            For Each row As DataRow In ds.Tables("U55").Rows
                dt.Rows.Add(dt.NewRow)
                dt.Rows(d_row).Item(0) = row.Item("U55_01").ToString.Trim 'U55_01
                dt.Rows(d_row).Item(1) = row.Item("U55_02").ToString.Trim 'U55_02
                d_row = d_row + 1
            Next
        Else
            dt.Rows.Add(dt.NewRow)
            dt.Rows(0).Item(0) = ""
            dt.Rows(0).Item(1) = "請先選公司別後再做設定!!"
        End If
        ' The combo shows the branch name, while SelectedValue returns U55_01, which btnSave
        ' writes to U50_00A.
        U50_00A.DataSource = dt
        U50_00A.DisplayMember = "U55_02"
        U50_00A.ValueMember = "U55_01"
    End Sub

End Class
