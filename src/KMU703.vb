''' <summary>
''' Keeps a local list of out-of-stock items for the current Inc value in the SQL Server CE table
''' U52B, shows it in Grid1, and uploads it to U17 on the server. Items are added by scanning a
''' barcode into U52_04 or by ticking them in openwin, and they are removed by tapping a row's del
''' cell or by clearing the whole list. After every change RefreshGrid rebinds the grid, which
''' depends on CreateGrid having registered the table style mapped to U52B first. The upload writes
''' every row under one daily batch number inside one transaction, and the local rows are deleted
''' only after that transaction commits.
''' </summary>
Public Class KMU703

    Private Sub KMU703_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Form1.Text.Trim

        ' Only a screen exactly 800 pixels tall gets the taller grid; every other height keeps the
        ' designer height.
        If Screen.PrimaryScreen.Bounds.Height = 800 Then
            Grid1.Height = 550
        End If

        Dim MyGridSel As DataGridCell
        ' CreateGrid must run before RefreshGrid so the style mapped to U52B is already registered
        ' when the table of that name is bound.
        CreateGrid()
        RefreshGrid()
        ' On an empty list no cell is placed, so the cursor stays where it is.
        If CType(Grid1.DataSource, DataTable).Rows.Count > 0 Then
            MyGridSel.ColumnNumber = 1
            MyGridSel.RowNumber = 0
            Grid1.CurrentCell = MyGridSel
        End If

        U52_04.Focus()
    End Sub

    Public Sub CreateGrid()
        Dim MyTableStyle As DataGridTableStyle
        Dim TxtboxColumn0 As New DataGridTextBoxColumn
        Dim TxtboxColumn1 As New DataGridTextBoxColumn
        Dim TxtboxColumn2 As New DataGridTextBoxColumn
        Dim TxtboxColumn3 As New DataGridTextBoxColumn
        Dim TxtboxColumn4 As New DataGridTextBoxColumn

        With TxtboxColumn0
            .Format = ""
            .FormatInfo = Nothing
            .HeaderText = ""
            .MappingName = "del"
            ' Each width is a fraction of the screen width; the trailing numbers are the results
            ' on a 240-pixel screen, for example 0.075 × 240 = 18.
            .Width = 0.075 * (Screen.PrimaryScreen.Bounds.Width)  '18
        End With

        With TxtboxColumn3
            .Format = ""
            .FormatInfo = Nothing
            .HeaderText = "品名"
            .MappingName = "U52_02"
            .Width = 0.3625 * (Screen.PrimaryScreen.Bounds.Width)  '87
        End With

        With TxtboxColumn2
            .Format = ""
            .FormatInfo = Nothing
            .HeaderText = ""
            .MappingName = "U52_01"
            ' A width of 0 hides the item number while keeping it as grid column 2, which
            ' SetGridCurrentCell matches against.
            .Width = 0
        End With

        With TxtboxColumn1
            .Format = ""
            .FormatInfo = Nothing
            .HeaderText = "條碼"
            .MappingName = "U52_04"
            .Width = 0.3541666666666667 * (Screen.PrimaryScreen.Bounds.Width)   '85
        End With

        With TxtboxColumn4
            .Format = ""
            .FormatInfo = Nothing
            .HeaderText = "通知"
            .MappingName = "U52_08"
            .Width = 0.125 * (Screen.PrimaryScreen.Bounds.Width)   '30
        End With

        MyTableStyle = New DataGridTableStyle
        ' The order of these Adds fixes the grid column indexes: 0 del, 1 barcode, 2 hidden item
        ' number, 3 name, 4 notice. This differs from the DataTable order used in Grid1_Clicked.
        MyTableStyle.GridColumnStyles.Add(TxtboxColumn0)
        MyTableStyle.GridColumnStyles.Add(TxtboxColumn1)
        MyTableStyle.GridColumnStyles.Add(TxtboxColumn2)
        MyTableStyle.GridColumnStyles.Add(TxtboxColumn3)
        MyTableStyle.GridColumnStyles.Add(TxtboxColumn4)
        ' This must equal the table name that RefreshGrid fills, or the grid falls back to default
        ' columns.
        MyTableStyle.MappingName = "U52B"
        Grid1.TableStyles.Add(MyTableStyle)

    End Sub

    Private Sub RefreshGrid()
        Dim sqlconnect As New SqlServerCe.SqlCeConnection(ConnectStringCe)
        Dim DsA As DataSet
        Dim dataadapter As SqlServerCe.SqlCeDataAdapter
        Dim sqlstring As String = ""

        ' A fresh DataSet is built on each call, so the grid is rebound to a new DataTable every
        ' time.
        DsA = New DataSet
        If DsA.Tables("U52B") Is Nothing = False Then
            DsA.Tables("U52B").Clear()
        End If

        sqlconnect.Open()

        ' The del column is a literal marker for the tap-to-delete column. The left join supplies
        ' name and barcode from U52, U52_08 is reduced to 'Y' or empty, and rows keep their entry
        ' order through U52B_02.
        sqlstring = "select '刪' del,U52_01,U52_02,U52_04,(case U52_08 when 'Y' then 'Y' else '' end) U52_08 from U52B left join U52 on U52_01=U52B_01 where U52B_00=@U52B_00 order by U52B_02 "


        dataadapter = New SqlServerCe.SqlCeDataAdapter(sqlstring, sqlconnect)
        dataadapter.SelectCommand.Parameters.Add("@U52B_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
        dataadapter.Fill(DsA, "U52B")
        Grid1.DataSource = DsA.Tables("U52B")
        sqlconnect.Close()
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DrawLabelOnPictureBox(PictureBox1, e.Graphics)
    End Sub

    Private Sub btnUL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUL.Click
        ' Nothing is uploaded or logged when the list is empty.
        If CType(Grid1.DataSource, DataTable).Rows.Count <= 0 Then
            MsgBox("目前無缺貨資料可上傳!!")
            Exit Sub
        End If

        ralmevoPDA_log("***缺貨上傳作業開始***", 1)
        Dim request As New request
        request.Msg.Text = "確定要上傳缺貨資料?"
        request.ShowDialog()
        ' The request dialog reports confirmation by leaving "Y" in its YN box.
        If request.YN.Text.Trim = "Y" Then
            request.Dispose()
            Me.Refresh()
            ' The form stays disabled during the upload, and each exit path below turns it back
            ' on.
            Me.Enabled = False

            ProgressBar1.Visible = True
            ProgressBar1.Maximum = 100
            ProgressBar1.Value = 0

            Dim sqlconnect As New SqlServerCe.SqlCeConnection(ConnectStringCe)
            Dim DsA As New DataSet
            Dim dataadapter As SqlServerCe.SqlCeDataAdapter
            Dim ssql As String
            ralmevoPDA_log("讀取缺貨資料", 0)
            Try
                sqlconnect.Open()

                ' The bar advances once per uploaded row, so its maximum is the row count of the
                ' list for this Inc.
                ProgressBar1.Maximum = CType(Grid1.DataSource, DataTable).Rows.Count

                ' The list is re-read here because U52_05 is needed for U17_07 and the grid does
                ' not hold it.
                ssql = "select U52B_00,U52B_01,U52_05 from U52B left join U52 on U52_01=U52B_01 where U52B_00=@U52B_00 "

                dataadapter = New SqlServerCe.SqlCeDataAdapter(ssql, sqlconnect)
                dataadapter.SelectCommand.Parameters.Add("@U52B_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
                dataadapter.Fill(DsA, "U52B")
                sqlconnect.Close()

            Catch ex As Exception
                Me.Enabled = True
                ProgressBar1.Visible = False
                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("讀取缺貨資料失敗!!")
                ralmevoPDA_log("讀取缺貨資料失敗", 0)
                ralmevoPDA_log("***缺貨上傳作業結束***", 2)
                sqlconnect.Close()
                Exit Sub
            End Try
            ' Batch numbers restart daily per Inc: the highest U17_01 whose U17_02 falls on
            ' today's date (style 111, yyyy/mm/dd) is incremented, so a found 9-digit value ending
            ' in 001 becomes one ending in 002.
            Dim batchNo As String = String_Return("select max(U17_01) from U17 where U17_00='" & Form1.Inc.Text.Trim.Replace("'", "''") & "' and convert(varchar,U17_02,111)=convert(varchar,getdate(),111) ")
            If batchNo = "" Then
                ' With no batch yet today, the date loses its slashes and gets 001 appended; the
                ' rightmost nine characters give yymmdd001.
                batchNo = String_Return("select right(replace(convert(varchar,getdate(),111),'/','')+'001',9) ")
            Else
                batchNo = CInt(batchNo) + 1
            End If

            Dim connect As New SqlClient.SqlConnection(ConnectString)
            ralmevoPDA_log("建立上傳連線", 0)
            Try
                connect.Open()
            Catch ex As Exception
                Me.Enabled = True
                ProgressBar1.Visible = False
                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
                ralmevoPDA_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
                ralmevoPDA_log("***缺貨上傳作業結束***", 2)
                Exit Sub
            End Try

            ' All inserts share this transaction, so a failure on any row rolls back the rows
            ' already sent.
            Dim Trans As SqlClient.SqlTransaction = connect.BeginTransaction()
            Try
                Dim cmd As New SqlClient.SqlCommand("", connect)
                cmd.Transaction = Trans

                ' U17_04 numbers the lines of the batch from 1 in the order the rows were read.
                Dim RowsNum As Integer = 1
                Dim row As DataRow
                ralmevoPDA_log("缺貨批號：" & batchNo, 0)
                For Each row In DsA.Tables("U52B").Rows
                    ' U17_02 and U17_97 are taken from the server clock at insert time, as a
                    ' style-111 date and a style-120 date-time.
                    cmd.CommandText = "insert U17 " & _
                    "(U17_00" & _
                    ",U17_00A" & _
                    ",U17_01" & _
                    ",U17_02" & _
                    ",U17_04" & _
                    ",U17_05" & _
                    ",U17_07" & _
                    ",U17_08" & _
                    ",U17_09" & _
                    ",U17_96" & _
                    ",U17_97" & _
                    ") " & _
                    "values " & _
                    "(@U17_00" & _
                    ",@U17_00A" & _
                    ",@U17_01" & _
                    ",CONVERT(char(10), getdate(), 111)" & _
                    ",@U17_04" & _
                    ",@U17_05" & _
                    ",@U17_07" & _
                    ",@U17_08" & _
                    ",@U17_09" & _
                    ",@U17_96" & _
                    ",CONVERT(char(19), getdate(), 120)" & _
                    ") "
                    ' The same command is reused for every row, so last row's parameters must be
                    ' dropped before adding new ones.
                    cmd.Parameters.Clear()
                    cmd.Parameters.Add("@U17_00", SqlDbType.NVarChar).Value = CStr(row("U52B_00"))
                    cmd.Parameters.Add("@U17_00A", SqlDbType.NVarChar).Value = Form1.U50_00A.Text.Trim
                    cmd.Parameters.Add("@U17_01", SqlDbType.NVarChar).Value = batchNo
                    cmd.Parameters.Add("@U17_04", SqlDbType.Int).Value = RowsNum
                    cmd.Parameters.Add("@U17_05", SqlDbType.NVarChar).Value = CStr(row("U52B_01"))
                    cmd.Parameters.Add("@U17_07", SqlDbType.NVarChar).Value = CStr(row("U52_05"))
                    cmd.Parameters.Add("@U17_08", SqlDbType.NVarChar).Value = Form1.UserID2.Text.Trim
                    ' Every uploaded line starts with U17_09 set to "0".
                    cmd.Parameters.Add("@U17_09", SqlDbType.NVarChar).Value = "0"
                    cmd.Parameters.Add("@U17_96", SqlDbType.NVarChar).Value = Form1.UserID.Text.Trim

                    cmd.ExecuteNonQuery()
                    ralmevoPDA_log("品號：" & CStr(row("U52B_01")) & "已上傳", 0)

                    RowsNum = RowsNum + 1
                    ProgressBar1.Value += 1

                Next

                ' Only after Commit succeeds does the code below show success and delete the local
                ' list.
                Trans.Commit()
                connect.Close()
                connect.Dispose()

                ProgressBar1.Visible = False
                Me.Enabled = True
                MsgBox("缺貨資料上傳完成!!")
                ralmevoPDA_log("上傳完成，系統刪除缺貨資料", 0)
                ' The local list is deleted only after the commit succeeds, and only the current
                ' U52B_00 rows, the ones uploaded.
                DataChang("delete U52B where U52B_00=@key1 ", Form1.Inc.Text.Trim, "", "")
                RefreshGrid()
                U52_04.Focus()
                ralmevoPDA_log("***缺貨上傳作業結束***", 2)
            Catch ex As Exception
                ' After Commit the transaction has no connection and there is nothing to undo.
                If Not Trans.Connection Is Nothing Then Trans.Rollback()
                Me.Enabled = True
                ProgressBar1.Visible = False
                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("缺貨資料上傳失敗!!")
                ralmevoPDA_log("缺貨資料上傳失敗", 0)
                ralmevoPDA_log("***缺貨上傳作業結束***", 2)
                connect.Close()
                ' The raw exception text follows the general failure message so the cause is
                ' visible on the device.
                MsgBox(ex.Message.Trim)
                Exit Sub
            End Try

        Else
            request.Dispose()
            ' Cancelling leaves the list untouched and only records the cancellation in the log.
            ralmevoPDA_log("缺貨資料上傳取消", 0)
            ralmevoPDA_log("***缺貨上傳作業結束***", 2)
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Clearing is refused on an empty list, so no dialog appears.
        If CType(Grid1.DataSource, DataTable).Rows.Count <= 0 Then
            MsgBox("目前無缺貨資料!!")
            Exit Sub
        End If

        Dim request As New request
        request.Msg.Text = "確定要清除缺貨資料?"
        request.ShowDialog()
        If request.YN.Text.Trim = "Y" Then
            Me.Refresh()
            ' Clearing removes only the rows of the current Inc and sends nothing to the server.
            DataChang("delete U52B where U52B_00=@key1 ", Form1.Inc.Text.Trim, "", "")
            RefreshGrid()
            U52_04.Focus()
        End If
        ' The dialog is disposed whether or not clearing was confirmed.
        request.Dispose()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub U52_04_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles U52_04.KeyDown
        Dim sql As String
        Dim maxSeq As String
        Dim No As String
        ' Every key other than Enter falls through, so typing builds the barcode normally.
        If e.KeyCode = Keys.Enter Then
            ' The barcode must exist in U52; quotes are doubled because the value is placed inside
            ' an SQL literal.
            If String_ReturnCe("select U52_04 from U52 where U52_04='" & U52_04.Text.Trim.Replace("'", "''") & "'") = "" Then
                MsgBox("查無該條碼品項!!")
                U52_04.Text = ""
                U52_04.Focus()
                Exit Sub
            End If

            No = String_ReturnCe("select U52_01 from U52 where U52_04='" & U52_04.Text.Trim.Replace("'", "''") & "'")

            ' An item already on this Inc's list is refused rather than entered twice.
            If String_ReturnCe("select U52B_01 from U52B where U52B_00='" & Form1.Inc.Text.Trim.Replace("'", "''") & "' and U52B_01='" & No.Trim.Replace("'", "''") & "' ") <> "" Then
                MsgBox("該品項已存在!!")
                U52_04.Text = ""
                U52_04.Focus()
                Exit Sub
            End If

            ' The maximum is taken over all Inc values, so sequence numbers rise across the whole
            ' table. An empty table gives "", read as 0, so the first row gets 1; a maximum of 7
            ' gives the new row 8.
            maxSeq = String_ReturnCe("select max(U52B_02) from U52B where 1=1 ")
            If maxSeq = "" Then
                maxSeq = "0"
            End If

            sql = "insert U52B " & _
            "(U52B_00,U52B_01,U52B_02) " & _
            "values " & _
            "(@key1,@key2,@key3) "

            DataChang(sql, Form1.Inc.Text.Trim, No.Trim, CInt(maxSeq) + 1)
            RefreshGrid()
            ' Column 2 is the hidden item number; passing True highlights only the new row and
            ' unselects every other row.
            SetGridCurrentCell(No.Trim, 2, True)
            U52_04.Text = ""
            U52_04.Focus()

        End If
    End Sub

    Private Sub btnOpWin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpWin.Click
        U52_04.Text = ""
        Dim openwin As New openwin

        ' The Key value "U52" is what the picker receives; ticked rows come back marked "V" in its
        ' column 0.
        openwin.Key.Text = "U52"
        openwin.ShowDialog()

        Dim i As Integer
        Dim sql As String
        Dim maxSeq As String
        If openwin.YN.Text.Trim = "Y" Then
            Me.Refresh()
            Me.Enabled = False
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            ' The ListBox is never shown and serves only as a list of the ticked item numbers.
            Dim ListBox As New ListBox
            ListBox.Items.Clear()

            For i = 0 To CType(openwin.Grid1.DataSource, DataTable).Rows.Count - 1
                If openwin.Grid1(i, 0).ToString.Trim = "V" Then
                    ListBox.Items.Add(openwin.Grid1(i, 1).ToString.Trim)
                End If
            Next
            ProgressBar1.Maximum = ListBox.Items.Count

            ' The maximum is read once, so the item at position i gets maximum + 1 + i. Skipped
            ' duplicates leave gaps: with a maximum of 4 and three picks where the second already
            ' exists, the new rows get 5 and 7.
            maxSeq = String_ReturnCe("select max(U52B_02) from U52B where 1=1 ")
            If maxSeq = "" Then
                maxSeq = "0"
            End If
            sql = "insert U52B " & _
            "(U52B_00,U52B_01,U52B_02) " & _
            "values " & _
            "(@key1,@key2,@key3) "
            For i = 0 To ListBox.Items.Count - 1
                ' Items already on this Inc's list are skipped but still move the bar forward.
                If String_ReturnCe("select U52B_01 from U52B where U52B_00='" & Form1.Inc.Text.Trim.Replace("'", "''") & "' and U52B_01='" & ListBox.Items.Item(i).ToString.Trim.Replace("'", "''") & "'") = "" Then
                    DataChang(sql, Form1.Inc.Text.Trim, ListBox.Items.Item(i).ToString.Trim, CInt(maxSeq) + 1 + i)
                End If
                ProgressBar1.Value += 1
            Next
            RefreshGrid()
            ProgressBar1.Visible = False
            Me.Enabled = True
            If ListBox.Items.Count > 0 Then
                Dim MyGridSel As DataGridCell
                MyGridSel.ColumnNumber = 1
                MyGridSel.RowNumber = 0
                Grid1.CurrentCell = MyGridSel
            End If
            Grid1.Focus()
            For i = 0 To ListBox.Items.Count - 1
                ' Passing False keeps earlier selections, so every picked row ends up highlighted
                ' together.
                SetGridCurrentCell(ListBox.Items.Item(i).ToString.Trim, 2, False)
            Next

            U52_04.Text = ""
            U52_04.Focus()
        End If

        ' The picker is disposed whether or not it was confirmed.
        openwin.Dispose()

    End Sub

    Private Sub Grid1_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        Try
            Dim request As request
            Dim sql As String
            Dim No As Integer
            Dim MyGridSel As DataGridCell
            ' Column 0 is the del column, and a tap there asks to delete the line.
            If Grid1.CurrentCell.ColumnNumber = 0 Then
                request = New request
                request.Msg2.Text = "確定要刪除該品項?"
                ' DataTable columns follow the query order, not the grid order, so Item(2) is
                ' U52_02, the item name shown in the dialog.
                request.Msg.Text = "[" & CType(Grid1.DataSource, DataTable).Rows(Grid1.CurrentRowIndex).Item(2).ToString.Trim & "]"
                request.ShowDialog()
                If request.YN.Text.Trim = "Y" Then
                    Me.Refresh()
                    ' The tapped row index is kept so the same position can be highlighted again
                    ' after the grid is rebuilt.
                    No = Grid1.CurrentRowIndex
                    Grid1.Enabled = False
                    sql = "delete U52B where U52B_00=@key1 and U52B_01=@key2 "
                    ' Item(1) of the DataTable is U52_01, the item number used as the delete key
                    ' together with Inc.
                    DataChang(sql, Form1.Inc.Text.Trim, CType(Grid1.DataSource, DataTable).Rows(Grid1.CurrentRowIndex).Item(1).ToString.Trim, "")
                    RefreshGrid()
                    ' Moving the current cell off column 0 to row 0, column 1 means the next tap
                    ' on the same del cell is a new change of cell.
                    MyGridSel.ColumnNumber = 1
                    MyGridSel.RowNumber = 0
                    Grid1.CurrentCell = MyGridSel
                    Grid1.Select(No)
                    Grid1.Enabled = True
                Else
                    Me.Refresh()
                    ' Declining goes through the same cursor reset, so the del cell is left and
                    ' the row stays highlighted.
                    No = Grid1.CurrentRowIndex
                    Grid1.Enabled = False
                    MyGridSel.ColumnNumber = 1
                    MyGridSel.RowNumber = 0
                    Grid1.CurrentCell = MyGridSel
                    Grid1.Select(No)
                    Grid1.Enabled = True
                End If
                request.Dispose()
            Else
                ' A tap on any other column only highlights the whole row.
                Grid1.Select(Grid1.CurrentRowIndex)
            End If
        Catch ex As Exception
            ' Any failure, such as a tap on an empty grid, only restores the grid so it stays
            ' usable.
            Grid1.Enabled = True
        End Try

    End Sub

    Private Sub SetGridCurrentCell(ByVal Key As String, ByVal index As Integer, ByVal UnSelectIs As Boolean)
        ' An empty key selects and unselects nothing.
        If Key = "" Then Exit Sub
        Dim Found As Boolean = False
        Dim i As Integer
        For i = 0 To CType(Grid1.DataSource, DataTable).Rows.Count - 1
            ' Found keeps the selection to the first matching row; later matches, like every
            ' non-matching row, are unselected only when UnSelectIs is True.
            If Grid1.Item(i, index).ToString.Trim = Key.Trim And Found = False Then
                Grid1.CurrentRowIndex = i
                Grid1.Select(i)
                Found = True
            Else
                If UnSelectIs = True Then
                    Grid1.UnSelect(i)
                End If
            End If
        Next

    End Sub

End Class
