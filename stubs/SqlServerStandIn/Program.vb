' A stand-in for the SQL Server the application's code expects: it speaks TDS to the
' application's SqlClient on 127.0.0.1:1433 and hands every statement to PostgreSQL (connection
' string in FV_PG). One PostgreSQL connection and one thread per client connection.
' This file: the listener and a client's conversation (PRELOGIN, LOGIN7, SQL batch, RPC).
Imports System.Data
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Npgsql
Imports NpgsqlTypes

''' <summary>
''' Accepts loopback connections without end and gives each one to a ClientSession on a background
''' thread. The session answers PRELOGIN and LOGIN7 itself. For SQL batches and RPCs it first opens
''' its PostgreSQL connection if needed, translates the T-SQL text with TSql.Translate and runs the
''' resulting statements through RunStatements. It then sends back the tokens that a TdsWriter
''' collected.
''' </summary>
Module Program
    Public PgConnectionString As String
    Public Trace As Boolean

    Sub Main()
        PgConnectionString = Environment.GetEnvironmentVariable("FV_PG")
        If String.IsNullOrEmpty(PgConnectionString) Then
            PgConnectionString = "Host=127.0.0.1;Port=5433;Username=postgres;Database=fuerzaventa"
        End If
        ' one PostgreSQL session per client connection, closed with it (SqlClient pools on its side)
        PgConnectionString = New NpgsqlConnectionStringBuilder(PgConnectionString) With {.Pooling = False}.ConnectionString
        Trace = Environment.GetEnvironmentVariable("FV_TDS_TRACE") = "1"

        Dim listener As New TcpListener(IPAddress.Loopback, 1433)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:1433")
        Do
            Dim client = listener.AcceptTcpClient()
            Dim session As New ClientSession(client)
            Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    Public Sub Log(message As String)
        Console.Error.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff") & " " & message)
    End Sub
End Module

''' <summary>A T-SQL error raised by the stand-in itself (sent back as an ERROR token).</summary>
Friend Class StandInException
    Inherits Exception

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class

Friend Class RpcParameter
    Public Name As String
    Public Value As Object     ' text, Byte() or DBNull.Value
    Public IsDefault As Boolean
End Class

Friend Class ClientSession
    Private Const ProcIdExecuteSql As Integer = 10

    Private ReadOnly _client As TcpClient
    Private ReadOnly _channel As TdsChannel
    Private _pg As NpgsqlConnection
    Private _database As String = "master"

    Public Sub New(client As TcpClient)
        _client = client
        _client.NoDelay = True
        _channel = New TdsChannel(client.GetStream())
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim message = _channel.Receive(type)
                If message Is Nothing Then Exit Do
                Select Case type
                    Case PktPrelogin : _channel.Send(PktReply, PreloginReply())
                    Case PktLogin7 : Login(message)
                    Case PktSqlBatch : SqlBatch(message)
                    Case PktRpc : Rpc(message)
                    Case PktAttention
                        Dim w As New TdsWriter()
                        w.Done(TokDone, DoneAttn, 0, 0)
                        _channel.Send(PktReply, w.ToArray())
                    Case Else
                        Dim w As New TdsWriter()
                        ' A transaction manager request (TDS message type 14) ends up here and
                        ' gets an error, whereas SQL Server carries it out. SqlClient sends that
                        ' request for BeginTransaction, Commit and Rollback.
                        w.Error(50000, 16, "TDS message type " & type & " is not supported by the stand-in.")
                        w.Done(TokDone, DoneError, 0, 0)
                        _channel.Send(PktReply, w.ToArray())
                End Select
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As Exception
            Log("client connection ended: " & ex.ToString())
        Finally
            If _pg IsNot Nothing Then _pg.Dispose()
            _client.Dispose()
        End Try
    End Sub

    ''' <summary>VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS (off).</summary>
    Private Shared Function PreloginReply() As Byte()
        Dim options As (Id As Byte, Data As Byte())() = {
            (CByte(0), New Byte() {11, 0, &HC, &H38, 0, 0}),
            (CByte(1), New Byte() {2}),
            (CByte(2), New Byte() {0}),
            (CByte(3), New Byte() {0, 0, 0, 0}),
            (CByte(4), New Byte() {0})}
        Dim w As New TdsWriter()
        Dim offset = options.Length * 5 + 1
        For Each o In options
            w.U8(o.Id)
            w.U8(offset >> 8) : w.U8(offset)
            w.U8(o.Data.Length >> 8) : w.U8(o.Data.Length)
            offset += o.Data.Length
        Next
        w.U8(&HFF)
        For Each o In options
            w.Bytes(o.Data)
        Next
        Return w.ToArray()
    End Function

    ''' <summary>Any credentials are accepted; the login's database and packet size are kept.</summary>
    Private Sub Login(message As Byte())
        Dim r As New TdsReader(message)
        Dim requestedSize = BitConverter.ToInt32(message, 8)
        Dim database = r.Ucs2At(BitConverter.ToUInt16(message, 68), BitConverter.ToUInt16(message, 70))
        ' The requested database name is kept without checking that it exists, and is used only
        ' for the ENVCHANGE and for TSql.Translate. SQL Server refuses a login to a database it
        ' cannot open.
        If database.Length > 0 Then _database = database
        Dim packetSize = If(requestedSize >= 512 AndAlso requestedSize <= 32767, requestedSize, 4096)

        Dim w As New TdsWriter()
        Try
            OpenPostgres()
        Catch ex As Exception
            Log("PostgreSQL connection failed: " & ex.Message)
            w.Error(18456, 14, "Login failed: the stand-in cannot reach PostgreSQL (" & ex.Message & ").")
            w.Done(TokDone, DoneError, 0, 0)
            _channel.Send(PktReply, w.ToArray())
            Return
        End Try
        w.EnvChange(1, _database, "master")
        w.EnvChangeCollation()
        w.LoginAck()
        w.EnvChange(4, packetSize.ToString(Invariant), "4096")
        w.Done(TokDone, 0, 0, 0)
        _channel.Send(PktReply, w.ToArray())
        _channel.PacketSize = packetSize
    End Sub

    ''' <summary>Opens (or, after it broke, reopens) the client's PostgreSQL session: dates read
    ''' day first, like the application writes them; unqualified names in schema dbo.</summary>
    Private Sub OpenPostgres()
        If _pg IsNot Nothing Then
            If _pg.State = ConnectionState.Open Then Return
            _pg.Dispose()
        End If
        _pg = New NpgsqlConnection(PgConnectionString)
        _pg.Open()
        Using setup As New NpgsqlCommand("SET datestyle TO 'ISO, DMY'", _pg)
            setup.ExecuteNonQuery()
        End Using
        Using setup As New NpgsqlCommand("SET search_path TO dbo, public", _pg)
            setup.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub SqlBatch(message As Byte())
        Dim r As New TdsReader(message)
        r.SkipAllHeaders()
        Dim text = r.Ucs2ToEnd()
        Dim w As New TdsWriter()
        Try
            OpenPostgres()
            Dim statements = TSql.Translate(text, _database)
            If statements.Count = 0 Then
                w.Done(TokDone, 0, 0, 0)
            Else
                RunStatements(statements, New List(Of RpcParameter), w, TokDone)
            End If
        Catch ex As Exception
            WriteError(w, ex, TokDone)
        End Try
        _channel.Send(PktReply, FinishBatch(w.ToArray()))
    End Sub

    ''' <summary>RunStatements marks every DONE with DONE_MORE; the batch's last DONE must not
    ''' carry it.</summary>
    Private Shared Function FinishBatch(reply As Byte()) As Byte()
        ' a DONE token is 13 bytes: FD, status (2), command (2), count (8)
        If reply.Length >= 13 AndAlso reply(reply.Length - 13) = TokDone Then
            reply(reply.Length - 12) = CByte(reply(reply.Length - 12) And Not CByte(DoneMore))
        End If
        Return reply
    End Function

    Private Sub Rpc(message As Byte())
        Dim r As New TdsReader(message)
        r.SkipAllHeaders()
        Dim w As New TdsWriter()
        Try
            OpenPostgres()
            Dim nameLength = r.U16()
            Dim procName As String = Nothing
            Dim procId = 0
            If nameLength = &HFFFF Then
                procId = r.U16()
            Else
                procName = r.Ucs2(nameLength)
            End If
            r.U16() ' option flags
            Dim parameters As New List(Of RpcParameter)
            While Not r.AtEnd
                Dim name = r.BVarchar()
                Dim status = r.U8()
                Dim value = r.ParamValue()
                parameters.Add(New RpcParameter With {.Name = name, .Value = value, .IsDefault = (status And &H2) <> 0})
                If Not r.AtEnd Then
                    ' a second RPC in the same request starts after a batch flag: not used by the code
                    Dim peek = message(r.Position)
                    ' Only the first RPC of a batched request is run, and the rest of the message
                    ' is dropped. SQL Server runs every RPC in the request and replies to each
                    ' one.
                    If peek = &H80 OrElse peek = &HFF Then Exit While
                End If
            End While

            Dim ok As Boolean
            If procId = ProcIdExecuteSql OrElse (procName IsNot Nothing AndAlso
                    Regex.IsMatch(procName, "^(\[?sys\]?\.)?\[?sp_executesql\]?$", RegexOptions.IgnoreCase)) Then
                ok = ExecuteSql(parameters, w)
            ElseIf procName IsNot Nothing Then
                ok = CallProcedure(procName, parameters, w)
            Else
                ' SQL Server accepts several well-known procedure ids in an RPC, such as those for
                ' sp_prepare, sp_execute and the cursor procedures. Here only id 10,
                ' sp_executesql, is served, and any other id is answered with an error.
                Throw New StandInException("RPC procedure id " & procId & " is not supported by the stand-in.")
            End If
            w.ReturnStatus(If(ok, 0, -6))
            w.Done(TokDoneProc, If(ok, 0, DoneError), 0, 0)
        Catch ex As Exception
            WriteError(w, ex, TokDoneProc)
        End Try
        _channel.Send(PktReply, w.ToArray())
    End Sub

    ''' <summary>sp_executesql: @stmt, @params (the declarations), then the named values.</summary>
    Private Function ExecuteSql(parameters As List(Of RpcParameter), w As TdsWriter) As Boolean
        If parameters.Count = 0 OrElse TypeOf parameters(0).Value IsNot String Then
            Throw New StandInException("sp_executesql needs a statement.")
        End If
        Dim statementText = CStr(parameters(0).Value)
        Dim values = parameters.Skip(1).ToList()
        If values.Count > 0 AndAlso (values(0).Name.Length = 0 OrElse
                String.Equals(values(0).Name, "@params", StringComparison.OrdinalIgnoreCase)) Then
            values.RemoveAt(0)
        End If
        Return RunStatements(TSql.Translate(statementText, _database), values, w, TokDoneInProc)
    End Function

    ''' <summary>A named procedure: looked up in pg_proc, then CALLed (a procedure) or selected
    ''' from (a function), with the RPC's values as named arguments.</summary>
    Private Function CallProcedure(procName As String, parameters As List(Of RpcParameter), w As TdsWriter) As Boolean
        Dim parts = procName.Split("."c).Select(Function(p) p.Trim("["c, "]"c, """"c)).ToArray()
        Dim name = parts(parts.Length - 1)
        Dim schema = If(parts.Length >= 2 AndAlso parts(parts.Length - 2).Length > 0, parts(parts.Length - 2), "dbo")
        Dim pgSchema As String = Nothing, pgName As String = Nothing, kind As String = Nothing
        Using lookup As New NpgsqlCommand(
                "SELECT n.nspname, p.proname, p.prokind::text FROM pg_catalog.pg_proc p " &
                "JOIN pg_catalog.pg_namespace n ON n.oid = p.pronamespace " &
                "WHERE lower(p.proname) = lower($1) AND n.nspname NOT IN ('pg_catalog', 'information_schema') " &
                "ORDER BY (n.nspname = lower($2)) DESC, n.nspname LIMIT 1", _pg)
            lookup.Parameters.Add(New NpgsqlParameter With {.Value = name})
            lookup.Parameters.Add(New NpgsqlParameter With {.Value = schema})
            Using rd = lookup.ExecuteReader()
                If rd.Read() Then
                    pgSchema = rd.GetString(0)
                    pgName = rd.GetString(1)
                    kind = rd.GetString(2)
                End If
            End Using
        End Using
        ' SQL Server reports a missing procedure as error 2812. Here it goes through WriteError
        ' with number 50000, like every other error.
        If pgName Is Nothing Then Throw New StandInException("Could not find stored procedure '" & procName & "'.")

        Dim args As New List(Of String)
        Dim st As New PgStatement With {.Command = 0}
        For Each p In parameters
            If p.IsDefault Then Continue For
            Dim argName = p.Name.TrimStart("@"c)
            If Not Regex.IsMatch(argName, "^[A-Za-z_][A-Za-z0-9_]*$") Then
                Throw New StandInException("Parameter name '" & p.Name & "' is not supported by the stand-in.")
            End If
            st.Parameters.Add(p.Name)
            args.Add(QuoteIdent(argName.ToLowerInvariant()) & " => $" & st.Parameters.Count)
        Next
        Dim target = QuoteIdent(pgSchema) & "." & QuoteIdent(pgName) & "(" & String.Join(", ", args) & ")"
        st.Sql = If(kind = "p", "CALL ", "SELECT * FROM ") & target
        Dim supplied = parameters.Where(Function(p) Not p.IsDefault).ToList()
        Return RunStatements(New List(Of PgStatement) From {st}, supplied, w, TokDoneInProc)
    End Function

    Private Shared Function QuoteIdent(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function

    ''' <summary>Runs the statements in order, writing each one's rows and DONE token (with
    ''' DONE_MORE); stops at the first error, written as ERROR + DONE with DONE_ERROR.
    ''' Returns False after an error.</summary>
    Private Function RunStatements(statements As List(Of PgStatement), values As List(Of RpcParameter),
                                   w As TdsWriter, doneToken As Byte) As Boolean
        For Each st In statements
            If Trace Then Log("SQL> " & st.Sql)
            Try
                Using cmd As New NpgsqlCommand(st.Sql, _pg)
                    For Each name In st.Parameters
                        Dim key = name.TrimStart("@"c)
                        Dim supplied = values.Find(Function(v) String.Equals(v.Name.TrimStart("@"c), key, StringComparison.OrdinalIgnoreCase))
                        If supplied Is Nothing Then Throw New StandInException("Must declare the scalar variable ""@" & key & """.")
                        If Trace Then Log("  $" & (cmd.Parameters.Count + 1) & " = " & If(TypeOf supplied.Value Is String, "'" & CStr(supplied.Value) & "'", supplied.Value.ToString()))
                        cmd.Parameters.Add(PgParameter(supplied.Value))
                    Next
                    Using rd = cmd.ExecuteReader()
                        If rd.FieldCount > 0 Then
                            Dim rows As New List(Of Object())
                            While rd.Read()
                                Dim row(rd.FieldCount - 1) As Object
                                rd.GetValues(row)
                                rows.Add(row)
                            End While
                            Dim columns = DescribeColumns(rd, st, rows)
                            w.ColMetadata(columns)
                            For Each row In rows
                                w.Row(columns, row)
                            Next
                            w.Done(doneToken, DoneMore Or DoneCount, CmdSelect, rows.Count)
                        Else
                            Dim affected = rd.RecordsAffected
                            w.Done(doneToken, DoneMore Or If(affected >= 0, DoneCount, 0), st.Command, Math.Max(affected, 0))
                        End If
                    End Using
                End Using
            Catch ex As Exception
                WriteError(w, ex, doneToken)
                Return False
            End Try
        Next
        Return True
    End Function

    ''' <summary>Each value goes as a parameter: untyped (the column or operator decides how to
    ''' read it), except an empty string, which goes as text so that PostgreSQL's assignment
    ''' casts from tsql.sql give it T-SQL's meaning (0, 1900-01-01, ...).</summary>
    Private Shared Function PgParameter(value As Object) As NpgsqlParameter
        Dim p As New NpgsqlParameter()
        If value Is Nothing OrElse value Is DBNull.Value Then
            p.NpgsqlDbType = NpgsqlDbType.Unknown
            p.Value = DBNull.Value
        ElseIf TypeOf value Is Byte() Then
            p.NpgsqlDbType = NpgsqlDbType.Bytea
            p.Value = value
        Else
            Dim text = CStr(value)
            p.NpgsqlDbType = If(text.Length = 0, NpgsqlDbType.Text, NpgsqlDbType.Unknown)
            p.Value = text
        End If
        Return p
    End Function

    Private Shared Function DescribeColumns(rd As NpgsqlDataReader, st As PgStatement, rows As List(Of Object())) As List(Of ResultColumn)
        Dim schema = rd.GetColumnSchema()
        Dim columns As New List(Of ResultColumn)
        For i = 0 To rd.FieldCount - 1
            Dim c As New ResultColumn With {.Name = st.ColumnName(rd.GetName(i))}
            Dim t = rd.GetFieldType(i)
            If t Is GetType(Short) Then
                c.Kind = ColumnKind.Int : c.Size = 2
            ElseIf t Is GetType(Integer) Then
                c.Kind = ColumnKind.Int : c.Size = 4
            ElseIf t Is GetType(Long) Then
                c.Kind = ColumnKind.Int : c.Size = 8
            ElseIf t Is GetType(Boolean) Then
                c.Kind = ColumnKind.Bit
            ElseIf t Is GetType(Double) OrElse t Is GetType(Single) Then
                c.Kind = ColumnKind.Float
            ElseIf t Is GetType(Decimal) Then
                c.Kind = ColumnKind.Decimal
                Dim scale = schema(i).NumericScale
                If scale.HasValue AndAlso scale.Value >= 0 Then
                    c.Scale = scale.Value
                Else
                    For Each row In rows
                        If TypeOf row(i) Is Decimal Then c.Scale = Math.Max(c.Scale, CDec(row(i)).Scale)
                    Next
                End If
                c.Scale = Math.Min(c.Scale, 38)
            ElseIf t Is GetType(DateTime) OrElse t Is GetType(DateOnly) OrElse t Is GetType(DateTimeOffset) Then
                c.Kind = ColumnKind.DateTime
            Else
                ' Every field type not listed above falls through to nvarchar text, for example a
                ' PostgreSQL uuid that Npgsql reads as Guid. SQL Server would describe such a
                ' column with its own type, such as uniqueidentifier.
                c.Kind = ColumnKind.NVarChar
                For Each row In rows
                    If row(i) IsNot DBNull.Value AndAlso TdsWriter.AsText(row(i)).Length > 4000 Then
                        c.Kind = ColumnKind.NVarCharMax
                        Exit For
                    End If
                Next
            End If
            columns.Add(c)
        Next
        Return columns
    End Function

    ''' <summary>An error as SqlClient expects it: ERROR (number 50000, class 16) and a DONE
    ''' with DONE_ERROR, so the application's Catch blocks run.</summary>
    Private Shared Sub WriteError(w As TdsWriter, ex As Exception, doneToken As Byte)
        Dim message As String
        Dim pgError = TryCast(ex, Npgsql.PostgresException)
        If pgError IsNot Nothing Then
            message = pgError.MessageText
        Else
            message = ex.Message
        End If
        Log("error: " & message)
        w.Error(50000, 16, message)
        ' inside a procedure the DONEPROC that follows is the last token
        w.Done(doneToken, DoneError Or If(doneToken = TokDoneInProc, DoneMore, 0), 0, 0)
    End Sub
End Class
