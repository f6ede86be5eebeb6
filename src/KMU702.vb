' Maintains, on a handheld, the item list of one storage location. A location is scanned, its rows
' are copied from the server table U15 into the local SQL Server Compact table U54A, edited there,
' and sent back. Scanning a location calls LoadU15 and then RefreshGrid. Barcode scans and the
' lookup window add local rows flagged U54_new='1', and clicking a grid row flips U54_chk between
' Y and N. btnUL_Click then deletes from U15 the downloaded rows that were unchecked and inserts
' the added rows still checked, all in one server transaction, and clears the local rows for that
' location. U54_02A holds the current location, and every query keys on it together with
' Form1.Inc.
Imports System.Data.SqlServerCe
Imports System.Data.SqlClient

Partial Public Class KMU702

    Public Sub New()
        '建立 Windows Form 設計工具所需要的。
        InitializeComponent()
        '您可以在 InitializeComponent() 呼叫之後加入任何的初始設定。
    End Sub

    Private Sub KMU702_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Form1.Text.Trim

        ' Only a screen exactly 800 pixels tall gets the shorter grid; every other height keeps
        ' the designer height.
        If Screen.PrimaryScreen.Bounds.Height = 800 Then
            Grid1.Height = 430
        End If

        ' CreateGrid has to run before RefreshGrid binds its table, so the style mapped to "U54"
        ' is already in place when the DataTable of that name arrives.
        CreateGrid()
        RefreshGrid()

        U54_02.Focus()
    End Sub

    ''' <summary>
    ''' Builds the single table style for Grid1. The Add calls set the display order to check,
    ''' barcode, U54_01, name, U54_new. That order differs from the column order of RefreshGrid's
    ''' select, so other methods read the item number as Grid1.Item(i, 2) but as DataTable Item(3).
    ''' </summary>
    Sub CreateGrid()
        Dim ts1 As New DataGridTableStyle
        Dim ColumnStyle0 As New DataGridTextBoxColumn
        Dim ColumnStyle4 As New DataGridTextBoxColumn
        Dim ColumnStyle1 As New DataGridTextBoxColumn
        Dim ColumnStyle2 As New DataGridTextBoxColumn
        Dim ColumnStyle3 As New DataGridTextBoxColumn

        With ColumnStyle0
            .Format = ""
            .FormatInfo = Nothing
            .HeaderText = ""
            .MappingName = "U54_chk"
            ' Widths scale with screen width; on a 480-pixel-wide screen the three visible columns
            ' come to 36, 166 and 240 pixels, about 92 percent of the width.
            .Width = CInt(0.075 * Screen.PrimaryScreen.Bounds.Width) 'propor * widthScreen
        End With

        With ColumnStyle1
            .Format = ""
            .FormatInfo = Nothing
            .HeaderText = "條碼"
            .MappingName = "U52_04"
            .Width = CInt(0.3458333333333333 * Screen.PrimaryScreen.Bounds.Width)
        End With

        With ColumnStyle2
            .Format = ""
            .FormatInfo = Nothing
            .HeaderText = ""
            .MappingName = "U54_01"
            ' Zero width hides the item number, but its value can still be read through Grid1.Item
            ' for matching rows.
            .Width = 0
        End With

        With ColumnStyle3
            .Format = ""
            .FormatInfo = Nothing
            .HeaderText = "品名"
            .MappingName = "U52_02"
            .Width = CInt(0.5 * Screen.PrimaryScreen.Bounds.Width)
        End With

        With ColumnStyle4
            .Format = ""
            .FormatInfo = Nothing
            .HeaderText = ""
            .MappingName = "U54_new"
            .Width = 0
        End With

        ts1.GridColumnStyles.Add(ColumnStyle0)
        ts1.GridColumnStyles.Add(ColumnStyle1)
        ts1.GridColumnStyles.Add(ColumnStyle2)
        ts1.GridColumnStyles.Add(ColumnStyle3)
        ts1.GridColumnStyles.Add(ColumnStyle4)
        ' Must equal the table name "U54" passed to Fill in RefreshGrid, or the grid ignores this
        ' style and shows the raw columns.
        ts1.MappingName = "U54"
        Grid1.TableStyles.Add(ts1)

    End Sub

    ''' <summary>
    ''' Reloads the grid from local U54A for company Form1.Inc and location U54_02A, sorted by item
    ''' number, and replaces the DataSource with a new table on each call.
    ''' </summary>
    Private Sub RefreshGrid()
        Dim cn As New SqlCeConnection(ConnectStringCe)
        Dim sql As String
        Dim mySda As SqlCeDataAdapter
        Dim ds As New DataSet

        cn.Open()


        ' The CASE turns a stored Y into the V mark shown and anything else, N included, into an
        ' empty cell; Grid1_Clicked relies on this V-or-empty value. The left join keeps local
        ' rows whose item is missing from U52 and shows them with blank barcode and name.
        sql = "select (case U54_chk when 'Y' then 'V' else '' end) U54_chk,U52_02,U52_04,U54_01,U54_new from U54A " & _
              "left join U52 on U52_01=U54_01 " & _
              "where U54_00=@U54_00 and U54_02=@U54_02 order by U54_01 "

        mySda = New SqlCeDataAdapter(sql, cn)
        mySda.SelectCommand.Parameters.Add("@U54_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
        mySda.SelectCommand.Parameters.Add("@U54_02", SqlDbType.NVarChar).Value = U54_02A.Text.Trim
        mySda.Fill(ds, "U54")
        Grid1.DataSource = ds.Tables("U54")

        cn.Close()
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DrawLabelOnPictureBox(PictureBox1, e.Graphics)
    End Sub

    ''' <summary>
    ''' Uploads the current location after confirmation. The steps run in order: read the local
    ''' rows, open the server connection, apply all changes in one transaction, commit, then clear
    ''' the local rows and refresh. Each failure before the commit restores the form and exits.
    ''' </summary>
    Private Sub btnUL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUL.Click
        If CType(Grid1.DataSource, DataTable).Rows.Count <= 0 Then
            MsgBox("目前無儲位資料可上傳!!")
            Exit Sub
        End If
        Call ralmevoPDA_log("***儲位上傳作業開始(依儲位)***", 1)
        Dim request As New request

        request.Msg.Text = "確定要上傳儲位資料?"
        request.ShowDialog()

        ' request.YN holds Y only when the user confirmed; any other value takes the cancel
        ' branch.
        If request.YN.Text.Trim = "Y" Then
            request.Dispose()
            Me.Refresh()
            Me.Enabled = False
            ProgressBar1.Visible = True

            ProgressBar1.Maximum = 100
            ProgressBar1.Value = 0

            Dim cn As New SqlCeConnection(ConnectStringCe)
            Dim ds As New DataSet
            Dim sql As String
            Dim mySda As SqlCeDataAdapter

            Call ralmevoPDA_log("讀取儲位資料", 0)

            Try
                cn.Open()
                ' The progress maximum is the grid row count, because both this read and the grid
                ' query filter U54A on the same company and location.
                ProgressBar1.Maximum = CType(Grid1.DataSource, DataTable).Rows.Count


                ' This reads the raw Y/N values of U54_chk rather than the V mark shown in the
                ' grid, and it takes U54_00A from each row instead of from Form1.U50_00A.
                sql = "select U54_00,U54_00A,U54_01,U54_02,U54_03,U54_new,U54_chk from U54A " & _
                      "where U54_00=@U54_00 " & _
                      "and U54_02=@U54_02 "

                mySda = New SqlCeDataAdapter(sql, cn)
                mySda.SelectCommand.Parameters.Add("@U54_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
                mySda.SelectCommand.Parameters.Add("@U54_02", SqlDbType.NVarChar).Value = U54_02A.Text.Trim
                mySda.Fill(ds, "U54")

                cn.Close()

            Catch ex As Exception
                Me.Enabled = True
                ProgressBar1.Visible = False

                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("讀取儲位資料失敗!!")
                Call ralmevoPDA_log("讀取儲位資料失敗", 0)
                Call ralmevoPDA_log("***儲位上傳作業結束(依儲位)***", 2)
                cn.Close()
                Exit Sub
            End Try

            ' The server connection is opened only after the local read has succeeded, so a local
            ' read failure never reaches the server.
            Dim conS As New SqlConnection(ConnectString)
            Call ralmevoPDA_log("建立上傳連線", 0)

            Try
                conS.Open()
            Catch ex As Exception
                Me.Enabled = True
                ProgressBar1.Visible = False

                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
                Call ralmevoPDA_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
                Call ralmevoPDA_log("***儲位上傳作業結束(依儲位)***", 2)
                Exit Sub
            End Try

            ' Every delete and insert shares this transaction, so a failure on any row rolls back
            ' all rows already sent.
            Dim tx As SqlTransaction = conS.BeginTransaction

            Try
                Dim cmd As New SqlCommand("", conS)
                Dim drw As DataRow
                cmd.Transaction = tx

                ' The two flags decide each row. U54_new 0 with U54_chk N (downloaded, then
                ' unchecked) deletes the server row. U54_new 1 with U54_chk Y (added locally and
                ' kept) inserts it. The pairs 0/Y and 1/N send nothing. For example, an item
                ' scanned and then unchecked carries 1 and N, and it disappears when the local
                ' rows are cleared.
                For Each drw In ds.Tables("U54").Rows
                    If CStr(drw("U54_new")) = "0" And CStr(drw("U54_chk")).Trim = "N" Then
                        ' The delete matches all four key parts, so it removes only that item at
                        ' that location for that company and U54_00A.
                        cmd.CommandText = "delete U15 where U15_00=@U15_00 and U15_00A=@U15_00A and U15_01=@U15_01 and U15_02=@U15_02 "

                        cmd.Parameters.Clear()
                        cmd.Parameters.Add("@U15_00", SqlDbType.NVarChar).Value = CStr(drw("U54_00"))
                        cmd.Parameters.Add("@U15_00A", SqlDbType.NVarChar).Value = CStr(drw("U54_00A"))
                        cmd.Parameters.Add("@U15_01", SqlDbType.NVarChar).Value = CStr(drw("U54_01"))
                        cmd.Parameters.Add("@U15_02", SqlDbType.NVarChar).Value = CStr(drw("U54_02"))
                        cmd.ExecuteNonQuery()
                        Call ralmevoPDA_log("儲位：" & CStr(drw("U54_02")) & " 品號：" & CStr(drw("U54_01")) & "已刪除", 0)
                    End If

                    If CStr(drw("U54_new")) = "1" And CStr(drw("U54_chk")).Trim = "Y" Then
                        ' U15_03 keeps the time the row was added on the handheld. U15_97 gets the
                        ' server's current time as text in style 120 (yyyy-mm-dd hh:mi:ss), and
                        ' U15_96 records the logged-in user.
                        cmd.CommandText = "insert U15 (U15_00,U15_00A,U15_01,U15_02,U15_03,U15_96,U15_97) values (@U15_00,@U15_00A,@U15_01,@U15_02,@U15_03,@U15_96,CONVERT(char(19), getdate(), 120)) "

                        cmd.Parameters.Clear()
                        cmd.Parameters.Add("@U15_00", SqlDbType.NVarChar).Value = CStr(drw("U54_00"))
                        cmd.Parameters.Add("@U15_00A", SqlDbType.NVarChar).Value = CStr(drw("U54_00A"))
                        cmd.Parameters.Add("@U15_01", SqlDbType.NVarChar).Value = CStr(drw("U54_01"))
                        cmd.Parameters.Add("@U15_02", SqlDbType.NVarChar).Value = CStr(drw("U54_02"))
                        cmd.Parameters.Add("@U15_03", SqlDbType.DateTime).Value = CDate(drw("U54_03"))
                        cmd.Parameters.Add("@U15_96", SqlDbType.NVarChar).Value = Form1.UserID.Text.Trim
                        cmd.ExecuteNonQuery()
                        Call ralmevoPDA_log("儲位：" & CStr(drw("U54_02")) & " 品號：" & CStr(drw("U54_01")) & "已新增", 0)
                    End If

                    ProgressBar1.Value += 1
                Next

                ' Local rows are cleared only after Commit succeeds, so a failed upload leaves
                ' them in place for another attempt.
                tx.Commit()
                conS.Close()
                conS.Dispose()

                ProgressBar1.Visible = False
                Me.Enabled = True
                MsgBox("儲位資料上傳完成!!")

                Call ralmevoPDA_log("上傳完成，系統刪除儲位資料", 0)

                ' Only the uploaded location's rows are cleared; rows held for other locations stay.
                Call DataChang("delete U54A where U54_00=@key1 and U54_02=@key2 ", Form1.Inc.Text.Trim, U54_02A.Text.Trim, "")
                ' With the location cleared, the refresh that follows no longer shows the finished
                ' location's rows.
                U54_02A.Text = ""

                RefreshGrid()

                U54_02.Focus()
                Call ralmevoPDA_log("***儲位上傳作業結束(依儲位)***", 2)

            Catch ex As Exception
                ' After Commit the transaction has no connection and there is nothing to undo.
                If Not tx.Connection Is Nothing Then tx.Rollback()
                Me.Enabled = True
                ProgressBar1.Visible = False

                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("儲位資料上傳失敗!!")
                Call ralmevoPDA_log("儲位資料上傳失敗", 0)
                Call ralmevoPDA_log("***儲位上傳作業結束(依儲位)***", 2)
                conS.Close()
                Exit Sub
            End Try
        Else
            request.Dispose()
            Call ralmevoPDA_log("儲位資料上傳取消", 0)
            Call ralmevoPDA_log("***儲位上傳作業結束(依儲位)***", 2)
        End If
    End Sub

    ''' <summary>
    ''' Downloads the current location again after a yes/no prompt. LoadU15 first deletes every
    ''' local row for this location, so added items and unchecked marks that were not yet uploaded
    ''' are lost.
    ''' </summary>
    Private Sub btnRe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRe.Click
        If U54_02A.Text.Trim = "" Then
            Exit Sub
        End If

        Dim request As New request

        request.Msg.Text = "是否重新讀取該儲位資料?"
        request.Button2.Text = "是"
        request.Button1.Text = "否"
        request.ShowDialog()

        If request.YN.Text.Trim = "Y" Then
            Me.Refresh()
            Me.Enabled = False
            LoadU15(U54_02A.Text.Trim)
            RefreshGrid()
            U52_04.Focus()
            Me.Enabled = True
        End If

        request.Button2.Text = "確定"
        request.Button1.Text = "取消"

        request.Dispose()
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Enter on the location box starts work on a new location. The upper-cased code goes into
    ''' U54_02A, which every query and the upload use, and the box is then cleared for the next
    ''' scan.
    ''' </summary>
    Private Sub U54_02_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles U54_02.KeyDown
        If e.KeyCode = Keys.Enter Then
            If U54_02.Text.Trim = "" Then
                MsgBox("儲位不可空白!!")
                U54_02.Focus()
                Exit Sub
            End If

            U54_02A.Text = U54_02.Text.ToUpper.Trim

            ' Loading replaces any local rows already held for this location with the server's
            ' current list. If the server cannot be reached, LoadU15 returns before deleting
            ' anything, so the old local rows still display.
            LoadU15(U54_02A.Text)
            RefreshGrid()

            U54_02.Text = ""
            U54_02.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Adds one item to the current location by scanned barcode. The barcode must exist in local
    ''' U52. The item must not already be in U54A for this company, U50_00A and location. The new
    ''' row is marked U54_new=1 and checked.
    ''' </summary>
    Private Sub U52_04_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles U52_04.KeyDown
        If e.KeyCode = Keys.Enter Then
            If U54_02A.Text.Trim = "" Then
                MsgBox("儲位不可空白!!")
                U54_02.Focus()
                Exit Sub
            End If

            ' These lookups are built as literal SQL with single quotes doubled, and an empty
            ' result from String_ReturnCe is treated as not found.
            Dim barcode As String = String_ReturnCe("select U52_04 from U52 where U52_04='" & U52_04.Text.Trim.Replace("'", "''") & "'")
            Dim sql As String = ""
            Dim itemNo As String

            If barcode = "" Then
                MsgBox("查無該條碼品項!!")
                U52_04.Text = ""
                U52_04.Focus()
                Exit Sub
            End If

            itemNo = String_ReturnCe("select U52_01 from U52 where U52_04='" & U52_04.Text.Trim.Replace("'", "''") & "'")

            If String_ReturnCe("select U54_02 from U54A where U54_00='" & Form1.Inc.Text.Trim.Replace("'", "''") & "' and U54_00A='" & Form1.U50_00A.Text.Trim.Replace("'", "''") & "' and U54_01='" & itemNo.Trim.Replace("'", "''") & _
                         "' and U54_02='" & U54_02A.Text.Trim.Replace("'", "''") & "'") <> "" Then

                MsgBox("該品項已存在!!")
                U52_04.Text = ""
                U52_04.Focus()
                Exit Sub

            End If

            ' U54_03 takes the handheld's local time from getdate(); btnUL_Click later copies it
            ' into U15_03.
            sql = "insert U54A (U54_00,U54_00A,U54_01,U54_02,U54_03,U54_new,U54_chk) " & _
                    "values ('" & Form1.Inc.Text.Trim.Replace("'", "''") & "',@key1,@key2,@key3,getdate(),'1','Y') "
            Call DataChang(sql, Form1.U50_00A.Text.Trim, itemNo.Trim, U54_02A.Text.Trim)

            RefreshGrid()

            ' Argument 2 is the zero-width U54_01 grid column, so the row just added becomes the
            ' current and selected row.
            SetGridCurrentCell(itemNo.Trim, 2)

            U52_04.Text = ""
            U52_04.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Copies one location's rows from server U15 into local U54A. The server read finishes and its
    ''' connection closes before any local change, so a network failure leaves local data untouched.
    ''' After that, the location's local rows are deleted and each downloaded row is inserted with
    ''' U54_new=0 and U54_chk=Y.
    ''' </summary>
    Private Sub LoadU15(ByVal U54_02 As String)
        Call ralmevoPDA_log("儲位：" & U54_02 & " 資料下載開始", 0)
        Me.Enabled = False
        ProgressBar1.Visible = True

        ProgressBar1.Maximum = 100
        ProgressBar1.Value = 0

        Dim ds As New DataSet

        Dim cnS As New SqlConnection(ConnectString)
        Dim mySda As SqlDataAdapter

        Try
            cnS.Open()

            ' The server query also filters on U15_00A from Form1.U50_00A, but the local delete
            ' below matches only company and location, so local rows for this location are removed
            ' under any U54_00A.
            mySda = New SqlDataAdapter("select U15_00A,U15_01,U15_02,U15_03 from U15 " & _
                                        "where U15_00=@U15_00 " & _
                                        "and U15_00A=@U15_00A " & _
                                        "and U15_02=@U15_02 order by U15_03 desc ", cnS)
            mySda.SelectCommand.Parameters.Add("@U15_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
            mySda.SelectCommand.Parameters.Add("@U15_00A", SqlDbType.NVarChar).Value = Form1.U50_00A.Text.Trim
            mySda.SelectCommand.Parameters.Add("@U15_02", SqlDbType.NVarChar).Value = U54_02

            mySda.Fill(ds, "U15")

        Catch ex As Exception
            Me.Enabled = True
            ProgressBar1.Visible = False

            ProgressBar1.Value = 1
            MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
            Call ralmevoPDA_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
            cnS.Close()
            Exit Sub
        End Try

        cnS.Close()

        Dim cn As New SqlCeConnection(ConnectStringCe())
        cn.Open()

        Try
            Dim cmd As New SqlCeCommand("", cn)

            cmd.CommandText = "DELETE U54A WHERE U54_00=@U54_00 AND U54_02=@U54_02 "
            cmd.Parameters.Add("@U54_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
            cmd.Parameters.Add("@U54_02", SqlDbType.NVarChar).Value = U54_02
            cmd.ExecuteNonQuery()

            Dim drw As DataRow
            ' With zero downloaded rows the maximum is 0, the loop does nothing, and the location
            ' is left empty locally.
            ProgressBar1.Maximum = ds.Tables("U15").Rows.Count()

            ' The insert has no column list, so the parameters must follow U54A's column order:
            ' U54_00, U54_00A, U54_01, U54_02, U54_03, U54_new, U54_chk.
            cmd.CommandText = "insert U54A values(@U54_00,@U54_00A,@U54_01,@U54_02,@U54_03,@U54_new,@U54_chk) "
            For Each drw In ds.Tables("U15").Rows
                cmd.Parameters.Clear()

                cmd.Parameters.Add("@U54_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
                cmd.Parameters.Add("@U54_00A", SqlDbType.NVarChar).Value = drw("U15_00A").ToString.Trim
                cmd.Parameters.Add("@U54_01", SqlDbType.NVarChar).Value = drw("U15_01").ToString.Trim
                cmd.Parameters.Add("@U54_02", SqlDbType.NVarChar).Value = drw("U15_02").ToString.Trim
                cmd.Parameters.Add("@U54_03", SqlDbType.DateTime).Value = CDate(drw("U15_03"))
                cmd.Parameters.Add("@U54_new", SqlDbType.NVarChar).Value = "0"
                cmd.Parameters.Add("@U54_chk", SqlDbType.NVarChar).Value = "Y"

                cmd.ExecuteNonQuery()
                ProgressBar1.Value += 1

            Next

            ProgressBar1.Visible = False
            Me.Enabled = True

            Call ralmevoPDA_log("儲位：" & U54_02 & " 資料下載完成", 0)
        Catch exsql As SqlCeException
            ShowCEErrors(exsql)
            ProgressBar1.Visible = False
            Me.Enabled = True
        Finally

            cn.Close()
            ds.Clear()
            cn.Dispose()
            System.GC.Collect()
        End Try
    End Sub


    ''' <summary>
    ''' A click anywhere on a row flips its check. The DataTable's first column toggles between V
    ''' and empty, and the same new state is written to U54A as Y or N. Item(3) is U54_01 in
    ''' DataTable order, not grid order. Any exception is swallowed once the grid has been
    ''' re-enabled.
    ''' </summary>
    Private Sub Grid1_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        'grid1 Select
        Dim sql1 As String
        Try
            Grid1.Enabled = False
            CType(Grid1.DataSource, DataTable).Rows(Grid1.CurrentRowIndex).Item(0) = IIf(CType(Grid1.DataSource, DataTable).Rows(Grid1.CurrentRowIndex).Item(0) = "", "V", "")

            ' Rows are matched on U54_00, U54_00A, item and the location shown, so the same item
            ' held under another location in U54A keeps its own flag.
            sql1 = "update U54A set U54_chk=@key1 where U54_00='" & Form1.Inc.Text.Trim.Replace("'", "''") & "' and U54_00A='" & Form1.U50_00A.Text.Trim.Replace("'", "''") & "' and U54_01=@key2 and U54_02=@key3 "
            ' The value written is read back after the toggle, so V stores Y and empty stores N;
            ' for example, a row shown blank becomes V and stores Y.
            Call DataChang(sql1, CStr(IIf(CType(Grid1.DataSource, DataTable).Rows(Grid1.CurrentRowIndex).Item(0) = "", "N", "Y")), CType(Grid1.DataSource, DataTable).Rows(Grid1.CurrentRowIndex).Item(3).ToString.Trim, U54_02A.Text.Trim)

            Grid1.Select(Grid1.CurrentRowIndex)
            Grid1.Enabled = True
        Catch ex As Exception
            Grid1.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Makes the first row whose grid column index equals Key the current and selected row; an
    ''' empty Key changes nothing.
    ''' </summary>
    Private Sub SetGridCurrentCell(ByVal Key As String, ByVal index As Integer)
        Dim i As Integer
        Dim Found As Boolean = False

        If Key <> "" Then
            For i = 0 To CType(Grid1.DataSource, DataTable).Rows.Count - 1
                ' Column 2 is the zero-width U54_01 column in the table style order. Found lets only
                ' the first matching row be selected, and every other row is unselected.
                If Grid1.Item(i, index).ToString.Trim = Key.Trim And Found = False Then
                    ' Example: with U54_01 values A1, B2, B2 and Key B2, row 1 becomes current and
                    ' rows 0 and 2 are unselected.
                    Grid1.CurrentRowIndex = i
                    Grid1.Select(i)
                    Found = True
                Else
                    Grid1.UnSelect(i)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds every item ticked in the lookup window to the current location, skipping any already in
    ''' U54A, then refreshes the grid and highlights the first picked item.
    ''' </summary>
    Private Sub btnOpWin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpWin.Click
        '查詢視窗selected index changed
        U52_04.Text = ""

        Dim openwin As New openwin
        Dim listitem As ListBox
        Dim i As Integer
        Dim cell As New DataGridCell
        Dim sql As String

        openwin.Key.Text = "U52"
        openwin.ShowDialog()

        If openwin.YN.Text.Trim = "Y" Then
            Me.Refresh()
            Me.Enabled = False
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True

            listitem = New ListBox
            listitem.Items.Clear()
            i = 0

            ' The lookup grid marks picked rows with V in column 0 and carries the item number in
            ' column 1.
            For i = 0 To CType(openwin.Grid1.DataSource, DataTable).Rows.Count - 1
                If openwin.Grid1.Item(i, 0).ToString.Trim = "V" Then
                    listitem.Items.Add(openwin.Grid1.Item(i, 1).ToString.Trim)
                End If
            Next

            ' The maximum equals the number of picked items; with none picked, both loops and the
            ' highlight are skipped.
            ProgressBar1.Maximum = listitem.Items.Count

            For i = 0 To listitem.Items.Count - 1 Step 1
                ' The U52_01 and U52_04 text boxes hold each item number and its barcode while it
                ' is inserted; U52_04 is cleared at the end.
                U52_01.Text = listitem.Items(i).ToString.Trim

                U52_04.Text = String_ReturnCe("select U52_04 from U52 where U52_01='" & U52_01.Text.Trim.Replace("'", "''") & "'")

                If String_ReturnCe("select U54_02 from U54A where U54_00='" & Form1.Inc.Text.Trim.Replace("'", "''") & "' and U54_00A='" & Form1.U50_00A.Text.Trim.Replace("'", "''") & "' and U54_01='" & U52_01.Text.Replace("'", "''") & _
                                   "' and U54_02='" & U54_02A.Text.Trim.Replace("'", "''") & "'") = "" Then
                    sql = "insert U54A (U54_00,U54_00A,U54_01,U54_02,U54_03,U54_new,U54_chk) " & _
                            "values ('" & Form1.Inc.Text.Trim.Replace("'", "''") & "',@key1,@key2,@key3,getdate(),'1','Y') "
                    Call DataChang(sql, Form1.U50_00A.Text.Trim, U52_01.Text.Trim, U54_02A.Text.Trim)

                End If

                ProgressBar1.Value += 1
            Next

            RefreshGrid()

            ProgressBar1.Visible = False
            Me.Enabled = True

            If listitem.Items.Count > 0 Then
                ' This loop has no found flag, unlike SetGridCurrentCell, so when several rows
                ' match, each one is selected and the last becomes current. The current cell lands
                ' on column 1, the barcode.
                For i = 0 To CType(Grid1.DataSource, DataTable).Rows.Count - 1
                    If Grid1.Item(i, 2).ToString.Trim = listitem.Items(0).ToString.Trim Then
                        cell.ColumnNumber = 1
                        cell.RowNumber = i
                        Grid1.CurrentCell = cell
                        Grid1.Select(i)
                    Else
                        Grid1.UnSelect(i)
                    End If
                Next
            End If


            U52_04.Text = ""
            U52_04.Focus()
        End If

        openwin.Dispose()
    End Sub

End Class
