' Part of the SQL Server stand-in: one client connection, speaking TDS 7.4 as SqlClient does
' (pre-login, login, SQL batches, sp_executesql calls, transaction requests, attention), with a
' database connection and a transaction of its own.

Friend Class Session
    Private Const PacketSize As Integer = 4096
    Private Shared ReadOnly Collation() As Byte = {&H4, &H4, &HD0, 0, 0}
    Private Shared ReadOnly Big5 As Encoding = Encoding.GetEncoding(950)

    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly db As SqlCeConnection
    Private transaction As Long = 0
    Private lastTransaction As Long = 0

    Public Sub New(ByVal client As TcpClient, ByVal database As String)
        Me.client = client
        stream = client.GetStream()
        db = New SqlCeConnection("Data Source=" & database)
    End Sub

    Public Sub Serve()
        Try
            db.Open()
            Do
                Dim type As Byte
                Dim reset As Boolean
                Dim payload() As Byte = ReadMessage(type, reset)
                If payload Is Nothing Then Exit Do
                ' A pooled connection taken again starts afresh.
                If reset AndAlso transaction <> 0 Then EndTransaction("ROLLBACK")
                Select Case type
                    Case &H12
                        ' Pre-login always answers that encryption is not supported (option value
                        ' 2), so the session never switches to TLS; SQL Server itself can offer
                        ' and require encryption at this step.
                        Send(PreloginReply())
                    Case &H10
                        ' Login is accepted without looking at the user name or password in the
                        ' login record, unlike SQL Server, which checks the credentials and
                        ' refuses a bad login with an error.
                        Send(LoginReply(payload))
                    Case &H1
                        Dim headers As Integer = BitConverter.ToInt32(payload, 0)
                        Send(Execute(Encoding.Unicode.GetString(payload, headers, payload.Length - headers), New List(Of SqlCeParameter), False))
                    Case &H3
                        Send(Rpc(payload))
                    Case &HE
                        Send(TransactionRequest(payload))
                    Case &H6
                        ' Attention only gets its acknowledgement (DONE status 0x20), since
                        ' requests here are answered one at a time and nothing is left running to
                        ' cancel; SQL Server stops the request in progress before acknowledging.
                        Send(Reply(Sub(w) Done(w, &HFD, &H20, 0)))
                End Select
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Finally
            ' Closing the database connection drops a transaction left open.
            db.Close()
            client.Close()
        End Try
    End Sub

#Region "Packets"
    ''' <summary>Joins the packets of one message; Nothing when the client has gone.</summary>
    Private Function ReadMessage(ByRef type As Byte, ByRef reset As Boolean) As Byte()
        Dim message As New MemoryStream
        Dim status As Byte
        reset = False
        Do
            Dim header() As Byte = ReadExact(8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            status = header(1)
            If (status And &H8) <> 0 Then reset = True
            Dim body() As Byte = ReadExact(header(2) * 256 + header(3) - 8)
            If body Is Nothing Then Return Nothing
            message.Write(body, 0, body.Length)
        Loop Until (status And &H1) <> 0
        Return message.ToArray()
    End Function

    Private Function ReadExact(ByVal count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(buffer, done, count - done)
            If n = 0 Then Return Nothing
            done += n
        End While
        Return buffer
    End Function

    ''' <summary>Sends a reply in packets of type 4, none over the packet size.</summary>
    Private Sub Send(ByVal payload() As Byte)
        Dim offset As Integer = 0
        Dim number As Byte = 1
        Do
            Dim size As Integer = Math.Min(PacketSize - 8, payload.Length - offset)
            Dim last As Boolean = offset + size >= payload.Length
            Dim packet(size + 7) As Byte
            packet(0) = &H4
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((size + 8) \ 256)
            packet(3) = CByte((size + 8) Mod 256)
            packet(6) = number
            Array.Copy(payload, offset, packet, 8, size)
            stream.Write(packet, 0, packet.Length)
            offset += size
            number = CByte((number + 1) Mod 256)
            If last Then Exit Do
        Loop
    End Sub

    Private Shared Function Reply(ByVal write As Action(Of BinaryWriter)) As Byte()
        Using buffer As New MemoryStream, w As New BinaryWriter(buffer)
            write(w)
            w.Flush()
            Return buffer.ToArray()
        End Using
    End Function
#End Region

#Region "Tokens"
    Private Shared Sub BVarChar(ByVal w As BinaryWriter, ByVal text As String)
        w.Write(CByte(text.Length))
        w.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Private Shared Sub Done(ByVal w As BinaryWriter, ByVal token As Byte, ByVal status As Integer, ByVal count As Long)
        w.Write(token)
        w.Write(CUShort(status))
        w.Write(CUShort(0))
        w.Write(count)
    End Sub

    Private Shared Sub EnvChange(ByVal w As BinaryWriter, ByVal type As Byte, ByVal newValue() As Byte, ByVal oldValue() As Byte)
        w.Write(CByte(&HE3))
        w.Write(CUShort(1 + newValue.Length + oldValue.Length))
        w.Write(type)
        w.Write(newValue)
        w.Write(oldValue)
    End Sub

    ''' <summary>A value with a one-byte length in front.</summary>
    Private Shared Function Counted(ByVal value() As Byte) As Byte()
        Dim result(value.Length) As Byte
        result(0) = CByte(value.Length)
        value.CopyTo(result, 1)
        Return result
    End Function

    Private Shared Function CountedText(ByVal text As String) As Byte()
        Dim result As Byte() = Counted(Encoding.Unicode.GetBytes(text))
        result(0) = CByte(text.Length)
        Return result
    End Function

    Private Shared Sub ErrorToken(ByVal w As BinaryWriter, ByVal message As String)
        Dim body() As Byte = Reply(Sub(b)
                                       b.Write(50000)
                                       b.Write(CByte(1))
                                       b.Write(CByte(16))
                                       b.Write(CUShort(message.Length))
                                       b.Write(Encoding.Unicode.GetBytes(message))
                                       BVarChar(b, "SqlServer")
                                       BVarChar(b, "")
                                       b.Write(1)
                                   End Sub)
        w.Write(CByte(&HAA))
        w.Write(CUShort(body.Length))
        w.Write(body)
    End Sub
#End Region

#Region "Pre-login and login"
    Private Shared Function PreloginReply() As Byte()
        ' Options: version, encryption (2: not supported), instance, thread id (empty), MARS.
        Dim options() As Byte = {0, 1, 2, 3, 4}
        Dim lengths() As Integer = {6, 1, 1, 0, 1}
        Return Reply(Sub(w)
                         Dim offset As Integer = options.Length * 5 + 1
                         For i As Integer = 0 To options.Length - 1
                             w.Write(options(i))
                             w.Write(CByte(offset \ 256))
                             w.Write(CByte(offset Mod 256))
                             w.Write(CByte(0))
                             w.Write(CByte(lengths(i)))
                             offset += lengths(i)
                         Next
                         w.Write(CByte(&HFF))
                         w.Write(New Byte() {11, 0, 0, 0, 0, 0})
                         w.Write(CByte(2))
                         w.Write(CByte(0))
                         w.Write(CByte(0))
                     End Sub)
    End Function

    Private Shared Function LoginReply(ByVal login() As Byte) As Byte()
        ' The database that the client names (Initial Catalog) is the one file this stand-in serves.
        Dim name As String = Encoding.Unicode.GetString(login, BitConverter.ToUInt16(login, 68), BitConverter.ToUInt16(login, 70) * 2)
        If name = "" Then name = "master"
        Return Reply(Sub(w)
                         Dim program As String = "SqlServer"
                         w.Write(CByte(&HAD))
                         w.Write(CUShort(1 + 4 + 1 + program.Length * 2 + 4))
                         w.Write(CByte(1))
                         w.Write(New Byte() {&H74, 0, 0, &H4})
                         BVarChar(w, program)
                         w.Write(New Byte() {11, 0, 0, 0})
                         EnvChange(w, 1, CountedText(name), CountedText("master"))
                         EnvChange(w, 7, Counted(Collation), New Byte() {0})
                         ' The packet size is fixed at 4096 and reported as both new and old
                         ' value, whatever the client asked for; SQL Server takes the packet size
                         ' the client requests in its login, within its limits.
                         EnvChange(w, 4, CountedText(PacketSize.ToString()), CountedText(PacketSize.ToString()))
                         Done(w, &HFD, 0, 0)
                     End Sub)
    End Function
#End Region

#Region "Transactions"
    ''' <summary>Begin (5), commit (7) and rollback (8) requests.</summary>
    Private Function TransactionRequest(ByVal payload() As Byte) As Byte()
        Dim request As Integer = BitConverter.ToUInt16(payload, BitConverter.ToInt32(payload, 0))
        Try
            Select Case request
                Case 5
                    RunLocal("BEGIN")
                    lastTransaction += 1
                    transaction = lastTransaction
                    Return Reply(Sub(w)
                                     EnvChange(w, 8, Counted(BitConverter.GetBytes(transaction)), New Byte() {0})
                                     Done(w, &HFD, 0, 0)
                                 End Sub)
                Case 7, 8
                    Dim ended As Long = transaction
                    EndTransaction(If(request = 7, "COMMIT", "ROLLBACK"))
                    Return Reply(Sub(w)
                                     EnvChange(w, CByte(If(request = 7, 9, 10)), New Byte() {0}, Counted(BitConverter.GetBytes(ended)))
                                     Done(w, &HFD, 0, 0)
                                 End Sub)
                Case Else
                    ' Only begin, commit and rollback are handled; other transaction manager
                    ' requests, such as saving or promoting a transaction, come back as an error,
                    ' whereas SQL Server handles them.
                    Throw New SqlCeException("transaction request " & request & " is not supported")
            End Select
        Catch ex As SqlCeException
            Return Reply(Sub(w)
                             ErrorToken(w, ex.Message)
                             Done(w, &HFD, &H2, 0)
                         End Sub)
        End Try
    End Function

    Private Sub EndTransaction(ByVal statement As String)
        transaction = 0
        RunLocal(statement)
    End Sub

    Private Sub RunLocal(ByVal statement As String)
        Using cmd As New SqlCeCommand(statement, db)
            cmd.ExecuteNonQuery()
        End Using
    End Sub
#End Region

#Region "Statements"
    ''' <summary>An sp_executesql call: the statement, its declarations, then one parameter per declared name.</summary>
    Private Function Rpc(ByVal payload() As Byte) As Byte()
        Dim pos As Integer = BitConverter.ToInt32(payload, 0)
        Dim nameLength As Integer = BitConverter.ToUInt16(payload, pos)
        pos += 2
        Dim procedure As String
        If nameLength = &HFFFF Then
            procedure = If(BitConverter.ToUInt16(payload, pos) = 10, "sp_executesql", "#" & BitConverter.ToUInt16(payload, pos))
            pos += 2
        Else
            procedure = Encoding.Unicode.GetString(payload, pos, nameLength * 2)
            pos += nameLength * 2
        End If
        pos += 2
        Dim values As New List(Of SqlCeParameter)
        While pos < payload.Length
            Dim name As String = Encoding.Unicode.GetString(payload, pos + 1, payload(pos) * 2)
            pos += 1 + payload(pos) * 2 + 1
            values.Add(New SqlCeParameter(name, ReadValue(payload, pos)))
        End While
        ' Only sp_executesql runs; any other procedure, by name or by id, is answered with an
        ' error, while SQL Server runs other system and user stored procedures through the same
        ' request.
        If Not procedure.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse values.Count < 1 Then
            Return Reply(Sub(w)
                             ErrorToken(w, "procedure " & procedure & " is not supported")
                             Done(w, &HFE, &H2, 0)
                         End Sub)
        End If
        Return Execute(CStr(values(0).Value), values.Skip(2).ToList(), True)
    End Function

    ''' <summary>Reads a parameter's TYPE_INFO and value.</summary>
    Private Shared Function ReadValue(ByVal b() As Byte, ByRef pos As Integer) As Object
        Dim type As Byte = b(pos)
        pos += 1
        Select Case type
            Case &HE7, &HA7, &HEF, &HAF
                Dim maxLength As Integer = BitConverter.ToUInt16(b, pos)
                pos += 2 + 5
                Dim bytes As New MemoryStream
                If maxLength = &HFFFF Then
                    ' PLP: a total length, then chunks until one of length 0.
                    Dim total As Long = BitConverter.ToInt64(b, pos)
                    pos += 8
                    If total = -1 Then Return DBNull.Value
                    Do
                        Dim chunk As Integer = BitConverter.ToInt32(b, pos)
                        pos += 4
                        If chunk = 0 Then Exit Do
                        bytes.Write(b, pos, chunk)
                        pos += chunk
                    Loop
                Else
                    Dim length As Integer = BitConverter.ToUInt16(b, pos)
                    pos += 2
                    If length = &HFFFF Then Return DBNull.Value
                    bytes.Write(b, pos, length)
                    pos += length
                End If
                Return If(type = &HE7 OrElse type = &HEF, Encoding.Unicode, Big5).GetString(bytes.ToArray())
            Case &H26, &H68, &H6D, &H6F
                pos += 1
                Dim length As Integer = b(pos)
                pos += 1
                Dim at As Integer = pos
                pos += length
                If length = 0 Then Return DBNull.Value
                Select Case type
                    Case &H6F
                        If length = 4 Then Return New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, at)).AddMinutes(BitConverter.ToUInt16(b, at + 2))
                        Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(b, at)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, at + 4) * 10 / 3))
                    Case &H6D
                        Return If(length = 4, CDbl(BitConverter.ToSingle(b, at)), BitConverter.ToDouble(b, at))
                    Case &H68
                        Return b(at) <> 0
                    Case Else
                        Select Case length
                            Case 1 : Return CInt(b(at))
                            Case 2 : Return CInt(BitConverter.ToInt16(b, at))
                            Case 4 : Return BitConverter.ToInt32(b, at)
                            Case Else : Return BitConverter.ToInt64(b, at)
                        End Select
                End Select
            Case &H6A, &H6C
                Dim scale As Byte = b(pos + 2)
                pos += 3
                Dim length As Integer = b(pos)
                pos += 1
                Dim at As Integer = pos
                pos += length
                If length = 0 Then Return DBNull.Value
                Dim magnitude(15) As Byte
                Array.Copy(b, at + 1, magnitude, 0, Math.Min(16, length - 1))
                Return New Decimal(BitConverter.ToInt32(magnitude, 0), BitConverter.ToInt32(magnitude, 4), BitConverter.ToInt32(magnitude, 8), b(at) = 0, scale)
            Case Else
                Throw New NotSupportedException("parameter type " & type.ToString("X2"))
        End Select
    End Function

    ''' <summary>Runs one statement; a select sends its rows, any other statement its row count; a failure comes back as an error token.</summary>
    Private Function Execute(ByVal sql As String, ByVal values As List(Of SqlCeParameter), ByVal rpc As Boolean) As Byte()
        Try
            Dim result As Byte()
            Using cmd As New SqlCeCommand(sql, db)
                cmd.Parameters.AddRange(values)
                ' Rows come back only when the text starts with select, so a query beginning
                ' otherwise (with WITH, say) is run as a non-query; SQL Server returns rows for
                ' any statement that produces them.
                If Regex.IsMatch(sql, "^\s*select\b", RegexOptions.IgnoreCase) Then
                    Using reader As SqlCeDataReader = cmd.ExecuteReader()
                        result = Rows(reader, rpc)
                    End Using
                Else
                    Dim count As Integer = cmd.ExecuteNonQuery()
                    result = Reply(Sub(w) Finish(w, rpc, count))
                End If
            End Using
            Return result
        Catch ex As Exception
            Return Reply(Sub(w)
                             ErrorToken(w, ex.Message)
                             Done(w, CByte(If(rpc, &HFE, &HFD)), &H2, 0)
                         End Sub)
        End Try
    End Function

    Private Shared Sub Finish(ByVal w As BinaryWriter, ByVal rpc As Boolean, ByVal count As Long)
        If rpc Then
            Done(w, &HFF, &H10, count)
            w.Write(CByte(&H79))
            w.Write(0)
            Done(w, &HFE, 0, 0)
        Else
            Done(w, &HFD, &H10, count)
        End If
    End Sub

    ''' <summary>
    ''' Columns are typed by the tables' declared types, computed ones by their values; text goes as
    ''' nvarchar, whole numbers as int or bigint, decimals with the declared scale, dates as datetime.
    ''' </summary>
    Private Shared Function Rows(ByVal reader As SqlCeDataReader, ByVal rpc As Boolean) As Byte()
        Dim data As New List(Of Object())
        While reader.Read()
            Dim row(reader.FieldCount - 1) As Object
            For i As Integer = 0 To reader.FieldCount - 1
                row(i) = reader(i)
            Next
            data.Add(row)
        End While
        Dim types(reader.FieldCount - 1) As Type
        Dim scales(reader.FieldCount - 1) As Byte
        For i As Integer = 0 To reader.FieldCount - 1
            Dim column As Integer = i
            Dim declared As String = reader.GetDataTypeName(i)
            If declared <> "" Then
                types(i) = reader.GetFieldType(i)
            Else
                Dim first As Object = data.Select(Function(r) r(column)).FirstOrDefault(Function(v) Not IsDBNull(v))
                types(i) = If(first Is Nothing, GetType(String), first.GetType())
            End If
            Dim scale As Match = Regex.Match(declared, ",\s*(\d+)\s*\)")
            scales(i) = CByte(If(scale.Success, CInt(scale.Groups(1).Value), 2))
        Next
        Return Reply(Sub(w)
                         w.Write(CByte(&H81))
                         w.Write(CUShort(types.Length))
                         For i As Integer = 0 To types.Length - 1
                             w.Write(0)
                             w.Write(CUShort(1))
                             Select Case Type.GetTypeCode(types(i))
                                 ' Boolean columns go out as a four-byte int, not as the bit type
                                 ' SQL Server uses for them.
                                 Case TypeCode.Int16, TypeCode.Int32, TypeCode.Byte, TypeCode.Boolean
                                     w.Write(New Byte() {&H26, 4})
                                 Case TypeCode.Int64
                                     w.Write(New Byte() {&H26, 8})
                                 Case TypeCode.Double, TypeCode.Single
                                     w.Write(New Byte() {&H6D, 8})
                                 Case TypeCode.Decimal
                                     ' Decimal columns are always described with precision 38 and
                                     ' the declared scale (2 when none is declared), not with the
                                     ' column's own precision as SQL Server gives it.
                                     w.Write(New Byte() {&H6A, 17, 38, scales(i)})
                                 Case TypeCode.DateTime
                                     w.Write(New Byte() {&H6F, 8})
                                 Case Else
                                     w.Write(CByte(&HE7))
                                     w.Write(CUShort(8000))
                                     w.Write(Collation)
                             End Select
                             BVarChar(w, reader.GetName(i))
                         Next
                         For Each row As Object() In data
                             w.Write(CByte(&HD1))
                             For i As Integer = 0 To types.Length - 1
                                 WriteValue(w, types(i), scales(i), row(i))
                             Next
                         Next
                         Finish(w, rpc, data.Count)
                     End Sub)
    End Function

    Private Shared Sub WriteValue(ByVal w As BinaryWriter, ByVal columnType As Type, ByVal scale As Byte, ByVal value As Object)
        Dim code As TypeCode = Type.GetTypeCode(columnType)
        If IsDBNull(value) Then
            If code = TypeCode.String OrElse code = TypeCode.Object Then w.Write(CUShort(&HFFFF)) Else w.Write(CByte(0))
            Exit Sub
        End If
        Select Case code
            Case TypeCode.Int16, TypeCode.Int32, TypeCode.Byte, TypeCode.Boolean
                w.Write(CByte(4))
                w.Write(Convert.ToInt32(value, CultureInfo.InvariantCulture))
            Case TypeCode.Int64
                w.Write(CByte(8))
                w.Write(Convert.ToInt64(value, CultureInfo.InvariantCulture))
            Case TypeCode.Double, TypeCode.Single
                w.Write(CByte(8))
                w.Write(Convert.ToDouble(value, CultureInfo.InvariantCulture))
            Case TypeCode.Decimal
                Dim number As Decimal = Math.Round(Convert.ToDecimal(value, CultureInfo.InvariantCulture), scale)
                Dim bits() As Integer = Decimal.GetBits(Decimal.Truncate(Math.Abs(number) * CDec(Math.Pow(10, scale))))
                w.Write(CByte(17))
                w.Write(CByte(If(number < 0, 0, 1)))
                w.Write(bits(0))
                w.Write(bits(1))
                w.Write(bits(2))
                w.Write(0)
            Case TypeCode.DateTime
                Dim moment As Date = CDate(value)
                w.Write(CByte(8))
                w.Write((moment.Date - New Date(1900, 1, 1)).Days)
                w.Write(CUInt(Math.Round(moment.TimeOfDay.TotalMilliseconds * 3 / 10)))
            Case Else
                Dim bytes() As Byte = Encoding.Unicode.GetBytes(Convert.ToString(value, CultureInfo.InvariantCulture))
                w.Write(CUShort(Math.Min(bytes.Length, 8000)))
                w.Write(bytes, 0, Math.Min(bytes.Length, 8000))
        End Select
    End Sub
#End Region
End Class
