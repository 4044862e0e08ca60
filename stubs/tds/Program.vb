' SQL Server stand-in: SQL Server can't be had here. This listens on 127.0.0.1:1433, speaks the part of
' the TDS protocol that Mono's SqlClient uses, and hands every statement to MariaDB (sql_mode MSSQL).
' Usage: tds "<MariaDB connection string with Database>" <schema.sql>
Module Program
    Dim MariaDb As String
    ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}

    Sub Main(args As String())
        MariaDb = args(0)
        CreateDatabase(File.ReadAllText(args(1)))
        Dim listener As New TcpListener(IPAddress.Loopback, 1433)
        listener.Start()
        Do
            Dim client = listener.AcceptTcpClient()
            Call New Threading.Thread(Sub() Serve(client)).Start()
        Loop
    End Sub

    ' Creates the database from the schema when it is missing; the schema's T-SQL that MariaDB lacks is translated.
    Sub CreateDatabase(schema As String)
        Dim b As New MySqlConnectionStringBuilder(MariaDb)
        Dim name = b.Database
        b.Database = ""
        Using db As New MySqlConnection(b.ConnectionString)
            db.Open()
            Dim find As New MySqlCommand("SHOW DATABASES LIKE @name", db)
            find.Parameters.AddWithValue("@name", name)
            If find.ExecuteScalar() IsNot Nothing Then Return
            schema = Regex.Replace(schema, "IDENTITY\s*\(\s*1\s*,\s*1\s*\)", "AUTO_INCREMENT", RegexOptions.IgnoreCase)
            schema = Regex.Replace(schema, "\bbit\b", "tinyint(1)", RegexOptions.IgnoreCase)
            Call New MySqlCommand($"CREATE DATABASE {name} CHARACTER SET utf8mb4; USE {name}; SET sql_mode='MSSQL'; {schema}", db).ExecuteNonQuery()
        End Using
    End Sub

    Sub Serve(client As TcpClient)
        Using net = client.GetStream(), db As New MySqlConnection(MariaDb)
            db.Open()
            Call New MySqlCommand("SET sql_mode='MSSQL'", db).ExecuteNonQuery()
            Do
                Dim type As Byte
                Dim request = Receive(net, type)
                If request Is Nothing Then Exit Do
                Dim o As New BinaryWriter(New MemoryStream())
                Select Case type
                    Case &H12 ' PRELOGIN: encryption not supported
                        o.Write(New Byte() {1, 0, 6, 0, 1, &HFF, 2})
                    Case &H10 ' LOGIN7
                        ' Any LOGIN7 gets a successful reply without the user name or password in
                        ' it being read, whereas SQL Server checks them and refuses a wrong login.
                        o.Write(CByte(&HE3)) : o.Write(CUShort(8)) : o.Write(CByte(7)) : o.Write(CByte(5)) : o.Write(Collation) : o.Write(CByte(0))
                        Dim name = Encoding.Unicode.GetBytes("SQL Server")
                        o.Write(CByte(&HAD)) : o.Write(CUShort(10 + name.Length)) : o.Write(New Byte() {1, &H74, 0, 0, 4}) : o.Write(CByte(name.Length \ 2))
                        o.Write(name) : o.Write(New Byte() {10, 0, 0, 0})
                        Done(o, 0, 0)
                    Case 1 ' SQL batch
                        Dim skip = BitConverter.ToInt32(request, 0)
                        Execute(db, Encoding.Unicode.GetString(request, skip, request.Length - skip), New MySqlParameter() {}, o)
                    Case 3 ' RPC: sp_executesql with the statement, its declarations, then the values
                        Dim r As New BinaryReader(New MemoryStream(request))
                        ' The procedure named in the RPC request is never read, so every RPC runs
                        ' as sp_executesql, with its first parameter as the statement and the
                        ' second (the declarations) skipped; SQL Server runs whichever procedure
                        ' is named.
                        r.BaseStream.Position = r.ReadInt32() + 6
                        Dim values As New List(Of MySqlParameter)
                        While r.BaseStream.Position < request.Length
                            values.Add(New MySqlParameter(Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2)), ReadValue(r)))
                        End While
                        Execute(db, values(0).Value, values.Skip(2).ToArray(), o)
                End Select
                Send(net, o)
            Loop
        End Using
        client.Close()
    End Sub

    ' Reads a parameter's status byte, type info and value: NVARCHAR / NCHAR and INTN, as the pages send them.
    Function ReadValue(r As BinaryReader) As Object
        r.ReadByte()
        Dim type = r.ReadByte()
        Select Case type
            Case &HE7, &HEF
                r.ReadBytes(7)
                Dim length = r.ReadUInt16()
                Return If(length = &HFFFF, DBNull.Value, Encoding.Unicode.GetString(r.ReadBytes(length)))
            Case &H26
                r.ReadByte()
                Return If(r.ReadByte() = 0, DBNull.Value, CObj(r.ReadInt32()))
        End Select
        Throw New NotSupportedException("parameter type " & type)
    End Function

    Function Receive(net As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not Fill(net, header) Then Return Nothing
            type = header(0)
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            If Not Fill(net, body) Then Return Nothing
            message.Write(body)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Function Fill(net As Stream, buffer As Byte()) As Boolean
        Try
            net.ReadExactly(buffer)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' Sends a reply (type 4) in packets of at most 4096 bytes.
    Sub Send(net As Stream, o As BinaryWriter)
        Dim data = CType(o.BaseStream, MemoryStream).ToArray()
        Dim at = 0
        Do
            Dim n = Math.Min(4088, data.Length - at)
            Dim length = n + 8
            net.Write(New Byte() {4, If(at + n = data.Length, 1, 0), length >> 8, length And 255, 0, 0, 1, 0})
            net.Write(data, at, n)
            at += n
        Loop While at < data.Length
    End Sub

    Sub Done(o As BinaryWriter, status As UShort, count As Long)
        o.Write(CByte(&HFD)) : o.Write(status) : o.Write(CUShort(0)) : o.Write(count)
    End Sub

    ' The TDS type a column is sent as.
    Function TdsType(t As Type) As Byte
        Select Case Type.GetTypeCode(t)
            Case TypeCode.Boolean : Return &H68
            ' Every integer type is sent as an 8-byte integer and decimal as an 8-byte float,
            ' where SQL Server sends int at 4 bytes and decimal as its own exact type.
            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64 : Return &H26
            Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal : Return &H6D
            Case TypeCode.DateTime : Return &H6F
        End Select
        Return &HE7
    End Function

    Sub Execute(db As MySqlConnection, sql As String, values As MySqlParameter(), o As BinaryWriter)
        Try
            Using cmd As New MySqlCommand(sql, db)
                cmd.Parameters.AddRange(values)
                Using r = cmd.ExecuteReader()
                    Do
                        If r.FieldCount > 0 Then
                            Dim types(r.FieldCount - 1) As Byte
                            o.Write(CByte(&H81)) : o.Write(CUShort(r.FieldCount))
                            For i = 0 To r.FieldCount - 1
                                types(i) = TdsType(r.GetFieldType(i))
                                o.Write(0) : o.Write(CUShort(9)) : o.Write(types(i))
                                Select Case types(i)
                                    Case &HE7 : o.Write(CUShort(8000)) : o.Write(Collation)
                                    Case &H68 : o.Write(CByte(1))
                                    Case Else : o.Write(CByte(8))
                                End Select
                                Dim name = r.GetName(i)
                                o.Write(CByte(name.Length)) : o.Write(Encoding.Unicode.GetBytes(name))
                            Next
                            Dim rows = 0
                            While r.Read()
                                o.Write(CByte(&HD1))
                                For i = 0 To r.FieldCount - 1
                                    WriteValue(o, types(i), r.GetValue(i))
                                Next
                                rows += 1
                            End While
                            Done(o, &H11, rows)
                        End If
                    Loop While r.NextResult()
                    Done(o, &H10, Math.Max(r.RecordsAffected, 0))
                End Using
            End Using
        Catch ex As Exception
            o.BaseStream.SetLength(0)
            Dim text = Encoding.Unicode.GetBytes(ex.Message)
            o.Write(CByte(&HAA)) : o.Write(CUShort(14 + text.Length))
            ' The error number is MariaDB's own, or 50000 for other exceptions, so it differs from
            ' what SQL Server reports for the same failure.
            o.Write(If(TypeOf ex Is MySqlException, CType(ex, MySqlException).Number, 50000))
            o.Write(CByte(1)) : o.Write(CByte(16)) : o.Write(CUShort(ex.Message.Length)) : o.Write(text)
            o.Write(CByte(0)) : o.Write(CByte(0)) : o.Write(0)
            Done(o, 2, 0)
        End Try
    End Sub

    Sub WriteValue(o As BinaryWriter, type As Byte, value As Object)
        If IsDBNull(value) Then
            If type = &HE7 Then o.Write(CUShort(&HFFFF)) Else o.Write(CByte(0))
            Return
        End If
        Select Case type
            Case &H68 : o.Write(CByte(1)) : o.Write(CBool(value))
            Case &H26 : o.Write(CByte(8)) : o.Write(Convert.ToInt64(value))
            Case &H6D : o.Write(CByte(8)) : o.Write(Convert.ToDouble(value))
            Case &H6F
                Dim d As DateTime = value
                o.Write(CByte(8)) : o.Write((d.Date - #1/1/1900#).Days) : o.Write(CUInt(d.TimeOfDay.TotalMilliseconds * 0.3))
            Case Else
                Dim text = Encoding.Unicode.GetBytes(value.ToString())
                o.Write(CUShort(text.Length)) : o.Write(text)
        End Select
    End Sub

End Module
