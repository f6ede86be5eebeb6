Imports System.IO
Imports System.Text
Imports System.Data.SqlServerCe
Imports System.Data.SqlClient
Imports System.Reflection.Missing
Imports System.Data.Common

''' <summary>
''' Sets up and queries the handheld's local SQL Server Compact database, reaches a SQL Server
''' database whose server and catalog names are stored in that local database, and provides small
''' error, drawing and logging helpers. CreateU50 creates the database file if it is absent, then
''' creates each table that ChkTableExists reports as missing, seeding U50 with one row whose U50_06
''' is 'Y'. That row drives the rest: ConnectString reads the server and catalog from U50_01 and
''' U50_02, and ralmevoPDA_log writes only while U50_06 is 'Y', so CreateU50 should run first.
''' String_ReturnCe, String_Return and DataChang each open and close their own connection per call,
''' and turn failures into an empty string or a message box instead of throwing.
''' </summary>
Module DataModule
    Public Sub CreateU50()
        '檢查資料庫是否存在
        If Not System.IO.File.Exists("\program files\fenlelor\cwmsmb.sdf") Then
            Dim eng As SqlServerCe.SqlCeEngine = New SqlServerCe.SqlCeEngine(ConnectStringCe())
            eng.CreateDatabase()
            ' The engine is disposed before the connection below opens the new file.
            eng.Dispose()
        End If

        ' Opening happens outside the Try, so a failure to open is not caught by the
        ' SqlCeException handler below and reaches the caller.
        Dim conce1 As New SqlCeConnection(ConnectStringCe())
        conce1.Open()
        Try
            Dim cmd1 As New SqlServerCe.SqlCeCommand("", conce1)
            'U50  table 系統的sql 資料庫
            If ChkTableExists("U50", cmd1) Then     'U50 table 不存在,增加
                cmd1.CommandText = "create table U50 ( " & _
                      "       U50_00  nvarchar(1),  " & _
                      "   U50_00A nvarchar(2),  " & _
                      "   U50_01  nvarchar(30), " & _
                      "   U50_02  nvarchar(20), " & _
                      "   U50_03  datetime,     " & _
                      "   U50_04  datetime,     " & _
                      "   U50_05  datetime,     " & _
                      "   U50_06  nvarchar(1)    " & _
                      " ) "
                cmd1.ExecuteNonQuery()
                ' Seeds U50 with its single configuration row: U50_02 becomes the SQL Server
                ' catalog name that ConnectString reads, and U50_06 = 'Y' turns on ralmevoPDA_log.
                cmd1.CommandText = "insert U50 (U50_00,U50_00A,U50_01,U50_02,U50_03,U50_04,U50_05,U50_06)" & _
                                   " values ('','','','cmartdat',null,null,null,'Y') "
                cmd1.ExecuteNonQuery()
            End If
            'U50A 系統的sql 資料庫
            If ChkTableExists("U50A", cmd1) Then     'U50A table 不存在,增加
                cmd1.CommandText = "create table U50A ( " & _
                     " U50A_00  nvarchar(1)  , " & _
                     "U50A_01  nvarchar(40) " & _
                     " ) "
                cmd1.ExecuteNonQuery()
                cmd1.CommandText = "CREATE UNIQUE INDEX U50A_K ON U50A (U50A_00)  "
                cmd1.ExecuteNonQuery()
            End If
            '手持的用戶資料檔
            If ChkTableExists("U52", cmd1) Then     'U52 table 不存在,增加
                cmd1.CommandText = "create table U52 ( " & _
                     " U52_01  nvarchar(20) ," & _
                     " U52_02  nvarchar(60) ," & _
                     " U52_03  nvarchar(30) ," & _
                     " U52_04  nvarchar(16) ," & _
                     " U52_05  nvarchar(1)  ," & _
                     " U52_05A  nvarchar(6) ," & _
                     " U52_06  nvarchar(8)  ," & _
                     " U52_07  nvarchar(10) ," & _
                     " U52_08  nvarchar(1)  " & _
                     " ) "
                cmd1.ExecuteNonQuery()
                cmd1.CommandText = "CREATE UNIQUE INDEX U52_K ON U52 (U52_01)  "
                cmd1.ExecuteNonQuery()
                cmd1.CommandText = "CREATE INDEX U52_K2 ON U52 (U52_04) "
                cmd1.ExecuteNonQuery()
            End If
            '手持的用戶權限檔
            If ChkTableExists("U52A", cmd1) Then     'U52A table 不存在,增加
                cmd1.CommandText = "create table U52A ( " & _
                     " U52A_00  nvarchar(1)  ," & _
                     " U52A_01  nvarchar(20) " & _
                     " ) "
                cmd1.ExecuteNonQuery()
                cmd1.CommandText = "CREATE UNIQUE INDEX U52A_K ON U52A (U52A_00,U52A_01)  "
                cmd1.ExecuteNonQuery()
            End If
            '手持的用戶工作倉資料檔
            If ChkTableExists("U52B", cmd1) Then     'U52B table 不存在,增加
                cmd1.CommandText = "create table U52B ( " & _
                     " U52B_00  nvarchar(1)  ," & _
                     " U52B_01  nvarchar(20) ," & _
                     " U52B_02  int" & _
                     " ) "
                cmd1.ExecuteNonQuery()
                cmd1.CommandText = "CREATE UNIQUE INDEX U52B_K ON U52B (U52B_00,U52B_01)  "
                cmd1.ExecuteNonQuery()
            End If
            'U53 table 國別檔
            If ChkTableExists("U53", cmd1) Then     'U53 table 不存在,增加
                cmd1.CommandText = "create table U53 ( " & _
                     " U53_00A nvarchar(2)  ," & _
                     " U53_01  nvarchar(8) ," & _
                     " U53_02  nvarchar(50) ," & _
                     " U53_03  nvarchar(16) " & _
                     " ) "
                cmd1.ExecuteNonQuery()
            End If
            'U54 table 物料檔
            If ChkTableExists("U54", cmd1) Then     'U54 table 不存在,增加
                cmd1.CommandText = "create table U54 ( " & _
                     " U54_00  nvarchar(1)  ," & _
                     " U54_00A nvarchar(1)  ," & _
                     " U54_01  nvarchar(20) ," & _
                     " U54_02  nvarchar(8)  ," & _
                     " U54_03  datetime     ," & _
                     " U54_new nvarchar(1)  ," & _
                     " U54_chk nvarchar(1)  " & _
                     " ) "
                cmd1.ExecuteNonQuery()
                cmd1.CommandText = "CREATE INDEX U54_K1 ON U54 (U54_00,U54_00A,U54_01) "
                cmd1.ExecuteNonQuery()
                cmd1.CommandText = "CREATE INDEX U54_K2 ON U54 (U54_00,U54_00A,U54_02) "
                cmd1.ExecuteNonQuery()
            End If
            'U54A table  用料檔
            If ChkTableExists("U54A", cmd1) Then     'U54A table 不存在,增加
                cmd1.CommandText = "create table U54A ( " & _
                     " U54_00  nvarchar(1)  ," & _
                     " U54_00A nvarchar(1)  ," & _
                     " U54_01  nvarchar(20) ," & _
                     " U54_02  nvarchar(8)  ," & _
                     " U54_03  datetime     ," & _
                     " U54_new nvarchar(1)  ," & _
                     " U54_chk nvarchar(1)  " & _
                     " ) "
                cmd1.ExecuteNonQuery()
                cmd1.CommandText = "CREATE INDEX U54_K1 ON U54A (U54_00,U54_00A,U54_01) "
                cmd1.ExecuteNonQuery()
                cmd1.CommandText = "CREATE INDEX U54_K2 ON U54A (U54_00,U54_00A,U54_02) "
                cmd1.ExecuteNonQuery()
            End If
            'U54B table 一般扣帳庫存
            If ChkTableExists("U54B", cmd1) Then     'U54B table 不存在,增加
                cmd1.CommandText = "create table U54B ( " & _
                     " U54_00  nvarchar(1)  ," & _
                     " U54_00A nvarchar(1)  ," & _
                     " U54_01  nvarchar(20) ," & _
                     " U54_02  nvarchar(6)  ," & _
                     " U54_03  nvarchar(6)  ," & _
                     " U54_51  decimal(9,2) ," & _
                     " U54_99  datetime     " & _
                     " ) "
                cmd1.ExecuteNonQuery()
                cmd1.CommandText = "CREATE INDEX U54_K1 ON U54B (U54_00,U54_00A,U54_01) "
                cmd1.ExecuteNonQuery()
            End If

            'U55 table 功能群組明細檔
            If ChkTableExists("U55", cmd1) Then     'U55 table 不存在,增加
                cmd1.CommandText = "create table U55 ( " & _
                     " U55_00  nvarchar(1)  ," & _
                     " U55_01  nvarchar(2)  ," & _
                     " U55_02  nvarchar(40) " & _
                     " ) "
                cmd1.ExecuteNonQuery()
                cmd1.CommandText = "CREATE UNIQUE INDEX U55_K ON U55 (U55_00,U55_01)  "
                cmd1.ExecuteNonQuery()
            End If

            'U56 table 出貨單單頭檔
            If ChkTableExists("U56", cmd1) Then     'U56 table 不存在,增加
                cmd1.CommandText = "create table U56 ( " & _
                     " U56_00  nvarchar(1)  ," & _
                     " U56_01  nvarchar(12) ," & _
                     " U56_02  datetime     ," & _
                     " U56_04  nvarchar(8)  ," & _
                     " U56_08  nvarchar(8)  " & _
                     " ) "
                cmd1.ExecuteNonQuery()
                cmd1.CommandText = "CREATE UNIQUE INDEX U56_K ON U56 (U56_00,U56_01)  "
                cmd1.ExecuteNonQuery()
            End If

            'U57 table 出貨單單身檔
            If ChkTableExists("U57", cmd1) Then     'U57 table 不存在,增加
                cmd1.CommandText = "create table U57 ( " & _
                     " U57_00  nvarchar(1)  ," & _
                     " U57_01  nvarchar(12) ," & _
                     " U57_02  datetime     ," & _
                     " U57_04  int          ," & _
                     " U57_05  nvarchar(20) ," & _
                     " U57_52  dec(9,2)     " & _
                     " ) "
                cmd1.ExecuteNonQuery()
                cmd1.CommandText = "CREATE UNIQUE INDEX U57_K ON U57 (U57_00,U57_01,U57_04)  "
                cmd1.ExecuteNonQuery()
            End If

        Catch ex As SqlServerCe.SqlCeException
            ' Only SQL Compact errors are reported here; tables created before the failing
            ' statement stay in place and are skipped on the next run.
            DataModule.ShowCEErrors(ex)
        Finally
            conce1.Close()
            conce1.Dispose()
            ' Close, Dispose and GC.Collect run whether or not a statement failed.
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first column of the first row as text. It returns "" when there is no row, when
    ''' the value is DBNull, or on any error, so callers cannot tell an empty value from a failure.
    ''' </summary>
    Public Function String_ReturnCe(ByVal SQL As String) As String
        Dim TMPSTR As String = ""
        Dim conce1 As New SqlCeConnection(ConnectStringCe())
        Try
            conce1.Open()
            Dim cmd1 As New SqlCeCommand(SQL, conce1)
            Dim dataReader1 As SqlCeDataReader
            dataReader1 = cmd1.ExecuteReader()
            If dataReader1.Read() Then
                TMPSTR = dataReader1(0).ToString()
            End If
            dataReader1.Close()
            conce1.Close()
        Catch ex As Exception
            ' Errors are swallowed; the reader is not closed on this path, but closing the
            ' connection releases it.
            conce1.Close()
        End Try
        Return TMPSTR
    End Function

    ''' <summary>
    ''' Same single-value lookup against the SQL Server database. Because ConnectString reads the
    ''' local database twice, each call opens the Compact database two times before connecting to
    ''' the server.
    ''' </summary>
    Public Function String_Return(ByVal SQL As String) As String
        Dim TMPSTR As String = ""
        Dim conn1 As New SqlConnection(ConnectString())
        Try
            conn1.Open()
            Dim cmd1 As New SqlCommand(SQL, conn1)
            Dim dataReader1 As SqlDataReader
            dataReader1 = cmd1.ExecuteReader()
            If dataReader1.Read() Then
                TMPSTR = dataReader1(0).ToString()
            End If
            dataReader1.Close()
            conn1.Close()
        Catch ex As Exception
            conn1.Close()
        End Try
        Return TMPSTR
    End Function

    Public Sub DataChang(ByVal SQL As String, ByVal key1 As String, ByVal key2 As String, ByVal key3 As String)
        Dim conce1 As New SqlCeConnection(ConnectStringCe())
        Try
            conce1.Open()
            Dim cmd1 As New SqlCeCommand("", conce1)
            cmd1.CommandText = SQL
            ' The command is new, so this Clear has nothing to remove; the three parameters are
            ' always added, even when the SQL uses fewer.
            cmd1.Parameters.Clear()
            cmd1.Parameters.Add("@key1", SqlDbType.NVarChar).Value = key1
            cmd1.Parameters.Add("@key2", SqlDbType.NVarChar).Value = key2
            cmd1.Parameters.Add("@key3", SqlDbType.NVarChar).Value = key3
            cmd1.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            conce1.Close()
            conce1.Dispose()
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the table does NOT exist. The probe selects no rows, so it succeeds
    ''' whenever the table is present, and any exception, not only a missing table, is treated as
    ''' absent.
    ''' </summary>
    Public Function ChkTableExists(ByVal tablename As String, _
     ByVal cmd As SqlCeCommand) As Boolean
        Dim bTableNotExists As Boolean = False
        Try
            ' The table name is concatenated into the SQL text, so only fixed names like those
            ' used by CreateU50 belong here.
            cmd.CommandText = "select * from " & tablename & " WHERE 1<>1"
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            bTableNotExists = True
        End Try
        Return bTableNotExists
    End Function

    ''' <summary>
    ''' Shows the inner exception first, then one message box per SqlCeError, with the HResult in
    ''' hex and its native error, source and parameters.
    ''' </summary>
    Public Sub ShowCEErrors(ByVal e As SqlServerCe.SqlCeException)
        Dim errorNumber As Integer
        Dim errorMessage As String
        Dim errors As SqlServerCe.SqlCeErrorCollection = e.Errors
        Dim ErrBuilder As New System.Text.StringBuilder()
        Dim er As SqlServerCe.SqlCeError
        Dim inEx As Exception = e.InnerException

        If Not inEx Is Nothing Then
            System.Windows.Forms.MessageBox.Show("Inner Exception: " + inEx.ToString())
        End If

        For Each er In errors
            ErrBuilder.Append(ControlChars.Cr + " Error Code : " + er.HResult.ToString("X"))
            ErrBuilder.Append(ControlChars.Cr + " Message : " + er.Message)
            ErrBuilder.Append(ControlChars.Cr + " Minor Err : " & er.NativeError)
            ErrBuilder.Append(ControlChars.Cr + " Source : " + er.Source)

            ' Numeric parameters equal to 0 and empty string parameters are skipped to keep the
            ' box short.
            For Each errorNumber In er.NumericErrorParameters
                If errorNumber <> 0 Then ErrBuilder.Append(ControlChars.Cr + " Num. Par. : " & errorNumber)
            Next

            For Each errorMessage In er.ErrorParameters
                If String.Empty <> errorMessage Then ErrBuilder.Append(ControlChars.Cr + " Err. Par. : " + errorMessage)
            Next

            System.Windows.Forms.MessageBox.Show(ErrBuilder.ToString())
            ' Clearing the builder after each box keeps every error's text separate rather than
            ' cumulative.
            ErrBuilder.Remove(0, ErrBuilder.Length)
        Next
    End Sub

    ''' <summary>
    ''' SQL Server counterpart of ShowCEErrors. The "Minor Err" line carries the error's Class
    ''' (severity), and there are no parameter lists to show.
    ''' </summary>
    Public Sub ShowErrors(ByVal e As SqlClient.SqlException)
        Dim errors As SqlClient.SqlErrorCollection = e.Errors
        Dim ErrBuilder As New System.Text.StringBuilder()
        Dim er As SqlClient.SqlError
        Dim inEx As Exception = e.InnerException

        If Not inEx Is Nothing Then
            System.Windows.Forms.MessageBox.Show("Inner Exception: " + inEx.ToString())
        End If

        For Each er In errors
            ErrBuilder.Append(ControlChars.Cr + " Error Code : " & er.Number)
            ErrBuilder.Append(ControlChars.Cr + " Message : " + er.Message)
            ErrBuilder.Append(ControlChars.Cr + " Minor Err : " & er.Class)
            ErrBuilder.Append(ControlChars.Cr + " Source : " + er.Source)

            System.Windows.Forms.MessageBox.Show(ErrBuilder.ToString())
            ErrBuilder.Remove(0, ErrBuilder.Length)
        Next
    End Sub

    ''' <summary>
    ''' Applies XOR 64 to each character code, so calling it twice on a string returns the original.
    ''' For example, "A" (65) becomes 65 Xor 64 = 1. An empty input gives "".
    ''' </summary>
    Public Function kmConvertPwd(ByVal IPASSWORD As String) As String
        kmConvertPwd = ""
        If IPASSWORD.Length > 0 Then
            Dim Iindex As Integer
            For Iindex = 0 To IPASSWORD.Length - 1
                kmConvertPwd += Chr(Asc(IPASSWORD(Iindex)) Xor 64)
            Next
        End If
    End Function

    ''' <summary>
    ''' Turns a DBNull field into "" and any other value into its trimmed text, so callers get a
    ''' string without testing for null.
    ''' </summary>
    Public Function CheckNull_Nam(ByVal CheckRow As DataRow, ByVal Field As String) As String
        If CheckRow(Field) Is System.DBNull.Value Then
            Return ""
        Else
            Return Trim(CheckRow(Field))
        End If
    End Function

    ''' <summary>
    ''' Paints every enabled Label among the picture box's siblings onto grx and hides those labels,
    ''' so their text becomes part of the picture box image. Disabled labels are left alone.
    ''' </summary>
    Public Sub DrawLabelOnPictureBox(ByVal targetPB As PictureBox, ByVal grx As Graphics)
        For Each ctrl As Control In targetPB.Parent.Controls
            If TypeOf ctrl Is Label Then
                Dim lbl As Label = CType(ctrl, Label)
                If lbl.Enabled Then
                    ' The label is hidden even when its alignment is not one of the three handled
                    ' below, in which case nothing is drawn for it.
                    lbl.Visible = False
                    Dim rec As Rectangle = lbl.Bounds
                    ' Converts from parent coordinates to picture box coordinates: a label at
                    ' (50,30) over a picture box at (10,10) is drawn at (40,20).
                    rec.X = rec.X - targetPB.Location.X
                    rec.Y = rec.Y - targetPB.Location.Y
                    Dim brush As New SolidBrush(lbl.ForeColor)
                    If lbl.TextAlign = ContentAlignment.TopLeft Then
                        grx.DrawString(lbl.Text, lbl.Font, brush, CType(rec, RectangleF))
                    ElseIf lbl.TextAlign = ContentAlignment.TopCenter Then
                        Dim strMeasure As SizeF = grx.MeasureString(lbl.Text, lbl.Font)
                        ' Centers the measured text within the label's width: with width 100 and
                        ' text width 40, X = rec.X + 50 - 20 = rec.X + 30.
                        Dim X As Integer = rec.X + lbl.Width / 2 - CInt(strMeasure.Width) / 2
                        Dim newRec As New Rectangle(X, rec.Top, CInt(strMeasure.Width), CInt(strMeasure.Height))
                        grx.DrawString(lbl.Text, lbl.Font, brush, CType(newRec, RectangleF))
                    ElseIf lbl.TextAlign = ContentAlignment.TopRight Then
                        Dim strMeasure As SizeF = grx.MeasureString(lbl.Text, lbl.Font)
                        ' Right-aligns the text by placing its measured width against the label's
                        ' right edge.
                        Dim X As Integer = rec.Right - CInt(strMeasure.Width)
                        Dim newRec As New Rectangle(X, rec.Top, CInt(strMeasure.Width), CInt(strMeasure.Height))
                        grx.DrawString(lbl.Text, lbl.Font, brush, CType(newRec, RectangleF))
                    End If
                    brush.Dispose()
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Appends a line to a Unicode log file when logging is on. CrLf selects the layout: 1 writes a
    ''' blank line before the entry, 2 writes one after it, 4 leaves out the user id, and other
    ''' values add nothing.
    ''' </summary>
    Public Sub ralmevoPDA_log(ByVal str As String, ByVal CrLf As Integer)
        Dim LogData As String
        Dim U50_06 As String = "N"
        Try
            ' String_ReturnCe returns "" instead of throwing, so a missing U50 row also disables
            ' logging.
            U50_06 = String_ReturnCe("select U50_06 from U50 where 1=1 ")
        Catch ex As Exception
            U50_06 = "N"
        End Try
        If U50_06 <> "Y" Then
            Exit Sub
        End If

        Dim vLogSw As New System.IO.StreamWriter("\Program Files\fenleLor\cwmslog.txt", True, System.Text.Encoding.Unicode)
        ' Takes the user id from the main form's title by stripping the "使用者：" label and adding a
        ' trailing space.
        Dim vID As String = Form1.Text.Trim.Replace("使用者：", "").Trim & " "
        If CrLf = 4 Then vID = ""
        If CrLf = 1 Then vLogSw.Write(ControlChars.Cr & ControlChars.Lf)
        ' Writes a year/month/day header without zero padding only when the day changes. Storing
        ' the new date in loginDate means later calls on the same day skip the header.
        If Form1.loginDate.Text.Trim <> (Now.Year.ToString.Trim + "/" + Now.Month.ToString.Trim + "/" + Now.Day.ToString.Trim) Then
            vLogSw.Write(Now.Year.ToString.Trim + "/" + Now.Month.ToString.Trim + "/" + Now.Day.ToString.Trim + ControlChars.Cr + ControlChars.Lf)
            Form1.loginDate.Text = Now.Year.ToString.Trim + "/" + Now.Month.ToString.Trim + "/" + Now.Day.ToString.Trim
        End If
        LogData = ""
        ' Pads each time part to two digits, so 9:05:03 becomes "09:05:03".
        LogData += IIf(Now.Hour < 10, "0" + Now.Hour.ToString.Trim, Now.Hour.ToString.Trim) + ":"
        LogData += IIf(Now.Minute < 10, "0" + Now.Minute.ToString.Trim, Now.Minute.ToString.Trim) + ":"
        LogData += IIf(Now.Second < 10, "0" + Now.Second.ToString.Trim, Now.Second.ToString.Trim)
        vLogSw.Write(LogData & " " & vID & str & ControlChars.Cr & ControlChars.Lf)
        If CrLf = 2 Then vLogSw.Write(ControlChars.Cr & ControlChars.Lf)
        vLogSw.Close()
        vLogSw.Dispose()
    End Sub

    ''' <summary>
    ''' Every Compact method here uses this connection string, which points at the same database
    ''' file CreateU50 checks and creates.
    ''' </summary>
    Public Function ConnectStringCe() As String
        Return ("Data Source =\program files\fenleLor\cwmsmb.sdf; Password=YOUR_DB_PASSWORD ")
    End Function

    ''' <summary>
    ''' Builds the SQL Server connection string from the server in U50_01 and the catalog in U50_02.
    ''' An empty or unreadable U50 leaves both blank. The "1=1" filter takes whichever row comes
    ''' first; CreateU50 inserts only one.
    ''' </summary>
    Public Function ConnectString() As String
        Dim ServerName As String
        Dim DatabaseName As String
        Dim Con As String
        ServerName = DataModule.String_ReturnCe("select U50_01 from U50 where 1=1 ")
        DatabaseName = DataModule.String_ReturnCe("select U50_02 from U50 where 1=1 ")
        Con = "Data Source=" + ServerName + ";Initial Catalog=" + DatabaseName + ";Persist Security Info=True;User ID=sa;Password=YOUR_DB_PASSWORD"
        Return Con
    End Function
End Module
