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
    ''' BACKUP DATABASE|LOG [db] TO DISK = 'file' copies the database to the file; RESTORE
    ''' DATABASE [db] FROM DISK = 'file' puts the file in the database's place, and RESTORE LOG
    ''' checks that its file is there. A backslash in the file name is a folder separator here.
    ''' </summary>
    Private Sub RunStep(ByVal strCommand As String)
        Dim m As Match = Regex.Match(strCommand, "^\s*(backup|restore)\s+(database|log)\s+\[((?:[^\]]|\]\])+)\]\s+(to|from)\s+disk\s*=\s*'((?:[^']|'')*)'\s*$", RegexOptions.IgnoreCase)
        If Not m.Success Then Throw New SqlEngineException("The job step could not be run: " & strCommand, 50000)
        Dim strDatabase As String = m.Groups(3).Value.Replace("]]", "]")
        Dim strFile As String = m.Groups(5).Value.Replace("''", "'").Replace("\"c, Path.DirectorySeparatorChar)
        Dim strDatabaseFile As String = m_engine.DatabaseFile(strDatabase)
        If m.Groups(1).Value.ToLowerInvariant() = "backup" Then
            File.Copy(strDatabaseFile, strFile, True)
        ElseIf Not File.Exists(strFile) Then
            Throw New SqlEngineException("Cannot open backup device '" & strFile & "'. Operating system error 2(The system cannot find the file specified.).", 3201)
        ElseIf m.Groups(2).Value.ToLowerInvariant() = "database" Then
            File.Copy(strFile, strDatabaseFile, True)
        End If
    End Sub

End Class
