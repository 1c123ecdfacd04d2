' Stand-in for SQL Server: runs the T-SQL that CoinVault sends against SQLite files, one file a
' database in the data folder. Statements that SQLite understands as they are pass through; the
' T-SQL forms the program uses are rewritten first (see Translate).

Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' Runs T-SQL batches from TDS sessions against one SQLite file per database and returns SqlResult
''' rows whose column types are guessed from the values. Execute splits a batch and handles USE and
''' CREATE/DROP DATABASE itself. It sends most other statements through Translate and Query on a
''' connection that lasts only for that batch. Unlike SQL Server, it understands only the T-SQL
''' forms Translate rewrites.
''' </summary>
Public Class SqlColumn
    Public Name As String
    Public Type As TdsType
End Class

''' <summary>
''' A result set (Columns set) or the row count of a statement without one.
''' </summary>
Public Class SqlResult
    Public Columns As List(Of SqlColumn)
    Public Rows As New List(Of Object())
    Public RowCount As Long
    Public Command As Integer
End Class

Public Class SqlEngineException
    Inherits Exception
    Public Number As Integer
    Public Sub New(ByVal strMessage As String, Optional ByVal iNumber As Integer = 50000)
        MyBase.New(strMessage)
        Number = iNumber
    End Sub
End Class

Public Class SqlEngine

    Private m_strFolder As String
    Private m_lock As New Object
    Private m_jobs As AgentJobs

    Public Sub New(ByVal strFolder As String)
        m_strFolder = strFolder
        Directory.CreateDirectory(strFolder)
        m_jobs = New AgentJobs(Me)
        If FindDatabase("master") Is Nothing Then CreateDatabase("master")
    End Sub

#Region "Databases"
    Public Function FindDatabase(ByVal strName As String) As String
        For Each strFile As String In Directory.GetFiles(m_strFolder, "*.db")
            If String.Compare(Path.GetFileNameWithoutExtension(strFile), strName, True) = 0 Then Return strFile
        Next
        Return Nothing
    End Function

    Public Function DatabaseExists(ByVal strName As String) As Boolean
        Return FindDatabase(strName) IsNot Nothing
    End Function

    Public Function DatabaseFile(ByVal strName As String) As String
        Dim strFile As String = FindDatabase(strName)
        If strFile Is Nothing Then Throw New SqlEngineException("Database '" & strName & "' does not exist. Make sure that the name is entered correctly.", 911)
        Return strFile
    End Function

    Private Sub CreateDatabase(ByVal strName As String)
        Using conn As New SqliteConnection("Data Source=" & Path.Combine(m_strFolder, strName & ".db"))
            conn.Open()
            Using cmd As SqliteCommand = conn.CreateCommand()
                cmd.CommandText = "PRAGMA user_version = 1"
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function Open(ByVal strDatabase As String) As SqliteConnection
        Dim conn As New SqliteConnection("Data Source=" & DatabaseFile(strDatabase) & ";Synchronous=Off")
        conn.Open()
        Return conn
    End Function
#End Region

#Region "Execution"
    ''' <summary>
    ''' Runs a batch of statements in the database strDatabase, which a USE statement changes.
    ''' The first failing statement ends the batch with its error.
    ''' </summary>
    Public Function Execute(ByRef strDatabase As String, ByVal strSql As String, ByVal values As Dictionary(Of String, Object)) As List(Of SqlResult)
        ' One lock covers every session, so batches run one at a time, unlike SQL Server, which
        ' runs sessions concurrently.
        SyncLock m_lock
            Dim results As New List(Of SqlResult)
            Dim conn As SqliteConnection = Nothing
            Dim strOpen As String = Nothing
            Try
                For Each strStatement As String In SplitStatements(strSql)
                    RunStatement(strDatabase, strStatement, values, results, conn, strOpen)
                Next
            Finally
                ' The connection closes after each batch, so temp tables do not outlive the batch,
                ' unlike a SQL Server session.
                If conn IsNot Nothing Then conn.Dispose()
            End Try
            Return results
        End SyncLock
    End Function

    Public Function ExecuteProcedure(ByVal strDatabase As String, ByVal strProc As String, ByVal params As List(Of TdsParameter)) As List(Of SqlResult)
        SyncLock m_lock
            Return m_jobs.Execute(strProc, params)
        End SyncLock
    End Function

    Private Sub RunStatement(ByRef strDatabase As String, ByVal strStatement As String, ByVal values As Dictionary(Of String, Object), ByVal results As List(Of SqlResult), ByRef conn As SqliteConnection, ByRef strOpen As String)
        Dim s As String = strStatement.Trim()
        If s.Length = 0 Then Return
        Dim m As Match = Regex.Match(s, "^(use|create\s+database|drop\s+database)\s+(\S+)$", RegexOptions.IgnoreCase)
        If m.Success Then
            Dim strName As String = m.Groups(2).Value.Trim("["c, "]"c)
            Select Case m.Groups(1).Value.ToLowerInvariant().Split(" "c, ControlChars.Tab)(0)
                Case "use"
                    DatabaseFile(strName)
                    strDatabase = strName
                Case "create"
                    If DatabaseExists(strName) Then Throw New SqlEngineException("Database '" & strName & "' already exists. Choose a different database name.", 1801)
                    CreateDatabase(strName)
                Case "drop"
                    If Not DatabaseExists(strName) Then Throw New SqlEngineException("Cannot drop the database '" & strName & "', because it does not exist or you do not have permission.", 3701)
                    ' Unlike SQL Server, which refuses to drop a database other sessions are
                    ' using, nothing checks for other users here.
                    If conn IsNot Nothing Then conn.Dispose() : conn = Nothing
                    SqliteConnection.ClearAllPools()
                    File.Delete(FindDatabase(strName))
            End Select
            results.Add(New SqlResult)
            Return
        End If
        ' These options are accepted and ignored, unlike SQL Server, where they change later
        ' statements; row counts still come back after SET NOCOUNT ON.
        If Regex.IsMatch(s, "^set\s+(identity_insert|nocount|ansi_\w+|quoted_identifier|arithabort|concat_null_yields_null|textsize|dateformat|language|xact_abort)\b", RegexOptions.IgnoreCase) Then Return

        If conn Is Nothing OrElse strOpen <> strDatabase Then
            If conn IsNot Nothing Then conn.Dispose()
            conn = Open(strDatabase)
            strOpen = strDatabase
        End If

        ' Only IF [NOT] EXISTS (query) followed by one statement is handled; a following ELSE or
        ' BEGIN…END block is passed on as part of that statement.
        m = Regex.Match(s, "^if\s+(not\s+)?exists\s*\(", RegexOptions.IgnoreCase)
        If m.Success Then
            Dim iClose As Integer = MatchingParen(s, m.Length - 1)
            Dim objExists As SqlResult = Query(conn, s.Substring(m.Length, iClose - m.Length), values)
            If (objExists.Rows.Count > 0) <> m.Groups(1).Success Then
                RunStatement(strDatabase, s.Substring(iClose + 1), values, results, conn, strOpen)
            End If
            Return
        End If
        results.Add(Query(conn, s, values))
    End Sub

    ''' <summary>
    ''' Runs one statement through SQLite. A statement that returns columns gives a result set,
    ''' any other gives its row count.
    ''' </summary>
    Public Function Query(ByVal conn As SqliteConnection, ByVal strStatement As String, ByVal values As Dictionary(Of String, Object)) As SqlResult
        Dim strSql As String = Translate(strStatement)
        If Regex.IsMatch(strSql, "\bsysdatabases\b", RegexOptions.IgnoreCase) Then FillSysDatabases(conn)
        ' INSERT without a column list fills every column but the identity one, as in SQL Server.
        Dim mInsert As Match = Regex.Match(strSql, "^\s*insert\s+into\s+(\[?\w+\]?)\s+values\b", RegexOptions.IgnoreCase)
        If mInsert.Success Then
            strSql = strSql.Substring(0, mInsert.Length - 6) & "(" & String.Join(",", NonIdentityColumns(conn, mInsert.Groups(1).Value)) & ") " & strSql.Substring(mInsert.Length - 6)
        End If
        Dim result As New SqlResult
        Try
            Using cmd As SqliteCommand = conn.CreateCommand()
                cmd.CommandText = strSql
                For Each m As Match In Regex.Matches(strSql, "@\w+")
                    If cmd.Parameters.Contains(m.Value) Then Continue For
                    If Not values.ContainsKey(m.Value) Then Throw New SqlEngineException("Must declare the scalar variable """ & m.Value & """.", 137)
                    cmd.Parameters.Add(New SqliteParameter(m.Value, ToSqlite(values(m.Value))))
                Next
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    If reader.FieldCount = 0 Then
                        result.RowCount = Math.Max(0, reader.RecordsAffected)
                        result.Command = CommandCode(strSql)
                        Return result
                    End If
                    result.Columns = New List(Of SqlColumn)
                    For i As Integer = 0 To reader.FieldCount - 1
                        result.Columns.Add(New SqlColumn With {.Name = reader.GetName(i)})
                    Next
                    While reader.Read()
                        Dim row(reader.FieldCount - 1) As Object
                        For i As Integer = 0 To reader.FieldCount - 1
                            row(i) = ReadValue(reader, i)
                        Next
                        result.Rows.Add(row)
                    End While
                    For i As Integer = 0 To reader.FieldCount - 1
                        SetColumnType(result, i, reader.GetDataTypeName(i))
                    Next
                End Using
            End Using
        Catch ex As SqliteException
            Throw New SqlEngineException(ex.Message.Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).Last())
        End Try
        Return result
    End Function

    Private Shared Function ReadValue(ByVal reader As SqliteDataReader, ByVal i As Integer) As Object
        If reader.IsDBNull(i) Then Return DBNull.Value
        Try
            Return reader.GetValue(i)
        Catch ex As FormatException
            Return reader.GetString(i)
        End Try
    End Function

    Private Shared Function NonIdentityColumns(ByVal conn As SqliteConnection, ByVal strTable As String) As List(Of String)
        Dim columns As New List(Of String)
        Using cmd As SqliteCommand = conn.CreateCommand()
            cmd.CommandText = "PRAGMA table_info(" & strTable & ")"
            Using reader As SqliteDataReader = cmd.ExecuteReader()
                While reader.Read()
                    If Not (CLng(reader("pk")) = 1 AndAlso CStr(reader("type")).ToUpperInvariant() = "INTEGER") Then columns.Add("[" & CStr(reader("name")) & "]")
                End While
            End Using
        End Using
        Return columns
    End Function

    Private Sub FillSysDatabases(ByVal conn As SqliteConnection)
        Using cmd As SqliteCommand = conn.CreateCommand()
            cmd.CommandText = "CREATE TEMP TABLE IF NOT EXISTS sysdatabases (name varchar(128)); DELETE FROM temp.sysdatabases"
            cmd.ExecuteNonQuery()
            cmd.CommandText = "INSERT INTO temp.sysdatabases (name) VALUES (@name)"
            Dim param As New SqliteParameter("@name")
            cmd.Parameters.Add(param)
            For Each strFile As String In Directory.GetFiles(m_strFolder, "*.db")
                param.Value = Path.GetFileNameWithoutExtension(strFile)
                cmd.ExecuteNonQuery()
            Next
        End Using
    End Sub

    Private Shared Function CommandCode(ByVal strSql As String) As Integer
        Select Case strSql.TrimStart().Split(" "c)(0).ToLowerInvariant()
            Case "insert" : Return &HC3
            Case "delete" : Return &HC4
            Case "update" : Return &HC5
            Case Else : Return 0
        End Select
    End Function

    Private Shared Function ToSqlite(ByVal value As Object) As Object
        If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
        If TypeOf value Is Boolean Then Return If(CBool(value), 1, 0)
        ' Decimals reach SQLite as doubles, so amounts lose the exact precision SQL Server keeps.
        If TypeOf value Is Decimal Then Return CDbl(value)
        If TypeOf value Is Guid Then Return value.ToString()
        Return value
    End Function

    ''' <summary>
    ''' A column's TDS type follows its values (and the declared type where all are null); a
    ''' column whose values cannot all take that type is sent as text.
    ''' </summary>
    Private Shared Sub SetColumnType(ByVal result As SqlResult, ByVal i As Integer, ByVal strDecl As String)
        Dim t As TdsType = TdsType.NVarChar
        Dim sample As Object = Nothing
        For Each row() As Object In result.Rows
            If Not IsDBNull(row(i)) Then sample = row(i) : Exit For
        Next
        If sample Is Nothing Then
            Dim d As String = If(strDecl, "").ToLowerInvariant()
            If d.Contains("int") Then
                t = TdsType.Int
            ElseIf d.Contains("bit") OrElse d.Contains("bool") Then
                t = TdsType.Bit
            ElseIf d.Contains("date") OrElse d.Contains("time") Then
                t = TdsType.DateTime
            ElseIf d.Contains("money") OrElse d.Contains("dec") OrElse d.Contains("numeric") Then
                t = TdsType.Money
            ElseIf d.Contains("float") OrElse d.Contains("real") OrElse d.Contains("double") Then
                t = TdsType.Float
            ElseIf d.Contains("image") OrElse d.Contains("binary") OrElse d.Contains("blob") Then
                t = TdsType.Binary
            End If
        ElseIf TypeOf sample Is Integer OrElse TypeOf sample Is Short OrElse TypeOf sample Is Byte Then
            t = TdsType.Int
        ElseIf TypeOf sample Is Long Then
            t = TdsType.Int
            For Each row() As Object In result.Rows
                If Not IsDBNull(row(i)) AndAlso (CLng(row(i)) > Integer.MaxValue OrElse CLng(row(i)) < Integer.MinValue) Then t = TdsType.BigInt
            Next
        ElseIf TypeOf sample Is Boolean Then
            t = TdsType.Bit
        ElseIf TypeOf sample Is Date Then
            t = TdsType.DateTime
        ElseIf TypeOf sample Is Decimal Then
            t = TdsType.Money
        ElseIf TypeOf sample Is Double OrElse TypeOf sample Is Single Then
            t = TdsType.Float
        ElseIf TypeOf sample Is Byte() Then
            t = TdsType.Binary
        ElseIf TypeOf sample Is Guid Then
            t = TdsType.Guid
        End If
        For Each row() As Object In result.Rows
            If IsDBNull(row(i)) OrElse t = TdsType.NVarChar Then Continue For
            If sample.GetType() IsNot row(i).GetType() AndAlso Not (TypeOf row(i) Is Long AndAlso t = TdsType.Int) Then
                t = TdsType.NVarChar
            End If
        Next
        If t = TdsType.NVarChar Then
            For Each row() As Object In result.Rows
                If Not IsDBNull(row(i)) AndAlso Not TypeOf row(i) Is String Then row(i) = Convert.ToString(row(i), Globalization.CultureInfo.InvariantCulture)
            Next
        End If
        result.Columns(i).Type = t
    End Sub
#End Region

#Region "Translation"
    ''' <summary>
    ''' Splits a batch at semicolons outside quotes, brackets and comments.
    ''' </summary>
    Public Shared Function SplitStatements(ByVal strSql As String) As List(Of String)
        Dim list As New List(Of String)
        Dim sb As New StringBuilder
        For Each tok As String In Tokenize(strSql)
            If tok = ";" Then
                list.Add(sb.ToString()) : sb.Length = 0
            Else
                sb.Append(tok)
            End If
        Next
        list.Add(sb.ToString())
        Return list
    End Function

    Private Shared ReadOnly s_token As New Regex("N?'(?:[^']|'')*'|\[[^\]]*\]|""[^""]*""|--[^\n]*|/\*.*?\*/|@@?\w+|[A-Za-z_#][\w$#]*|\d+(?:\.\d+)?|\s+|<>|<=|>=|!=|\|\||.", RegexOptions.Singleline)

    Public Shared Function Tokenize(ByVal strSql As String) As List(Of String)
        Dim list As New List(Of String)
        For Each m As Match In s_token.Matches(strSql)
            list.Add(m.Value)
        Next
        Return list
    End Function

    Private Shared Function IsSpace(ByVal tok As String) As Boolean
        Return tok.Trim().Length = 0 OrElse tok.StartsWith("--") OrElse tok.StartsWith("/*")
    End Function

    Private Shared Function IsString(ByVal tok As String) As Boolean
        Return tok.EndsWith("'") AndAlso tok.Length > 1
    End Function

    Private Shared Function MatchingParen(ByVal s As String, ByVal iOpen As Integer) As Integer
        Dim toks As List(Of String) = Tokenize(s.Substring(iOpen))
        Dim iDepth As Integer = 0
        Dim iPos As Integer = iOpen
        For Each tok As String In toks
            If tok = "(" Then iDepth += 1
            If tok = ")" Then iDepth -= 1
            If iDepth = 0 Then Return iPos
            iPos += tok.Length
        Next
        Throw New SqlEngineException("Incorrect syntax: missing ')'.", 102)
    End Function

    ''' <summary>
    ''' Rewrites the T-SQL forms CoinVault uses into SQLite's: dbo. and database prefixes go,
    ''' master.dbo.sysdatabases is a table of this server's databases, N'' strings lose the N,
    ''' dates written m/d/yyyy become ISO text, IsNull becomes ifnull, len length,
    ''' SCOPE_IDENTITY() and @@IDENTITY last_insert_rowid(), getdate() the local time,
    ''' CONVERT(type, x) a CAST (to n characters for char types), + beside a string operand
    ''' concatenation, a bare True or False a column name, and in CREATE TABLE an int IDENTITY
    ''' column the rowid key while text columns compare without case, as SQL Server's default
    ''' collation does.
    ''' </summary>
    Public Shared Function Translate(ByVal strSql As String) As String
        Dim toks As List(Of String) = Tokenize(strSql)
        Dim sb As New StringBuilder
        Dim i As Integer = 0
        While i < toks.Count
            Dim tok As String = toks(i)
            Dim lower As String = tok.ToLowerInvariant()
            Dim strNext As String = NextToken(toks, i)
            If IsString(tok) Then
                sb.Append(DateLiteral(If(tok.StartsWith("N"), tok.Substring(1), tok)))
            ElseIf (lower = "dbo" OrElse lower = "[dbo]") AndAlso strNext = "." Then
                ' drop "db.dbo." or "dbo."
                Dim strOut As String = sb.ToString().TrimEnd()
                If strOut.EndsWith(".") Then
                    strOut = Regex.Replace(strOut, "(\[[^\]]*\]|\w+)\s*\.$", "")
                    sb.Length = 0 : sb.Append(strOut)
                    If Not strOut.EndsWith(" ") Then sb.Append(" ")
                End If
                i = SkipTo(toks, i, ".")
            ElseIf lower = "isnull" Then
                sb.Append("ifnull")
            ElseIf lower = "len" AndAlso strNext = "(" Then
                ' SQLite's length counts trailing spaces and SQL Server's LEN does not, so 'ab '
                ' gives 3 here and 2 there.
                sb.Append("length")
            ElseIf (lower = "scope_identity" OrElse lower = "getdate") AndAlso strNext = "(" Then
                sb.Append(If(lower = "getdate", "datetime('now','localtime')", "last_insert_rowid()"))
                i = SkipTo(toks, SkipTo(toks, i, "("), ")")
            ElseIf lower = "@@identity" Then
                sb.Append("last_insert_rowid()")
            ElseIf lower = "true" OrElse lower = "false" Then
                ' T-SQL has no boolean literals: SQL Server reads a bare True as a column name.
                sb.Append("[" & tok & "]")
            ElseIf lower = "convert" AndAlso strNext = "(" Then
                Dim iOpen As Integer = SkipTo(toks, i, "(")
                Dim iClose As Integer = CloseIndex(toks, iOpen)
                Dim args As List(Of String) = SplitArgs(toks, iOpen + 1, iClose)
                Dim strType As String = args(0).Trim().ToLowerInvariant()
                ' A third CONVERT argument, the style, is ignored here, unlike SQL Server.
                Dim strExpr As String = Translate(args(1))
                Dim mLen As Match = Regex.Match(strType, "^n?(var)?char\s*\(\s*(\d+)\s*\)")
                If mLen.Success Then
                    sb.Append("substr(CAST(" & strExpr & " AS TEXT),1," & mLen.Groups(2).Value & ")")
                ElseIf strType.Contains("char") OrElse strType.Contains("text") Then
                    sb.Append("CAST(" & strExpr & " AS TEXT)")
                ElseIf strType.Contains("int") OrElse strType = "bit" Then
                    sb.Append("CAST(" & strExpr & " AS INTEGER)")
                ElseIf strType.Contains("date") Then
                    ' A CONVERT to a date type leaves the expression unchanged, where SQL Server
                    ' would convert it.
                    sb.Append(strExpr)
                Else
                    ' Decimal and money targets become REAL, a floating value, where SQL Server
                    ' keeps exact decimals.
                    sb.Append("CAST(" & strExpr & " AS REAL)")
                End If
                i = iClose
            ElseIf tok = "+" AndAlso (StringBefore(toks, i) OrElse StringAfter(toks, i)) Then
                sb.Append("||")
            ElseIf Char.IsLetter(tok(0)) AndAlso sb.Length > 0 AndAlso Char.IsDigit(sb(sb.Length - 1)) Then
                ' T-SQL reads "1883order" as a number and a keyword; SQLite needs the space.
                sb.Append(" ").Append(tok)
            Else
                sb.Append(tok)
            End If
            i += 1
        End While
        Dim strOut2 As String = sb.ToString()
        If Regex.IsMatch(strOut2, "^\s*create\s+table\b", RegexOptions.IgnoreCase) Then
            ' Seed and increment are dropped, so IDENTITY(100,5) numbers rows from 1 upward here.
            strOut2 = Regex.Replace(strOut2, "\bint\s+identity\s*\(\s*\d+\s*,\s*\d+\s*\)", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
            ' SQLite's NOCASE folds only ASCII letters, so 'É' and 'é' differ here but match under
            ' SQL Server's default collation.
            strOut2 = Regex.Replace(strOut2, "\b(n?(?:var)?char\s*\(\s*(?:\d+|max)\s*\)|n?text)(?=\s*(?:,|\)|not\b|null\b|default\b))", "$1 COLLATE NOCASE", RegexOptions.IgnoreCase)
        End If
        Return strOut2
    End Function

    Private Shared Function NextToken(ByVal toks As List(Of String), ByVal i As Integer) As String
        For j As Integer = i + 1 To toks.Count - 1
            If Not IsSpace(toks(j)) Then Return toks(j)
        Next
        Return ""
    End Function

    Private Shared Function SkipTo(ByVal toks As List(Of String), ByVal i As Integer, ByVal tok As String) As Integer
        For j As Integer = i + 1 To toks.Count - 1
            If toks(j) = tok Then Return j
        Next
        Return toks.Count - 1
    End Function

    Private Shared Function CloseIndex(ByVal toks As List(Of String), ByVal iOpen As Integer) As Integer
        Dim iDepth As Integer = 0
        For j As Integer = iOpen To toks.Count - 1
            If toks(j) = "(" Then iDepth += 1
            If toks(j) = ")" Then iDepth -= 1
            If iDepth = 0 Then Return j
        Next
        Throw New SqlEngineException("Incorrect syntax: missing ')'.", 102)
    End Function

    Private Shared Function OpenIndex(ByVal toks As List(Of String), ByVal iClose As Integer) As Integer
        Dim iDepth As Integer = 0
        For j As Integer = iClose To 0 Step -1
            If toks(j) = ")" Then iDepth += 1
            If toks(j) = "(" Then iDepth -= 1
            If iDepth = 0 Then Return j
        Next
        Return 0
    End Function

    Private Shared Function SplitArgs(ByVal toks As List(Of String), ByVal iFrom As Integer, ByVal iTo As Integer) As List(Of String)
        Dim args As New List(Of String)
        Dim sb As New StringBuilder
        Dim iDepth As Integer = 0
        For j As Integer = iFrom To iTo - 1
            If toks(j) = "(" Then iDepth += 1
            If toks(j) = ")" Then iDepth -= 1
            If toks(j) = "," AndAlso iDepth = 0 Then
                args.Add(sb.ToString()) : sb.Length = 0
            Else
                sb.Append(toks(j))
            End If
        Next
        args.Add(sb.ToString())
        Return args
    End Function

    ''' <summary>
    ''' A string literal, or a CONVERT to a character type, stands just before the + at i.
    ''' </summary>
    Private Shared Function StringBefore(ByVal toks As List(Of String), ByVal i As Integer) As Boolean
        Dim j As Integer = i - 1
        While j >= 0 AndAlso IsSpace(toks(j))
            j -= 1
        End While
        If j < 0 Then Return False
        If IsString(toks(j)) Then Return True
        If toks(j) <> ")" Then Return False
        Dim iOpen As Integer = OpenIndex(toks, j)
        Dim k As Integer = iOpen - 1
        While k >= 0 AndAlso IsSpace(toks(k))
            k -= 1
        End While
        Return k >= 0 AndAlso IsCharConvert(toks, k)
    End Function

    Private Shared Function StringAfter(ByVal toks As List(Of String), ByVal i As Integer) As Boolean
        Dim j As Integer = i + 1
        While j < toks.Count AndAlso IsSpace(toks(j))
            j += 1
        End While
        If j >= toks.Count Then Return False
        Return IsString(toks(j)) OrElse IsCharConvert(toks, j)
    End Function

    Private Shared Function IsCharConvert(ByVal toks As List(Of String), ByVal k As Integer) As Boolean
        If toks(k).ToLowerInvariant() <> "convert" Then Return False
        Dim strType As String = NextToken(toks, SkipTo(toks, k, "("))
        Return strType.ToLowerInvariant().Contains("char")
    End Function

    ''' <summary>
    ''' 'm/d/yyyy', optionally with h:mm and AM/PM, becomes 'yyyy-MM-dd HH:mm:ss.fff', as dates are stored, so that it
    ''' compares with the stored dates.
    ''' </summary>
    Private Shared Function DateLiteral(ByVal tok As String) As String
        Dim s As String = tok.Substring(1, tok.Length - 2)
        If Not Regex.IsMatch(s, "^\d{1,2}/\d{1,2}/\d{4}(\s+\d{1,2}:\d{2}(:\d{2})?(\s*[AP]M)?)?$", RegexOptions.IgnoreCase) Then Return tok
        Dim d As Date
        If Not Date.TryParse(s, Globalization.CultureInfo.GetCultureInfo("en-US"), Globalization.DateTimeStyles.None, d) Then Return tok
        Return "'" & d.ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture) & "'"
    End Function
#End Region

End Class
