' Lets a handheld user build a list of products for the current Inc, by scanning a barcode or
' ticking rows in a pick list, and edit each product's storage locations in a local SQL Server
' Compact database before sending them to the main SQL Server. Adding a product copies its U15
' rows from the server into local U54 with U54_new '0' and U54_chk 'Y'. Typed-in locations are
' stored with U54_new '1', and the six tick boxes flip U54_chk. Upload applies these flags to U15
' in one server transaction, then wipes both local tables. While ShowU54 fills the tick boxes,
' loadstatus holds "1" so their change handlers do not write back.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe

Public Class KMU701
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Takes the window title from Form1 and builds the grid. If the list already has rows, the
    ''' first row's product becomes current and its locations are shown, leaving the cursor in the
    ''' barcode box ready for a scan.
    ''' </summary>
    Private Sub KMU701_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Form1.Text.Trim
        ' On a primary screen exactly 800 pixels high the grid is cut to 350 pixels; any other
        ' height keeps its designer size.
        If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height = 800 Then
            Grid1.Height = 350
        End If
        CreateGrid()
        RefreshGrid()
        ' RefreshGrid always sets DataSource to a DataTable, so the cast holds. Column 1 of the
        ' grid is the hidden product key, not the barcode.
        If CType(Grid1.DataSource, DataTable).Rows.Count > 0 Then
            U54_01.Text = Grid1.Item(0, 1).ToString.Trim
            SetGridCurrentCell(U54_01.Text.Trim, 1)
            ShowU54(U54_01.Text.Trim)
            U52_04.Text = ""
            U52_04.Focus()
        End If

    End Sub
#Region "宣告"
    ''' <summary>
    ''' Builds the one table style that lays out the list. Styles are added as barcode, product key,
    ''' name, so Grid1.Item(row, 0) is the barcode and Grid1.Item(row, 1) the product key everywhere
    ''' in this form.
    ''' </summary>
    Sub CreateGrid()
        Dim ts As DataGridTableStyle
        Dim col0 As New DataGridTextBoxColumn()
        Dim col1 As New DataGridTextBoxColumn()
        Dim col2 As New DataGridTextBoxColumn()

        ' Create grid columns
        With col2
            .Format = ""
            .FormatInfo = Nothing
            .HeaderText = "品名"
            .MappingName = "U52_02"
            ' The visible columns take fixed fractions of the primary screen width; on a
            ' 480-pixel-wide screen this gives 274 pixels here and 170 for the barcode column.
            .Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.5708333333333333
        End With

        With col1
            .Format = ""
            .FormatInfo = Nothing
            .HeaderText = ""
            .MappingName = "U52_01"
            ' Zero width hides the product key on screen, yet Grid1.Item can still read it.
            .Width = 0
        End With

        With col0
            .Format = ""
            .FormatInfo = Nothing
            .HeaderText = "條碼"
            .MappingName = "U52_04"
            .Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.3541666666666667
        End With


        ' Create table style
        ts = New DataGridTableStyle()

        ' Add columns to the table style
        ts.GridColumnStyles.Add(col0)
        ts.GridColumnStyles.Add(col1)
        ts.GridColumnStyles.Add(col2)
        ' Must equal the table name passed to Fill in RefreshGrid, or the grid ignores this style
        ' and shows the raw query columns.
        ts.MappingName = "U52A"

        ' Add the table style to the grid
        Grid1.TableStyles.Add(ts)

    End Sub
    ''' <summary>
    ''' Reloads the product list for the current Inc from local U52A, taking name and barcode from
    ''' U52. The grid's DataSource is replaced each time, so the current row and selection are lost
    ''' and callers reselect with SetGridCurrentCell.
    ''' </summary>
    Private Sub RefreshGrid()
        Dim ConStr As String = DataModule.ConnectStringCe
        Dim MyConnection As New SqlCeConnection(ConStr)
        Dim MyDataSet As New DataSet()
        MyConnection.Open()

        Dim MyDataAdapter As SqlCeDataAdapter
        Dim SelectStr As String

        ' The left join keeps a listed product even when U52 has no row for it; its name and
        ' barcode then come back empty.
        SelectStr = "select U52_02,U52_01,U52_04 from U52A left join U52 on U52_01=U52A_01 where U52A_00=@U52A_00 "

        MyDataAdapter = New SqlCeDataAdapter(SelectStr, MyConnection)
        MyDataAdapter.SelectCommand.Parameters.Add("@U52A_00", SqlDbType.VarChar).Value = Form1.Inc.Text.Trim
        MyDataAdapter.Fill(MyDataSet, "U52A")

        Grid1.DataSource = MyDataSet.Tables("U52A")
        MyConnection.Close()
    End Sub

    ''' <summary>
    ''' Drawing of the picture box is left wholly to DataModule.DrawLabelOnPictureBox on every
    ''' paint.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DataModule.DrawLabelOnPictureBox(PictureBox1, e.Graphics)
    End Sub
#End Region
#Region "儲位存檔"
    ''' <summary>
    ''' Sends local location changes to server table U15 after the user confirms. The grid check
    ''' only tests that some product is listed; the U54 rows read next are what actually get sent.
    ''' </summary>
    Private Sub btnUL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUL.Click
        If CType(Grid1.DataSource, DataTable).Rows.Count <= 0 Then
            MsgBox("目前無儲位資料可上傳!!")
            Exit Sub
        End If
        DataModule.ralmevoPDA_log("***儲位上傳作業開始(依品號)***", 1)

        Dim request As New request
        request.Msg.Text = "確定要上傳儲位資料?"
        request.ShowDialog()
        If request.YN.Text.Trim = "Y" Then
            request.Dispose()

            Me.Refresh()
            ' The form stays disabled for the whole upload, and each exit path below enables it
            ' again before returning.
            Me.Enabled = False

            ProgressBar1.Visible = True
            ProgressBar1.Maximum = 100
            ProgressBar1.Value = 0
            'CE 端
            Dim ConStr As String = DataModule.ConnectStringCe
            Dim MyConnection As New SqlCeConnection(ConStr)
            Dim MyDataSet As New DataSet()
            Dim MyDataAdapter As SqlCeDataAdapter
            Dim SelectStr As String
            '-----------讀取儲位資料-----------
            DataModule.ralmevoPDA_log("讀取儲位資料", 0)
            Try
                MyConnection.Open()
                ' QueryCe returns the count as a string, which is converted to the Integer Maximum
                ' implicitly because Option Strict is Off. It uses the same U54_00 filter as the
                ' read below, so the bar is full once every row has been looped over.
                ProgressBar1.Maximum = QueryCe("select count(*) from U54 where U54_00=@p0 ", Form1.Inc.Text.Trim)
                SelectStr = "select U54_00,U54_00A,U54_01,U54_02,U54_03,U54_new,U54_chk from U54 where U54_00=@U54_00 "

                MyDataAdapter = New SqlCeDataAdapter(SelectStr, MyConnection)
                MyDataAdapter.SelectCommand.Parameters.Add("@U54_00", SqlDbType.VarChar).Value = Form1.Inc.Text.Trim
                MyDataAdapter.Fill(MyDataSet, "U54")
                MyConnection.Close()
            Catch ex As Exception
                Me.Enabled = True
                ProgressBar1.Visible = False
                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("讀取儲位資料失敗!!")
                DataModule.ralmevoPDA_log("讀取儲位資料失敗", 0)
                DataModule.ralmevoPDA_log("***儲位上傳作業結束***", 2)
                MyConnection.Close()
                Exit Sub
            End Try
            '------------------------------------
            '主機端
            Dim cnnsql As New SqlConnection(DataModule.ConnectString)

            DataModule.ralmevoPDA_log("建立上傳連線", 0)
            Try
                cnnsql.Open()
            Catch ex As Exception
                Me.Enabled = True
                ProgressBar1.Visible = False
                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
                DataModule.ralmevoPDA_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
                DataModule.ralmevoPDA_log("***儲位上傳作業結束***", 2)
                Exit Sub
            End Try
            ' All deletes and inserts share this transaction, so U15 takes either the whole upload
            ' or none of it.
            Dim mySqlTrans As SqlTransaction = cnnsql.BeginTransaction()
            Try
                Dim mySQLComm As New SqlCommand("", cnnsql)
                mySQLComm.Transaction = mySqlTrans
                For Each rdr As DataRow In MyDataSet.Tables("U54").Rows
                    ' An existing server location the user unticked is removed from U15. The rows
                    ' deleted are those matching all four key columns.
                    If CType(rdr.Item("U54_new"), String) = "0" And CType(rdr.Item("U54_chk"), String) = "N" Then
                        mySQLComm.CommandText = "delete U15 where U15_00=@U15_00 and U15_00A=@U15_00A and U15_01=@U15_01 and U15_02=@U15_02 "
                        mySQLComm.Parameters.Clear()
                        mySQLComm.Parameters.Add("@U15_00", SqlDbType.VarChar).Value = CType(rdr.Item("U54_00"), String)
                        mySQLComm.Parameters.Add("@U15_00A", SqlDbType.VarChar).Value = CType(rdr.Item("U54_00A"), String)
                        mySQLComm.Parameters.Add("@U15_01", SqlDbType.VarChar).Value = CType(rdr.Item("U54_01"), String)
                        mySQLComm.Parameters.Add("@U15_02", SqlDbType.VarChar).Value = CType(rdr.Item("U54_02"), String)
                        mySQLComm.ExecuteNonQuery()
                        DataModule.ralmevoPDA_log("品號：" & CType(rdr.Item("U54_01"), String) & " 儲位：" & CType(rdr.Item("U54_02"), String) & "已刪除", 0)
                    End If
                    ' A location typed in on the handheld and still ticked is inserted. The other
                    ' two combinations are skipped: an existing row still ticked is unchanged, and
                    ' a new row that was unticked was never on the server.
                    If CType(rdr.Item("U54_new"), String) = "1" And CType(rdr.Item("U54_chk"), String) = "Y" Then
                        ' U15_97 is stamped by the server as text in style 120, for example
                        ' 2024-03-05 14:07:09, while U15_03 keeps the time the row was taken on
                        ' the handheld.
                        mySQLComm.CommandText = "insert U15 (U15_00,U15_00A,U15_01,U15_02,U15_03,U15_96,U15_97) values (@U15_00,@U15_00A,@U15_01,@U15_02,@U15_03,@U15_96,CONVERT(char(19), getdate(), 120)) "
                        mySQLComm.Parameters.Clear()
                        mySQLComm.Parameters.Add("@U15_00", SqlDbType.VarChar).Value = CType(rdr.Item("U54_00"), String)
                        mySQLComm.Parameters.Add("@U15_00A", SqlDbType.VarChar).Value = CType(rdr.Item("U54_00A"), String)
                        mySQLComm.Parameters.Add("@U15_01", SqlDbType.VarChar).Value = CType(rdr.Item("U54_01"), String)
                        mySQLComm.Parameters.Add("@U15_02", SqlDbType.VarChar).Value = CType(rdr.Item("U54_02"), String)
                        mySQLComm.Parameters.Add("@U15_03", SqlDbType.DateTime).Value = CType(rdr.Item("U54_03"), Date)
                        mySQLComm.Parameters.Add("@U15_96", SqlDbType.VarChar).Value = Form1.UserID.Text.Trim
                        mySQLComm.ExecuteNonQuery()
                        DataModule.ralmevoPDA_log("品號：" & CType(rdr.Item("U54_01"), String) & " 儲位：" & CType(rdr.Item("U54_02"), String) & "已新增", 0)
                    End If
                    ' Counts every row read, not just those sent, so the bar tracks rows examined.
                    ProgressBar1.Value = ProgressBar1.Value + 1
                Next

                mySqlTrans.Commit()
                cnnsql.Close()
                cnnsql.Dispose()

                ProgressBar1.Visible = False
                Me.Enabled = True
                MsgBox("儲位資料上傳完成!!")
                DataModule.ralmevoPDA_log("上傳完成，系統刪除儲位資料", 0)
                ' Local data is wiped only after Commit has succeeded; on failure the local rows
                ' stay so the upload can be retried.
                ClearData()
                U52_04.Focus()

                DataModule.ralmevoPDA_log("***儲位上傳作業結束(依品號)***", 2)
            Catch ex As Exception
                ' Undoes all deletes and inserts sent in this upload; after Commit the transaction
                ' no longer has a connection and there is nothing to undo.
                If Not mySqlTrans.Connection Is Nothing Then mySqlTrans.Rollback()
                Me.Enabled = True
                ProgressBar1.Visible = False
                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("儲位資料上傳失敗!!")
                DataModule.ralmevoPDA_log("儲位資料上傳失敗", 0)
                DataModule.ralmevoPDA_log("***儲位上傳作業結束(依品號)***", 2)
                cnnsql.Close()
                Exit Sub
            End Try
        Else
            request.Dispose()
            DataModule.ralmevoPDA_log("儲位資料上傳取消", 0)
            DataModule.ralmevoPDA_log("***儲位上傳作業結束(依品號)***", 2)
        End If
    End Sub

    ''' <summary>
    ''' Asks first, then deletes all local products and locations through ClearData without sending
    ''' anything to the server.
    ''' </summary>
    Private Sub btnCancel_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Dim request As New request
        request.Msg.Text = "是否清除儲位資料?"
        request.Button2.Text = "是"
        request.Button1.Text = "否"
        request.ShowDialog()
        If request.YN.Text.Trim = "Y" Then
            Me.Refresh()
            Me.Enabled = False
            ClearData()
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

    ''' <summary>
    ''' Opens the pick list for U52. Each row ticked with "V" in column 0 that is not yet in the
    ''' list for this Inc is added and has its server locations downloaded.
    ''' </summary>
    Private Sub btnOpWin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpWin.Click
        Dim openwin As New openwin
        openwin.Key.Text = "U52"
        openwin.ShowDialog()
        ' A cancelled list leaves the product shown as it was.
        If openwin.YN.Text.Trim = "Y" Then
            ' U54_01 is blanked so the loop can tell whether it has already chosen the first newly
            ' added product to show.
            Dim oldU54_01 As String = U54_01.Text
            U54_01.Text = ""

            Me.Refresh()
            Me.Enabled = False
            Dim i As Integer = 0
            Dim SelectStr As String
            For i = 0 To CType(openwin.Grid1.DataSource, DataTable).Rows.Count - 1
                If openwin.Grid1.Item(i, 0).ToString.Trim = "V" Then
                    ' QueryCe gives "" when no row matches, so only products not yet listed for
                    ' this Inc are inserted; ticked products already present are skipped silently.
                    If QueryCe("select U52A_01 from U52A where U52A_00=@p0 and U52A_01=@p1 ", Form1.Inc.Text.Trim, openwin.Grid1.Item(i, 1).ToString.Trim) = "" Then
                        If U54_01.Text = "" Then
                            U54_01.Text = openwin.Grid1.Item(i, 1).ToString.Trim
                        End If
                        SelectStr = "insert U52A (U52A_00,U52A_01) values (@key1,@key2) "

                        ' The Inc and the picked product key go in as the statement's two keys;
                        ' the third argument is left empty.
                        DataModule.DataChang(SelectStr, Form1.Inc.Text.Trim, openwin.Grid1.Item(i, 1).ToString.Trim, "")
                        LoadU15(openwin.Grid1.Item(i, 1).ToString.Trim)
                    End If
                End If
            Next
            ' If nothing new was added, the product shown before stays selected.
            If U54_01.Text = "" Then U54_01.Text = oldU54_01
            RefreshGrid()
            SetGridCurrentCell(U54_01.Text.Trim, 1)
            ShowU54(U54_01.Text.Trim)
            U52_04.Text = ""
            U52_04.Focus()
            Me.Enabled = True
        End If
        openwin.Dispose()

    End Sub
    ''' <summary>
    ''' Downloads the current product's locations from the server again. LoadU15 first deletes that
    ''' product's local rows, so any new or unticked locations not yet uploaded for it are lost.
    ''' </summary>
    Private Sub Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRe.Click
        If U54_01.Text.Trim = "" Then
            Exit Sub
        End If

        Dim request As New request
        request.Msg.Text = "是否重新讀取該品項的儲位資料?"
        request.Button2.Text = "是"
        request.Button1.Text = "否"
        request.ShowDialog()
        If request.YN.Text.Trim = "Y" Then
            Me.Refresh()
            Me.Enabled = False
            LoadU15(U54_01.Text.Trim)
            ShowU54(U54_01.Text.Trim)
            U54_02.Focus()
            Me.Enabled = True
        End If
        request.Button2.Text = "確定"
        request.Button1.Text = "取消"
        request.Dispose()

    End Sub

    ''' <summary>
    ''' Both deletes have no where clause, so every local product and location row goes, whatever
    ''' Inc it belongs to. The six slots are then blanked, unticked and disabled, matching what
    ''' ShowU54 shows for a product with no locations.
    ''' </summary>
    Private Sub ClearData()
        DataModule.DataChang("delete U52A ", "", "", "")
        DataModule.DataChang("delete U54 ", "", "", "")

        RefreshGrid()

        U54_02A.Text = ""
        U54_02B.Text = ""
        U54_02C.Text = ""
        U54_02D.Text = ""
        U54_02E.Text = ""
        U54_02F.Text = ""

        U54_02A_chk.Checked = False
        U54_02B_chk.Checked = False
        U54_02C_chk.Checked = False
        U54_02D_chk.Checked = False
        U54_02E_chk.Checked = False
        U54_02F_chk.Checked = False
        U54_02A_chk.Enabled = False
        U54_02B_chk.Enabled = False
        U54_02C_chk.Enabled = False
        U54_02D_chk.Enabled = False
        U54_02E_chk.Enabled = False
        U54_02F_chk.Enabled = False

    End Sub
#End Region
#Region "儲位新增"
    ''' <summary>
    ''' On Enter, adds the scanned product to the list. It is rejected when the barcode is unknown
    ''' in U52 or the product is already listed for this Inc; otherwise it is inserted into U52A,
    ''' its locations are downloaded, and it becomes the current row.
    ''' </summary>
    Private Sub U52_04_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles U52_04.KeyDown
        Dim U52_01 As String

        If e.KeyCode = Keys.Enter Then

            If QueryCe("select U52_04 from U52 where U52_04=@p0", U52_04.Text.Trim) = "" Then
                MsgBox("查無該條碼品項!!")
                U52_04.Text = ""
                U52_04.Focus()
                Exit Sub
            End If

            U52_01 = QueryCe("select U52_01 from U52A left join U52 on U52_01=U52A_01 where U52A_00=@p0 and U52_04=@p1", Form1.Inc.Text.Trim, U52_04.Text.Trim)

            If U52_01 <> "" Then
                MsgBox("該品項已存在!!")
                U52_04.Text = ""
                U52_04.Focus()
                Exit Sub
            End If
            ' The product key is looked up by barcode in U52; when several products share a
            ' barcode, QueryCe returns only the first value the query yields.
            U54_01.Text = QueryCe("select U52_01 from U52 where U52_04=@p0", U52_04.Text.Trim)


            Dim SelectStr As String = ""
            SelectStr = "insert U52A (U52A_00,U52A_01) values (@key1,@key2) "
            DataModule.DataChang(SelectStr, Form1.Inc.Text.Trim, U54_01.Text.Trim, "")
            LoadU15(U54_01.Text.Trim)

            RefreshGrid()

            ' The row is found by barcode in column 0, so this must run before the barcode box is
            ' cleared on the next lines.
            SetGridCurrentCell(U52_04.Text.Trim, 0)
            ShowU54(U54_01.Text.Trim)
            U52_04.Text = ""
            U52_04.Focus()
        End If

    End Sub

    ''' <summary>
    ''' On Enter, records a new location for the current product locally, in upper case and ticked.
    ''' Nothing reaches the server until upload.
    ''' </summary>
    Private Sub U54_02_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles U54_02.KeyDown
        Dim SelectStr As String = ""
        If e.KeyCode = Keys.Enter Then

            If U54_02.Text.Trim = "" Then
                MsgBox("新儲位不可空白!!")
                U54_02.Focus()
                Exit Sub
            End If
            ' Both the check and the insert use upper(@p3), so typing "b12" is stored as "B12" and
            ' a later "B12" or "b12" counts as a duplicate.
            SelectStr = "select U54_02 from U54 where U54_00=@p0 and U54_00A=@p1 and U54_01=@p2 and U54_02=upper(@p3)"


            If QueryCe(SelectStr, Form1.Inc.Text.Trim, Form1.U50_00A.Text.Trim, U54_01.Text.Trim, U54_02.Text.Trim) <> "" Then
                MsgBox("該儲位已存在!!")
                U54_02.Text = ""
                U54_02.Focus()
                Exit Sub
            End If

            ' U54_new '1' marks the row as created here, so upload inserts it into U15 while it
            ' stays ticked. The time taken is the handheld's local clock.
            SelectStr = "insert U54 (U54_00,U54_00A,U54_01,U54_02,U54_03,U54_new,U54_chk) values (@p0,@p1,@p2,upper(@p3),getdate(),'1','Y') "

            ExecuteCe(SelectStr, Form1.Inc.Text.Trim, Form1.U50_00A.Text.Trim, U54_01.Text.Trim, U54_02.Text.Trim)

            ShowU54(U54_01.Text.Trim)
            U54_02.Text = ""
            U54_02.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Shows up to six locations of one product, newest first, in slots A to F. Rows after the
    ''' sixth are not displayed and cannot be toggled here, but upload still sends them by their
    ''' stored flags.
    ''' </summary>
    Private Sub ShowU54(ByVal U52_01 As String)
        Dim ConStr As String = DataModule.ConnectStringCe
        Dim MyConnection As New SqlCeConnection(ConStr)
        Dim MyDataSet As New DataSet()
        MyConnection.Open()

        Dim MyDataAdapter As SqlCeDataAdapter
        Dim SelectStr As String

        SelectStr = "select U54_02,U54_03,U54_new,U54_chk from U54 where U54_00=@U54_00 and U54_01=@U54_01 order by U54_03 desc "

        MyDataAdapter = New SqlCeDataAdapter(SelectStr, MyConnection)
        MyDataAdapter.SelectCommand.Parameters.Add("@U54_00", SqlDbType.VarChar).Value = Form1.Inc.Text.Trim
        MyDataAdapter.SelectCommand.Parameters.Add("@U54_01", SqlDbType.VarChar).Value = U52_01
        If Not MyDataSet.Tables("U54") Is Nothing Then
            MyDataSet.Tables("U54").Clear()
        End If
        MyDataAdapter.Fill(MyDataSet, "U54")
        MyConnection.Close()
        ' Setting Checked below raises CheckStateChanged; with loadstatus at "1" those handlers
        ' return at once instead of writing the loaded values back to U54.
        loadstatus.Text = "1"
        Dim i As Integer = 1


        ' All slots are cleared first, so a product with fewer than six locations leaves the
        ' unused slots empty, unticked and disabled.
        U54_02A.Text = ""
        U54_02B.Text = ""
        U54_02C.Text = ""
        U54_02D.Text = ""
        U54_02E.Text = ""
        U54_02F.Text = ""

        U54_02A_chk.Checked = False
        U54_02B_chk.Checked = False
        U54_02C_chk.Checked = False
        U54_02D_chk.Checked = False
        U54_02E_chk.Checked = False
        U54_02F_chk.Checked = False
        U54_02A_chk.Enabled = False
        U54_02B_chk.Enabled = False
        U54_02C_chk.Enabled = False
        U54_02D_chk.Enabled = False
        U54_02E_chk.Enabled = False
        U54_02F_chk.Enabled = False

        For Each rdr As DataRow In MyDataSet.Tables("U54").Rows

            Select Case i
                Case 1
                    U54_02A.Text = rdr.Item("U54_02").ToString.Trim
                    U54_02A_chk.Checked = IIf(rdr.Item("U54_chk").ToString.Trim = "Y", True, False)
                    ' A tick box can be used only when its slot holds a location name, so an empty
                    ' name cannot be ticked.
                    U54_02A_chk.Enabled = IIf(rdr.Item("U54_02").ToString.Trim <> "", True, False)
                Case 2
                    U54_02B.Text = rdr.Item("U54_02").ToString.Trim
                    U54_02B_chk.Checked = IIf(rdr.Item("U54_chk").ToString.Trim = "Y", True, False)
                    U54_02B_chk.Enabled = IIf(rdr.Item("U54_02").ToString.Trim <> "", True, False)

                Case 3
                    U54_02C.Text = rdr.Item("U54_02").ToString.Trim
                    U54_02C_chk.Checked = IIf(rdr.Item("U54_chk").ToString.Trim = "Y", True, False)
                    U54_02C_chk.Enabled = IIf(rdr.Item("U54_02").ToString.Trim <> "", True, False)

                Case 4
                    U54_02D.Text = rdr.Item("U54_02").ToString.Trim
                    U54_02D_chk.Checked = IIf(rdr.Item("U54_chk").ToString.Trim = "Y", True, False)
                    U54_02D_chk.Enabled = IIf(rdr.Item("U54_02").ToString.Trim <> "", True, False)
                Case 5
                    U54_02E.Text = rdr.Item("U54_02").ToString.Trim
                    U54_02E_chk.Checked = IIf(rdr.Item("U54_chk").ToString.Trim = "Y", True, False)
                    U54_02E_chk.Enabled = IIf(rdr.Item("U54_02").ToString.Trim <> "", True, False)
                Case 6
                    U54_02F.Text = rdr.Item("U54_02").ToString.Trim
                    U54_02F_chk.Checked = IIf(rdr.Item("U54_chk").ToString.Trim = "Y", True, False)
                    U54_02F_chk.Enabled = IIf(rdr.Item("U54_02").ToString.Trim <> "", True, False)
                ' A seventh row ends the loop; for example, eight stored rows show the newest six
                ' and drop the last two from view.
                Case Else
                    Exit For
            End Select
            i = i + 1
        Next
        loadstatus.Text = "0"
    End Sub
#End Region
    ''' <summary>
    ''' Replaces the local locations of one product with its current U15 rows on the server. If the
    ''' server cannot be reached or read, local data is left untouched and a message is shown.
    ''' </summary>
    Private Sub LoadU15(ByVal U52_01 As String)
        DataModule.ralmevoPDA_log("成品：" + U52_01 + " 儲位資料下載開始", 0)
        Me.Enabled = False
        ProgressBar1.Visible = True
        ProgressBar1.Maximum = 100
        ProgressBar1.Value = 0
        '主機端
        Dim ds As New DataSet
        Dim cnnsql As New SqlConnection(DataModule.ConnectString)
        Dim da As SqlDataAdapter
        Try
            cnnsql.Open()
            ' Server rows are filtered by Inc, U50_00A and product, while the local delete below
            ' uses only Inc and product, so local rows under any U54_00A for this product are
            ' removed.
            da = New SqlDataAdapter("select U15_00A,U15_01,U15_02,U15_03 from U15 where U15_00=@U15_00 and U15_00A=@U15_00A and U15_01=@U15_01 order by U15_03 desc ", cnnsql)
            da.SelectCommand.Parameters.Add("@U15_00", SqlDbType.VarChar).Value = Form1.Inc.Text.Trim
            da.SelectCommand.Parameters.Add("@U15_00A", SqlDbType.VarChar).Value = Form1.U50_00A.Text.Trim
            da.SelectCommand.Parameters.Add("@U15_01", SqlDbType.VarChar).Value = U52_01
            da.Fill(ds, "U15")
        Catch ex1 As Exception
            Me.Enabled = True
            ProgressBar1.Visible = False
            ProgressBar1.Value = 1
            MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
            DataModule.ralmevoPDA_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
            cnnsql.Close()
            Exit Sub
        End Try
        cnnsql.Close()

        'CE 端
        Dim ConStr As String = DataModule.ConnectStringCe
        Dim MyConnection As New SqlCeConnection(ConStr)
        MyConnection.Open()
        Try
            Dim cmdce As New SqlCeCommand("", MyConnection)
            ' The delete runs before any insert and on its own, so if an insert later fails, the
            ' product keeps only the rows inserted before the failure.
            cmdce.CommandText = "DELETE U54 WHERE U54_00=@U54_00 AND U54_01=@U54_01 "
            cmdce.Parameters.Add("@U54_00", SqlDbType.VarChar).Value = Form1.Inc.Text.Trim
            cmdce.Parameters.Add("@U54_01", SqlDbType.VarChar).Value = U52_01
            cmdce.ExecuteNonQuery()
            ProgressBar1.Maximum = ds.Tables("U15").Rows.Count
            ' This insert names no columns, so the seven values must stay in the column order of
            ' the local U54 table.
            cmdce.CommandText = "insert U54 values(@U54_00,@U54_00A,@U54_01,@U54_02,@U54_03,@U54_new,@U54_chk) "
            For Each rdr As DataRow In ds.Tables("U15").Rows
                cmdce.Parameters.Clear()
                cmdce.Parameters.Add("@U54_00", SqlDbType.VarChar).Value = Form1.Inc.Text.Trim
                cmdce.Parameters.Add("@U54_00A", SqlDbType.VarChar).Value = rdr.Item("U15_00A").ToString.Trim
                cmdce.Parameters.Add("@U54_01", SqlDbType.VarChar).Value = rdr.Item("U15_01").ToString.Trim
                cmdce.Parameters.Add("@U54_02", SqlDbType.VarChar).Value = rdr.Item("U15_02").ToString.Trim
                cmdce.Parameters.Add("@U54_03", SqlDbType.DateTime).Value = CType(rdr.Item("U15_03"), Date)
                ' Downloaded rows are marked existing ('0') and ticked ('Y'); upload leaves them
                ' alone unless they are unticked.
                cmdce.Parameters.Add("@U54_new", SqlDbType.VarChar).Value = "0"
                cmdce.Parameters.Add("@U54_chk", SqlDbType.VarChar).Value = "Y"
                cmdce.ExecuteNonQuery()
                ProgressBar1.Value = ProgressBar1.Value + 1
            Next

            ProgressBar1.Visible = False
            Me.Enabled = True
            DataModule.ralmevoPDA_log("成品：" + U52_01 + " 儲位資料下載完成", 0)
        Catch ex As SqlCeException
            DataModule.ShowCEErrors(ex)
            ProgressBar1.Visible = False
            Me.Enabled = True
        Finally
            MyConnection.Close()
            ds.Clear()
            MyConnection.Dispose()
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' When the user moves to a row holding another product, that product's locations are shown and
    ''' it becomes current. The row is then highlighted again in every case.
    ''' </summary>
    Private Sub Grid1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.CurrentCellChanged
        If U54_01.Text.Trim <> Grid1.Item(Grid1.CurrentRowIndex, 1).ToString.Trim Then
            ShowU54(Grid1.Item(Grid1.CurrentRowIndex, 1).ToString.Trim)
            U54_01.Text = Grid1.Item(Grid1.CurrentRowIndex, 1).ToString.Trim
            U54_02.Focus()
        End If
        Grid1.Select(Grid1.CurrentRowIndex)
    End Sub
    Private Function QueryCe(ByVal sql As String, ByVal ParamArray args() As String) As String
        Using cn As New SqlCeConnection(DataModule.ConnectStringCe)
            cn.Open()
            Using cmd As New SqlCeCommand(sql, cn)
                For n As Integer = 0 To args.Length - 1
                    cmd.Parameters.Add("@p" & n.ToString, SqlDbType.VarChar).Value = args(n)
                Next
                Dim o As Object = cmd.ExecuteScalar()
                If o Is Nothing OrElse Convert.IsDBNull(o) Then Return ""
                Return o.ToString()
            End Using
        End Using
    End Function
    Private Sub ExecuteCe(ByVal sql As String, ByVal ParamArray args() As String)
        Using cn As New SqlCeConnection(DataModule.ConnectStringCe)
            cn.Open()
            Using cmd As New SqlCeCommand(sql, cn)
                For n As Integer = 0 To args.Length - 1
                    cmd.Parameters.Add("@p" & n.ToString, SqlDbType.VarChar).Value = args(n)
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Makes current the first row whose column index (0 barcode, 1 product key) equals Key after
    ''' trimming, and unselects every other row, including later matches. An empty Key leaves the
    ''' grid as it is.
    ''' </summary>
    Private Sub SetGridCurrentCell(ByVal Key As String, ByVal index As Integer)
        If Key = "" Then
            Exit Sub
        End If
        Dim flag As Boolean = False
        Dim i As Integer


        For i = 0 To CType(Grid1.DataSource, DataTable).Rows.Count - 1
            If Grid1.Item(i, index).ToString.Trim = Key.Trim And flag = False Then

                Grid1.CurrentRowIndex = i
                Grid1.Select(i)
                flag = True
            Else
                Grid1.UnSelect(i)
            End If
        Next
    End Sub
#Region "儲位Checked Change"
    ''' <summary>
    ''' Stores the user's tick for slot A on that location's row in U54. The text placed in the
    ''' statement can only be Y or N; focus then returns to the location box for the next entry.
    ''' </summary>
    Private Sub U54_02A_chk_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles U54_02A_chk.CheckStateChanged
        If loadstatus.Text = "1" Then Exit Sub
        Dim SelectStr As String = ""
        SelectStr = "update U54 set U54_chk='" + IIf(U54_02A_chk.Checked, "Y", "N") + "' where U54_00=@p0 and U54_00A=@p1 and U54_01=@p2 and U54_02=@p3 "
        ExecuteCe(SelectStr, Form1.Inc.Text.Trim, Form1.U50_00A.Text.Trim, U54_01.Text.Trim, U54_02A.Text.Trim)
        U54_02.Focus()
    End Sub

    ''' <summary>
    ''' Same as slot A, for the location shown in slot B.
    ''' </summary>
    Private Sub U54_02B_chk_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles U54_02B_chk.CheckStateChanged
        If loadstatus.Text = "1" Then Exit Sub
        Dim SelectStr As String = ""
        SelectStr = "update U54 set U54_chk='" + IIf(U54_02B_chk.Checked, "Y", "N") + "' where U54_00=@p0 and U54_00A=@p1 and U54_01=@p2 and U54_02=@p3 "
        ExecuteCe(SelectStr, Form1.Inc.Text.Trim, Form1.U50_00A.Text.Trim, U54_01.Text.Trim, U54_02B.Text.Trim)
        U54_02.Focus()

    End Sub

    ''' <summary>
    ''' Same as slot A, for the location shown in slot C.
    ''' </summary>
    Private Sub U54_02C_chk_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles U54_02C_chk.CheckStateChanged
        If loadstatus.Text = "1" Then Exit Sub
        Dim SelectStr As String = ""
        SelectStr = "update U54 set U54_chk='" + IIf(U54_02C_chk.Checked, "Y", "N") + "' where U54_00=@p0 and U54_00A=@p1 and U54_01=@p2 and U54_02=@p3 "
        ExecuteCe(SelectStr, Form1.Inc.Text.Trim, Form1.U50_00A.Text.Trim, U54_01.Text.Trim, U54_02C.Text.Trim)
        U54_02.Focus()

    End Sub

    ''' <summary>
    ''' Same as slot A, for the location shown in slot D.
    ''' </summary>
    Private Sub U54_02D_chk_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles U54_02D_chk.CheckStateChanged
        If loadstatus.Text = "1" Then Exit Sub
        Dim SelectStr As String = ""
        SelectStr = "update U54 set U54_chk='" + IIf(U54_02D_chk.Checked, "Y", "N") + "' where U54_00=@p0 and U54_00A=@p1 and U54_01=@p2 and U54_02=@p3 "
        ExecuteCe(SelectStr, Form1.Inc.Text.Trim, Form1.U50_00A.Text.Trim, U54_01.Text.Trim, U54_02D.Text.Trim)
        U54_02.Focus()

    End Sub

    ''' <summary>
    ''' Same as slot A, for the location shown in slot E.
    ''' </summary>
    Private Sub U54_02E_chk_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles U54_02E_chk.CheckStateChanged
        If loadstatus.Text = "1" Then Exit Sub
        Dim SelectStr As String = ""
        SelectStr = "update U54 set U54_chk='" + IIf(U54_02E_chk.Checked, "Y", "N") + "' where U54_00=@p0 and U54_00A=@p1 and U54_01=@p2 and U54_02=@p3 "
        ExecuteCe(SelectStr, Form1.Inc.Text.Trim, Form1.U50_00A.Text.Trim, U54_01.Text.Trim, U54_02E.Text.Trim)
        U54_02.Focus()

    End Sub

    ''' <summary>
    ''' Same as slot A, for the location shown in slot F. All six handlers rely on ShowU54 setting
    ''' loadstatus to "1" while it fills the slots.
    ''' </summary>
    Private Sub U54_02F_chk_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles U54_02F_chk.CheckStateChanged
        If loadstatus.Text = "1" Then Exit Sub
        Dim SelectStr As String = ""
        SelectStr = "update U54 set U54_chk='" + IIf(U54_02F_chk.Checked, "Y", "N") + "' where U54_00=@p0 and U54_00A=@p1 and U54_01=@p2 and U54_02=@p3 "
        ExecuteCe(SelectStr, Form1.Inc.Text.Trim, Form1.U50_00A.Text.Trim, U54_01.Text.Trim, U54_02F.Text.Trim)
        U54_02.Focus()

    End Sub


#End Region
End Class
