' Stand-in for System.Data.SqlServerCe (SQL Server Compact): commands, their parameters, the reader
' and the data adapter. Statements go through TSql.ToSqlite; a failing one raises SqlCeException.

Public Class SqlCeCommand
    Implements IDisposable

    Public Property CommandText As String
    Public Property Connection As SqlCeConnection
    Public ReadOnly Property Parameters As New SqlCeParameterCollection

    Public Sub New()
        Me.New("", Nothing)
    End Sub

    Public Sub New(ByVal commandText As String, ByVal connection As SqlCeConnection)
        Me.CommandText = commandText
        Me.Connection = connection
    End Sub

    Public Function ExecuteNonQuery() As Integer
        Using cmd As SqliteCommand = Prepare()
            Try
                Return cmd.ExecuteNonQuery()
            Catch ex As SqliteException
                Throw New SqlCeException(ex.Message)
            End Try
        End Using
    End Function

    Public Function ExecuteReader() As SqlCeDataReader
        Dim cmd As SqliteCommand = Prepare()
        Try
            Return New SqlCeDataReader(cmd, cmd.ExecuteReader())
        Catch ex As SqliteException
            cmd.Dispose()
            Throw New SqlCeException(ex.Message)
        End Try
    End Function

    Public Function ExecuteScalar() As Object
        Using reader As SqlCeDataReader = ExecuteReader()
            If reader.Read() Then Return reader(0)
            Return Nothing
        End Using
    End Function

    Private Function Prepare() As SqliteCommand
        If Connection Is Nothing OrElse Connection.Inner Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
        Dim cmd As SqliteCommand = Connection.Inner.CreateCommand()
        cmd.CommandText = TSql.ToSqlite(CommandText)
        For Each p As SqlCeParameter In Parameters
            Dim value As Object = p.Value
            If value Is Nothing Then value = DBNull.Value
            If TypeOf value Is Date Then value = CDate(value).ToString(TSql.StoredDate, CultureInfo.InvariantCulture)
            ' The parameter's SqlDbType is ignored: values are bound by their .NET type, and dates
            ' as text in TSql.StoredDate; SQL Server Compact converts each value to the
            ' parameter's declared SqlDbType.
            cmd.Parameters.Add(New SqliteParameter(p.ParameterName, value))
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Dispose has an empty body here, while the SqlCeCommand of SQL Server Compact releases its
    ''' resources on Dispose.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class SqlCeParameter
    Public Property ParameterName As String
    Public Property SqlDbType As SqlDbType = SqlDbType.NVarChar
    Public Property Value As Object

    Public Sub New(ByVal parameterName As String, ByVal value As Object)
        Me.ParameterName = parameterName
        Me.Value = value
    End Sub
End Class

Public Class SqlCeParameterCollection
    Inherits List(Of SqlCeParameter)

    Public Overloads Function Add(ByVal parameterName As String, ByVal type As SqlDbType) As SqlCeParameter
        Dim p As New SqlCeParameter(parameterName, Nothing) With {.SqlDbType = type}
        Add(p)
        Return p
    End Function
End Class

''' <summary>Dates come back as Date and decimal columns as Decimal, whatever text SQLite holds for them.</summary>
Public Class SqlCeDataReader
    Implements IDisposable

    Private ReadOnly cmd As SqliteCommand
    Private ReadOnly inner As SqliteDataReader

    Friend Sub New(ByVal cmd As SqliteCommand, ByVal inner As SqliteDataReader)
        Me.cmd = cmd
        Me.inner = inner
    End Sub

    Public Function Read() As Boolean
        Try
            Return inner.Read()
        Catch ex As SqliteException
            Throw New SqlCeException(ex.Message)
        End Try
    End Function

    Public ReadOnly Property FieldCount As Integer
        Get
            Return inner.FieldCount
        End Get
    End Property

    Public Function GetName(ByVal i As Integer) As String
        Return inner.GetName(i)
    End Function

    ''' <summary>The type the column was declared with, or "" for a computed one.</summary>
    Public Function GetDataTypeName(ByVal i As Integer) As String
        Return inner.GetDataTypeName(i)
    End Function

    Public Function GetFieldType(ByVal i As Integer) As Type
        Dim declared As String = inner.GetDataTypeName(i).ToLowerInvariant()
        If declared.StartsWith("datetime") Then Return GetType(Date)
        If declared.StartsWith("dec") Then Return GetType(Decimal)
        Return If(inner.GetFieldType(i), GetType(Object))
    End Function

    Default Public ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            If inner.IsDBNull(i) Then Return DBNull.Value
            Dim declared As String = inner.GetDataTypeName(i).ToLowerInvariant()
            If declared.StartsWith("datetime") Then Return Date.Parse(inner.GetString(i), CultureInfo.InvariantCulture)
            If declared.StartsWith("dec") Then Return Convert.ToDecimal(inner.GetValue(i), CultureInfo.InvariantCulture)
            Return inner.GetValue(i)
        End Get
    End Property

    Public Sub Close()
        inner.Close()
        cmd.Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub
End Class

Public Class SqlCeDataAdapter
    Public Property SelectCommand As SqlCeCommand

    Public Sub New(ByVal selectCommand As SqlCeCommand)
        Me.SelectCommand = selectCommand
    End Sub

    Public Sub New(ByVal selectCommandText As String, ByVal connection As SqlCeConnection)
        Me.New(New SqlCeCommand(selectCommandText, connection))
    End Sub

    ''' <summary>Adds the rows to the named table, making the table and any missing column first.</summary>
    Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
        Dim table As DataTable = dataSet.Tables(srcTable)
        If table Is Nothing Then table = dataSet.Tables.Add(srcTable)
        Dim count As Integer = 0
        Using reader As SqlCeDataReader = SelectCommand.ExecuteReader()
            For i As Integer = 0 To reader.FieldCount - 1
                If Not table.Columns.Contains(reader.GetName(i)) Then table.Columns.Add(reader.GetName(i), reader.GetFieldType(i))
            Next
            While reader.Read()
                Dim row As DataRow = table.NewRow()
                For i As Integer = 0 To reader.FieldCount - 1
                    row(reader.GetName(i)) = reader(i)
                Next
                table.Rows.Add(row)
                count += 1
            End While
        End Using
        table.AcceptChanges()
        Return count
    End Function
End Class
