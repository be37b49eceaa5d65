' Stands in for SQL Server's side of the TDS 7.4 wire format: reads LOGIN7 fields and RPC
' parameter values, and writes the reply tokens (LOGINACK, ENVCHANGE, COLMETADATA, ROW, DONE, ERROR).

''' <summary>Reads little-endian TDS values from a request message.</summary>
Public Class TdsIn
    ''' <summary>
    ''' Parses request payloads by moving a read position through them, and builds reply token
    ''' streams in a memory buffer, covering only the types the server uses.
    ''' </summary>
    Public D As Byte()
    Public P As Integer
    Public Sub New(data As Byte())
        D = data
    End Sub
    Public Function U8() As Integer
        P += 1 : Return D(P - 1)
    End Function
    Public Function U16() As Integer
        P += 2 : Return BitConverter.ToUInt16(D, P - 2)
    End Function
    Public Function I32() As Integer
        P += 4 : Return BitConverter.ToInt32(D, P - 4)
    End Function
    Public Function U32At(at As Integer) As Integer
        Return BitConverter.ToInt32(D, at)
    End Function
    Public Function Bytes(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(D, P, b, 0, n) : P += n
        Return b
    End Function
    Public Function Str(chars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(chars * 2))
    End Function
    ''' <summary>A LOGIN7 string given by its offset/length pair at a position of the fixed part.</summary>
    Public Function StrAt(at As Integer) As String
        Return Encoding.Unicode.GetString(D, BitConverter.ToUInt16(D, at), BitConverter.ToUInt16(D, at + 2) * 2)
    End Function

    ''' <summary>One RPC parameter value: TYPE_INFO, then the value (DBNull for NULL).</summary>
    Public Function Value() As Object
        Dim t = U8()
        Select Case t
            Case &H26, &H68, &H6D, &H6F, &H6E, &H24 ' INTN BITN FLTN DATETIMN MONEYN GUID
                U8()
                Dim n = U8()
                If n = 0 Then Return DBNull.Value
                Dim b = Bytes(n)
                Select Case t
                    Case &H26 : Return If(n = 1, CInt(b(0)), If(n = 2, CInt(BitConverter.ToInt16(b, 0)), If(n = 4, BitConverter.ToInt32(b, 0), CObj(BitConverter.ToInt64(b, 0)))))
                    Case &H68 : Return b(0) <> 0
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case &H6E : Return If(n = 4, BitConverter.ToInt32(b, 0), (CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000D
                    Case &H24 : Return New Guid(b)
                    Case Else
                        If n = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3))
                End Select
            Case &H6A, &H6C ' DECIMALN NUMERICN
                U8() : U8()
                Dim scale = U8(), n = U8()
                If n = 0 Then Return DBNull.Value
                Dim sign = U8()
                Dim v = CDec(New BigInteger(Bytes(n - 1).Concat({CByte(0)}).ToArray())) / Pow10(scale)
                Return If(sign = 0, -v, v)
            Case &HE7, &HA7, &HEF, &HAF ' NVARCHAR VARCHAR NCHAR CHAR
                Dim max = U16()
                P += 5
                Dim b As Byte()
                If max = &HFFFF Then
                    b = Plp()
                Else
                    Dim n = U16()
                    b = If(n = &HFFFF, Nothing, Bytes(n))
                End If
                If b Is Nothing Then Return DBNull.Value
                Return If(t = &HE7 OrElse t = &HEF, Encoding.Unicode.GetString(b), Encoding.GetEncoding(28591).GetString(b))
            Case &H63, &H23 ' NTEXT TEXT
                I32()
                P += 5
                Dim n = I32()
                If n = -1 Then Return DBNull.Value
                Dim b = Bytes(n)
                Return If(t = &H63, Encoding.Unicode.GetString(b), Encoding.GetEncoding(28591).GetString(b))
        End Select
        ' Other parameter types, such as varbinary, date, time or datetime2, throw here, whereas
        ' SQL Server accepts them.
        Throw New NotSupportedException("parameter type " & t)
    End Function

    ' PLP: total length (all ones = NULL), then chunks of length + data up to a zero length.
    Private Function Plp() As Byte()
        Dim total = BitConverter.ToUInt64(D, P)
        P += 8
        If total = ULong.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = I32()
            If n = 0 Then Return ms.ToArray()
            ms.Write(D, P, n) : P += n
        Loop
    End Function

    Public Shared Function Pow10(n As Integer) As Decimal
        Dim f = 1D
        For i = 1 To n
            f *= 10D
        Next
        Return f
    End Function
End Class

''' <summary>Builds a reply message out of TDS tokens.</summary>
Public Class TdsOut
    Private ReadOnly B As New MemoryStream
    Private ReadOnly W As New BinaryWriter(B)
    ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}

    Public Function ToArray() As Byte()
        Return B.ToArray()
    End Function
    Private Sub U8(v As Integer)
        W.Write(CByte(v))
    End Sub
    Private Sub U16(v As Integer)
        W.Write(CUShort(v))
    End Sub
    Private Sub BVarChar(s As String)
        U8(s.Length) : W.Write(Encoding.Unicode.GetBytes(s))
    End Sub
    ' A token with a USHORT length: the body is written by the action.
    Private Sub Token(type As Integer, body As Action)
        U8(type)
        Dim at = B.Position
        U16(0)
        body()
        Dim endAt = B.Position
        B.Position = at : U16(endAt - at - 2) : B.Position = endAt
    End Sub

    ''' <summary>
    ''' Encryption is always answered as not supported, so the client never negotiates TLS, whereas
    ''' SQL Server can offer or require it.
    ''' </summary>
    Public Sub PreLoginAnswer()
        ' VERSION, ENCRYPTION = not supported, INSTOPT, MARS off
        W.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                            12, 0, 7, &HD0, 0, 0, 2, 0, 0})
    End Sub

    Public Sub LoginAnswer(catalog As String, packetSize As Integer)
        EnvChange(1, catalog, "master")
        Token(&HE3, Sub()
                        U8(7) : U8(5) : W.Write(Collation) : U8(0)
                    End Sub)
        Token(&HAD, Sub()
                        U8(1) : W.Write(New Byte() {&H74, 0, 0, 4})
                        BVarChar("Microsoft SQL Server") : W.Write(New Byte() {12, 0, 7, &HD0})
                    End Sub)
        EnvChange(4, CStr(packetSize), CStr(packetSize))
        Done(&HFD, 0, 0, 0)
    End Sub

    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        Token(&HE3, Sub()
                        U8(type) : BVarChar(newValue) : BVarChar(oldValue)
                    End Sub)
    End Sub

    Public Sub Done(token As Integer, status As Integer, curCmd As Integer, count As Long)
        U8(token) : U16(status) : U16(curCmd) : W.Write(count)
    End Sub

    Public Sub ErrorToken(number As Integer, message As String)
        Token(&HAA, Sub()
                        W.Write(number) : U8(1) : U8(16)
                        U16(message.Length) : W.Write(Encoding.Unicode.GetBytes(message))
                        BVarChar("STANDIN") : BVarChar("") : W.Write(1)
                    End Sub)
    End Sub

    ''' <summary>The tokens for a batch's statement results; RPC replies end with DONEPROC.</summary>
    Public Sub Results(results As List(Of StmtResult), rpc As Boolean)
        If results.Count = 0 Then results.Add(New StmtResult)
        Dim failed = False
        For i = 0 To results.Count - 1
            Dim r = results(i)
            Dim more = If(rpc OrElse i < results.Count - 1, 1, 0)
            If r.Err IsNot Nothing Then
                ' Only the texts 'no such column' and 'no such table' map to SQL Server's numbers
                ' 207 and 208; every other failure reports 50000.
                ErrorToken(If(r.Err.Contains("no such column"), 207, If(r.Err.Contains("no such table"), 208, 50000)), r.Err)
                Done(If(rpc, &HFF, &HFD), 2 Or more, r.Command, 0)
                failed = True
                Continue For
            End If
            If r.NewCatalog IsNot Nothing Then EnvChange(1, r.NewCatalog, r.NewCatalog)
            If r.Cols IsNot Nothing Then
                ColMetadata(r.Cols)
                For Each row In r.Rows
                    U8(&HD1)
                    For c = 0 To r.Cols.Count - 1
                        WriteValue(r.Cols(c), row(c))
                    Next
                Next
            End If
            Done(If(rpc, &HFF, &HFD), more Or If(r.Count >= 0, &H10, 0), r.Command, Math.Max(r.Count, 0))
        Next
        If rpc Then
            U8(&H79) : W.Write(If(failed, -6, 0))
            Done(&HFE, If(failed, 2, 0), 0, 0)
        End If
    End Sub

    Private Sub ColMetadata(cols As List(Of Col))
        U8(&H81) : U16(cols.Count)
        For Each c In cols
            W.Write(0) : U16(1)
            Select Case c.Kind
                Case "int" : U8(&H26) : U8(4)
                Case "bigint" : U8(&H26) : U8(8)
                Case "bit" : U8(&H68) : U8(1)
                Case "decimal" : U8(&H6A) : U8(DecLen(c.Size)) : U8(c.Size) : U8(c.Scale)
                Case "datetime" : U8(&H6F) : U8(8)
                ' Columns of any other kind are described as nvarchar with a fixed collation,
                ' whereas SQL Server sends each column's own type.
                Case Else : U8(&HE7) : U16(If(c.Size < 0, &HFFFF, c.Size * 2)) : W.Write(Collation)
            End Select
            BVarChar(c.Name)
        Next
    End Sub

    Private Shared Function DecLen(precision As Integer) As Integer
        Return If(precision <= 9, 5, If(precision <= 19, 9, If(precision <= 28, 13, 17)))
    End Function

    Private Sub WriteValue(c As Col, v As Object)
        Dim isNull = v Is Nothing OrElse IsDBNull(v)
        Select Case c.Kind
            Case "int", "bigint", "bit", "decimal", "datetime"
                If isNull Then U8(0) : Return
        End Select
        Select Case c.Kind
            Case "int" : U8(4) : W.Write(Convert.ToInt32(v))
            Case "bigint" : U8(8) : W.Write(Convert.ToInt64(v))
            Case "bit" : U8(1) : U8(If(Convert.ToBoolean(v), 1, 0))
            Case "decimal"
                Dim d = Decimal.Round(Convert.ToDecimal(v, CultureInfo.InvariantCulture), c.Scale, MidpointRounding.AwayFromZero)
                Dim n = DecLen(c.Size)
                Dim mag = New BigInteger(Decimal.Truncate(Math.Abs(d) * TdsIn.Pow10(c.Scale))).ToByteArray()
                U8(n) : U8(If(d < 0, 0, 1))
                For k = 0 To n - 2
                    U8(If(k < mag.Length, mag(k), 0))
                Next
            Case "datetime"
                Dim t = If(TypeOf v Is DateTime, CDate(v), DateTime.Parse(CStr(v), CultureInfo.InvariantCulture))
                Dim ticks = CLng(Math.Round(t.TimeOfDay.TotalMilliseconds * 0.3))
                Dim days = (t.Date - New DateTime(1900, 1, 1)).Days
                If ticks >= 25920000 Then days += 1 : ticks = 0
                U8(8) : W.Write(days) : W.Write(CUInt(ticks))
            Case Else
                Dim s = If(isNull, Nothing, If(TypeOf v Is DateTime, CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff"), Convert.ToString(v, CultureInfo.InvariantCulture)))
                Dim b = If(s Is Nothing, Nothing, Encoding.Unicode.GetBytes(s))
                If c.Size >= 0 Then
                    If b Is Nothing Then U16(&HFFFF) Else U16(b.Length) : W.Write(b)
                ElseIf b Is Nothing Then
                    W.Write(ULong.MaxValue)
                Else
                    W.Write(CULng(b.Length))
                    If b.Length > 0 Then W.Write(b.Length) : W.Write(b)
                    W.Write(0)
                End If
        End Select
    End Sub
End Class
