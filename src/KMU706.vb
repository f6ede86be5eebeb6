' Keeps a local SQL CE table, U54B, of storage locations per finished item for the current
' Form1.Inc value, and shows it in Grid1. Items enter the cache in three ways: by scanning a
' barcode into U52_04, by picking them in the openwin dialog, or by re-reading every item already
' shown. Each path ends in LoadI08, which fetches the matching I08 rows from the SQL Server
' database and replaces that item's rows in U54B. RefreshGrid must run after any change to U54B,
' because Grid1 is bound to a fresh copy of the table, not to U54B itself. U54_01 holding a
' non-empty item code is what allows a refresh.
Imports System.Data.SqlServerCe
Imports System.Data.SqlClient


Public Class KMU706
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub KMU706_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Form1.Text.Trim
        Dim conn As New SqlCeConnection(ConnectStringCe)
        Try
            Dim cmdtxt1, tmpU54B As String
            Dim drtmp1 As SqlCeDataReader
            Dim cmdtmp1 As SqlCeCommand
            ' Probe query: if reading U54_99 from U54B raises SqlCeException, the catch drops U54B
            ' before CreateU50 runs.
            cmdtxt1 = "select U54_99 from U54B where 1=1"
            tmpU54B = ""
            conn.Open()
            cmdtmp1 = New SqlCeCommand(cmdtxt1, conn)
            drtmp1 = cmdtmp1.ExecuteReader()
            If drtmp1.Read Then
                tmpU54B = drtmp1(0).ToString
            End If
            drtmp1.Close()
            conn.Close()
        Catch ex As SqlCeException
            conn.Close()
            DataChang("drop table U54B ", "", "", "")
        End Try

        CreateU50()

        '建立標題
        CreateGrid()
        RefreshGrid()
        ' Grid1.Item(0, 1) is the hidden U52_01 column of the newest row, so a non-empty cache
        ' makes the refresh button usable right away.
        If CType(Grid1.DataSource, DataTable).Rows.Count > 0 Then
            U54_01.Text = Grid1.Item(0, 1).ToString.Trim
            U52_04.Text = ""
            U52_04.Focus()
        End If

    End Sub
    Public Sub CreateGrid()
        Dim LocationTableStyle As DataGridTableStyle
        Dim NameColumnStyle As New DataGridTextBoxColumn
        Dim ItemColumnStyle As New DataGridTextBoxColumn
        Dim BarcodeColumnStyle As New DataGridTextBoxColumn
        Dim LocationColumnStyle As New DataGridTextBoxColumn


        NameColumnStyle.Format = ""
        NameColumnStyle.FormatInfo = Nothing
        NameColumnStyle.HeaderText = "品名"
        NameColumnStyle.MappingName = "U52_02"
        ' Widths are fractions of the screen width; on a 240-pixel screen this gives 97, the
        ' barcode column 85 and the location column 40.
        NameColumnStyle.Width = CInt(0.4041666666666667 * Screen.PrimaryScreen.Bounds.Width)


        ItemColumnStyle.Format = ""
        ItemColumnStyle.FormatInfo = Nothing
        ItemColumnStyle.HeaderText = ""
        ItemColumnStyle.MappingName = "U52_01"
        ' Width 0 hides the item code while keeping it at column index 1, which Load and
        ' Refresh_Click read through Grid1.Item.
        ItemColumnStyle.Width = 0



        BarcodeColumnStyle.Format = ""
        BarcodeColumnStyle.FormatInfo = Nothing
        BarcodeColumnStyle.HeaderText = "條碼"
        BarcodeColumnStyle.MappingName = "U52_04"
        BarcodeColumnStyle.Width = CInt(0.3541666666666667 * Screen.PrimaryScreen.Bounds.Width)


        LocationColumnStyle.Format = ""
        LocationColumnStyle.FormatInfo = Nothing
        LocationColumnStyle.HeaderText = "儲位"
        LocationColumnStyle.MappingName = "U54_02"
        LocationColumnStyle.Width = CInt(0.16666666666666666 * Screen.PrimaryScreen.Bounds.Width)
        LocationTableStyle = New DataGridTableStyle
        '最後加入顯示在Grid1內
        LocationTableStyle.GridColumnStyles.Add(BarcodeColumnStyle)
        ' Columns appear in the order added: barcode, hidden item code, name, location.
        LocationTableStyle.GridColumnStyles.Add(ItemColumnStyle)
        LocationTableStyle.GridColumnStyles.Add(NameColumnStyle)
        LocationTableStyle.GridColumnStyles.Add(LocationColumnStyle)

        ' Must match the table name passed to da.Fill in RefreshGrid, or this style is not applied
        ' and default columns appear.
        LocationTableStyle.MappingName = "U54B"
        Grid1.TableStyles.Add(LocationTableStyle)
    End Sub
    Private Sub RefreshGrid()

        Dim cmdtext As String
        Dim conn As New SqlCeConnection(ConnectStringCe)
        Dim da As SqlCeDataAdapter
        Dim ds As New DataSet

        conn.Open()

        ' The left join keeps cached rows whose item is missing from U52, with blank name and
        ' barcode; rows come newest U54_99 first.
        cmdtext = "select U52_02,U52_01,U52_04,U54_02 from U54B left join U52 on U52_01=U54_01 where U54_00=@U54_00 order by U54_99 desc "
        da = New SqlCeDataAdapter(cmdtext, conn)
        da.SelectCommand.Parameters.Add("@U54_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
        da.Fill(ds, "U54B")
        ' Each call binds a new DataTable, and the style still applies because the table name
        ' stays U54B.
        Grid1.DataSource = ds.Tables("U54B")
        conn.Close()
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DrawLabelOnPictureBox(PictureBox1, e.Graphics)
    End Sub

    Private Sub btnCancel_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim request As New fenleLor.request
        request.Msg.Text = "是否清除儲位資料?"
        request.Button2.Text = "是"
        request.Button1.Text = "否"
        request.ShowDialog()
        ' The dialog reports its answer through YN; only Y clears the data.
        If request.YN.Text.Trim = "Y" Then
            Me.Refresh()
            Me.Enabled = False
            Call ClearData()
            U52_04.Focus()
            Me.Enabled = True
        End If
        request.Button2.Text = "確定"
        request.Button1.Text = "取消"
        request.Dispose()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()

    End Sub

    Private Sub btnOpWin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpWin.Click
        '開窗
        Dim I As Integer
        Dim openwin As New fenleLor.openwin
        openwin.Key.Text = "U52"
        openwin.ShowDialog()
        ' A cancelled selection leaves the refresh key as it was.
        If openwin.YN.Text.Trim = "Y" Then
            ' Any selected item that is already cached for this Inc is not downloaded again here.
            Dim oldU54_01 As String = U54_01.Text
            ' Cleared so that U54_01 ends up holding the first item newly loaded by this selection.
            U54_01.Text = ""
            Me.Refresh()
            Me.Enabled = False
            ' In the dialog's grid, column 0 holds V for checked rows and column 1 holds the item
            ' code.
            For I = 0 To CType(openwin.Grid1.DataSource, DataTable).Rows.Count - 1
                If openwin.Grid1.Item(I, 0).ToString.Trim = "V" Then
                    If ScalarCe("select U54_01 from U54B where U54_00=@p0 and U54_01=@p1 ", Form1.Inc.Text.Trim, openwin.Grid1.Item(I, 1).ToString.Trim) = "" Then
                        If U54_01.Text = "" Then
                            U54_01.Text = openwin.Grid1.Item(I, 1).ToString.Trim
                        End If
                        Call LoadI08(openwin.Grid1.Item(I, 1).ToString.Trim)
                    End If
                End If
            Next
            ' If every selected item was already cached, the refresh key stays as it was.
            If U54_01.Text = "" Then U54_01.Text = oldU54_01
            ' LoadI08 re-enables the form after each item, so the form is not disabled for the
            ' whole loop.
            RefreshGrid()
            U52_04.Text = ""
            U52_04.Focus()
            Me.Enabled = True
        End If
        openwin.Dispose()

    End Sub

    Private Sub Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRe.Click
        Dim I As Integer
        If U54_01.Text.Trim <> "" Then
            Dim request As New fenleLor.request
            request.Msg.Text = "是否重新讀取儲位資料?"
            request.Button2.Text = "是"
            request.Button1.Text = "否"
            request.ShowDialog()
            If request.YN.Text.Trim = "Y" Then
                Me.Refresh()
                Me.Enabled = False
                ' Grid1 keeps its old table until RefreshGrid below, so the row count stays fixed
                ' during the loop. The grid has one row per location, so an item with three
                ' locations is downloaded three times, and each run deletes and reinserts the same
                ' rows.
                For I = 0 To CType(Grid1.DataSource, DataTable).Rows.Count - 1
                    Call LoadI08(Grid1.Item(I, 1).ToString.Trim)
                Next
                RefreshGrid()
                Me.Enabled = True
            End If
            request.Button2.Text = "確定"
            request.Button1.Text = "取消"
            request.Dispose()
        End If
    End Sub

    Private Sub ClearData()
        ' Deletes every row of U54B for all U54_00 values, not just the current Form1.Inc.
        DataChang("delete U54B ", "", "", "")
        RefreshGrid()

    End Sub

    Private Sub U52_04_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles U52_04.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' ScalarCe returns empty both for an unknown barcode and for a failed query, so both
            ' are rejected here.
            If ScalarCe("select U52_04 from U52 where U52_04=@p0", U52_04.Text.Trim) = "" Then
                MsgBox("查無該條碼品項!!")
                U52_04.Text = ""
                U52_04.Focus()
                Exit Sub
            End If

            Dim tmp1 As String
            ' The check goes through the join on U52_04. An item whose last download returned no
            ' I08 rows has nothing in U54B, so it can be scanned again.
            tmp1 = ScalarCe("select U54_01 from U54B left join U52 on U52_01=U54_01 where U54_00=@p0 and U52_04=@p1", Form1.Inc.Text.Trim, U52_04.Text.Trim)
            If tmp1 <> "" Then
                MsgBox("該品項已存在!!")
                U52_04.Text = ""
                U52_04.Focus()
                Exit Sub
            End If
            ' U54_01 takes the item code so that it can gate Refresh_Click.
            U54_01.Text = ScalarCe("select U52_01 from U52 where U52_04=@p0", U52_04.Text.Trim)
            Call LoadI08(U54_01.Text.Trim)
            RefreshGrid()
            U52_04.Text = ""
            U52_04.Focus()
        End If

    End Sub
    Private Function ScalarCe(ByVal cmdtext As String, ByVal ParamArray values() As String) As String
        Dim result As String = ""
        Dim conn As New SqlCeConnection(ConnectStringCe)
        Try
            conn.Open()
            Dim cmd As New SqlCeCommand(cmdtext, conn)
            For p As Integer = 0 To values.Length - 1
                cmd.Parameters.Add("@p" & p.ToString, SqlDbType.NVarChar).Value = values(p)
            Next
            Dim dr As SqlCeDataReader = cmd.ExecuteReader()
            If dr.Read Then
                result = dr(0).ToString
            End If
            dr.Close()
        Catch ex As SqlCeException
            result = ""
        Finally
            conn.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Replaces the U54B rows of one item with its current I08 rows for Form1.Inc and
    ''' Form1.U50_00A, and disables the form and drives ProgressBar1 while it works.
    ''' </summary>
    Private Sub LoadI08(ByVal U52_01 As String)
        ralmevoPDA_log("成品：" & U52_01 & " 儲位資料下載開始", 0)

        Me.Enabled = False
        ProgressBar1.Visible = True
        ProgressBar1.Maximum = 100
        '把現在值先歸0
        ProgressBar1.Value = 0
        Dim sqlconn As SqlConnection
        Dim ds As New DataSet
        sqlconn = New SqlConnection(ConnectString)
        Try
            sqlconn.Open()
            Dim da As New SqlDataAdapter("select I08_00A,I08_01,I08_02,I08_03,I08_51 from I08 where I08_00=@I08_00 and I08_00A=@I08_00A and I08_01=@I08_01 ", sqlconn)
            da.SelectCommand.Parameters.Add("@I08_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
            da.SelectCommand.Parameters.Add("@I08_00A", SqlDbType.NVarChar).Value = Form1.U50_00A.Text.Trim
            da.SelectCommand.Parameters.Add("@I08_01", SqlDbType.NVarChar).Value = U52_01
            da.Fill(ds, "I08")
        Catch ex As Exception
            Me.Enabled = True
            ProgressBar1.Visible = False
            ProgressBar1.Value = 1
            MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
            ralmevoPDA_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
            sqlconn.Close()
            Exit Sub
        End Try


        sqlconn.Close()

        Dim conn As New SqlCeConnection(ConnectStringCe)
        conn.Open()
        Try

            Dim cmd As SqlCeCommand

            Dim row As DataRow
            cmd = New SqlCeCommand("", conn)
            ' Existing rows for this item are removed first, so that reloading never duplicates
            ' locations.
            cmd.CommandText = "DELETE U54B WHERE U54_00=@U54_00 AND U54_01=@U54_01 "
            cmd.Parameters.Add("@U54_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
            cmd.Parameters.Add("@U54_01", SqlDbType.NVarChar).Value = U52_01
            cmd.ExecuteNonQuery()

            ' Maximum equals the row count, so one step per insert ends with the bar full; for
            ' example, 4 rows give Maximum 4 and four increments. With no rows, the item's cache
            ' is simply emptied.
            ProgressBar1.Maximum = ds.Tables("I08").Rows.Count

            ' With no column list, the values must follow U54B's column order, and the seventh
            ' column gets the insert time.
            cmd.CommandText = "insert U54B values(@U54_00,@U54_00A,@U54_01,@U54_02,@U54_03,@U54_51,GETDATE()) "
            For Each row In ds.Tables("I08").Rows
                '新增
                cmd.Parameters.Clear()
                cmd.Parameters.Add("@U54_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
                cmd.Parameters.Add("@U54_00A", SqlDbType.NVarChar).Value = row("I08_00A").ToString.Trim
                cmd.Parameters.Add("@U54_01", SqlDbType.NVarChar).Value = row("I08_01").ToString.Trim
                cmd.Parameters.Add("@U54_02", SqlDbType.NVarChar).Value = row("I08_02").ToString.Trim
                cmd.Parameters.Add("@U54_03", SqlDbType.NVarChar).Value = row("I08_03").ToString.Trim
                cmd.Parameters.Add("@U54_51", SqlDbType.NVarChar).Value = row("I08_51").ToString.Trim
                cmd.ExecuteNonQuery()

                ProgressBar1.Value += 1

            Next
            ProgressBar1.Visible = False
            Me.Enabled = True

            ralmevoPDA_log("成品：" & U52_01 & " 儲位資料下載完成", 0)
        Catch ex As SqlCeException
            ShowCEErrors(ex)
            ProgressBar1.Visible = False
            Me.Enabled = True
        Finally
            conn.Close()
            ' The downloaded rows are released here on both the success path and the error path.
            ds.Clear()
            conn.Dispose()
            GC.Collect()
        End Try
    End Sub

End Class
