' Part of the stand-in for System.Data.SqlServerCe (SQL Server Compact): carries the program's T-SQL
' to SQLite. The SQL Server stand-in (stubs/SqlServer) runs its statements through it as well.

Public Module TSql
    ''' <summary>How date values are kept in SQLite: text that sorts by time.</summary>
    Public Const StoredDate As String = "yyyy-MM-dd HH:mm:ss.fff"

    Private registered As Boolean = False

    ''' <summary>
    ''' insert and delete without INTO and FROM, isnull, getdate, right, convert with styles 111 and
    ''' 120, + beside a quoted string, and index names that repeat across tables.
    ''' </summary>
    Public Function ToSqlite(ByVal sql As String) As String
        ' Quoted strings are set aside, so the rules below see only the statement's own words.
        Dim literals As New List(Of String)
        Dim code As String = Regex.Replace(sql, "'(?:[^']|'')*'", Function(m As Match)
                                                                        literals.Add(m.Value)
                                                                        Return ChrW(1) & (literals.Count - 1).ToString() & ChrW(2)
                                                                    End Function)
        code = Regex.Replace(code, "\x02\s*\+", ChrW(2) & " ||")
        code = Regex.Replace(code, "\+(\s*\x01)", "||$1")
        code = Regex.Replace(code, "^\s*insert\s+(?!into\b)", "insert into ", RegexOptions.IgnoreCase)
        code = Regex.Replace(code, "^\s*delete\s+(?!from\b)", "delete from ", RegexOptions.IgnoreCase)
        code = Regex.Replace(code, "^\s*create\s+(unique\s+)?index\s+(\w+)\s+on\s+(\w+)", "create $1index $3_$2 on $3", RegexOptions.IgnoreCase)
        code = Regex.Replace(code, "\bisnull\s*\(", "ifnull(", RegexOptions.IgnoreCase)
        code = Regex.Replace(code, "\bgetdate\s*\(\s*\)", "tsql_getdate()", RegexOptions.IgnoreCase)
        code = Regex.Replace(code, "\bright\s*\(", "tsql_right(", RegexOptions.IgnoreCase)
        code = Regex.Replace(code, "\bconvert\s*\(\s*(\w+(?:\s*\(\s*\d+\s*\))?)\s*,", "tsql_convert('$1',", RegexOptions.IgnoreCase)
        Return Regex.Replace(code, "\x01(\d+)\x02", Function(m As Match) literals(CInt(m.Groups(1).Value)))
    End Function

    Friend Sub Register()
        If registered Then Exit Sub
        SqliteFunction.RegisterFunction(GetType(GetDateFunction))
        SqliteFunction.RegisterFunction(GetType(RightFunction))
        SqliteFunction.RegisterFunction(GetType(ConvertFunction))
        registered = True
    End Sub

    <SqliteFunction(Name:="tsql_getdate", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Friend Class GetDateFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Return Now.ToString(StoredDate, CultureInfo.InvariantCulture)
        End Function
    End Class

    <SqliteFunction(Name:="tsql_right", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class RightFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If IsDBNull(args(0)) Then Return DBNull.Value
            Dim text As String = Convert.ToString(args(0), CultureInfo.InvariantCulture)
            Return text.Substring(Math.Max(0, text.Length - Convert.ToInt32(args(1))))
        End Function
    End Class

    ''' <summary>convert(type, value, style): dates as yyyy/mm/dd (111) or yyyy-mm-dd hh:mi:ss (120), cut to the type's length.</summary>
    <SqliteFunction(Name:="tsql_convert", Arguments:=3, FuncType:=FunctionType.Scalar)>
    Friend Class ConvertFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If IsDBNull(args(1)) Then Return DBNull.Value
            Dim text As String = Convert.ToString(args(1), CultureInfo.InvariantCulture)
            Dim value As Date
            If Regex.IsMatch(text, "^\d{4}[-/]\d{1,2}[-/]\d{1,2}") AndAlso Date.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, value) Then
                Select Case Convert.ToInt32(args(2))
                    Case 111
                        text = value.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
                    Case 120
                        text = value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                End Select
            End If
            ' Without a length, SQL Server's character types hold 30.
            Dim size As Match = Regex.Match(CStr(args(0)), "\((\d+)\)")
            Dim length As Integer = If(size.Success, CInt(size.Groups(1).Value), 30)
            Return If(text.Length > length, text.Substring(0, length), text)
        End Function
    End Class
End Module
