' Stand-in for SQL Server: reads the parameters of a TDS RPC request.

Public Enum TdsType
    NVarChar
    Int
    BigInt
    Bit
    DateTime
    Money
    Float
    Guid
    Binary
End Enum

Public Class TdsParameter
    Public Name As String
    Public IsOutput As Boolean
    Public Type As TdsType
    Public Value As Object
End Class

Public Class TdsReader

    Public Position As Integer
    Private m_data() As Byte
    Private Shared ReadOnly s_ansi As Encoding = GetAnsi()

    Public Sub New(ByVal data() As Byte)
        m_data = data
    End Sub

    Private Shared Function GetAnsi() As Encoding
        Try
            Return Encoding.GetEncoding(1252)
        Catch ex As Exception
            Return Encoding.GetEncoding(28591)
        End Try
    End Function

    Public Function Bytes(ByVal count As Integer) As Byte()
        Dim result(count - 1) As Byte
        Array.Copy(m_data, Position, result, 0, count)
        Position += count
        Return result
    End Function

    Public Function [Byte]() As Integer
        Position += 1
        Return m_data(Position - 1)
    End Function

    Public Function ReadUShort() As Integer
        Position += 2
        Return BitConverter.ToUInt16(m_data, Position - 2)
    End Function

    Public Function Unicode(ByVal chars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(chars * 2))
    End Function

    ''' <summary>
    ''' One parameter: name, status, TYPE_INFO and value.
    ''' </summary>
    Public Function Parameter() As TdsParameter
        Dim p As New TdsParameter
        p.Name = Unicode([Byte]())
        p.IsOutput = ([Byte]() And 1) <> 0
        Dim bType As Integer = [Byte]()
        Select Case bType
            Case &H30, &H32, &H34, &H38, &H7F, &H3C, &H7A, &H3D, &H3A, &H3B, &H3E, &H1F
                ' fixed-length types
                Dim iSize As Integer = FixedSize(bType)
                p.Value = Convert(bType, Bytes(iSize), 0, p)
            Case &H24, &H26, &H68, &H6D, &H6E, &H6F, &H28
                If bType <> &H28 Then [Byte]()
                Dim iLen As Integer = [Byte]()
                p.Value = If(iLen = 0, DBNull.Value, Convert(bType, Bytes(iLen), 0, p))
            Case &H6A, &H6C, &H2A, &H29, &H2B
                If bType = &H6A OrElse bType = &H6C Then [Byte]() : [Byte]()
                Dim iScale As Integer = [Byte]()
                Dim iLen As Integer = [Byte]()
                p.Value = If(iLen = 0, DBNull.Value, Convert(bType, Bytes(iLen), iScale, p))
            Case &HA5, &HA7, &HAD, &HAF, &HE7, &HEF
                Dim iMax As Integer = ReadUShort()
                ' The collation bytes are skipped, so varchar and text values are always decoded
                ' as Windows-1252, or Latin-1 where that code page is missing. SQL Server uses the
                ' collation the client sends.
                If bType = &HA7 OrElse bType = &HAF OrElse bType = &HE7 OrElse bType = &HEF Then Bytes(5)
                Dim data() As Byte
                If iMax = &HFFFF Then
                    data = Plp()
                Else
                    Dim iLen As Integer = ReadUShort()
                    data = If(iLen = &HFFFF, Nothing, Bytes(iLen))
                End If
                p.Value = If(data Is Nothing, DBNull.Value, Convert(bType, data, 0, p))
            Case &H22, &H23, &H63
                Bytes(4)
                If bType <> &H22 Then Bytes(5)
                Dim iLen As Integer = BitConverter.ToInt32(Bytes(4), 0)
                p.Value = If(iLen = -1, DBNull.Value, Convert(bType, Bytes(iLen), 0, p))
            Case Else
                Throw New SqlEngineException("Unsupported parameter type " & bType & " for " & p.Name)
        End Select
        If p.Value Is Nothing OrElse IsDBNull(p.Value) Then p.Type = NullType(bType)
        Return p
    End Function

    Private Function Plp() As Byte()
        Dim lTotal As ULong = BitConverter.ToUInt64(Bytes(8), 0)
        If lTotal = ULong.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim iChunk As Integer = BitConverter.ToInt32(Bytes(4), 0)
            If iChunk = 0 Then Exit Do
            ms.Write(Bytes(iChunk), 0, iChunk)
        Loop
        Return ms.ToArray()
    End Function

    Private Shared Function FixedSize(ByVal bType As Integer) As Integer
        Select Case bType
            Case &H1F : Return 0
            Case &H30, &H32 : Return 1
            Case &H34 : Return 2
            Case &H38, &H7A, &H3A, &H3B : Return 4
            Case Else : Return 8
        End Select
    End Function

    Private Shared Function NullType(ByVal bType As Integer) As TdsType
        Select Case bType
            Case &H26, &H38, &H30, &H34 : Return TdsType.Int
            Case &H7F : Return TdsType.BigInt
            Case &H68, &H32 : Return TdsType.Bit
            Case &H6F, &H3D, &H3A, &H28, &H2A : Return TdsType.DateTime
            ' Decimal and numeric parameters are reported as Money here, while SQL Server keeps
            ' them as decimal with their own precision and scale.
            Case &H6E, &H3C, &H7A, &H6A, &H6C : Return TdsType.Money
            Case &H6D, &H3B, &H3E : Return TdsType.Float
            Case &H24 : Return TdsType.Guid
            Case &H22, &HA5, &HAD : Return TdsType.Binary
            Case Else : Return TdsType.NVarChar
        End Select
    End Function

    ''' <summary>
    ''' Turns the value bytes of a type into a .NET value and sets the parameter's TdsType.
    ''' </summary>
    Private Shared Function Convert(ByVal bType As Integer, ByVal v() As Byte, ByVal iScale As Integer, ByVal p As TdsParameter) As Object
        p.Type = NullType(bType)
        Select Case bType
            Case &H1F : Return DBNull.Value
            Case &H26, &H30, &H34, &H38, &H7F
                Select Case v.Length
                    Case 1 : p.Type = TdsType.Int : Return CInt(v(0))
                    Case 2 : p.Type = TdsType.Int : Return CInt(BitConverter.ToInt16(v, 0))
                    Case 4 : p.Type = TdsType.Int : Return BitConverter.ToInt32(v, 0)
                    Case Else : p.Type = TdsType.BigInt : Return BitConverter.ToInt64(v, 0)
                End Select
            Case &H68, &H32 : Return v(0) <> 0
            Case &H6D, &H3B, &H3E
                Return If(v.Length = 4, CDbl(BitConverter.ToSingle(v, 0)), BitConverter.ToDouble(v, 0))
            Case &H6E, &H3C, &H7A
                If v.Length = 4 Then Return BitConverter.ToInt32(v, 0) / 10000D
                Return ((CLng(BitConverter.ToInt32(v, 0)) << 32) Or BitConverter.ToUInt32(v, 4)) / 10000D
            Case &H6F, &H3D, &H3A
                If v.Length = 4 Then Return New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2))
                Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(v, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(v, 4) / 0.3))
            Case &H28
                Return New Date(1, 1, 1).AddDays(v(0) Or (v(1) << 8) Or (v(2) << 16))
            Case &H2A, &H2B
                Dim lTime As Long = 0
                For i As Integer = v.Length - 4 To 0 Step -1
                    lTime = (lTime << 8) Or v(i)
                Next
                Dim iDate As Integer = v(v.Length - 3) Or (v(v.Length - 2) << 8) Or (v(v.Length - 1) << 16)
                Return New Date(1, 1, 1).AddDays(iDate).AddTicks(lTime * CLng(10 ^ (7 - iScale)))
            Case &H6A, &H6C
                Dim mag(11) As Byte
                Array.Copy(v, 1, mag, 0, Math.Min(12, v.Length - 1))
                Return New Decimal(BitConverter.ToInt32(mag, 0), BitConverter.ToInt32(mag, 4), BitConverter.ToInt32(mag, 8), v(0) = 0, CByte(iScale))
            Case &H24 : Return New Guid(v)
            Case &HA7, &HAF, &H23 : Return s_ansi.GetString(v)
            Case &HE7, &HEF, &H63 : Return Encoding.Unicode.GetString(v)
            Case Else : Return v
        End Select
    End Function

End Class
