' Part of the SQL Server stand-in: the SQL Server type a result column is sent as, and its values.
Imports System.Text

Public Class Column
    Public Enum Kinds
        Int
        BigInt
        Bit
        Float
        DateTime
        NVarChar
        VarBinary
    End Enum
    Public Name As String
    Public Kind As Kinds = Kinds.NVarChar
    Public InTable, Key, Identity As Boolean
    Public Size As Integer = 4000 'characters of an nvarchar; 0 for nvarchar(max)

    Public Shared Function DeclaredSize(decl As String) As Integer
        Dim m = Text.RegularExpressions.Regex.Match(decl, "\((\d+)\)")
        Return If(m.Success, Math.Min(CInt(m.Groups(1).Value), 4000), 0)
    End Function

    Public Shared Function FromDeclared(decl As String) As Kinds
        Dim d = decl.ToUpperInvariant()
        If d.Contains("DATETIME") OrElse d = "DATE" Then Return Kinds.DateTime
        If d = "BIT" Then Return Kinds.Bit
        If d.Contains("BIGINT") Then Return Kinds.BigInt
        If d.Contains("INT") Then Return Kinds.Int
        If d.Contains("BLOB") OrElse d.Contains("BINARY") OrElse d.Contains("IMAGE") Then Return Kinds.VarBinary
        ' Decimal, numeric and money columns go out as an 8-byte float in this stub, where SQL
        ' Server sends them as its own decimal or money types with exact values.
        If d.Contains("FLOA") OrElse d.Contains("REAL") OrElse d.Contains("DOUB") OrElse d.Contains("DEC") OrElse d.Contains("NUM") OrElse d.Contains("MONEY") Then Return Kinds.Float
        Return Kinds.NVarChar
    End Function

    Public Shared Function FromValue(v As Object) As Kinds
        If TypeOf v Is Long OrElse TypeOf v Is Integer Then Return Kinds.BigInt
        If TypeOf v Is Double OrElse TypeOf v Is Decimal Then Return Kinds.Float
        If TypeOf v Is Byte() Then Return Kinds.VarBinary
        If TypeOf v Is Boolean Then Return Kinds.Bit
        If TypeOf v Is Date Then Return Kinds.DateTime
        Return Kinds.NVarChar
    End Function

    Public Sub WriteMeta(w As TokenWriter)
        w.Int32(0)
        w.Int16(1 Or If(InTable AndAlso Not Identity, 8, 0) Or If(Identity, &H10, 0)) 'nullable, updateable, identity
        Select Case Kind
            Case Kinds.Int : w.Byte1(&H26) : w.Byte1(4)
            Case Kinds.BigInt : w.Byte1(&H26) : w.Byte1(8)
            Case Kinds.Bit : w.Byte1(&H68) : w.Byte1(1)
            Case Kinds.Float : w.Byte1(&H6D) : w.Byte1(8)
            Case Kinds.DateTime : w.Byte1(&H6F) : w.Byte1(8)
            Case Kinds.VarBinary : w.Byte1(&HA5) : w.Int16(&HFFFF)
            Case Else : w.Byte1(&HE7) : w.Int16(If(Size = 0, &HFFFF, Size * 2)) : w.Bytes(Session.Collation)
        End Select
        w.BVarChar(Name)
    End Sub

    Public Sub WriteValue(w As TokenWriter, v As Object)
        Dim isNull = v Is Nothing OrElse IsDBNull(v)
        Select Case Kind
            Case Kinds.Int, Kinds.BigInt, Kinds.Bit, Kinds.Float, Kinds.DateTime
                If isNull Then w.Byte1(0) : Return
        End Select
        Select Case Kind
            Case Kinds.Int : w.Byte1(4) : w.Int32(CInt(v))
            Case Kinds.BigInt : w.Byte1(8) : w.Int64(CLng(v))
            Case Kinds.Bit : w.Byte1(1) : w.Byte1(If(CBool(v), 1, 0))
            Case Kinds.Float : w.Byte1(8) : w.Bytes(BitConverter.GetBytes(CDbl(v)))
            Case Kinds.DateTime
                Dim d As Date = If(TypeOf v Is Date, CDate(v), Date.Parse(CStr(v), Globalization.CultureInfo.InvariantCulture))
                Dim days = (d.Date - New Date(1900, 1, 1)).Days
                w.Byte1(8) : w.Int32(days) : w.Int32(CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
            Case Kinds.VarBinary : w.Plp(If(isNull, Nothing, If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.UTF8.GetBytes(CStr(v)))))
            Case Else
                Dim b = If(isNull, Nothing, Encoding.Unicode.GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
                If Size = 0 Then w.Plp(b) : Return
                If b Is Nothing Then w.Int16(&HFFFF) : Return
                w.Int16(b.Length) : w.Bytes(b)
        End Select
    End Sub
End Class

''' <summary>Reads the parameters of an RPC request: name, status, TYPE_INFO and value.</summary>
Public Class ParamReader
    Private p As Byte()
    Private pos As Integer

    Public Sub New(data As Byte(), start As Integer)
        p = data : pos = start
    End Sub
    Public ReadOnly Property More As Boolean
        Get
            Return pos < p.Length
        End Get
    End Property
    Public Sub Skip(n As Integer)
        pos += n
    End Sub
    Public Function Byte1() As Integer
        pos += 1 : Return p(pos - 1)
    End Function
    Public Function UInt16() As Integer
        pos += 2 : Return BitConverter.ToUInt16(p, pos - 2)
    End Function
    Private Function Take(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(p, pos, b, 0, n)
        pos += n
        Return b
    End Function

    Public Function Param() As KeyValuePair(Of String, Object)
        Dim name = Encoding.Unicode.GetString(Take(Byte1() * 2))
        Byte1() 'status
        Dim type = Byte1()
        Dim value As Object = DBNull.Value
        Select Case type
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 'INTN, BITN, FLTN, MONEYN, DATETIMEN, GUID
                Byte1()
                Dim n = Byte1()
                If n > 0 Then value = Fixed(type, Take(n))
            Case &H30, &H34, &H38, &H7F, &H32, &H3E 'INT1, INT2, INT4, INT8, BIT, FLT8
                Dim size = If(type = &H30 OrElse type = &H32, 1, If(type = &H34, 2, If(type = &H38, 4, 8)))
                value = Fixed(If(type = &H32, &H68, If(type = &H3E, &H6D, &H26)), Take(size))
            Case &H6A, &H6C 'DECIMALN, NUMERICN
                Byte1() : Byte1()
                Dim scale = Byte1()
                Dim n = Byte1()
                If n > 0 Then
                    Dim b = Take(n)
                    Dim mag As New Numerics.BigInteger(b.Skip(1).Concat({CByte(0)}).ToArray())
                    ' A decimal or numeric parameter passes through Double in this stub, so digits
                    ' beyond what a Double holds are lost, unlike SQL Server, which keeps the
                    ' value exact.
                    value = CDec(CDbl(mag) / Math.Pow(10, scale)) * If(b(0) = 1, 1, -1)
                End If
            Case &H28 'DATE
                Dim n = Byte1()
                If n > 0 Then value = New Date(1, 1, 1).AddDays(Take(3).Select(Function(x, k) CInt(x) << (8 * k)).Sum())
            Case &H29, &H2A, &H2B 'TIME, DATETIME2, DATETIMEOFFSET
                Dim scale = Byte1()
                Dim n = Byte1()
                If n > 0 Then
                    Dim b = Take(n)
                    Dim tlen = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                    Dim units As Long = 0
                    For k = tlen - 1 To 0 Step -1
                        units = units * 256 + b(k)
                    Next
                    Dim t = TimeSpan.FromTicks(CLng(units * Math.Pow(10, 7 - scale)))
                    value = If(type = &H29 OrElse n < tlen + 3, CObj(t.ToString()), New Date(1, 1, 1).AddDays(b(tlen) + b(tlen + 1) * 256 + b(tlen + 2) * 65536).Add(t))
                End If
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD 'NVARCHAR, VARCHAR, NCHAR, CHAR, VARBINARY, BINARY
                Dim maxLen = UInt16()
                ' The five collation bytes are skipped, so VARCHAR and CHAR values are decoded
                ' with the machine's default encoding rather than by the client's collation as SQL
                ' Server does.
                If type <> &HA5 AndAlso type <> &HAD Then Take(5)
                Dim b As Byte()
                If maxLen = &HFFFF Then
                    b = Plp()
                Else
                    Dim n = UInt16()
                    b = If(n = &HFFFF, Nothing, Take(n))
                End If
                If b IsNot Nothing Then value = If(type = &HA5 OrElse type = &HAD, CObj(b), If(type = &HE7 OrElse type = &HEF, Encoding.Unicode.GetString(b), Encoding.Default.GetString(b)))
            Case &H63, &H23, &H22 'NTEXT, TEXT, IMAGE
                pos += 4
                If type <> &H22 Then Take(5)
                Dim n = BitConverter.ToInt32(p, pos)
                pos += 4
                If n >= 0 Then
                    Dim b = Take(n)
                    value = If(type = &H22, CObj(b), If(type = &H63, Encoding.Unicode.GetString(b), Encoding.Default.GetString(b)))
                End If
            Case Else
                Throw New NotSupportedException("TDS type " & type)
        End Select
        Return New KeyValuePair(Of String, Object)(name, value)
    End Function

    Private Function Plp() As Byte()
        Dim total = BitConverter.ToUInt64(p, pos)
        pos += 8
        If total = ULong.MaxValue Then Return Nothing
        Dim ms As New IO.MemoryStream
        Do
            Dim n = BitConverter.ToInt32(p, pos)
            pos += 4
            If n = 0 Then Exit Do
            ms.Write(Take(n), 0, n)
        Loop
        Return ms.ToArray()
    End Function

    Private Shared Function Fixed(type As Integer, b As Byte()) As Object
        Select Case type
            Case &H68 : Return b(0) <> 0
            Case &H6D : Return If(b.Length = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
            Case &H6E : Return If(b.Length = 4, BitConverter.ToInt32(b, 0), (CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000D
            Case &H6F
                If b.Length = 4 Then Return New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3))
            Case &H24 : Return New Guid(b).ToString()
            Case Else
                Select Case b.Length
                    Case 1 : Return CInt(b(0))
                    Case 2 : Return CInt(BitConverter.ToInt16(b, 0))
                    Case 4 : Return BitConverter.ToInt32(b, 0)
                    Case Else : Return BitConverter.ToInt64(b, 0)
                End Select
        End Select
    End Function
End Class
