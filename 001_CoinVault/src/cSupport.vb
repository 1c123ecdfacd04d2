' Builds and launches two SQL Server Agent jobs in msdb: one backs up the application database and
' its log to a folder, and one restores them from a folder. A caller sets BackupFilePath or
' RestoreFilePath to a folder, calls CreateDBBackupJob or CreateDBRestoreJob to define the job,
' and then calls StartDBBackupJob or StartDBRestoreJob to run it. Each definition chains private
' helpers. Each helper creates a new cSQLAccess, fills an array of SqlParameter and runs one msdb
' stored procedure through NonQuerySP. All calls address the jobs by the fixed names in the name
' fields, while the IDs returned on creation are only stored for the ID properties. Helpers show
' their own errors in a message box and return False, and the public Create functions add their
' errors to the caller's list.
Imports System.Math
Public Class cSupport

    Private m_strDBBackupJobName As String = "CoinVaultBackupJob"
    Private m_strDBRestoreJobName As String = "CoinVaultRestoreJob"
    Private m_gDBBackupJobID As New Guid
    ''' <summary>
    ''' Filled the same way by AddDBRestoreJob, and read through DBRestoreJobID.
    ''' </summary>
    Private m_gDBRestoreJobID As New Guid
    ''' <summary>
    ''' A folder, not a file: the backup steps append a backslash, the database name and .dat_bak or
    ''' .log_bak. CreateDBBackupJob refuses an empty value. A value of Nothing makes its Length
    ''' check throw, and that function's Catch reports the error.
    ''' </summary>
    Private m_strBackupFilePath As String = ""
    ''' <summary>
    ''' The restore steps look in this folder for files named from the current database name, which
    ''' are the same names the backup steps write.
    ''' </summary>
    Private m_strRestoreFilePath As String = ""

    ''' <summary>
    ''' Read after CreateDBBackupJob returns True to get the ID sp_add_job assigned. Before that it
    ''' is the field's initial value.
    ''' </summary>
    Public ReadOnly Property DBBackupJobID() As Guid
        Get
            Return m_gDBBackupJobID
        End Get
    End Property

    Public ReadOnly Property DBRestoreJobID() As Guid
        Get
            Return m_gDBRestoreJobID
        End Get
    End Property

    ''' <summary>
    ''' The path is copied into the step command text when the job is defined. Changing it after
    ''' CreateDBBackupJob does not alter the job already in msdb.
    ''' </summary>
    Public Property BackupFilePath() As String
        Get
            Return m_strBackupFilePath
        End Get

        Set(ByVal Value As String)
            m_strBackupFilePath = Value
        End Set
    End Property


    ''' <summary>
    ''' Like BackupFilePath, this is used only while CreateDBRestoreJob builds the step commands.
    ''' </summary>
    Public Property RestoreFilePath() As String
        Get
            Return m_strRestoreFilePath
        End Get

        Set(ByVal Value As String)
            m_strRestoreFilePath = Value
        End Set
    End Property


    '********************************************************************************
    '* FUNCTION: 	AddDBBackupJob
    '* PURPOSE: 	This function creates the database backup job definition
    '********************************************************************************
    Private Function AddDBBackupJob() As Boolean

        ' Starts as False, so any exception leaves the function reporting failure.
        Dim bolReturnValue As Boolean = False
        Dim objSQLAccess As cSQLAccess = Nothing

        Try

            ' Holds nine parameters, indexes 0 to 8, because a VB array bound is the last index.
            Dim arParam(8) As SqlClient.SqlParameter
            Dim strStoredProc As String = "msdb.dbo.sp_add_job"
            objSQLAccess = New cSQLAccess

            arParam(0) = New SqlClient.SqlParameter("@job_name", SqlDbType.VarChar, 30)
            arParam(0).Value = m_strDBBackupJobName

            arParam(1) = New SqlClient.SqlParameter("@enabled", SqlDbType.Int)
            arParam(1).Value = 1

            arParam(2) = New SqlClient.SqlParameter("@description", SqlDbType.VarChar, 30)
            arParam(2).Value = "CoinVaultBackupJob"

            arParam(3) = New SqlClient.SqlParameter("@owner_login_name", SqlDbType.VarChar, 10)
            arParam(3).Value = "sa"

            arParam(4) = New SqlClient.SqlParameter("@notify_level_eventlog", SqlDbType.Int)
            arParam(4).Value = 2

            arParam(5) = New SqlClient.SqlParameter("@notify_level_email", SqlDbType.Int)
            arParam(5).Value = 2

            arParam(6) = New SqlClient.SqlParameter("@notify_level_netsend", SqlDbType.Int)
            arParam(6).Value = 2

            arParam(7) = New SqlClient.SqlParameter("@notify_level_page", SqlDbType.Int)
            arParam(7).Value = 2

            ' Output only: sp_add_job writes the new job's ID here, and it is read back after the
            ' call.
            arParam(8) = New SqlClient.SqlParameter("@job_id", SqlDbType.UniqueIdentifier)
            arParam(8).Direction = ParameterDirection.Output

            objSQLAccess.NonQuerySP(arParam, strStoredProc)
            ' If the output came back as DBNull, the cast throws. The Catch then shows the message
            ' and the function returns False with the ID field unchanged.
            m_gDBBackupJobID = CType(arParam(8).Value, Guid)

            bolReturnValue = True

        Catch objException As Exception
            ' Errors stop here and never reach the caller as exceptions. The only signal is the
            ' False return, which the AndAlso chain in CreateDBBackupJob tests.
            MsgBox(objException.Message)
        Finally
            ' Only clears the local reference; no method of cSQLAccess is called here.
            objSQLAccess = Nothing
        End Try

        Return bolReturnValue

    End Function

    '********************************************************************************
    '* FUNCTION: 	AddDBBackupDataJobStep
    '* PURPOSE: 	This function adds the database backup data job step 
    '********************************************************************************
    Private Function AddDBBackupDataJobStep() As Boolean

        Dim bolReturnValue As Boolean = False
        Dim objSQLAccess As cSQLAccess = Nothing

        Try

            Dim arParam(5) As SqlClient.SqlParameter
            Dim strStoredProc As String = "msdb.dbo.sp_add_jobstep"
            objSQLAccess = New cSQLAccess
            ' Called before the command text below reads DBName.
            objSQLAccess.SetDBConnectionString()

            ' The step is attached to the job by name, so AddDBBackupJob must already have created
            ' it.
            arParam(0) = New SqlClient.SqlParameter("@job_name", SqlDbType.VarChar, 30)
            arParam(0).Value = m_strDBBackupJobName

            arParam(1) = New SqlClient.SqlParameter("@step_name", SqlDbType.VarChar, 30)
            arParam(1).Value = "Backup CoinVault Data"

            arParam(2) = New SqlClient.SqlParameter("@subsystem", SqlDbType.VarChar, 30)
            arParam(2).Value = "TSQL"

            arParam(3) = New SqlClient.SqlParameter("@command", SqlDbType.VarChar, -1)
            ' Brackets around the database name have ']' doubled, and quoted text has "'" doubled.
            ' For example, folder D:\Coin's and database Coins give: BACKUP DATABASE [Coins] TO
            ' DISK = 'D:\Coin''s\Coins.dat_bak' WITH INIT. INIT replaces the backup sets in the file,
            ' so the restore, which reads the first set, gets the latest backup.
            arParam(3).Value = "BACKUP DATABASE [" & Replace(objSQLAccess.DBName, "]", "]]") & "] " & _
                                "TO DISK = '" & Replace(m_strBackupFilePath, "'", "''") & "\" & Replace(objSQLAccess.DBName, "'", "''") & ".dat_bak' WITH INIT"

            arParam(4) = New SqlClient.SqlParameter("@on_success_action", SqlDbType.Int)
            arParam(4).Value = 3

            ' SQL Server Agent may retry this step up to five times before treating it as failed.
            arParam(5) = New SqlClient.SqlParameter("@retry_attempts", SqlDbType.Int)
            arParam(5).Value = 5

            ' Steps are appended in the order these calls run, and CreateDBBackupJob adds the data
            ' step before the log step.
            objSQLAccess.NonQuerySP(arParam, strStoredProc)
            bolReturnValue = True

        Catch objException As Exception
            MsgBox(objException.Message)
        Finally
            objSQLAccess = Nothing
        End Try

        Return bolReturnValue

    End Function

    '********************************************************************************
    '* FUNCTION: 	AddDBBackupLogJobStep
    '* PURPOSE: 	This function adds the database backup log job step 
    '********************************************************************************
    Private Function AddDBBackupLogJobStep() As Boolean

        Dim bolReturnValue As Boolean = False
        Dim objSQLAccess As cSQLAccess = Nothing

        Try

            Dim arParam(5) As SqlClient.SqlParameter
            Dim strStoredProc As String = "msdb.dbo.sp_add_jobstep"
            objSQLAccess = New cSQLAccess
            objSQLAccess.SetDBConnectionString()

            arParam(0) = New SqlClient.SqlParameter("@job_name", SqlDbType.VarChar, 30)
            arParam(0).Value = m_strDBBackupJobName

            arParam(1) = New SqlClient.SqlParameter("@step_name", SqlDbType.VarChar, 30)
            arParam(1).Value = "Backup CoinVault Log"

            arParam(2) = New SqlClient.SqlParameter("@subsystem", SqlDbType.VarChar, 30)
            arParam(2).Value = "TSQL"

            arParam(3) = New SqlClient.SqlParameter("@command", SqlDbType.VarChar, -1)
            ' Uses the same quoting as the data step. With folder D:\Backups and database Coins,
            ' the command is BACKUP LOG [Coins] TO DISK = 'D:\Backups\Coins.log_bak' WITH INIT, so
            ' each run keeps only the newest log backup in that file.
            arParam(3).Value = "BACKUP LOG [" & Replace(objSQLAccess.DBName, "]", "]]") & "] " & _
                                "TO DISK = '" & Replace(m_strBackupFilePath, "'", "''") & "\" & Replace(objSQLAccess.DBName, "'", "''") & ".log_bak' WITH INIT"

            arParam(4) = New SqlClient.SqlParameter("@on_success_action", SqlDbType.Int)
            arParam(4).Value = 3

            arParam(5) = New SqlClient.SqlParameter("@retry_attempts", SqlDbType.Int)
            arParam(5).Value = 5

            objSQLAccess.NonQuerySP(arParam, strStoredProc)
            bolReturnValue = True

        Catch objException As Exception
            MsgBox(objException.Message)
        Finally
            objSQLAccess = Nothing
        End Try

        Return bolReturnValue

    End Function

    '********************************************************************************
    '* FUNCTION: 	AddDBBackupTargetServer
    '* PURPOSE: 	This function adds the target server for the database backup job 
    '********************************************************************************
    Private Function AddDBBackupTargetServer() As Boolean

        Dim bolReturnValue As Boolean = False
        Dim objSQLAccess As cSQLAccess = Nothing

        Try

            ' Holds two parameters: the job name and the target server.
            Dim arParam(1) As SqlClient.SqlParameter
            Dim strStoredProc As String = "msdb.dbo.sp_add_jobserver"
            objSQLAccess = New cSQLAccess
            objSQLAccess.SetDBConnectionString()

            arParam(0) = New SqlClient.SqlParameter("@job_name", SqlDbType.VarChar, 30)
            arParam(0).Value = m_strDBBackupJobName

            arParam(1) = New SqlClient.SqlParameter("@server_name", SqlDbType.VarChar, 30)
            ' Targets the server named by DBServerName, read after SetDBConnectionString. SQL
            ' Server Agent runs a job only on a server that has been added to it this way.
            arParam(1).Value = objSQLAccess.DBServerName

            objSQLAccess.NonQuerySP(arParam, strStoredProc)
            bolReturnValue = True

        Catch objException As Exception
            MsgBox(objException.Message)
        Finally
            objSQLAccess = Nothing
        End Try

        Return bolReturnValue

    End Function

    '********************************************************************************
    '* FUNCTION: 	DeleteDBBackupJob
    '* PURPOSE: 	This function deletes the database backup job definition
    '********************************************************************************
    Private Function DeleteDBBackupJob() As Boolean

        Dim bolReturnValue As Boolean = False
        Dim objSQLAccess As cSQLAccess = Nothing

        Try

            ' A bound of 0 declares a single parameter.
            Dim arParam(0) As SqlClient.SqlParameter
            Dim strStoredProc As String = "msdb.dbo.sp_delete_job"
            objSQLAccess = New cSQLAccess

            arParam(0) = New SqlClient.SqlParameter("@job_name", SqlDbType.VarChar, 30)
            arParam(0).Value = m_strDBBackupJobName

            ' sp_delete_job removes the job together with its steps and server link. sp_add_job
            ' fails for a name that already exists, so a repeated CreateDBBackupJob stops at its
            ' first helper unless this removal has run.
            objSQLAccess.NonQuerySP(arParam, strStoredProc)
            bolReturnValue = True

        Catch objException As Exception
            MsgBox(objException.Message)
        Finally
            objSQLAccess = Nothing
        End Try

        Return bolReturnValue

    End Function

    '********************************************************************************
    '* FUNCTION: 	CreateDBBackupJob
    '* PURPOSE: 	This function creates the database backup job definition
    '********************************************************************************
    Public Function CreateDBBackupJob(ByRef errorList As ArrayList)

        Dim bolReturnValue As Boolean = False

        Try

            ' Checked before any msdb call, so nothing is created for an empty folder. The early
            ' return leaves bolReturnValue False.
            If m_strBackupFilePath.Length = 0 Then
                errorList.Add("A backup file path must be specified.")
                Return bolReturnValue
            End If

            ' The order is fixed: the job must exist before its steps and server are added. Each
            ' helper shows its own errors in a message box and returns False rather than throwing;
            ' the first failure ends the definition.
            bolReturnValue = AddDBBackupJob() AndAlso AddDBBackupDataJobStep() AndAlso _
                AddDBBackupLogJobStep() AndAlso AddDBBackupTargetServer()
            ' Earlier helper successes are not undone. If a step fails after AddDBBackupJob, the
            ' job stays in msdb, and the next attempt fails on its name until the job is deleted.
            If Not bolReturnValue Then errorList.Add("The backup job could not be defined.")

        Catch objException As Exception

            ' Reached only by exceptions raised in this function itself, such as the Length check
            ' on a path of Nothing, because the helpers catch their own.
            Dim strErrorDesc As String = "Error Description < " & objException.Message & "> "
            strErrorDesc += "Error Source < " & objException.Source & "> "
            strErrorDesc += "Function < cSupport.CreateDBBackupJob > "
            ' The caller's list receives this text, and the function then returns False.
            errorList.Add(strErrorDesc)

        Finally

        End Try

        Return bolReturnValue

    End Function

    '********************************************************************************
    '* FUNCTION: 	StartDBBackupJob
    '* PURPOSE: 	This function starts the database backup job
    '********************************************************************************
    Public Function StartDBBackupJob() As Boolean

        Dim bolReturnValue As Boolean = False
        Dim objSQLAccess As cSQLAccess = Nothing

        Try

            Dim arParam(0) As SqlClient.SqlParameter
            Dim strStoredProc As String = "msdb.dbo.sp_start_job"
            objSQLAccess = New cSQLAccess

            arParam(0) = New SqlClient.SqlParameter("@job_name", SqlDbType.VarChar, 30)
            ' Starts the job by name, so CreateDBBackupJob must have defined it first. Otherwise
            ' sp_start_job fails and the message box shows why.
            arParam(0).Value = m_strDBBackupJobName

            ' sp_start_job only asks SQL Server Agent to start the job and then returns. True
            ' means the start request was accepted, not that the backup finished.
            objSQLAccess.NonQuerySP(arParam, strStoredProc)
            bolReturnValue = True

        Catch objException As Exception
            MsgBox(objException.Message)
        Finally
            objSQLAccess = Nothing
        End Try

        Return bolReturnValue

    End Function

    '********************************************************************************
    '* FUNCTION: 	AddDBRestoreJob
    '* PURPOSE: 	This function creates the database restore job definition
    '********************************************************************************
    Private Function AddDBRestoreJob() As Boolean

        Dim bolReturnValue As Boolean = False
        Dim objSQLAccess As cSQLAccess = Nothing

        Try

            Dim arParam(8) As SqlClient.SqlParameter
            Dim strStoredProc As String = "msdb.dbo.sp_add_job"
            objSQLAccess = New cSQLAccess

            arParam(0) = New SqlClient.SqlParameter("@job_name", SqlDbType.VarChar, 30)
            ' The restore job has its own name, so both jobs can exist in msdb at the same time.
            arParam(0).Value = m_strDBRestoreJobName

            arParam(1) = New SqlClient.SqlParameter("@enabled", SqlDbType.Int)
            arParam(1).Value = 1

            arParam(2) = New SqlClient.SqlParameter("@description", SqlDbType.VarChar, 30)
            arParam(2).Value = "CoinVaultRestoreJob"

            arParam(3) = New SqlClient.SqlParameter("@owner_login_name", SqlDbType.VarChar, 10)
            arParam(3).Value = "sa"

            arParam(4) = New SqlClient.SqlParameter("@notify_level_eventlog", SqlDbType.Int)
            arParam(4).Value = 2

            arParam(5) = New SqlClient.SqlParameter("@notify_level_email", SqlDbType.Int)
            arParam(5).Value = 2

            arParam(6) = New SqlClient.SqlParameter("@notify_level_netsend", SqlDbType.Int)
            arParam(6).Value = 2

            arParam(7) = New SqlClient.SqlParameter("@notify_level_page", SqlDbType.Int)
            arParam(7).Value = 2

            arParam(8) = New SqlClient.SqlParameter("@job_id", SqlDbType.UniqueIdentifier)
            arParam(8).Direction = ParameterDirection.Output

            objSQLAccess.NonQuerySP(arParam, strStoredProc)
            ' The same DBNull case as in AddDBBackupJob applies: the cast throws and the function
            ' returns False.
            m_gDBRestoreJobID = CType(arParam(8).Value, Guid)

            bolReturnValue = True

        Catch objException As Exception
            MsgBox(objException.Message)
        Finally
            objSQLAccess = Nothing
        End Try

        Return bolReturnValue

    End Function

    '********************************************************************************
    '* FUNCTION: 	AddDBRestoreDataJobStep
    '* PURPOSE: 	This function adds the database restore data job step 
    '********************************************************************************
    Private Function AddDBRestoreDataJobStep() As Boolean

        Dim bolReturnValue As Boolean = False
        Dim objSQLAccess As cSQLAccess = Nothing

        Try

            Dim arParam(5) As SqlClient.SqlParameter
            Dim strStoredProc As String = "msdb.dbo.sp_add_jobstep"
            objSQLAccess = New cSQLAccess
            ' Called before DBName is read for the command text.
            objSQLAccess.SetDBConnectionString()

            arParam(0) = New SqlClient.SqlParameter("@job_name", SqlDbType.VarChar, 30)
            arParam(0).Value = m_strDBRestoreJobName

            arParam(1) = New SqlClient.SqlParameter("@step_name", SqlDbType.VarChar, 30)
            ' Added first, so in the job it runs before the log step added by
            ' AddDBRestoreLogJobStep.
            arParam(1).Value = "Restore CoinVault Data"

            arParam(2) = New SqlClient.SqlParameter("@subsystem", SqlDbType.VarChar, 30)
            arParam(2).Value = "TSQL"

            arParam(3) = New SqlClient.SqlParameter("@command", SqlDbType.VarChar, -1)
            ' Uses the same quoting as the backup steps. For example, folder D:\Coin's and
            ' database Coins give: Restore DATABASE [Coins] From DISK =
            ' 'D:\Coin''s\Coins.dat_bak' WITH NORECOVERY, which leaves the database waiting for the
            ' log restore of the next step.
            arParam(3).Value = "Restore DATABASE [" & Replace(objSQLAccess.DBName, "]", "]]") & "] " & _
                                "From DISK = '" & Replace(m_strRestoreFilePath, "'", "''") & "\" & Replace(objSQLAccess.DBName, "'", "''") & ".dat_bak' WITH NORECOVERY"

            arParam(4) = New SqlClient.SqlParameter("@on_success_action", SqlDbType.Int)
            arParam(4).Value = 3

            arParam(5) = New SqlClient.SqlParameter("@retry_attempts", SqlDbType.Int)
            ' The same five retries as the backup steps.
            arParam(5).Value = 5

            objSQLAccess.NonQuerySP(arParam, strStoredProc)
            bolReturnValue = True

        Catch objException As Exception
            MsgBox(objException.Message)
        Finally
            objSQLAccess = Nothing
        End Try

        Return bolReturnValue

    End Function

    '********************************************************************************
    '* FUNCTION: 	AddDBRestoreLogJobStep
    '* PURPOSE: 	This function adds the database restore log job step 
    '********************************************************************************
    Private Function AddDBRestoreLogJobStep() As Boolean

        Dim bolReturnValue As Boolean = False
        Dim objSQLAccess As cSQLAccess = Nothing

        Try

            Dim arParam(5) As SqlClient.SqlParameter
            Dim strStoredProc As String = "msdb.dbo.sp_add_jobstep"
            objSQLAccess = New cSQLAccess
            objSQLAccess.SetDBConnectionString()

            arParam(0) = New SqlClient.SqlParameter("@job_name", SqlDbType.VarChar, 30)
            arParam(0).Value = m_strDBRestoreJobName

            arParam(1) = New SqlClient.SqlParameter("@step_name", SqlDbType.VarChar, 30)
            arParam(1).Value = "Restore CoinVault Log"

            arParam(2) = New SqlClient.SqlParameter("@subsystem", SqlDbType.VarChar, 30)
            arParam(2).Value = "TSQL"

            arParam(3) = New SqlClient.SqlParameter("@command", SqlDbType.VarChar, -1)
            ' Has no WITH option, so RESTORE LOG runs with its default RECOVERY and brings the
            ' database online after the data step's NORECOVERY. With D:\Backups and Coins, it
            ' reads 'D:\Backups\Coins.log_bak'.
            arParam(3).Value = "Restore LOG [" & Replace(objSQLAccess.DBName, "]", "]]") & "] " & _
                                "From DISK = '" & Replace(m_strRestoreFilePath, "'", "''") & "\" & Replace(objSQLAccess.DBName, "'", "''") & ".log_bak'"

            arParam(4) = New SqlClient.SqlParameter("@on_success_action", SqlDbType.Int)
            arParam(4).Value = 3

            arParam(5) = New SqlClient.SqlParameter("@retry_attempts", SqlDbType.Int)
            arParam(5).Value = 5

            ' Must follow AddDBRestoreDataJobStep, because a log restore needs a database that is
            ' still waiting after NORECOVERY.
            objSQLAccess.NonQuerySP(arParam, strStoredProc)
            bolReturnValue = True

        Catch objException As Exception
            MsgBox(objException.Message)
        Finally
            objSQLAccess = Nothing
        End Try

        Return bolReturnValue

    End Function

    '********************************************************************************
    '* FUNCTION: 	AddDBRestoreTargetServer
    '* PURPOSE: 	This function adds the target server for the database Restore job 
    '********************************************************************************
    Private Function AddDBRestoreTargetServer() As Boolean

        Dim bolReturnValue As Boolean = False
        Dim objSQLAccess As cSQLAccess = Nothing

        Try

            Dim arParam(1) As SqlClient.SqlParameter
            Dim strStoredProc As String = "msdb.dbo.sp_add_jobserver"
            objSQLAccess = New cSQLAccess
            objSQLAccess.SetDBConnectionString()

            arParam(0) = New SqlClient.SqlParameter("@job_name", SqlDbType.VarChar, 30)
            arParam(0).Value = m_strDBRestoreJobName

            arParam(1) = New SqlClient.SqlParameter("@server_name", SqlDbType.VarChar, 30)
            ' Uses the same server source as the backup job, so both jobs target the server
            ' cSQLAccess reports.
            arParam(1).Value = objSQLAccess.DBServerName

            objSQLAccess.NonQuerySP(arParam, strStoredProc)
            bolReturnValue = True

        Catch objException As Exception
            MsgBox(objException.Message)
        Finally
            objSQLAccess = Nothing
        End Try

        Return bolReturnValue

    End Function

    '********************************************************************************
    '* FUNCTION: 	DeleteDBRestoreJob
    '* PURPOSE: 	This function deletes the database Restore job definition
    '********************************************************************************
    Private Function DeleteDBRestoreJob() As Boolean

        Dim bolReturnValue As Boolean = False
        Dim objSQLAccess As cSQLAccess = Nothing

        Try

            Dim arParam(0) As SqlClient.SqlParameter
            Dim strStoredProc As String = "msdb.dbo.sp_delete_job"
            objSQLAccess = New cSQLAccess

            arParam(0) = New SqlClient.SqlParameter("@job_name", SqlDbType.VarChar, 30)
            arParam(0).Value = m_strDBRestoreJobName

            ' Removes the restore job by name, which lets CreateDBRestoreJob add it again without
            ' a duplicate-name failure.
            objSQLAccess.NonQuerySP(arParam, strStoredProc)
            bolReturnValue = True

        Catch objException As Exception
            MsgBox(objException.Message)
        Finally
            objSQLAccess = Nothing
        End Try

        Return bolReturnValue

    End Function

    '********************************************************************************
    '* FUNCTION: 	CreateDBRestoreJob
    '* PURPOSE: 	This function creates the database Restore job definition
    '********************************************************************************
    Public Function CreateDBRestoreJob(ByRef errorList As ArrayList)

        Dim bolReturnValue As Boolean = False

        Try

            ' Nothing is sent to msdb for an empty folder. A path of Nothing throws here and is
            ' reported by the Catch below.
            If m_strRestoreFilePath.Length = 0 Then
                errorList.Add("A restore file path must be specified.")
                Return bolReturnValue
            End If
            ' Same fixed order as the backup job. Helper failures show a message box, do not
            ' reach the Catch below, and end the definition.
            bolReturnValue = AddDBRestoreJob() AndAlso AddDBRestoreDataJobStep() AndAlso _
                AddDBRestoreLogJobStep() AndAlso AddDBRestoreTargetServer()
            ' As with the backup job, a partly built restore job remains in msdb after a later
            ' helper fails.
            If Not bolReturnValue Then errorList.Add("The restore job could not be defined.")

        Catch objException As Exception

            ' Only exceptions raised directly in this function arrive here. The text records the
            ' message, the source and this function's name.
            Dim strErrorDesc As String = "Error Description < " & objException.Message & "> "
            strErrorDesc += "Error Source < " & objException.Source & "> "
            strErrorDesc += "Function < cSupport.CreateDBRestoreJob > "
            errorList.Add(strErrorDesc)

        Finally

        End Try

        Return bolReturnValue

    End Function

    '********************************************************************************
    '* FUNCTION: 	StartDBRestoreJob
    '* PURPOSE: 	This function starts the database restore job
    '********************************************************************************
    Public Function StartDBRestoreJob() As Boolean

        Dim bolReturnValue As Boolean = False
        Dim objSQLAccess As cSQLAccess = Nothing

        Try

            Dim arParam(0) As SqlClient.SqlParameter
            Dim strStoredProc As String = "msdb.dbo.sp_start_job"
            objSQLAccess = New cSQLAccess

            arParam(0) = New SqlClient.SqlParameter("@job_name", SqlDbType.VarChar, 30)
            ' The job must already be defined by CreateDBRestoreJob, because sp_start_job looks it
            ' up by this name.
            arParam(0).Value = m_strDBRestoreJobName

            ' Returns once the start request is accepted. The restore itself runs later under SQL
            ' Server Agent, and its outcome is not reported back to this function.
            objSQLAccess.NonQuerySP(arParam, strStoredProc)
            bolReturnValue = True

        Catch objException As Exception
            MsgBox(objException.Message)
        Finally
            objSQLAccess = Nothing
        End Try

        Return bolReturnValue

    End Function

End Class
