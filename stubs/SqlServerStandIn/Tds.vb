' A stand-in for the SQL Server the application's code expects: it speaks TDS to the
' application's SqlClient and hands every statement to PostgreSQL.
' This file: TDS packets, the tokens the stand-in answers with, and the encoding of parameter
' values (read) and column values (written).
Imports System.Globalization
Imports System.IO
Imports System.Numerics
Imports System.Text

''' <summary>
''' TdsChannel turns whole messages into packets with 8-byte headers and back again. TdsReader walks
''' the little-endian fields of a received message and turns each RPC parameter into invariant text,
''' a byte array or DBNull for PostgreSQL. TdsWriter collects the reply tokens in one buffer: login
''' acknowledgement, environment changes, errors, column metadata, rows and done. Send then cuts
''' that buffer at PacketSize. The constants in this module are shared by the reader, the writer and
''' the statement code.
''' </summary>
Friend Module TdsConst
    Public Const PktSqlBatch As Byte = &H1
    Public Const PktRpc As Byte = &H3
    Public Const PktReply As Byte = &H4
    Public Const PktAttention As Byte = &H6
    Public Const PktLogin7 As Byte = &H10
    Public Const PktPrelogin As Byte = &H12

    Public Const TokDone As Byte = &HFD
    Public Const TokDoneProc As Byte = &HFE
    Public Const TokDoneInProc As Byte = &HFF

    Public Const DoneMore As Integer = &H1
    Public Const DoneError As Integer = &H2
    Public Const DoneCount As Integer = &H10
    Public Const DoneAttn As Integer = &H20

    Public Const CmdSelect As Integer = &HC1
    Public Const CmdInsert As Integer = &HC3
    Public Const CmdDelete As Integer = &HC4
    Public Const CmdUpdate As Integer = &HC5

    ' Latin1_General, case-insensitive, accent-sensitive (LCID 0x0409, sort id 52: code page 1252).
    Public ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public ReadOnly Invariant As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>Code page 1252, the collation's: how VARCHAR parameters arrive.</summary>
    Public ReadOnly Ansi As Encoding = GetAnsi()

    Private Function GetAnsi() As Encoding
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        Return Encoding.GetEncoding(1252)
    End Function
End Module

''' <summary>Reads and writes TDS messages (one or more packets each) on a client's stream.</summary>
Friend Class TdsChannel
    Private ReadOnly _stream As Stream
    Private _packetId As Byte

    Public Property PacketSize As Integer = 4096

    Public Sub New(stream As Stream)
        _stream = stream
    End Sub

    ''' <summary>The next whole message (packets joined up to the one marked end of message), or
    ''' Nothing when the client has closed the connection.</summary>
    Public Function Receive(ByRef type As Byte) As Byte()
        Dim body As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadExact(header, 8) Then Return Nothing
            type = header(0)
            Dim length = (CInt(header(2)) << 8) Or header(3)
            If length < 8 Then Throw New InvalidDataException("TDS packet length " & length)
            Dim data(length - 9) As Byte
            If Not ReadExact(data, data.Length) Then Return Nothing
            body.Write(data, 0, data.Length)
            If (header(1) And &H1) <> 0 Then Exit Do
        Loop
        Return body.ToArray()
    End Function

    Public Sub Send(type As Byte, payload As Byte())
        Dim room = PacketSize - 8
        Dim offset = 0
        Do
            Dim n = Math.Min(room, payload.Length - offset)
            Dim last = offset + n >= payload.Length
            Dim length = n + 8
            _packetId = CByte((_packetId + 1) And &HFF)
            ' Every reply packet carries the same fixed SPID bytes, whereas SQL Server puts the
            ' session's own id there.
            Dim header As Byte() = {type, CByte(If(last, 1, 0)), CByte(length >> 8), CByte(length And &HFF),
                                    0, &H33, _packetId, 0}
            _stream.Write(header, 0, 8)
            _stream.Write(payload, offset, n)
            offset += n
            If last Then Exit Do
        Loop
        _stream.Flush()
    End Sub

    Private Function ReadExact(buffer As Byte(), count As Integer) As Boolean
        Dim got = 0
        While got < count
            Dim n = _stream.Read(buffer, got, count - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function
End Class

''' <summary>Reads the little-endian fields of a client message.</summary>
Friend Class TdsReader
    Private ReadOnly _data As Byte()
    Public Position As Integer

    Public Sub New(data As Byte())
        _data = data
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Position >= _data.Length
        End Get
    End Property

    Public Function U8() As Byte
        Need(1)
        Position += 1
        Return _data(Position - 1)
    End Function

    Public Function U16() As Integer
        Need(2)
        Position += 2
        Return BitConverter.ToUInt16(_data, Position - 2)
    End Function

    Public Function I16() As Short
        Need(2)
        Position += 2
        Return BitConverter.ToInt16(_data, Position - 2)
    End Function

    Public Function I32() As Integer
        Need(4)
        Position += 4
        Return BitConverter.ToInt32(_data, Position - 4)
    End Function

    Public Function U32() As UInteger
        Need(4)
        Position += 4
        Return BitConverter.ToUInt32(_data, Position - 4)
    End Function

    Public Function I64() As Long
        Need(8)
        Position += 8
        Return BitConverter.ToInt64(_data, Position - 8)
    End Function

    Public Function U64() As ULong
        Need(8)
        Position += 8
        Return BitConverter.ToUInt64(_data, Position - 8)
    End Function

    Public Function Bytes(count As Integer) As Byte()
        Need(count)
        Dim b(count - 1) As Byte
        Array.Copy(_data, Position, b, 0, count)
        Position += count
        Return b
    End Function

    Public Function Ucs2(chars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(chars * 2))
    End Function

    Public Function Ucs2ToEnd() As String
        Return Ucs2((_data.Length - Position) \ 2)
    End Function

    ''' <summary>UCS-2 text at an offset from the start of the message (LOGIN7 fields).</summary>
    Public Function Ucs2At(offset As Integer, chars As Integer) As String
        If chars <= 0 OrElse offset + chars * 2 > _data.Length Then Return ""
        Return Encoding.Unicode.GetString(_data, offset, chars * 2)
    End Function

    Public Function BVarchar() As String
        Return Ucs2(U8())
    End Function

    ''' <summary>Skips the ALL_HEADERS block that starts SQL batch and RPC messages.</summary>
    Public Sub SkipAllHeaders()
        If _data.Length - Position < 4 Then Return
        Dim total = BitConverter.ToInt32(_data, Position)
        If total >= 4 AndAlso total <= _data.Length - Position Then Position += total
    End Sub

    Private Sub Need(count As Integer)
        If Position + count > _data.Length Then Throw New InvalidDataException("TDS message too short")
    End Sub

    ''' <summary>Reads one RPC parameter value with its TYPE_INFO. Returns the value as the text
    ''' PostgreSQL will read (invariant culture, ISO dates), a Byte() for binary values, or
    ''' DBNull.Value.</summary>
    Public Function ParamValue() As Object
        Dim type = U8()
        Select Case type
            Case &H1F ' NULLTYPE
                Return DBNull.Value
            ' fixed-length types
            Case &H30 : Return U8().ToString(Invariant)           ' INT1 (tinyint)
            Case &H34 : Return I16().ToString(Invariant)          ' INT2
            Case &H38 : Return I32().ToString(Invariant)          ' INT4
            Case &H7F : Return I64().ToString(Invariant)          ' INT8
            Case &H32 : Return If(U8() <> 0, "1", "0")            ' BIT
            Case &H3B : Return BitConverter.ToSingle(Bytes(4), 0).ToString("R", Invariant)  ' FLT4
            Case &H3E : Return BitConverter.ToDouble(Bytes(8), 0).ToString("R", Invariant)  ' FLT8
            Case &H3C : Return Money(8)                           ' MONEY
            Case &H7A : Return Money(4)                           ' MONEY4
            Case &H3D : Return DateTimeValue(8)                   ' DATETIME
            Case &H3A : Return DateTimeValue(4)                   ' DATETIM4
            ' nullable fixed-length types: max length in TYPE_INFO, length before the value
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                U8()
                Dim length = U8()
                If length = 0 Then Return DBNull.Value
                Select Case type
                    Case &H26 ' INTN
                        Select Case length
                            Case 1 : Return U8().ToString(Invariant)
                            Case 2 : Return I16().ToString(Invariant)
                            Case 4 : Return I32().ToString(Invariant)
                            Case Else : Return I64().ToString(Invariant)
                        End Select
                    Case &H68 ' BITN
                        Return If(U8() <> 0, "1", "0")
                    Case &H6D ' FLTN
                        If length = 4 Then Return BitConverter.ToSingle(Bytes(4), 0).ToString("R", Invariant)
                        Return BitConverter.ToDouble(Bytes(8), 0).ToString("R", Invariant)
                    Case &H6E ' MONEYN
                        Return Money(length)
                    Case &H6F ' DATETIMN
                        Return DateTimeValue(length)
                    Case Else ' GUID
                        Return New Guid(Bytes(16)).ToString()
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                U8()
                U8() ' precision
                Dim scale = U8()
                Dim length = U8()
                If length = 0 Then Return DBNull.Value
                Dim positive = U8() = 1
                Dim magnitude = Bytes(length - 1)
                Dim digits = New BigInteger(magnitude, isUnsigned:=True, isBigEndian:=False).ToString(Invariant)
                If scale > 0 Then
                    digits = digits.PadLeft(scale + 1, "0"c)
                    digits = digits.Substring(0, digits.Length - scale) & "." & digits.Substring(digits.Length - scale)
                End If
                Return If(positive, digits, "-" & digits)
            Case &H28 ' DATEN
                Dim length = U8()
                If length = 0 Then Return DBNull.Value
                Return DateFromDays(Bytes(3)).ToString("yyyy-MM-dd", Invariant)
            Case &H29, &H2A, &H2B ' TIMEN, DATETIME2N, DATETIMEOFFSETN
                Dim scale = U8()
                Dim length = U8()
                If length = 0 Then Return DBNull.Value
                Dim timeLength = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                Dim units As Long = 0
                Dim tb = Bytes(timeLength)
                For i = timeLength - 1 To 0 Step -1
                    units = (units << 8) Or tb(i)
                Next
                Dim time = TimeSpan.FromTicks(units * CLng(Math.Pow(10, 7 - scale)))
                If type = &H29 Then Return time.ToString("hh\:mm\:ss\.fffffff", Invariant)
                Dim stamp = DateFromDays(Bytes(3)).Add(time)
                If type = &H2A Then Return stamp.ToString("yyyy-MM-dd HH:mm:ss.ffffff", Invariant)
                Dim offset = TimeSpan.FromMinutes(I16())
                Return New DateTimeOffset(stamp.Add(offset), offset).ToString("yyyy-MM-dd HH:mm:ss.ffffffzzz", Invariant)
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD ' NVARCHAR, NCHAR, VARCHAR, CHAR, VARBINARY, BINARY
                Dim maxLength = U16()
                If type <> &HA5 AndAlso type <> &HAD Then Bytes(5) ' collation
                Dim raw As Byte()
                If maxLength = &HFFFF Then
                    raw = Plp()
                Else
                    Dim length = U16()
                    raw = If(length = &HFFFF, Nothing, Bytes(length))
                End If
                If raw Is Nothing Then Return DBNull.Value
                Select Case type
                    Case &HE7, &HEF : Return Encoding.Unicode.GetString(raw)
                    Case &HA7, &HAF : Return Ansi.GetString(raw)
                    Case Else : Return raw
                End Select
            Case &H63, &H23, &H22 ' NTEXT, TEXT, IMAGE
                I32()
                If type <> &H22 Then Bytes(5)
                Dim length = I32()
                If length < 0 Then Return DBNull.Value
                Dim raw = Bytes(length)
                Select Case type
                    Case &H63 : Return Encoding.Unicode.GetString(raw)
                    Case &H23 : Return Ansi.GetString(raw)
                    Case Else : Return raw
                End Select
            Case Else
                ' Parameter types not handled above, such as xml, sql_variant or table-valued
                ' parameters, stop the request with this exception, whereas SQL Server accepts
                ' them.
                Throw New NotSupportedException("parameter type 0x" & type.ToString("X2") & " is not supported by the stand-in")
        End Select
    End Function

    ''' <summary>Partially length-prefixed data (the MAX types): total length, then chunks.</summary>
    Private Function Plp() As Byte()
        Dim total = U64()
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim chunk = CInt(U32())
            If chunk = 0 Then Exit Do
            Dim b = Bytes(chunk)
            ms.Write(b, 0, b.Length)
        Loop
        Return ms.ToArray()
    End Function

    Private Function Money(length As Integer) As String
        Dim units As Long
        If length = 4 Then
            units = I32()
        Else
            Dim high = CLng(I32())
            Dim low = CLng(U32())
            units = (high << 32) Or low
        End If
        Return (CDec(units) / 10000D).ToString(Invariant)
    End Function

    Private Function DateTimeValue(length As Integer) As String
        Dim stamp As DateTime
        If length = 4 Then
            Dim days = U16()
            Dim minutes = U16()
            stamp = New DateTime(1900, 1, 1).AddDays(days).AddMinutes(minutes)
        Else
            Dim days = I32()
            Dim ticks = U32()
            stamp = New DateTime(1900, 1, 1).AddDays(days).AddMilliseconds(Math.Round(ticks * 10 / 3.0))
        End If
        Return stamp.ToString("yyyy-MM-dd HH:mm:ss.fff", Invariant)
    End Function

    Private Shared Function DateFromDays(b As Byte()) As DateTime
        Dim days = b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16)
        Return New DateTime(1, 1, 1).AddDays(days)
    End Function
End Class

''' <summary>How a result column goes out in COLMETADATA and ROW tokens.</summary>
Friend Enum ColumnKind
    Int
    Bit
    Float
    [Decimal]
    DateTime
    NVarChar
    NVarCharMax
End Enum

Friend Class ResultColumn
    Public Name As String
    Public Kind As ColumnKind
    Public Size As Integer   ' bytes of an INTN
    Public Scale As Integer  ' of a DECIMALN
End Class

''' <summary>Builds the tokens of one reply message.</summary>
Friend Class TdsWriter
    Private ReadOnly _ms As New MemoryStream()

    Public Function ToArray() As Byte()
        Return _ms.ToArray()
    End Function

    Public Sub U8(v As Integer)
        _ms.WriteByte(CByte(v And &HFF))
    End Sub

    Public Sub U16(v As Integer)
        U8(v)
        U8(v >> 8)
    End Sub

    Public Sub I32(v As Integer)
        _ms.Write(BitConverter.GetBytes(v), 0, 4)
    End Sub

    Public Sub I64(v As Long)
        _ms.Write(BitConverter.GetBytes(v), 0, 8)
    End Sub

    Public Sub Bytes(b As Byte())
        _ms.Write(b, 0, b.Length)
    End Sub

    Public Sub BVarchar(s As String)
        If s.Length > 255 Then s = s.Substring(0, 255)
        U8(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub UsVarchar(s As String)
        If s.Length > 65535 Then s = s.Substring(0, 65535)
        U16(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>A token whose body starts with its own USHORT length.</summary>
    Private Sub Sized(token As Byte, body As TdsWriter)
        Dim b = body.ToArray()
        U8(token)
        U16(b.Length)
        Bytes(b)
    End Sub

    Public Sub LoginAck()
        Dim body As New TdsWriter()
        body.U8(1)                                      ' interface: T-SQL
        body.Bytes(New Byte() {&H74, &H0, &H0, &H4})     ' TDS 7.4
        body.BVarchar("SqlServerStandIn")
        body.Bytes(New Byte() {11, 0, &HC, &H38})         ' 11.0.3128
        Sized(&HAD, body)
    End Sub

    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        Dim body As New TdsWriter()
        body.U8(type)
        body.BVarchar(newValue)
        body.BVarchar(oldValue)
        Sized(&HE3, body)
    End Sub

    Public Sub EnvChangeCollation()
        Dim body As New TdsWriter()
        body.U8(7)
        body.U8(Collation.Length)
        body.Bytes(Collation)
        body.U8(0)
        Sized(&HE3, body)
    End Sub

    Public Sub [Error](number As Integer, severity As Integer, message As String)
        Dim body As New TdsWriter()
        body.I32(number)
        body.U8(1)          ' state
        body.U8(severity)
        body.UsVarchar(message)
        body.BVarchar("STANDIN")
        body.BVarchar("")
        body.I32(1)         ' line
        Sized(&HAA, body)
    End Sub

    Public Sub Done(token As Byte, status As Integer, curCmd As Integer, count As Long)
        U8(token)
        U16(status)
        U16(curCmd)
        I64(count)
    End Sub

    Public Sub ReturnStatus(value As Integer)
        U8(&H79)
        I32(value)
    End Sub

    Public Sub ColMetadata(columns As IList(Of ResultColumn))
        U8(&H81)
        U16(columns.Count)
        For Each c In columns
            I32(0)          ' user type
            ' Every column is flagged nullable whatever the PostgreSQL column allows, whereas SQL
            ' Server reports each column's own nullability.
            U16(&H1)        ' flags: nullable
            Select Case c.Kind
                Case ColumnKind.Int : U8(&H26) : U8(c.Size)
                Case ColumnKind.Bit : U8(&H68) : U8(1)
                Case ColumnKind.Float : U8(&H6D) : U8(8)
                ' Decimal columns always declare precision 38 and NVarChar columns a maximum of
                ' 8000 bytes, not the declared size of the source column as SQL Server would.
                Case ColumnKind.Decimal : U8(&H6A) : U8(17) : U8(38) : U8(c.Scale)
                Case ColumnKind.DateTime : U8(&H6F) : U8(8)
                Case ColumnKind.NVarChar : U8(&HE7) : U16(8000) : Bytes(Collation)
                Case ColumnKind.NVarCharMax : U8(&HE7) : U16(&HFFFF) : Bytes(Collation)
            End Select
            BVarchar(c.Name)
        Next
    End Sub

    Public Sub Row(columns As IList(Of ResultColumn), values As Object())
        U8(&HD1)
        For i = 0 To columns.Count - 1
            Dim c = columns(i)
            Dim v = values(i)
            Dim isNull = v Is Nothing OrElse v Is DBNull.Value
            Select Case c.Kind
                Case ColumnKind.Int
                    If isNull Then
                        U8(0)
                    Else
                        Dim n = Convert.ToInt64(v, Invariant)
                        U8(c.Size)
                        Select Case c.Size
                            Case 2 : U16(CInt(n))
                            Case 4 : I32(CInt(n))
                            Case Else : I64(n)
                        End Select
                    End If
                Case ColumnKind.Bit
                    If isNull Then
                        U8(0)
                    Else
                        U8(1)
                        U8(If(CBool(v), 1, 0))
                    End If
                Case ColumnKind.Float
                    If isNull Then
                        U8(0)
                    Else
                        U8(8)
                        Bytes(BitConverter.GetBytes(Convert.ToDouble(v, Invariant)))
                    End If
                Case ColumnKind.Decimal
                    If isNull Then
                        U8(0)
                    Else
                        U8(17)
                        Dim d = CDec(v)
                        U8(If(d < 0, 0, 1))
                        Bytes(DecimalMagnitude(d, c.Scale))
                    End If
                Case ColumnKind.DateTime
                    If isNull Then
                        U8(0)
                    Else
                        Dim stamp = AsDateTime(v)
                        Dim days = CInt((stamp.Date - New DateTime(1900, 1, 1)).TotalDays)
                        Dim ticks = CLng(Math.Round(stamp.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))
                        If ticks >= 300L * 86400 Then
                            days += 1
                            ticks = 0
                        End If
                        U8(8)
                        I32(days)
                        I32(CInt(CUInt(ticks)))
                    End If
                Case ColumnKind.NVarChar
                    If isNull Then
                        U16(&HFFFF)
                    Else
                        Dim b = Encoding.Unicode.GetBytes(AsText(v))
                        U16(b.Length)
                        Bytes(b)
                    End If
                Case ColumnKind.NVarCharMax
                    If isNull Then
                        I64(-1)
                    Else
                        Dim b = Encoding.Unicode.GetBytes(AsText(v))
                        I64(b.Length)
                        If b.Length > 0 Then
                            I32(b.Length)
                            Bytes(b)
                        End If
                        I32(0)
                    End If
            End Select
        Next
    End Sub

    Public Shared Function AsDateTime(v As Object) As DateTime
        If TypeOf v Is DateTime Then Return CDate(v)
        If TypeOf v Is DateOnly Then Return DirectCast(v, DateOnly).ToDateTime(TimeOnly.MinValue)
        If TypeOf v Is DateTimeOffset Then Return DirectCast(v, DateTimeOffset).LocalDateTime
        Return Convert.ToDateTime(v, Invariant)
    End Function

    Public Shared Function AsText(v As Object) As String
        If TypeOf v Is String Then Return CStr(v)
        If TypeOf v Is TimeOnly Then Return DirectCast(v, TimeOnly).ToString("HH:mm:ss.FFFFFFF", Invariant)
        If TypeOf v Is TimeSpan Then Return DirectCast(v, TimeSpan).ToString("c", Invariant)
        If TypeOf v Is IFormattable Then Return DirectCast(v, IFormattable).ToString(Nothing, Invariant)
        Return v.ToString()
    End Function

    ''' <summary>The 16-byte little-endian magnitude of d scaled to `scale` decimals.</summary>
    Private Shared Function DecimalMagnitude(d As Decimal, scale As Integer) As Byte()
        Dim bits = Decimal.GetBits(d)
        Dim ownScale = (bits(3) >> 16) And &HFF
        Dim mantissa = (New BigInteger(CUInt(bits(2))) << 64) Or (New BigInteger(CUInt(bits(1))) << 32) Or New BigInteger(CUInt(bits(0)))
        If scale >= ownScale Then
            mantissa *= BigInteger.Pow(10, scale - ownScale)
        Else
            Dim divisor = BigInteger.Pow(10, ownScale - scale)
            Dim remainder As BigInteger
            mantissa = BigInteger.DivRem(mantissa, divisor, remainder)
            If remainder * 2 >= divisor Then mantissa += 1
        End If
        Dim b = mantissa.ToByteArray(isUnsigned:=True, isBigEndian:=False)
        Dim result(15) As Byte
        Array.Copy(b, result, Math.Min(b.Length, 16))
        Return result
    End Function
End Class
