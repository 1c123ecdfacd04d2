' Stand-in for SQL Server: one client connection speaking TDS 7.4 as the SqlClient of Mono uses
' it (PRELOGIN without encryption, LOGIN7, SQL batches and RPC requests).

Imports System.Net.Sockets

''' <summary>
''' Serves one client connection: Run reads each request message, which ReadMessage joins from
''' packets, and dispatches it by packet type. The handlers buffer reply tokens in m_out, and Send
''' then splits that buffer into reply packets. Queries and procedures go to SqlEngine; the session
''' itself keeps only the login database and the current one.
''' </summary>
Public Class TdsSession

    Private Const PKT_SQLBATCH As Byte = 1
    Private Const PKT_RPC As Byte = 3
    Private Const PKT_REPLY As Byte = 4
    Private Const PKT_LOGIN7 As Byte = 16
    Private Const PKT_PRELOGIN As Byte = 18
    Private Const PACKET_SIZE As Integer = 4096

    Private Const DONE_MORE As Integer = 1
    Private Const DONE_ERROR As Integer = 2
    Private Const DONE_COUNT As Integer = 16

    ' Latin1_General_CI_AS, code page 1252
    Private Shared ReadOnly COLLATION() As Byte = {&H9, &H4, &HD0, &H0, &H34}

    Private m_client As TcpClient
    Private m_stream As NetworkStream
    Private m_engine As SqlEngine
    Private m_strLoginDatabase As String = "master"
    Private m_strDatabase As String = "master"
    Private m_out As New MemoryStream

    Public Sub New(ByVal client As TcpClient, ByVal engine As SqlEngine)
        m_client = client
        m_stream = client.GetStream()
        m_engine = engine
    End Sub

    Public Sub Run()
        Try
            Do
                Dim bType As Byte
                Dim bStatus As Byte
                Dim msg() As Byte = ReadMessage(bType, bStatus)
                If msg Is Nothing Then Exit Do
                ' RESETCONNECTION (8) or RESETCONNECTIONSKIPTRAN (16): a pooled connection is reused.
                If (bStatus And &H18) <> 0 Then m_strDatabase = m_strLoginDatabase
                ' The reset handled just above only brings back the login database, while SQL
                ' Server also resets other session state, such as temporary tables and SET
                ' options.
                Select Case bType
                    Case PKT_PRELOGIN : Prelogin()
                    Case PKT_LOGIN7 : Login(msg)
                    Case PKT_SQLBATCH : Batch(msg)
                    Case PKT_RPC : Rpc(msg)
                    Case Else
                        WriteError(0, "Unsupported TDS packet type " & bType)
                        WriteDone(&HFD, DONE_ERROR, 0, 0)
                End Select
                Send()
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Finally
            m_client.Close()
        End Try
    End Sub

#Region "Packets"
    Private Function ReadExactly(ByVal count As Integer) As Byte()
        Dim buf(count - 1) As Byte
        Dim iRead As Integer = 0
        While iRead < count
            Dim n As Integer = m_stream.Read(buf, iRead, count - iRead)
            If n = 0 Then Return Nothing
            iRead += n
        End While
        Return buf
    End Function

    Private Function ReadMessage(ByRef bType As Byte, ByRef bStatus As Byte) As Byte()
        Dim body As New MemoryStream
        Do
            Dim header() As Byte = ReadExactly(8)
            If header Is Nothing Then Return Nothing
            bType = header(0)
            bStatus = bStatus Or header(1)
            Dim iLength As Integer = header(2) * 256 + header(3)
            Dim payload() As Byte = ReadExactly(iLength - 8)
            If payload Is Nothing Then Return Nothing
            body.Write(payload, 0, payload.Length)
            If (header(1) And 1) <> 0 Then Exit Do
        Loop
        Return body.ToArray()
    End Function

    ''' <summary>
    ''' Replies are always cut into 4096-byte packets, whatever size the client asked for; SQL
    ''' Server uses the negotiated packet size.
    ''' </summary>
    Private Sub Send()
        Dim data() As Byte = m_out.ToArray()
        m_out = New MemoryStream
        Dim iOffset As Integer = 0
        Dim bPacketID As Byte = 1
        Do
            Dim iChunk As Integer = Math.Min(PACKET_SIZE - 8, data.Length - iOffset)
            Dim bLast As Boolean = iOffset + iChunk >= data.Length
            Dim header() As Byte = {PKT_REPLY, CByte(If(bLast, 1, 0)), CByte((iChunk + 8) \ 256), CByte((iChunk + 8) Mod 256), 0, 0, bPacketID, 0}
            m_stream.Write(header, 0, 8)
            m_stream.Write(data, iOffset, iChunk)
            iOffset += iChunk
            bPacketID = CByte((bPacketID + 1) Mod 256)
            If bLast Then Exit Do
        Loop
        m_stream.Flush()
    End Sub
#End Region

#Region "Requests"
    Private Sub Prelogin()
        ' VERSION, ENCRYPTION (2 = not supported), INSTOPT, THREADID, MARS, terminator
        Dim options()() As Byte = {New Byte() {11, 0, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim iOffset As Integer = options.Length * 5 + 1
        For i As Integer = 0 To options.Length - 1
            m_out.WriteByte(CByte(i))
            WriteUShortBE(iOffset)
            WriteUShortBE(options(i).Length)
            iOffset += options(i).Length
        Next
        m_out.WriteByte(&HFF)
        For Each opt() As Byte In options
            m_out.Write(opt, 0, opt.Length)
        Next
    End Sub

    ''' <summary>
    ''' Any login name and password are accepted and only the database is checked, whereas SQL
    ''' Server authenticates the login first.
    ''' </summary>
    Private Sub Login(ByVal msg() As Byte)
        ' The database is the ninth offset/length pair of the LOGIN7 record.
        Dim iOffset As Integer = BitConverter.ToUInt16(msg, 68)
        Dim iLength As Integer = BitConverter.ToUInt16(msg, 70)
        Dim strDatabase As String = Encoding.Unicode.GetString(msg, iOffset, iLength * 2)
        If strDatabase.Length = 0 Then strDatabase = "master"
        If Not m_engine.DatabaseExists(strDatabase) Then
            WriteError(4060, "Cannot open database """ & strDatabase & """ requested by the login. The login failed.")
            WriteDone(&HFD, DONE_ERROR, 0, 0)
            Return
        End If
        m_strLoginDatabase = strDatabase
        m_strDatabase = strDatabase

        Dim ack As New MemoryStream
        ack.WriteByte(1)
        ack.Write(New Byte() {&H74, 0, 0, 4}, 0, 4)
        Dim name() As Byte = Encoding.Unicode.GetBytes("Microsoft SQL Server")
        ack.WriteByte(CByte(name.Length \ 2))
        ack.Write(name, 0, name.Length)
        ack.Write(New Byte() {11, 0, 0, 0}, 0, 4)
        m_out.WriteByte(&HAD)
        WriteUShort(CInt(ack.Length))
        ack.WriteTo(m_out)

        WriteEnvChange(1, strDatabase, "master")
        WriteEnvChange(4, CStr(PACKET_SIZE), CStr(PACKET_SIZE))
        ' SQL collation: new value of five bytes, no old value
        m_out.WriteByte(&HE3)
        WriteUShort(8)
        m_out.WriteByte(7)
        m_out.WriteByte(5)
        m_out.Write(COLLATION, 0, 5)
        m_out.WriteByte(0)
        WriteDone(&HFD, 0, 0, 0)
    End Sub

    Private Sub Batch(ByVal msg() As Byte)
        Dim iHeaders As Integer = BitConverter.ToInt32(msg, 0)
        ' The ALL_HEADERS block, transaction descriptor included, is skipped unread; SQL Server
        ' applies it.
        Dim strSql As String = Encoding.Unicode.GetString(msg, iHeaders, msg.Length - iHeaders)
        Dim results As List(Of SqlResult)
        Try
            results = RunBatch(strSql, New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase))
        Catch ex As SqlEngineException
            WriteError(ex.Number, ex.Message)
            WriteDone(&HFD, DONE_ERROR, 0, 0)
            Return
        End Try
        WriteResults(results, &HFD)
        WriteDone(&HFD, 0, 0, 0)
    End Sub

    Private Sub Rpc(ByVal msg() As Byte)
        Dim r As New TdsReader(msg)
        r.Position = BitConverter.ToInt32(msg, 0)
        Dim strProc As String
        Dim iNameLen As Integer = r.ReadUShort()
        If iNameLen = &HFFFF Then
            Dim iProcID As Integer = r.ReadUShort()
            ' Only procedure ID 10 is mapped to its system procedure, while SQL Server also maps
            ' the other well-known IDs, such as sp_prepare.
            strProc = If(iProcID = 10, "sp_executesql", "proc" & iProcID)
        Else
            strProc = r.Unicode(iNameLen)
        End If
        r.ReadUShort() ' option flags
        Dim params As New List(Of TdsParameter)
        While r.Position < msg.Length
            params.Add(r.Parameter())
        End While

        Dim results As List(Of SqlResult)
        Try
            If strProc.ToLowerInvariant() = "sp_executesql" Then
                Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                ' The second sp_executesql parameter, the definitions, is ignored, whereas SQL
                ' Server parses it.
                For i As Integer = 2 To params.Count - 1
                    values(params(i).Name) = params(i).Value
                Next
                results = RunBatch(CStr(params(0).Value), values)
            Else
                results = m_engine.ExecuteProcedure(m_strDatabase, strProc, params)
            End If
        Catch ex As SqlEngineException
            WriteError(ex.Number, ex.Message)
            WriteDone(&HFE, DONE_ERROR, 0, 0)
            Return
        End Try
        WriteResults(results, &HFF)
        For i As Integer = 0 To params.Count - 1
            If params(i).IsOutput Then WriteReturnValue(i, params(i))
        Next
        m_out.WriteByte(&H79)
        m_out.Write(BitConverter.GetBytes(0), 0, 4)
        WriteDone(&HFE, 0, 0, 0)
    End Sub

    Private Function RunBatch(ByVal strSql As String, ByVal values As Dictionary(Of String, Object)) As List(Of SqlResult)
        Dim strBefore As String = m_strDatabase
        Dim results As List(Of SqlResult) = m_engine.Execute(m_strDatabase, strSql, values)
        If m_strDatabase <> strBefore Then WriteEnvChange(1, m_strDatabase, strBefore)
        Return results
    End Function
#End Region

#Region "Tokens"
    Private Sub WriteResults(ByVal results As List(Of SqlResult), ByVal bDoneToken As Byte)
        For Each result As SqlResult In results
            If result.Columns IsNot Nothing Then
                WriteColumns(result.Columns)
                For Each row() As Object In result.Rows
                    m_out.WriteByte(&HD1)
                    For i As Integer = 0 To row.Length - 1
                        WriteValue(result.Columns(i).Type, row(i))
                    Next
                Next
                WriteDone(bDoneToken, DONE_MORE Or DONE_COUNT, &HC1, result.Rows.Count)
            Else
                WriteDone(bDoneToken, DONE_MORE Or DONE_COUNT, result.Command, result.RowCount)
            End If
        Next
    End Sub

    Private Sub WriteColumns(ByVal columns As List(Of SqlColumn))
        m_out.WriteByte(&H81)
        WriteUShort(columns.Count)
        For Each col As SqlColumn In columns
            m_out.Write(BitConverter.GetBytes(0), 0, 4) ' user type
            ' Every column is reported nullable, where SQL Server reports each column's own
            ' nullability.
            WriteUShort(1) ' nullable
            WriteTypeInfo(col.Type)
            WriteBVarChar(col.Name)
        Next
    End Sub

    Private Sub WriteTypeInfo(ByVal t As TdsType)
        Select Case t
            Case TdsType.Int : m_out.WriteByte(&H26) : m_out.WriteByte(4)
            Case TdsType.BigInt : m_out.WriteByte(&H26) : m_out.WriteByte(8)
            Case TdsType.Bit : m_out.WriteByte(&H68) : m_out.WriteByte(1)
            Case TdsType.DateTime : m_out.WriteByte(&H6F) : m_out.WriteByte(8)
            Case TdsType.Money : m_out.WriteByte(&H6E) : m_out.WriteByte(8)
            Case TdsType.Float : m_out.WriteByte(&H6D) : m_out.WriteByte(8)
            Case TdsType.Guid : m_out.WriteByte(&H24) : m_out.WriteByte(16)
            Case TdsType.Binary : m_out.WriteByte(&HA5) : WriteUShort(&HFFFF)
            Case Else
                m_out.WriteByte(&HE7)
                WriteUShort(8000)
                m_out.Write(COLLATION, 0, 5)
        End Select
    End Sub

    Private Sub WriteValue(ByVal t As TdsType, ByVal value As Object)
        If value Is Nothing OrElse IsDBNull(value) Then
            Select Case t
                Case TdsType.Binary : m_out.Write(BitConverter.GetBytes(ULong.MaxValue), 0, 8)
                Case TdsType.NVarChar : WriteUShort(&HFFFF)
                Case Else : m_out.WriteByte(0)
            End Select
            Return
        End If
        Select Case t
            Case TdsType.Int : m_out.WriteByte(4) : m_out.Write(BitConverter.GetBytes(CInt(value)), 0, 4)
            Case TdsType.BigInt : m_out.WriteByte(8) : m_out.Write(BitConverter.GetBytes(CLng(value)), 0, 8)
            Case TdsType.Bit : m_out.WriteByte(1) : m_out.WriteByte(CByte(If(CBool(value), 1, 0)))
            Case TdsType.Float : m_out.WriteByte(8) : m_out.Write(BitConverter.GetBytes(CDbl(value)), 0, 8)
            Case TdsType.Money
                Dim lValue As Long = CLng(Math.Round(CDec(value) * 10000D))
                m_out.WriteByte(8)
                m_out.Write(BitConverter.GetBytes(CInt(lValue >> 32)), 0, 4)
                m_out.Write(BitConverter.GetBytes(CUInt(lValue And &HFFFFFFFFL)), 0, 4)
            Case TdsType.DateTime
                Dim d As Date = CDate(value)
                Dim iDays As Integer = CInt((d.Date - New Date(1900, 1, 1)).TotalDays)
                Dim iTicks As UInteger = CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                m_out.WriteByte(8)
                m_out.Write(BitConverter.GetBytes(iDays), 0, 4)
                m_out.Write(BitConverter.GetBytes(iTicks), 0, 4)
            Case TdsType.Guid
                m_out.WriteByte(16)
                m_out.Write(CType(value, Guid).ToByteArray(), 0, 16)
            Case TdsType.Binary
                Dim data() As Byte = CType(value, Byte())
                m_out.Write(BitConverter.GetBytes(CLng(data.Length)), 0, 8)
                If data.Length > 0 Then
                    m_out.Write(BitConverter.GetBytes(data.Length), 0, 4)
                    m_out.Write(data, 0, data.Length)
                End If
                m_out.Write(BitConverter.GetBytes(0), 0, 4)
            Case Else
                Dim data() As Byte = Encoding.Unicode.GetBytes(CStr(value))
                If data.Length > 8000 Then Array.Resize(data, 8000)
                WriteUShort(data.Length)
                m_out.Write(data, 0, data.Length)
        End Select
    End Sub

    Private Sub WriteReturnValue(ByVal iOrdinal As Integer, ByVal param As TdsParameter)
        m_out.WriteByte(&HAC)
        WriteUShort(iOrdinal)
        WriteBVarChar(param.Name)
        m_out.WriteByte(1)
        m_out.Write(BitConverter.GetBytes(0), 0, 4)
        WriteUShort(1)
        WriteTypeInfo(param.Type)
        WriteValue(param.Type, param.Value)
    End Sub

    Private Sub WriteDone(ByVal bToken As Byte, ByVal iStatus As Integer, ByVal iCommand As Integer, ByVal lCount As Long)
        m_out.WriteByte(bToken)
        WriteUShort(iStatus)
        WriteUShort(iCommand)
        m_out.Write(BitConverter.GetBytes(lCount), 0, 8)
    End Sub

    Private Sub WriteError(ByVal iNumber As Integer, ByVal strMessage As String)
        Dim body As New MemoryStream
        ' Every error gets state 1, severity 16 and no server name, where SQL Server varies these.
        body.Write(BitConverter.GetBytes(If(iNumber = 0, 50000, iNumber)), 0, 4)
        body.WriteByte(1) ' state
        body.WriteByte(16) ' class
        Dim text() As Byte = Encoding.Unicode.GetBytes(strMessage)
        body.Write(BitConverter.GetBytes(CUShort(strMessage.Length)), 0, 2)
        body.Write(text, 0, text.Length)
        body.WriteByte(0) ' server name
        body.WriteByte(0) ' procedure name
        body.Write(BitConverter.GetBytes(1), 0, 4)
        m_out.WriteByte(&HAA)
        WriteUShort(CInt(body.Length))
        body.WriteTo(m_out)
    End Sub

    Private Sub WriteEnvChange(ByVal bType As Byte, ByVal strNew As String, ByVal strOld As String)
        m_out.WriteByte(&HE3)
        WriteUShort(3 + 2 * (strNew.Length + strOld.Length))
        m_out.WriteByte(bType)
        WriteBVarChar(strNew)
        WriteBVarChar(strOld)
    End Sub

    Private Sub WriteBVarChar(ByVal s As String)
        m_out.WriteByte(CByte(s.Length))
        Dim data() As Byte = Encoding.Unicode.GetBytes(s)
        m_out.Write(data, 0, data.Length)
    End Sub

    Private Sub WriteUShort(ByVal i As Integer)
        m_out.WriteByte(CByte(i And &HFF))
        m_out.WriteByte(CByte((i >> 8) And &HFF))
    End Sub

    Private Sub WriteUShortBE(ByVal i As Integer)
        m_out.WriteByte(CByte((i >> 8) And &HFF))
        m_out.WriteByte(CByte(i And &HFF))
    End Sub
#End Region

End Class
