' Runs a goods-receiving screen: the user picks a vendor, scans or picks items and enters
' quantities, all stored in a local SQL Server Compact database, then uploads them to the server
' in one transaction. Load builds the grid style, restores any vendor header (U56) already saved
' for the current Form1.Inc, and shows the scanned lines (U57). The barcode Enter, quantity Enter
' and item picker paths all end in btnUp_Click, which keeps one line per item and redraws the
' grid. Upload inserts U19 lines and a U18 header under a new number, then deletes the local U56
' and U57 rows for this Inc. The IsDelete text box is shared state that stops a grid selection
' from refilling the inputs while a row is being removed.
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports System.IO.File  '檢查檔案是否存在
Imports System.IO  '讀取文字檔用
Imports System.Text  '讀取文字檔用

Public Class KMU704
    Inherits System.Windows.Forms.Form

    Dim ds As New DataSet

    Public Sub New()
        MyBase.New()

        '這項呼叫為 Windows Form 設計工具的必要項
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何初始設定 
    End Sub

    ''' <summary>
    ''' Load order matters: CreateGrid registers the "U57" table style before RefreshGrid binds a
    ''' table of that name. LoadU56 decides whether the vendor box is locked before focus moves to
    ''' the barcode or vendor box. The Substring(4) call needs the trimmed Form1.Text to hold at
    ''' least four characters, or it throws.
    ''' </summary>
    Private Sub KMU704_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Form1.Text.Trim

        ' Only a screen exactly 800 pixels tall gets the taller grid; any other height keeps the
        ' designer's size.
        If Screen.PrimaryScreen.Bounds.Height = 800 Then
            Grid1.Height = 415
        End If

        U56_08.Text = Form1.Text.Trim().Substring(4) '設定日期&時間

        CreateGrid() '建立已掃讀品號資料表
        LoadU56() '載入原U56(點收主檔)資料
        RefreshGrid() '產生U57已掃讀資料 Grid
    End Sub

#Region "載入原U56(點收主檔)資料"
    ''' <summary>
    ''' A saved header for this Inc means a vendor was already chosen. Its code and its name from
    ''' the U53 join (empty if that vendor row is missing) are taken from the first row, the vendor
    ''' box is locked grey and the picker is hidden. With no header, the picker shows and the vendor
    ''' box takes focus.
    ''' </summary>
    Private Sub LoadU56()
        Dim conn As New SqlCeConnection(ConnectStringCe()) '設定SQLCE 連線字串
        Dim sql As String = "" '設定SQLCE 連線字串
        Dim ds As New DataSet '宣告DataSet
        Dim da As SqlCeDataAdapter

        If ds.Tables("U56") Is Nothing = False Then
            ds.Tables("U56").Clear() '清Data
        End If
        conn.Open() '開啟連線

        sql = "select U56_04,U53_03 from U56 left join U53 on U56_04=U53_01 where U56_00='" & Form1.Inc.Text.Trim & "' "

        da = New SqlCeDataAdapter(sql, conn)
        da.Fill(ds, "U56")

        If ds.Tables("U56").Rows.Count > 0 Then
            btnOpWin.Visible = False
            U56_04.Text = ds.Tables("U56").Rows(0).Item(0).ToString.Trim
            U56_04A.Text = ds.Tables("U56").Rows(0).Item(1).ToString.Trim
            U56_04.ReadOnly = True
            U56_04.BackColor = Color.Gainsboro

            U52_04.Focus()
        Else
            btnOpWin.Visible = True
            U56_04.Focus()
        End If

        conn.Close()
    End Sub
#End Region

#Region "建立已掃讀品號資料表"
    ''' <summary>
    ''' The order of the column styles fixes the indexes that Grid1.Item uses elsewhere: 0 del, 1
    ''' barcode, 2 item number (width 0, so hidden but still readable), 3 name, 4 quantity, 5 unit.
    ''' The bound DataTable has a different order (del, U52_01, U52_02, U52_04, U52_05A, U57_52),
    ''' which is why Grid1_Clicked reads the item number at table index 1 while the other handlers
    ''' read it at grid column 2.
    ''' </summary>
    Sub CreateGrid()
        Dim TableStyleUp As New DataGridTableStyle

        '建立 dataGridTableStyle 的物件
        Dim colStyleUp20 As New DataGridTextBoxColumn  '將 ColumnStyle define 出來
        Dim colStyleUp21 As New DataGridTextBoxColumn
        Dim colStyleUp22 As New DataGridTextBoxColumn
        Dim colStyleUp23 As New DataGridTextBoxColumn
        Dim colStyleUp24 As New DataGridTextBoxColumn
        Dim colStyleUp25 As New DataGridTextBoxColumn

        colStyleUp20.Format = ""
        colStyleUp20.FormatInfo = Nothing
        colStyleUp20.HeaderText = ""
        colStyleUp20.MappingName = "del"
        ' Widths are fractions of the screen width. On a 240-pixel screen they come to 18, 85, 82,
        ' 47 and 35 pixels, 267 in all, so the visible columns together are wider than the screen.
        colStyleUp20.Width = Screen.PrimaryScreen.Bounds.Width * 0.075

        colStyleUp21.Format = ""
        colStyleUp21.FormatInfo = Nothing
        colStyleUp21.HeaderText = "條碼"
        colStyleUp21.MappingName = "U52_04"
        colStyleUp21.Width = Screen.PrimaryScreen.Bounds.Width * 0.35416666666666669

        colStyleUp22.Format = ""
        colStyleUp22.FormatInfo = Nothing
        colStyleUp22.HeaderText = ""
        colStyleUp22.MappingName = "U52_01"
        colStyleUp22.Width = 0

        colStyleUp23.Format = ""
        colStyleUp23.FormatInfo = Nothing
        colStyleUp23.HeaderText = "品名"
        colStyleUp23.MappingName = "U52_02"
        colStyleUp23.Width = Screen.PrimaryScreen.Bounds.Width * 0.34166666666666667

        colStyleUp24.Format = ""
        colStyleUp24.FormatInfo = Nothing
        colStyleUp24.HeaderText = "數量"
        colStyleUp24.MappingName = "U57_52"
        colStyleUp24.Width = Screen.PrimaryScreen.Bounds.Width * 0.19583333333333333

        colStyleUp25.Format = ""
        colStyleUp25.FormatInfo = Nothing
        colStyleUp25.HeaderText = "單位"
        colStyleUp25.MappingName = "U52_05A"
        colStyleUp25.Width = Screen.PrimaryScreen.Bounds.Width * 0.14583333333333334
        '將 ColumnStyle 放到 dataGridTableStyle 中的資料行的集合裡 
        TableStyleUp.GridColumnStyles.Add(colStyleUp20)
        TableStyleUp.GridColumnStyles.Add(colStyleUp21)
        TableStyleUp.GridColumnStyles.Add(colStyleUp22)
        TableStyleUp.GridColumnStyles.Add(colStyleUp23)
        TableStyleUp.GridColumnStyles.Add(colStyleUp24)
        TableStyleUp.GridColumnStyles.Add(colStyleUp25)
        ' The style applies only because this MappingName matches the "U57" table name that
        ' RefreshGrid fills and binds.
        TableStyleUp.MappingName = "U57"

        '將 dataGridTableStyle 物件加到 GridTableStylesCollection 集合中 
        Grid1.TableStyles.Add(TableStyleUp)
    End Sub
#End Region

#Region "產生U57已掃讀資料 Grid"
    ''' <summary>
    ''' Reloads every local line for this Inc, joined to U52 for barcode, name and unit (empty when
    ''' the item is not in U52). The constant 刪 column acts as the delete button. A new DataSet is
    ''' bound on each call.
    ''' </summary>
    Private Sub RefreshGrid()
        Dim conn As New SqlCeConnection(ConnectStringCe()) '設定SQLCE 連線字串
        Dim sql As String = "" '設定SQLCE 連線字串
        Dim ds As New DataSet '宣告DataSet
        Dim da As SqlCeDataAdapter

        If ds.Tables("U57") Is Nothing = False Then
            ds.Tables("U57").Clear() '清Data
        End If
        conn.Open() '開啟連線

        sql = "select '刪' del,U52_01,U52_02,U52_04,U52_05A,U57_52 from U57 left join U52 on U52_01=U57_05 where U57_00='" & Form1.Inc.Text.Trim & "' "

        da = New SqlCeDataAdapter(sql, conn)
        da.Fill(ds, "U57")
        Grid1.DataSource = ds.Tables("U57")

        conn.Close()

        ' Setting CurrentCell raises Grid1_CurrentCellChanged, which copies that row into the
        ' input boxes unless IsDelete is "1". For this reason btnUp_Click and Grid1_Clicked call
        ' InputClear after this method. DataGridCell is a structure, so Nothing gives a zeroed
        ' cell that can be filled in. Column 1 is chosen so that the delete column is not the
        ' current cell.
        Dim myCell As DataGridCell = Nothing
        If Grid1.DataSource.Rows.Count > 0 Then '如果table有東西的時候，選取第一列
            myCell.ColumnNumber = 1
            myCell.RowNumber = 0
            Grid1.CurrentCell = myCell
        End If
    End Sub
#End Region

#Region "繪出Label的圖案"
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        '繪出Label的圖案
        DrawLabelOnPictureBox(PictureBox1, e.Graphics)
    End Sub
#End Region

#Region "開始上傳作業"
    ''' <summary>
    ''' Upload flow: confirm through the request dialog, read this Inc's local lines for the shown
    ''' vendor, choose a U19 number, insert all lines and the header in one server transaction, and
    ''' delete the local rows only after the commit. The read, connect and insert failures each
    ''' re-enable the form, hide the progress bar and write the closing log entry.
    ''' </summary>
    Private Sub btnUL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUL.Click
        If Grid1.DataSource.Rows.Count <= 0 Then
            MsgBox("目前無點收資料可上傳!!")
            Exit Sub
        End If

        ralmevoPDA_log("***點收上傳作業開始***", 1)

        Dim myform As New request
        myform.Msg.Text = "確定要上傳點收資料?"
        myform.ShowDialog()

        ' Anything other than "Y" in the dialog's YN box takes the cancel branch at the bottom,
        ' which only disposes the dialog and logs.
        If myform.YN.Text.Trim = "Y" Then
            myform.Dispose()
            Me.Refresh()
            Me.Enabled = False
            ProgressBar1.Visible = True
            ProgressBar1.Maximum = 100
            ProgressBar1.Value = 0

            '讀取點收資料
            Dim conn As New SqlCeConnection(ConnectStringCe()) '設定SQLCE 連線字串
            Dim ds As New DataSet '宣告DataSet

            ralmevoPDA_log("讀取點收資料", 0)

            Try
                conn.Open() '開啟連線

                ' The maximum counts every local U57 row regardless of Inc; the loop below adds
                ' one per uploaded line.
                ProgressBar1.Maximum = CInt(String_ReturnCe("select count(*) from U57 where 1=1 "))

                '這時，DataTable已有資料
                Dim sql As String = "select U57_00,U57_04,U57_05,U57_52,U52_05 from U57 left join U56 on U56_00=U57_00 and U56_01=U57_01 left join U52 on U52_01=U57_05 where U56_00=@p0 and U56_04=@p1 "
                Dim da As New SqlCeDataAdapter(sql, conn)
                da.SelectCommand.Parameters.Add("@p0", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
                da.SelectCommand.Parameters.Add("@p1", SqlDbType.NVarChar).Value = U56_04.Text.Trim
                da.Fill(ds, "U57")
            Catch ex As Exception
                Me.Enabled = True
                ProgressBar1.Visible = False
                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("讀取點收資料失敗!!")
                ralmevoPDA_log("讀取點收資料失敗", 0)
                ralmevoPDA_log("***點收上傳作業結束***", 2)
                Exit Sub
            End Try

            conn.Close()
            '讀取點收資料

            Dim key1 As String = String_Return("select max(U19_01) from U19 where U19_00='" & Form1.Inc.Text.Trim & "' and convert(varchar,U19_02,111)=convert(varchar,getdate(),111) ")
            If key1 = "" Then
                key1 = String_Return("select right(replace(convert(varchar,getdate(),111),'/','')+'001',9) ")
            Else
                key1 = CStr(CInt(key1) + 1)
            End If

            Dim connServer As New SqlConnection(ConnectString())
            ralmevoPDA_log("建立上傳連線", 0)
            Try
                connServer.Open()
            Catch ex As Exception
                Me.Enabled = True
                ProgressBar1.Visible = False
                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
                ralmevoPDA_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
                ralmevoPDA_log("***點收上傳作業結束***", 2)
                Exit Sub
            End Try

            ' Everything sent through SqlCmd after this point shares one transaction, so a failure
            ' on any line undoes the lines already inserted and the header.
            Dim tran As SqlTransaction
            tran = connServer.BeginTransaction '異動開始

            Try
                Dim index As Integer = 0

                Dim SqlCmd As SqlCommand
                SqlCmd = New SqlCommand(String.Empty, connServer)
                SqlCmd.Transaction = tran

                ralmevoPDA_log("點收單號：" & key1, 0)

                For Each dr As DataRow In ds.Tables("U57").Rows
                    index = index + 1

                    ' The I09 lookup by Inc, item and unit gives a multiplier for U19_55. It runs
                    ' through ScalarServer on its own connection, outside this transaction. With
                    ' no match the multiplier is 1. For example, quantity 3 with a factor of 12
                    ' stores 36, and with no match stores 3.
                    Dim I09_56 As String = ScalarServer("select I09_56 from I09 where I09_00=@p0 and I09_01=@p1 and I09_51=@p2", Form1.Inc.Text.Trim, CStr(dr.Item("U57_05")), CStr(dr.Item("U52_05")))
                    If I09_56 = "" Then
                        I09_56 = "1"
                    End If


                    SqlCmd.CommandText = "insert U19 (U19_00,U19_01,U19_02,U19_04,U19_05,U19_06,U19_07,U19_08,U19_09,U19_10,U19_52,U19_55,U19_96,U19_97)values (@U19_00,@U19_01,CONVERT(char(10), getdate(), 111),@U19_04,@U19_05,@U19_06,@U19_07,@U19_08,@U19_09,@U19_10,@U19_52,@U19_55,@U19_96,CONVERT(char(19), getdate(), 120))"
                    ' Parameters are cleared on each pass because the same command object is
                    ' reused for every line and then for the header.
                    SqlCmd.Parameters.Clear()
                    SqlCmd.Parameters.Add("@U19_00", SqlDbType.NVarChar).Value = CStr(dr.Item("U57_00"))
                    SqlCmd.Parameters.Add("@U19_01", SqlDbType.NVarChar).Value = key1
                    SqlCmd.Parameters.Add("@U19_04", SqlDbType.Int).Value = index
                    SqlCmd.Parameters.Add("@U19_05", SqlDbType.NVarChar).Value = CStr(dr.Item("U57_05"))
                    SqlCmd.Parameters.Add("@U19_06", SqlDbType.NVarChar).Value = ""
                    SqlCmd.Parameters.Add("@U19_07", SqlDbType.NVarChar).Value = CStr(dr.Item("U52_05"))
                    SqlCmd.Parameters.Add("@U19_08", SqlDbType.NVarChar).Value = ""
                    SqlCmd.Parameters.Add("@U19_09", SqlDbType.NVarChar).Value = "0" 'point
                    SqlCmd.Parameters.Add("@U19_10", SqlDbType.NVarChar).Value = "0"
                    SqlCmd.Parameters.Add("@U19_52", SqlDbType.Decimal).Value = CDec(dr.Item("U57_52")) 'number
                    SqlCmd.Parameters.Add("@U19_55", SqlDbType.Decimal).Value = CDec(dr.Item("U57_52")) * CDec(I09_56) 'number2
                    SqlCmd.Parameters.Add("@U19_96", SqlDbType.NVarChar).Value = Form1.UserID.Text.Trim
                    SqlCmd.ExecuteNonQuery()

                    ralmevoPDA_log("品號：" & CStr(dr.Item("U57_05")) & " 數量：" & CStr(dr.Item("U57_52")) & " 已上傳", 0)

                    ProgressBar1.Value = ProgressBar1.Value + 1

                Next

                ' The U18 header is written once, after all lines, under the same number key1,
                ' with the vendor from the screen and U18_09 set to "N".
                SqlCmd.CommandText = "insert U18 (U18_00,U18_00A,U18_01,U18_02,U18_04,U18_05,U18_08,U18_09,U18_12,U18_96,U18_97) values (@U18_00,@U18_00A,@U18_01,CONVERT(char(10), getdate(), 111),@U18_04,@U18_05,@U18_08,@U18_09,@U18_12,@U18_96,CONVERT(char(19), getdate(), 120)) "
                SqlCmd.Parameters.Clear()
                SqlCmd.Parameters.Add("@U18_00", SqlDbType.NVarChar).Value = Form1.Inc.Text.Trim
                SqlCmd.Parameters.Add("@U18_00A", SqlDbType.NVarChar).Value = Form1.U50_00A.Text.Trim
                SqlCmd.Parameters.Add("@U18_01", SqlDbType.NVarChar).Value = key1
                SqlCmd.Parameters.Add("@U18_04", SqlDbType.NVarChar).Value = U56_04.Text.Trim
                SqlCmd.Parameters.Add("@U18_05", SqlDbType.NVarChar).Value = ""
                SqlCmd.Parameters.Add("@U18_09", SqlDbType.NVarChar).Value = "N"
                SqlCmd.Parameters.Add("@U18_12", SqlDbType.NVarChar).Value = ""
                SqlCmd.Parameters.Add("@U18_08", SqlDbType.NVarChar).Value = Form1.UserID2.Text.Trim
                SqlCmd.Parameters.Add("@U18_96", SqlDbType.NVarChar).Value = Form1.UserID.Text.Trim
                SqlCmd.ExecuteNonQuery()

                ' The local rows are deleted only after this commit, so an upload that fails
                ' before it exits through the catch and leaves the scanned data on the device for
                ' another try.
                tran.Commit()

                ralmevoPDA_log("上傳完成，系統刪除點收資料", 0)

                ' Only this Inc's header and lines go, the ones uploaded.
                DataChang("delete U56 where U56_00=@key1 ", Form1.Inc.Text.Trim, "", "")
                DataChang("delete U57 where U57_00=@key1 ", Form1.Inc.Text.Trim, "", "")
                InputClear()

                RefreshGrid() '產生U57已掃讀資料 Grid

                ' The screen returns to the no-vendor state, the same one LoadU56 sets up when
                ' there is no header.
                btnOpWin.Visible = True
                U56_04.Text = ""
                U56_04A.Text = ""
                U56_04.ReadOnly = False
                U56_04.BackColor = Color.White
                U56_04.Focus()

                ProgressBar1.Visible = False
                Me.Enabled = True

                MsgBox("點收資料上傳完成!!")

                ralmevoPDA_log("***點收上傳作業結束***", 2)
            Catch ex As Exception
                ' After Commit the transaction has no connection and there is nothing to undo.
                If Not tran.Connection Is Nothing Then tran.Rollback() '發生錯誤時Rollback
                Me.Enabled = True
                ProgressBar1.Visible = False
                ProgressBar1.Maximum = 100
                ProgressBar1.Value = 1
                MsgBox("點收資料上傳失敗!!")
                ralmevoPDA_log("點收資料上傳失敗", 0)
                ralmevoPDA_log("***點收上傳作業結束***", 2)
                Exit Sub
            Finally
                ' Finally runs after both the success path and the catch's Exit Sub, so the server
                ' connection is closed and the DataSet is emptied either way.
                connServer.Close() 'Finally 表示無論如何一定要關閉連線
                ds.Clear() '記得清清憶體內的DataSet
                connServer.Dispose()
                System.GC.Collect() '呼叫資源收集
            End Try

        Else
            myform.Dispose()
            ralmevoPDA_log("點收資料上傳取消", 0)
            ralmevoPDA_log("***點收上傳作業結束***", 2)
        End If

    End Sub
#End Region

#Region "數量確認"
    ''' <summary>
    ''' Keeps one line per item per Inc. An existing line has its quantity replaced by the typed
    ''' value, not added to; U52_04_KeyDown prefilled that value with the stored quantity. A new
    ''' line takes the next U57_04 number among this Inc's 'tempKey' lines, so 1, 2, 3 gives 4 and
    ''' an empty result starts at 1. Nothing happens when no item number is loaded.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        If U52_01.Text.Trim <> "" Then
            Dim sql As String = ""
            Dim key1 As String

            If ScalarCe("select U57_05 from U57 where U57_00=@p0 and U57_05=@p1", Form1.Inc.Text.Trim, U52_01.Text.Trim) <> "" Then
                sql = "update U57 set U57_52=@key1 where U57_00='" & Form1.Inc.Text.Trim & "' and U57_05=@key2"
                ' The values given to DataChang follow the order of @key1, @key2, @key3 in the
                ' statement: here the quantity fills @key1 and the item number fills @key2.
                DataChang(sql, U57_52.Text.Trim, U52_01.Text.Trim, "")
            Else
                key1 = String_ReturnCe("select max(U57_04) from U57 where U57_00='" & Form1.Inc.Text.Trim & "' and U57_01='tempKey'")
                If key1 = "" Then
                    key1 = "0"
                End If

                key1 = CStr(CInt(key1) + 1)
                sql = "insert U57 (U57_00,U57_01,U57_02,U57_04,U57_05,U57_52) values ('" & Form1.Inc.Text.Trim & "','tempKey',getdate(),@key1,@key2,@key3) "
                DataChang(sql, key1, U52_01.Text.Trim, U57_52.Text.Trim)
            End If

            ' RefreshGrid makes row 0 current, which fills the inputs through
            ' Grid1_CurrentCellChanged. InputClear and the two lines after it therefore have to
            ' follow it to leave the boxes empty for the next scan.
            RefreshGrid() '產生U57已掃讀資料 Grid

            InputClear()

            U52_01.Text = ""
            U52_04.Text = ""
            U52_04.Focus()
        End If
    End Sub
#End Region

#Region "更換廠商"
    Private Sub btnChg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChg.Click
        ' The prompt appears only when a header exists. Confirming clears this Inc's local header
        ' and line rows.
        If CInt(String_ReturnCe("select count(*) from U56 where U56_00='" & Form1.Inc.Text.Trim & "' ")) > 0 Then
            Dim myform As New request
            myform.Msg2.Text = "尚有廠商點貨資料" '第一列顯示
            myform.Msg.Text = "更換廠商將清除點貨資料，是否繼續?" '第二列顯示
            myform.Button2.Text = "是"
            myform.Button1.Text = "否"
            myform.ShowDialog()

            If myform.YN.Text.Trim = "Y" Then
                Me.Refresh()

                DataChang("delete U56 where U56_00=@key1", Form1.Inc.Text.Trim, "", "")
                DataChang("delete U57 where U57_00=@key1", Form1.Inc.Text.Trim, "", "")
                InputClear()

                RefreshGrid() '產生U57已掃讀資料 Grid

                ' This is the same reset as after an upload: picker shown, vendor box editable and
                ' white.
                btnOpWin.Visible = True
                U56_04.Text = ""
                U56_04A.Text = ""
                U56_04.ReadOnly = False
                U56_04.BackColor = Color.White
                U56_04.Focus()
            End If

            myform.Button2.Text = "確定"
            myform.Button1.Text = "取消"
            myform.Dispose()
        End If
    End Sub
#End Region

#Region "結束作業"
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
#End Region

#Region "KeyDown 則輸入完成，開啟作業，複數開啟"
    ''' <summary>
    ''' Enter checks the vendor code against U53, with quotes doubled for the SQL literal. When the
    ''' code is found, a local header is saved with 'tempKey' as U56_01 and Form1.UserID2 as U56_08.
    ''' The vendor box is then locked until btnChg or an upload resets it. An unknown code clears
    ''' both boxes and writes nothing.
    ''' </summary>
    Private Sub U56_04_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles U56_04.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim sql As String = ""
            Dim key2 As String

            key2 = String_ReturnCe("select U53_03 from U53 where U53_01='" & U56_04.Text.Trim.Replace("'", "''") & "'")

            If key2 = "" Then
                MsgBox("查無該廠商代號!!")
                U56_04.Text = ""
                U56_04A.Text = ""
                U56_04.Focus()
                Exit Sub
            Else
                U56_04A.Text = key2.Trim
            End If

            sql = "insert U56 (U56_00,U56_01,U56_02,U56_04,U56_08) values ('" & Form1.Inc.Text.Trim & "',@key1,getdate(),@key2,@key3) "
            DataChang(sql, "tempKey", U56_04.Text.Trim, Form1.UserID2.Text.Trim)

            btnOpWin.Visible = False
            U56_04.ReadOnly = True
            U56_04.BackColor = Color.Gainsboro
            U52_04.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The barcode must exist in U52. The item number, name and unit are then loaded by three
    ''' separate lookups on the same barcode. The quantity box shows the stored quantity for that
    ''' item under this Inc, or 0 for a new item, and is selected so that typing replaces it.
    ''' </summary>
    Private Sub U52_04_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles U52_04.KeyDown
        If e.KeyCode = Keys.Enter Then
            If String_ReturnCe("select U52_04 from U52 where U52_04='" & U52_04.Text.Trim.Replace("'", "''") & "'") = "" Then
                MsgBox("查無該條碼品項!!")
                U52_04.Text = ""
                U52_04.Focus()
                Exit Sub
            End If

            U52_01.Text = String_ReturnCe("select U52_01 from U52 where U52_04='" & U52_04.Text.Trim.Replace("'", "''") & "'")
            U52_02.Text = String_ReturnCe("select U52_02 from U52 where U52_04='" & U52_04.Text.Trim.Replace("'", "''") & "'")
            U52_05.Text = String_ReturnCe("select U52_05A from U52 where U52_04='" & U52_04.Text.Trim.Replace("'", "''") & "'")

            If ScalarCe("select U57_05 from U57 where U57_00=@p0 and U57_05=@p1", Form1.Inc.Text.Trim, U52_01.Text.Trim) <> "" Then
                U57_52.Text = ScalarCe("select U57_52 from U57 where U57_00=@p0 and U57_05=@p1", Form1.Inc.Text.Trim, U52_01.Text.Trim)
            Else
                U57_52.Text = "0"
            End If

            U57_52.Focus()
            U57_52.SelectAll() '全選數字
        End If
    End Sub

    ''' <summary>
    ''' Enter in the quantity box confirms in the same way as the btnUp button.
    ''' </summary>
    Private Sub U57_52_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles U57_52.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnUp_Click(sender, e)
        End If
    End Sub
#End Region

#Region "開啟回復視窗"
    ''' <summary>
    ''' The U53 picker runs in single-select mode. The first selected row supplies the vendor code
    ''' (column 0) and name (column 2), followed by the same header insert and locking that
    ''' U56_04_KeyDown does.
    ''' </summary>
    Private Sub btnOpWin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpWin.Click
        Dim myform As New openwin

        myform.MutiSelect.Text = "N"
        myform.Key.Text = "U53"

        myform.ShowDialog()

        If myform.YN.Text.Trim = "Y" Then
            Me.Refresh()

            Dim sql As String = ""
            Dim i As Integer = 0

            For i = 0 To myform.Grid1.DataSource.Rows.Count - 1
                If myform.Grid1.IsSelected(i) = True Then
                    U56_04.Text = myform.Grid1.Item(i, 0).ToString.Trim
                    U56_04A.Text = myform.Grid1.Item(i, 2).ToString.Trim
                    Exit For
                End If
            Next

            sql = "insert U56 (U56_00,U56_01,U56_02,U56_04,U56_08) values ('" & Form1.Inc.Text.Trim & "',@key1,getdate(),@key2,@key3) "
            DataChang(sql, "tempKey", U56_04.Text.Trim, Form1.UserID2.Text.Trim)

            btnOpWin.Visible = False
            U56_04.ReadOnly = True
            U56_04.BackColor = Color.Gainsboro
            U52_04.Focus()
        End If

        myform.Dispose()
    End Sub
#End Region

#Region "開啟品項視窗"
    ''' <summary>
    ''' Items ticked in the picker carry "V" in column 0 and their item number in column 1. The
    ''' numbers are collected first, then each one is loaded into the inputs and confirmed through
    ''' btnUp_Click. Because the quantity box is prefilled with the stored quantity or 0, existing
    ''' lines keep their quantity and new items are added with 0.
    ''' </summary>
    Private Sub btnOpWin2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpWin2.Click
        U52_04.Text = "" '考慮選完後的連續上傳品項

        Dim myform As New openwin
        myform.Key.Text = "U52"

        myform.ShowDialog()

        If myform.YN.Text.Trim = "Y" Then
            Me.Refresh()
            Me.Enabled = False
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True

            Dim ls As New ListBox '整理選取項目
            Dim i As Integer = 0

            ls.Items.Clear()

            For i = 0 To myform.Grid1.DataSource.Rows.Count - 1
                If myform.Grid1.Item(i, 0).ToString.Trim = "V" Then
                    ls.Items.Add(myform.Grid1.Item(i, 1).ToString.Trim) '全部新增
                End If
            Next

            ' With nothing ticked the maximum is 0 and the loop below does not run.
            ProgressBar1.Maximum = ls.Items.Count '設定最大值

            For i = 0 To ls.Items.Count - 1
                U52_01.Text = ls.Items.Item(i).ToString.Trim
                U52_02.Text = ScalarCe("select U52_02 from U52 where U52_01=@p0", U52_01.Text.Trim)
                U52_04.Text = ScalarCe("select U52_04 from U52 where U52_01=@p0", U52_01.Text.Trim)
                U52_05.Text = ScalarCe("select U52_05A from U52 where U52_01=@p0", U52_01.Text.Trim)

                If ScalarCe("select U57_05 from U57 where U57_00=@p0 and U57_05=@p1", Form1.Inc.Text.Trim, U52_01.Text.Trim) <> "" Then
                    U57_52.Text = ScalarCe("select U57_52 from U57 where U57_00=@p0 and U57_05=@p1", Form1.Inc.Text.Trim, U52_01.Text.Trim)
                Else
                    U57_52.Text = "0"
                End If

                btnUp_Click(sender, e) '確認資料

                ProgressBar1.Value = ProgressBar1.Value + 1
            Next

            RefreshGrid() '產生U57已掃讀資料 Grid

            ProgressBar1.Visible = False
            Me.Enabled = True

            ' After the final refresh, the row whose hidden item number (grid column 2) matches
            ' the first picked item becomes current, which loads it into the inputs through
            ' Grid1_CurrentCellChanged. Every other row is unselected.
            If ls.Items.Count > 0 Then '只設定第一項完成的位置
                For i = 0 To Grid1.DataSource.Rows.Count - 1
                    If Grid1.Item(i, 2).ToString.Trim = ls.Items.Item(0).ToString.Trim Then
                        Dim myCell As DataGridCell
                        myCell.ColumnNumber = 1
                        myCell.RowNumber = i
                        Grid1.CurrentCell = myCell
                    Else
                        Grid1.UnSelect(i)
                    End If
                Next
            End If
            U57_52.Focus()
            U57_52.SelectAll() '全選數字
        End If

        myform.Dispose()
    End Sub
#End Region

#Region "刪除資料"
    Private Sub Grid1_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        Dim sql As String = ""
        Dim key1 As String = ""
        Dim key2 As Integer

        Try
            ' Column 0 is the "del" column from CreateGrid, and a click there deletes the row.
            If Grid1.CurrentCell.ColumnNumber = 0 Then '/***刪除***/
                ' IsDelete stays "1" while the row is removed, so that the refresh's change of
                ' current cell does not copy a row into the inputs.
                IsDelete.Text = "1"
                key2 = Grid1.CurrentRowIndex
                Grid1.Enabled = False

                sql = "delete U57 where U57_00='" & Form1.Inc.Text.Trim & "' and U57_05=@key1 "
                ' Table column 1 holds the item number, so every line of this Inc for that item is
                ' deleted.
                key1 = Grid1.DataSource.Rows(Grid1.CurrentRowIndex).Item(1).ToString.Trim
                DataChang(sql, key1, "", "")

                RefreshGrid() '產生U57已掃讀資料 Grid

                InputClear()
                Grid1.Enabled = True

                U52_04.Focus()
                IsDelete.Text = "0"
            Else
                Grid1.Select(Grid1.CurrentRowIndex) '選擇行數
            End If
        Catch ex As Exception
            U52_04.Focus()
            Grid1.Enabled = True
            IsDelete.Text = "0"
        End Try

    End Sub
#End Region

#Region "選取單行時，帶出資料"
    ''' <summary>
    ''' Clicks on the delete column and cell changes during a delete are ignored. Otherwise the row
    ''' is copied into the inputs only when its item differs from the one already loaded, so
    ''' repeated events on the same row do not overwrite a quantity being typed.
    ''' </summary>
    Private Sub Grid1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.CurrentCellChanged
        If Grid1.CurrentCell.ColumnNumber <> 0 And IsDelete.Text = "0" Then '只有按數字才能編輯
            If U52_01.Text.Trim <> Grid1.Item(Grid1.CurrentRowIndex, 2).ToString.Trim Then
                U52_01.Text = Grid1.Item(Grid1.CurrentRowIndex, 2).ToString.Trim
                U52_02.Text = Grid1.Item(Grid1.CurrentRowIndex, 3).ToString.Trim
                U52_04.Text = Grid1.Item(Grid1.CurrentRowIndex, 1).ToString.Trim
                U57_52.Text = Grid1.Item(Grid1.CurrentRowIndex, 4).ToString.Trim
                U52_05.Text = Grid1.Item(Grid1.CurrentRowIndex, 5).ToString.Trim

                U57_52.Focus()
                U57_52.SelectAll() '全選數字

                Grid1.Select(Grid1.CurrentRowIndex) '選擇行數
            End If
        End If

    End Sub
#End Region

#Region "清商品資料輸入欄位"
    ''' <summary>
    ''' The quantity is reset to "0" rather than left empty, matching the default for a new item.
    ''' </summary>
    Private Sub InputClear()
        U52_01.Text = ""
        U52_02.Text = ""
        U52_04.Text = ""
        U52_05.Text = ""
        U57_52.Text = "0"
    End Sub
#End Region

#Region "查詢單一值"
    Private Function ScalarCe(ByVal sql As String, ByVal ParamArray values() As String) As String
        Using conn As New SqlCeConnection(ConnectStringCe())
            conn.Open()
            Using cmd As New SqlCeCommand(sql, conn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.Add("@p" & i.ToString(), SqlDbType.NVarChar).Value = values(i)
                Next
                Dim result As Object = cmd.ExecuteScalar()
                If result Is Nothing OrElse result Is DBNull.Value Then
                    Return ""
                End If
                Return result.ToString()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Works the same as ScalarCe but against the database from ConnectString(). In btnUL_Click it
    ''' opens a second connection, separate from the one that holds the transaction.
    ''' </summary>
    Private Function ScalarServer(ByVal sql As String, ByVal ParamArray values() As String) As String
        Using conn As New SqlConnection(ConnectString())
            conn.Open()
            Using cmd As New SqlCommand(sql, conn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.Add("@p" & i.ToString(), SqlDbType.NVarChar).Value = values(i)
                Next
                Dim result As Object = cmd.ExecuteScalar()
                If result Is Nothing OrElse result Is DBNull.Value Then
                    Return ""
                End If
                Return result.ToString()
            End Using
        End Using
    End Function
#End Region

End Class
