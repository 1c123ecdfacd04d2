' Stand-in for SQL Server: the SQL Server Agent procedures of msdb that CoinVault calls to back up
' and restore its database. Jobs are kept by name while the stand-in runs; sp_start_job runs a
' job's steps at once, in order.

Imports System.Text.RegularExpressions

Public Class AgentJobs

    Private Class Job
        Public ID As Guid = Guid.NewGuid()
        Public Steps As New List(Of String)
        Public HasServer As Boolean
    End Class

    Private m_engine As SqlEngine
    Private m_jobs As New Dictionary(Of String, Job)(StringComparer.OrdinalIgnoreCase)
    ' Databases whose last restore was WITH NORECOVERY, waiting for their log restore.
    Private m_restoring As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal engine As SqlEngine)
        m_engine = engine
    End Sub

    Public Function Execute(ByVal strProc As String, ByVal params As List(Of TdsParameter)) As List(Of SqlResult)
        Dim strName As String = CStr(Value(params, "@job_name"))
        Select Case strProc.Split("."c).Last().ToLowerInvariant()
            Case "sp_add_job"
                If m_jobs.ContainsKey(strName) Then Throw New SqlEngineException("The specified @job_name ('" & strName & "') already exists.", 14261)
                Dim objJob As New Job
                m_jobs(strName) = objJob
                For Each p As TdsParameter In params
                    If p.IsOutput AndAlso p.Name.ToLowerInvariant() = "@job_id" Then p.Value = objJob.ID : p.Type = TdsType.Guid
                Next
            Case "sp_add_jobstep"
                FindJob(strName).Steps.Add(CStr(Value(params, "@command")))
            Case "sp_add_jobserver"
                FindJob(strName).HasServer = True
            Case "sp_delete_job"
                FindJob(strName)
                m_jobs.Remove(strName)
            Case "sp_start_job"
                Dim objJob As Job = FindJob(strName)
                If Not objJob.HasServer Then Throw New SqlEngineException("Cannot start job '" & strName & "' because it does not have any job server or servers defined.", 14256)
                For Each strCommand As String In objJob.Steps
                    RunStep(strCommand)
                Next
            Case Else
                Throw New SqlEngineException("Could not find stored procedure '" & strProc & "'.", 2812)
        End Select
        Return New List(Of SqlResult)
    End Function

    Private Function FindJob(ByVal strName As String) As Job
        If Not m_jobs.ContainsKey(strName) Then Throw New SqlEngineException("The specified @job_name ('" & strName & "') does not exist.", 14262)
        Return m_jobs(strName)
    End Function

    Private Shared Function Value(ByVal params As List(Of TdsParameter), ByVal strName As String) As Object
        For Each p As TdsParameter In params
            If String.Compare(p.Name, strName, True) = 0 Then Return p.Value
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' BACKUP DATABASE|LOG [db] TO DISK = 'file' adds a copy of the database to the backup sets in
    ''' the file, or WITH INIT replaces them with it; RESTORE DATABASE [db] FROM DISK = 'file' puts
    ''' the file's first set in the database's place, and RESTORE LOG checks that its file is there
    ''' and that the restore before it was WITH NORECOVERY. A backslash in the file name is a folder
    ''' separator here.
    ''' </summary>
    Private Sub RunStep(ByVal strCommand As String)
        Dim m As Match = Regex.Match(strCommand, "^\s*(backup|restore)\s+(database|log)\s+\[((?:[^\]]|\]\])+)\]\s+(to|from)\s+disk\s*=\s*'((?:[^']|'')*)'(?:\s+with\s+(init|norecovery|recovery))?\s*$", RegexOptions.IgnoreCase)
        If Not m.Success Then Throw New SqlEngineException("The job step could not be run: " & strCommand, 50000)
        Dim strDatabase As String = m.Groups(3).Value.Replace("]]", "]")
        Dim strFile As String = m.Groups(5).Value.Replace("''", "'").Replace("\"c, Path.DirectorySeparatorChar)
        Dim strWith As String = m.Groups(6).Value.ToLowerInvariant()
        Dim strDatabaseFile As String = m_engine.DatabaseFile(strDatabase)
        If m.Groups(1).Value.ToLowerInvariant() = "backup" Then
            Dim sets As List(Of Byte()) = If(strWith = "init" OrElse Not File.Exists(strFile), New List(Of Byte()), ReadSets(strFile))
            sets.Add(File.ReadAllBytes(strDatabaseFile))
            Using writer As New BinaryWriter(File.Create(strFile))
                For Each data As Byte() In sets
                    writer.Write(data.Length)
                    writer.Write(data)
                Next
            End Using
        ElseIf Not File.Exists(strFile) Then
            Throw New SqlEngineException("Cannot open backup device '" & strFile & "'. Operating system error 2(The system cannot find the file specified.).", 3201)
        ElseIf m.Groups(2).Value.ToLowerInvariant() = "database" Then
            File.WriteAllBytes(strDatabaseFile, ReadSets(strFile)(0))
            If strWith = "norecovery" Then m_restoring.Add(strDatabase) Else m_restoring.Remove(strDatabase)
        ElseIf Not m_restoring.Contains(strDatabase) Then
            Throw New SqlEngineException("The preceding restore operation did not specify WITH NORECOVERY or WITH STANDBY. Restart the restore sequence, specifying WITH NORECOVERY or WITH STANDBY for all but the final step.", 4306)
        ElseIf strWith <> "norecovery" Then
            m_restoring.Remove(strDatabase)
        End If
    End Sub

    ''' <summary>
    ''' The backup sets of a file, oldest first: each is its length, then a copy of the database.
    ''' </summary>
    Private Shared Function ReadSets(ByVal strFile As String) As List(Of Byte())
        Dim sets As New List(Of Byte())
        Using reader As New BinaryReader(File.OpenRead(strFile))
            While reader.BaseStream.Position < reader.BaseStream.Length
                sets.Add(reader.ReadBytes(reader.ReadInt32()))
            End While
        End Using
        Return sets
    End Function

End Class
