' Stands in for SQL Server: the TDS wire format (tokens written, typed parameter values read).
' The statements themselves are handed to PostgreSQL by Session.

' Builds the tokens of one response message.
Friend Class TdsWriter
    Public ReadOnly Buf As New MemoryStream()
    Private lastDone As Long = -1

    Public Sub U8(v As Integer)
        Buf.WriteByte(CByte(v And &HFF))
    End Sub
    Public Sub U16(v As Integer)
        U8(v) : U8(v >> 8)
    End Sub
    Public Sub I32(v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Public Sub I64(v As Long)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Public Sub Bytes(b As Byte())
        Buf.Write(b, 0, b.Length)
    End Sub
    Public Sub BVarChar(s As String)
        s = If(s, "")
        U8(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub USVarChar(s As String)
        s = If(s, "")
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    ' A token whose body follows a 16-bit length.
    Private Sub Sized(token As Integer, body As TdsWriter)
        U8(token) : U16(CInt(body.Buf.Length)) : Bytes(body.Buf.ToArray())
    End Sub

    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        Dim b As New TdsWriter()
        b.U8(type) : b.BVarChar(newValue) : b.BVarChar(oldValue)
        Sized(&HE3, b)
    End Sub
    Public Sub EnvChangeBytes(type As Integer, newValue As Byte(), oldValue As Byte())
        Dim b As New TdsWriter()
        b.U8(type) : b.U8(newValue.Length) : b.Bytes(newValue) : b.U8(oldValue.Length) : b.Bytes(oldValue)
        Sized(&HE3, b)
    End Sub

    ' ERROR (&HAA) or INFO (&HAB).
    Public Sub Message(token As Integer, number As Integer, cls As Integer, text As String)
        Dim b As New TdsWriter()
        ' In this stub the state and the line number are always 1 and the procedure name is always
        ' empty. SQL Server instead reports the actual state, line and procedure of the message.
        b.I32(number) : b.U8(1) : b.U8(cls) : b.USVarChar(text)
        b.BVarChar(Program.ServerName) : b.BVarChar("") : b.I32(1)
        Sized(token, b)
    End Sub

    Public Sub LoginAck(tdsVersion As Byte())
        Dim b As New TdsWriter()
        b.U8(1) : b.Bytes(tdsVersion) : b.BVarChar("Microsoft SQL Server") : b.Bytes({15, 0, 7, 208})
        Sized(&HAD, b)
    End Sub

    ' DONE (&HFD), DONEPROC (&HFE) or DONEINPROC (&HFF); the last one written loses DONE_MORE in Finish.
    Public Sub Done(token As Integer, status As Integer, curCmd As Integer, count As Long)
        U8(token)
        lastDone = Buf.Position
        U16(status) : U16(curCmd) : I64(count)
    End Sub

    Public ReadOnly Property HasDone As Boolean
        Get
            Return lastDone >= 0
        End Get
    End Property

    Public Sub Finish()
        If lastDone < 0 Then Return
        Dim a = Buf.GetBuffer()
        a(CInt(lastDone)) = CByte(a(CInt(lastDone)) And Not 1)
    End Sub
End Class

' Reads a request's payload.
Friend Class TdsReader
    Public ReadOnly Data As Byte()
    Public Pos As Integer

    Public Sub New(data As Byte())
        Me.Data = data
    End Sub
    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= Data.Length
        End Get
    End Property
    Public Function U8() As Integer
        Pos += 1
        Return Data(Pos - 1)
    End Function
    Public Function U16() As Integer
        Pos += 2
        Return BitConverter.ToUInt16(Data, Pos - 2)
    End Function
    Public Function I32() As Integer
        Pos += 4
        Return BitConverter.ToInt32(Data, Pos - 4)
    End Function
    Public Function Bytes(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(Data, Pos, b, 0, n)
        Pos += n
        Return b
    End Function
    Public Function Uni(chars As Integer) As String
        Pos += chars * 2
        Return Encoding.Unicode.GetString(Data, Pos - chars * 2, chars * 2)
    End Function
    Public Function BVarChar() As String
        Return Uni(U8())
    End Function

    ' Skips ALL_HEADERS (TDS 7.2 and later).
    Public Sub SkipHeaders()
        Dim total = I32()
        Pos += total - 4
    End Sub

    ' One RPC parameter value: TYPE_INFO then the value. Returns DBNull.Value for NULL.
    Public Function TypedValue() As Object
        Dim t = U8()
        Select Case t
            Case &H1F : Return DBNull.Value
            Case &H30 : Return CByte(U8())
            Case &H32 : Return U8() <> 0
            Case &H34 : Return CShort(U16())
            Case &H38 : Return I32()
            Case &H7F : Return BitConverter.ToInt64(Bytes(8), 0)
            Case &H3B : Return BitConverter.ToSingle(Bytes(4), 0)
            Case &H3E : Return BitConverter.ToDouble(Bytes(8), 0)
            Case &H3D : Return DateTimeValue(8)
            Case &H3A : Return DateTimeValue(4)
            Case &H3C : Return MoneyValue(8)
            Case &H7A : Return MoneyValue(4)
            Case &H26, &H68, &H6D, &H6F, &H6E, &H24 ' INTN, BITN, FLTN, DATETIMN, MONEYN, GUID
                U8()
                Dim n = U8()
                If n = 0 Then Return DBNull.Value
                Select Case t
                    Case &H26
                        Select Case n
                            Case 1 : Return CByte(U8())
                            Case 2 : Return CShort(U16())
                            Case 4 : Return I32()
                            Case Else : Return BitConverter.ToInt64(Bytes(8), 0)
                        End Select
                    Case &H68 : Return U8() <> 0
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(Bytes(4), 0)), BitConverter.ToDouble(Bytes(8), 0))
                    Case &H6F : Return DateTimeValue(n)
                    Case &H6E : Return MoneyValue(n)
                    Case Else : Return New Guid(Bytes(16))
                End Select
            Case &H6A, &H6C, &H37, &H3F ' DECIMALN, NUMERICN
                U8()
                U8()
                Dim scale = U8()
                Dim n = U8()
                If n = 0 Then Return DBNull.Value
                Dim sign = U8()
                Dim mag = Bytes(n - 1)
                Dim v = New Numerics.BigInteger(mag.Concat({CByte(0)}).ToArray())
                Dim d = CDec(v) / CDec(Math.Pow(10, scale))
                Return If(sign = 0, -d, d)
            Case &H28 ' DATE
                If U8() = 0 Then Return DBNull.Value
                Return New DateTime(1, 1, 1).AddDays(Int3())
            Case &H29, &H2A, &H2B ' TIME, DATETIME2, DATETIMEOFFSET
                Dim scale = U8()
                Dim n = U8()
                If n = 0 Then Return DBNull.Value
                Dim tb = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                Dim raw = Bytes(tb).Concat(New Byte(7 - tb) {}).ToArray()
                Dim ticks = BitConverter.ToInt64(raw, 0) * CLng(Math.Pow(10, 7 - scale))
                If t = &H29 Then Return New TimeSpan(ticks)
                Dim dt = New DateTime(1, 1, 1).AddDays(Int3()).AddTicks(ticks)
                If t = &H2A Then Return dt
                Dim offset = CShort(U16())
                Return New DateTimeOffset(dt.AddMinutes(offset), TimeSpan.FromMinutes(offset))
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD ' NVARCHAR, NCHAR, VARCHAR, CHAR, VARBINARY, BINARY
                Dim maxLen = U16()
                ' The five collation bytes are skipped and never used, so Decode reads every
                ' VARCHAR, CHAR and TEXT value as Latin-1. SQL Server instead decodes such values
                ' by the code page of the collation they carry.
                If t <> &HA5 AndAlso t <> &HAD Then Pos += 5
                Dim raw As Byte()
                If maxLen = &HFFFF Then
                    raw = Plp()
                Else
                    Dim n = U16()
                    raw = If(n = &HFFFF, Nothing, Bytes(n))
                End If
                If raw Is Nothing Then Return DBNull.Value
                Return Decode(t, raw)
            Case &H63, &H23, &H22 ' NTEXT, TEXT, IMAGE
                I32()
                If t <> &H22 Then Pos += 5
                Dim n = I32()
                If n = -1 Then Return DBNull.Value
                Return Decode(t, Bytes(n))
            Case Else
                ' Any other parameter type, such as xml or sql_variant, throws here. SQL Server
                ' accepts these types as RPC parameters.
                Throw New NotSupportedException("Parameter type 0x" & t.ToString("X2") & " is not supported.")
        End Select
    End Function

    Private Function Int3() As Integer
        Return U8() Or (U8() << 8) Or (U8() << 16)
    End Function

    Private Function Plp() As Byte()
        Dim total = BitConverter.ToUInt64(Bytes(8), 0)
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim n = I32()
            If n = 0 Then Exit Do
            ms.Write(Data, Pos, n) : Pos += n
        Loop
        Return ms.ToArray()
    End Function

    Private Shared Function Decode(t As Integer, raw As Byte()) As Object
        Select Case t
            Case &HE7, &HEF, &H63 : Return Encoding.Unicode.GetString(raw)
            Case &HA7, &HAF, &H23 : Return Encoding.Latin1.GetString(raw)
            Case Else : Return raw
        End Select
    End Function

    Private Function DateTimeValue(n As Integer) As DateTime
        If n = 4 Then Return New DateTime(1900, 1, 1).AddDays(U16()).AddMinutes(U16())
        Dim days = I32()
        Dim ticks = I32() And &HFFFFFFFFL
        Return New DateTime(1900, 1, 1).AddDays(days).AddMilliseconds(Math.Round(ticks * 10 / 3.0))
    End Function

    Private Function MoneyValue(n As Integer) As Decimal
        If n = 4 Then Return CDec(I32()) / 10000D
        Dim hi = CLng(I32())
        Dim lo = I32() And &HFFFFFFFFL
        Return CDec((hi << 32) Or lo) / 10000D
    End Function
End Class
