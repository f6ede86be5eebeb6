Imports System.Data.SqlServerCe
Imports System.Data.SqlClient

Public Class KMU705

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub KMU705_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = Form1.Text.Trim
        ' On a screen exactly 800 pixels high the grid is fixed at 430 pixels; any other height
        ' keeps the designer size.
        If Screen.PrimaryScreen.Bounds.Height = 800 Then
            Grid1.Height = 430
        End If
        ' The table style must be added before the first bind, and the first bind happens before
        ' any location is scanned, so btnUL can always read Grid1.DataSource as a DataTable.
        CreateGrid()
        RefreshGrid()
        U54_02.Focus()
    End Sub
    ''' <summary>
    ''' Column widths are fractions of the screen width: on a 240-pixel-wide screen the flag,
    ''' barcode and name columns get 18, 83 and 120 pixels. Width-0 columns stay bound but hidden,
    ''' so U54_01 and U54_new remain in the row data without being shown.
    ''' </summary>
    Public Sub CreateGrid()
        'Create DataGrid Style
        Dim Col0 As New DataGridTextBoxColumn
        Dim Col1 As New DataGridTextBoxColumn
        Dim Col2 As New DataGridTextBoxColumn
        Dim Col3 As New DataGridTextBoxColumn
        Dim Col4 As New DataGridTextBoxColumn

        Col0.Format = ""
        Col0.FormatInfo = Nothing
        Col0.HeaderText = ""
        ' This column shows "V" or blank, as produced by RefreshGrid's CASE expression, not the
        ' stored Y/N.
        Col0.MappingName = "U54_chk"
        Col0.Width = 0.075 * Screen.PrimaryScreen.Bounds.Width

        Col1.Format = ""
        Col1.FormatInfo = Nothing
        Col1.HeaderText = "條碼"
        Col1.MappingName = "U52_04"
        Col1.Width = 0.3458333333333333 * Screen.PrimaryScreen.Bounds.Width

        Col2.Format = ""
        Col2.FormatInfo = Nothing
        Col2.HeaderText = ""
        Col2.MappingName = "U54_01"
        Col2.Width = 0

        Col3.Format = ""
        Col3.FormatInfo = Nothing
        Col3.HeaderText = "品名"
        Col3.MappingName = "U52_02"
        Col3.Width = 0.5 * Screen.PrimaryScreen.Bounds.Width

        Col4.Format = ""
        Col4.FormatInfo = Nothing
        Col4.HeaderText = ""
        Col4.MappingName = "U54_new"
        Col4.Width = 0

        Dim GridTableStyle1 As New DataGridTableStyle
        GridTableStyle1.GridColumnStyles.Add(Col0)
        GridTableStyle1.GridColumnStyles.Add(Col1)
        GridTableStyle1.GridColumnStyles.Add(Col2)
        GridTableStyle1.GridColumnStyles.Add(Col3)
        GridTableStyle1.GridColumnStyles.Add(Col4)
        ' This must equal the table name given to da.Fill in RefreshGrid ("U54"); otherwise the
        ' grid ignores this style and shows default columns.
        GridTableStyle1.MappingName = "U54"
        Grid1.TableStyles.Add(GridTableStyle1)
    End Sub

    ''' <summary>
    ''' Reads the local SQL CE rows for the current company and source location (U54_02A). The LEFT
    ''' JOIN to U52 adds barcode and name, and items with no U52 row show blanks. The select order
    ''' matters: Grid1_Clicked reads index 0 as the flag and index 3 as U54_01.
    ''' </summary>
    Private Sub RefreshGrid()
        Dim conn As New SqlCeConnection(ConnectStringCe)
        conn.Open()
        Dim sqlstring As String
        ' Stored U54_chk 'Y' becomes 'V' for display; 'N' or any other value becomes an empty
        ' string.
        sqlstring = "select (case U54_chk when 'Y' then 'V' else '' end) U54_chk,U52_02,U52_04,U54_01,U54_new from U54A " & _
        "left join U52 on U52_01=U54_01 " & _
               "where U54_00=@U54_00 and U54_02=@U54_02 " & _
               "order by U54_01 "

        Dim da As New SqlCeDataAdapter(sqlstring, conn)
        da.SelectCommand.Parameters.Add("@U54_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
        da.SelectCommand.Parameters.Add("@U54_02", SqlDbType.NVarChar).Value = U54_02A.Text.Trim
        Dim ds As New DataSet
        da.Fill(ds, "U54")
        ' Rebinding replaces the previous DataTable; Grid1_Clicked writes each toggle to U54A at
        ' once, so a refresh keeps the ticks.
        Grid1.DataSource = ds.Tables("U54")
        conn.Close()
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DrawLabelOnPictureBox(PictureBox1, e.Graphics)
    End Sub

    ''' <summary>
    ''' Moves every ticked item from the source location to the target location on the server. Each
    ''' item's U15 row is deleted at the source and reinserted at the target inside one transaction.
    ''' The local U54A table is then cleared and the source location reloaded.
    ''' </summary>
    Private Sub btnUL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUL.Click

        If Grid1.DataSource.Rows.Count <= 0 Then
            MsgBox("目前無儲位資料可移轉!!")
            Exit Sub
        End If

        If U54_02B.Text.Trim = "" Then
            MsgBox("移轉儲位不可空白!!")
            U54_02B.Focus()
            Exit Sub
        End If

        '顯示處理記錄
        ralmevoPDA_log("***儲位移轉作業開始***", 1)

        '抓取儲位是否有品號可移轉
        Dim request As New request

        ' FindLocation returns "" both when the target has no U15 row and when the lookup fails,
        ' so a connection error also shows this warning; either way the move can still go ahead
        ' after confirmation.
        If FindLocation(U54_02B.Text.ToUpper.Trim) = "" Then
            request.Msg2.Text = "提醒：移轉至" + U54_02B.Text.ToUpper.Trim + "，該儲位目前不存在!!"
        End If

        request.Msg.Text = "確定要移轉儲位資料?"
        request.ShowDialog()
        ' Only "Y" in the dialog's YN box runs the move; any other value takes the cancel branch.
        If request.YN.Text.Trim = "Y" Then
            request.Dispose()
            Refresh()
            ' The whole form is disabled while the move runs, so scans or taps cannot change U54A
            ' or the grid mid-transfer.
            Enabled = False
            ProgressBar1.Visible = True
            ProgressBar1.Maximum = 100
            ProgressBar1.Value = 0
            Dim Conn0 As New SqlCeConnection(ConnectStringCe)
            Dim dsWork As New DataSet

            '讀取儲位品號資料
            ralmevoPDA_log("讀取儲位資料", 0)
            Try
                Conn0.Open()
                ' Progress advances once per local row, ticked or not, so the maximum is the
                ' number of rows shown.
                ProgressBar1.Maximum = Grid1.DataSource.Rows.Count
                ' U54A is re-read instead of using the grid, because the grid table lacks U54_00A
                ' and U54_03 and holds "V"/"" rather than Y/N.
                Dim sqlstring0 As String = "select U54_00,U54_00A,U54_01,U54_02,U54_03,U54_new,U54_chk from U54A where U54_00=@U54_00" & _
                " and U54_02=@U54_02 "
                Dim da0 As New SqlCeDataAdapter(sqlstring0, Conn0)
                da0.SelectCommand.Parameters.Add("@U54_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
                da0.SelectCommand.Parameters.Add("@U54_02", SqlDbType.NVarChar).Value = U54_02A.Text.Trim
                da0.Fill(dsWork, "U54")
                Conn0.Close()
            Catch ex As Exception
                Enabled = True
                ProgressBar1.Visible = False
                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("讀取儲位資料失敗!!")
                '顯示處理記錄
                ralmevoPDA_log("讀取儲位資料失敗", 0)
                ralmevoPDA_log("***儲位移轉作業結束***", 2)
                Conn0.Close()
                Exit Sub
            End Try

            '建立上傳連線
            Dim conn As New SqlConnection(ConnectString)
            ralmevoPDA_log("建立上傳連線", 0)
            Try
                conn.Open()
            Catch ex As Exception
                Enabled = True
                ProgressBar1.Visible = False
                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
                '顯示處理記錄
                ralmevoPDA_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
                ralmevoPDA_log("***儲位移轉作業結束***", 2)
                Exit Sub
            End Try

            '開始執行交易
            Dim Transaction As SqlTransaction = conn.BeginTransaction

            Try

                '建立單頭寫入變數
                Dim InsCmd As New SqlCommand("", conn)
                InsCmd.Transaction = Transaction

                '讀取單頭主檔資料
                For Each drWork As DataRow In dsWork.Tables("U54").Rows
                    ' Only ticked rows move; LoadU15 inserts each row with "N", so the flag is
                    ' never null for rows it wrote.
                    If CType(drWork.Item("U54_chk"), String).Trim = "Y" Then
                        '刪除儲位庫存
                        InsCmd.CommandText = "delete U15 where U15_00=@U15_00 and U15_00A=@U15_00A and U15_01=@U15_01 and U15_02=@U15_02 "
                        InsCmd.Parameters.Clear()
                        InsCmd.Parameters.Add("@U15_00", SqlDbType.NVarChar).Value = CType(drWork.Item("U54_00"), String)
                        InsCmd.Parameters.Add("@U15_00A", SqlDbType.NVarChar).Value = CType(drWork.Item("U54_00A"), String)
                        InsCmd.Parameters.Add("@U15_01", SqlDbType.NVarChar).Value = CType(drWork.Item("U54_01"), String)
                        InsCmd.Parameters.Add("@U15_02", SqlDbType.NVarChar).Value = CType(drWork.Item("U54_02"), String)
                        InsCmd.ExecuteNonQuery()

                        '新增儲位庫存
                        InsCmd.CommandText = "insert U15 (U15_00,U15_00A,U15_01,U15_02,U15_03,U15_96,U15_97) " & _
                        "values (@U15_00,@U15_00A,@U15_01,@U15_02,CONVERT(char(10), getdate(), 120),@U15_96,CONVERT(char(19), getdate(), 120)) "
                        InsCmd.Parameters.Clear()
                        InsCmd.Parameters.Add("@U15_00", SqlDbType.NVarChar).Value = CType(drWork.Item("U54_00"), String)
                        InsCmd.Parameters.Add("@U15_00A", SqlDbType.NVarChar).Value = CType(drWork.Item("U54_00A"), String)
                        InsCmd.Parameters.Add("@U15_01", SqlDbType.NVarChar).Value = CType(drWork.Item("U54_01"), String)
                        ' The target is stored upper-cased, matching how the Enter handler
                        ' upper-cases the source.
                        InsCmd.Parameters.Add("@U15_02", SqlDbType.NVarChar).Value = U54_02B.Text.ToUpper.Trim
                        InsCmd.Parameters.Add("@U15_96", SqlDbType.NVarChar).Value = Form1.UserID.Text.Trim
                        InsCmd.ExecuteNonQuery()

                        '顯示處理記錄
                        ralmevoPDA_log("品號：" & CType(drWork.Item("U54_01"), String) & " 已由儲位：" & CType(drWork.Item("U54_02"), String) & "移轉至" & U54_02B.Text.Trim, 0)
                    End If
                    ProgressBar1.Value += 1
                Next

                ' 執行交易 
                Transaction.Commit()
                conn.Close()
                conn.Dispose()
                ProgressBar1.Visible = False
                Enabled = True
                MsgBox("儲位資料移轉完成!!")

                '系統刪除儲位主項資料
                ralmevoPDA_log("上傳完成，系統刪除儲位資料", 0)
                ' The statement has no WHERE clause, so every U54A row is deleted, not only this
                ' location's.
                DataChang("delete U54A ", "", "", "")
                ' The source location is downloaded again; moved items are no longer there in U15,
                ' so the grid shows only what stayed.
                LoadU15(U54_02A.Text.Trim)
                RefreshGrid()
                U54_02B.Text = ""
                U54_02B.Focus()
                '顯示處理記錄
                ralmevoPDA_log("***儲位移轉作業結束***", 2)

            Catch ex As Exception
                ' After Commit the transaction has no connection and there is nothing to undo.
                If Not Transaction.Connection Is Nothing Then Transaction.Rollback()
                Enabled = True
                ProgressBar1.Visible = False
                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("儲位資料移轉失敗!!")
                '顯示處理記錄
                ralmevoPDA_log("儲位資料移轉失敗", 0)
                ralmevoPDA_log("***儲位移轉作業結束***", 2)
                conn.Close()
                Exit Sub
            End Try

        Else
            request.Dispose()
            '顯示處理記錄
            ralmevoPDA_log("儲位資料移轉取消", 0)
            ralmevoPDA_log("***儲位移轉作業結束***", 2)
        End If
    End Sub

    ''' <summary>
    ''' Returns the location text if U15 has a row for the current company, U50_00A and that
    ''' location, else "". For example, "A01" with a matching row gives "A01", while no match makes
    ''' ExecuteScalar return Nothing and the function returns "".
    ''' </summary>
    Private Function FindLocation(ByVal location As String) As String
        Dim conn As New SqlConnection(ConnectString)
        Try
            conn.Open()
            Dim cmd As New SqlCommand("select U15_02 from U15 where U15_00=@U15_00 and U15_00A=@U15_00A and U15_02=@U15_02", conn)
            cmd.Parameters.Add("@U15_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
            cmd.Parameters.Add("@U15_00A", SqlDbType.NVarChar).Value = Form1.U50_00A.Text.Trim
            cmd.Parameters.Add("@U15_02", SqlDbType.NVarChar).Value = location
            Dim result As Object = cmd.ExecuteScalar()
            If result Is Nothing OrElse IsDBNull(result) Then
                Return ""
            End If
            Return result.ToString.Trim
        Catch ex As Exception
            Return ""
        Finally
            ' The Finally block runs after each Return, so the connection is released on every
            ' path.
            conn.Close()
            conn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reloads the current source location from the server, discarding local ticks, but only after
    ''' the user confirms; nothing happens while no location is loaded.
    ''' </summary>
    Private Sub btnRe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRe.Click
        If U54_02A.Text.Trim <> "" Then
            Dim request As New request
            request.Msg.Text = "是否重新讀取該儲位資料?"
            ' The dialog's buttons are relabelled Yes/No for this question and set back to
            ' OK/Cancel before disposal.
            request.Button2.Text = "是"
            request.Button1.Text = "否"
            request.ShowDialog()
            If request.YN.Text.Trim = "Y" Then
                Refresh()
                Enabled = False
                LoadU15(U54_02A.Text.Trim)
                RefreshGrid()
                U54_02B.Focus()
                Enabled = True
            End If
            request.Button2.Text = "確定"
            request.Button1.Text = "取消"
            request.Dispose()
        End If
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Close()
    End Sub

    Private Sub U54_02_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles U54_02.KeyDown
        If e.KeyCode = Keys.Enter Then
            If U54_02.Text.Trim = "" Then
                MsgBox("儲位不可空白!!")
                U54_02.Focus()
                Exit Sub
            End If
            ' U54_02A holds the current location, upper-cased. Every other method reads the
            ' location from U54_02A rather than from this box, which is cleared for the next scan.
            U54_02A.Text = U54_02.Text.ToUpper.Trim
            LoadU15(U54_02A.Text)
            RefreshGrid()
            U54_02.Text = ""
            U54_02.Focus()
        End If
    End Sub

    Private Sub U54_02B_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles U54_02B.KeyDown
        If e.KeyCode = Keys.Enter Then
            If U54_02B.Text.Trim = "" Then
                MsgBox("移轉儲位不可空白!!")
                U54_02B.Focus()
                Exit Sub
            End If
            ' Both sides are compared upper-cased, so a target of "a01" is rejected when the
            ' source is "A01"; the box is cleared and keeps focus.
            If U54_02A.Text.Trim = U54_02B.Text.ToUpper.Trim Then
                MsgBox("不可移轉至原本儲位!!")
                U54_02B.Text = ""
                U54_02B.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Downloads one location's U15 rows from the server and replaces the local U54A rows for that
    ''' company and location. Each new row is unticked (U54_chk "N") with U54_new "0". The server is
    ''' read first, so a connection failure leaves the existing local rows as they were.
    ''' </summary>
    Private Sub LoadU15(ByVal U54_02 As String)
        ralmevoPDA_log("儲位：" & U54_02 & " 資料下載開始", 0)
        Enabled = False
        ProgressBar1.Visible = True
        ProgressBar1.Maximum = 100
        ProgressBar1.Value = 0
        Dim dsWork As New DataSet
        '讀取連線資料
        Dim conn As New System.Data.SqlClient.SqlConnection(fenleLor.DataModule.ConnectString)
        Try
            conn.Open()
            Dim sqlstring As String = "select U15_00A,U15_01,U15_02,U15_03 from U15 where U15_00=@U15_00" & _
            " and U15_00A=@U15_00A and U15_02=@U15_02 order by U15_03 desc "
            Dim da As New System.Data.SqlClient.SqlDataAdapter(sqlstring, conn)
            da.SelectCommand.Parameters.Add("@U15_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
            da.SelectCommand.Parameters.Add("@U15_00A", SqlDbType.NVarChar).Value = Form1.U50_00A.Text.Trim
            da.SelectCommand.Parameters.Add("@U15_02", SqlDbType.NVarChar).Value = U54_02
            da.Fill(dsWork, "U15")
        Catch ex As Exception
            Enabled = True
            ProgressBar1.Visible = False
            ProgressBar1.Value = 1
            MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
            fenleLor.DataModule.ralmevoPDA_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
            conn.Close()
            Exit Sub
        End Try
        '關閉連線
        conn.Close()
        '建立本機端sqlce連線
        Dim conn0 As New SqlCeConnection(ConnectStringCe)
        conn0.Open()
        Try
            Dim cmd0 As New SqlCeCommand("", conn0)
            ' This location's old local rows are cleared before inserting, so reloading never
            ' duplicates items.
            cmd0.CommandText = "DELETE U54A WHERE U54_00=@U54_00 AND U54_02=@U54_02 "
            cmd0.Parameters.Add("@U54_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
            cmd0.Parameters.Add("@U54_02", SqlDbType.NVarChar).Value = U54_02
            cmd0.ExecuteNonQuery()
            ProgressBar1.Maximum = dsWork.Tables("U15").Rows.Count
            ' With no column list, the seven values must follow U54A's column order exactly.
            cmd0.CommandText = "insert U54A values(@U54_00,@U54_00A,@U54_01,@U54_02,@U54_03,@U54_new,@U54_chk) "
            For Each drWork As DataRow In dsWork.Tables("U15").Rows
                cmd0.Parameters.Clear()
                cmd0.Parameters.Add("@U54_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
                cmd0.Parameters.Add("@U54_00A", SqlDbType.NVarChar).Value = drWork("U15_00A").ToString.Trim
                cmd0.Parameters.Add("@U54_01", SqlDbType.NVarChar).Value = drWork("U15_01").ToString.Trim
                cmd0.Parameters.Add("@U54_02", SqlDbType.NVarChar).Value = drWork("U15_02").ToString.Trim
                ' U15_03 must convert to a Date; a null value throws here.
                cmd0.Parameters.Add("@U54_03", SqlDbType.DateTime).Value = CType(drWork("U15_03"), Date)
                cmd0.Parameters.Add("@U54_new", SqlDbType.NVarChar).Value = "0"
                cmd0.Parameters.Add("@U54_chk", SqlDbType.NVarChar).Value = "N"
                cmd0.ExecuteNonQuery()
                ProgressBar1.Value += 1
            Next
            ProgressBar1.Visible = False
            Enabled = True
            fenleLor.DataModule.ralmevoPDA_log("儲位：" & U54_02 & " 資料下載完成", 0)
        Catch ex As SqlCeException
            fenleLor.DataModule.ShowCEErrors(ex)
            ProgressBar1.Visible = False
            Enabled = True
        Finally
            conn0.Close()
            dsWork.Clear()
            conn0.Dispose()
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the tapped row's tick and writes it straight to U54A: "" becomes "V" (stored "Y")
    ''' and "V" becomes "" (stored "N"). The grid is disabled during the update so repeated taps are
    ''' ignored, and it is re-enabled on both success and failure.
    ''' </summary>
    Private Sub Grid1_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        Try
            Grid1.Enabled = False
            Grid1.DataSource.Rows(Grid1.CurrentRowIndex).Item(0) = IIf(Grid1.DataSource.Rows(Grid1.CurrentRowIndex).Item(0) = "", "V", "")
            Dim Updstr As String = "update U54A set U54_chk=@key1 where U54_00='" & Form1.Inc.Text.Trim &
            "' and U54_00A='" & Form1.U50_00A.Text.Trim &
            "' and U54_01=@key2 and U54_02=@key3 "
            ' Passes the stored flag, the item from data column 3 and the source location as the
            ' three key values. Column 3 is U54_01 in RefreshGrid's select order, not in the
            ' grid's display order.
            DataChang(Updstr, CStr(IIf(Grid1.DataSource.Rows(Grid1.CurrentRowIndex).Item(0) = "", "N", "Y")), Grid1.DataSource.Rows(Grid1.CurrentRowIndex).Item(3).ToString.Trim, U54_02A.Text.Trim)
            Grid1.Select(Grid1.CurrentRowIndex)
            Grid1.Enabled = True
            U54_02B.Focus()
        Catch exp As Exception
            Grid1.Enabled = True
        End Try
    End Sub

End Class
