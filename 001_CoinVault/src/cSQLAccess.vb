Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' Wraps SQL Server access through SqlClient: it builds a connection string, then runs text
''' queries, scalar queries, reader queries, DataSet fills and stored procedures. The connection
''' string lives in a Shared field, so every instance uses whatever string was written last, while
''' server, database, user and password are per-instance fields filled only by the paths that build
''' the string from parts. Most query methods open a fresh connection per call and close it
''' themselves, but the reader overload, Update, OpenConnection and the Connect methods hand a
''' connection to the caller, and NonQuerySP reuses the instance's own m_sqlConnection.
''' </summary>
Public Class cSQLAccess
    Private m_strDBUserName As String = ""
    Private m_strDBPassword As String = ""
    Private m_strServer As String = ""
    Private m_strDBName As String = ""
    ''' <summary>
    ''' Built in each constructor from the shared string as it stood at that moment; only NonQuerySP
    ''' uses it, and it stays open between those calls.
    ''' </summary>
    Private m_sqlConnection As SqlConnection
    Private m_arrParmList As New System.Collections.ArrayList
    'first time we call the constructor the static variable will
    'not be defined.  It will remain defined for all other calls
    'to this class from different modules.
    Private Shared m_strConnectionString As String = ""

    ReadOnly Property ConnectionString() As String
        Get
            Return m_strConnectionString
        End Get
    End Property

    ''' <summary>
    ''' Empty on instances whose constructor neither ran SetDBConnectionString nor received the
    ''' parts, such as the one-string constructor or a parameterless one created after the shared
    ''' string was already set.
    ''' </summary>
    ReadOnly Property DBName() As String
        Get
            Return m_strDBName
        End Get
    End Property

    ReadOnly Property DBServerName() As String
        Get
            Return m_strServer
        End Get
    End Property

    Sub New()
        ' Only the first parameterless construction in the process builds the string; later ones
        ' reuse it and leave their own server and database fields empty.
        If m_strConnectionString.Length = 0 Then
            SetDBConnectionString()
        End If
        m_sqlConnection = New SqlConnection(m_strConnectionString)
    End Sub
    Sub New(ByVal strConnectionString As String)
        'initializer doubles as our connection string property. We want this
        'property to change after class creation
        m_strConnectionString = strConnectionString
        ' Instances created earlier keep their m_sqlConnection built from the old string, but
        ' their other methods read the shared field on each call and pick up this new one.
        m_sqlConnection = New SqlConnection(m_strConnectionString)
    End Sub

    ''' <summary>
    ''' Builds the string from the global server and database names with a fixed user, passes the
    ''' same four values to CreateDBSettingsInRegistry, and records them on this instance.
    ''' </summary>
    Function CreateDBConnectionString()
        Dim strServer As String
        Dim strDBName As String
        Dim strUser As String
        Dim strPwd As String

        strServer = g_strServerName
        strDBName = g_strDatabaseName
        strUser = "sa"
        strPwd = ""
        m_strConnectionString = "DATABASE=" & strDBName & ";" & _
                "SERVER=" & strServer & ";" & _
                "UID=" & strUser & ";" & _
                "PWD=" & strPwd & ";"
        CreateDBSettingsInRegistry(strServer, strDBName, strUser, strPwd)
        m_strServer = strServer
        m_strDBName = strDBName
        m_strDBUserName = strUser
        m_strDBPassword = strPwd


    End Function
    Function SetDBConnectionString()
        ' In test mode the global names always win; otherwise the registry values are used when
        ' ReadDBSettingsFromRegistry returns True, with the globals as fallback. Each branch also
        ' sets the four instance fields so DBName and DBServerName match the string chosen.
        If g_bTestMode = False Then
            'go check registry for database settings
            If ReadDBSettingsFromRegistry(m_strServer, m_strDBName, m_strDBUserName, m_strDBPassword) Then
                'great, we got the db info from the registry - now construct the connection string
                m_strConnectionString = "DATABASE=" & m_strDBName & ";" & _
                "SERVER=" & m_strServer & ";" & _
                "UID=" & m_strDBUserName & ";" & _
                "PWD=" & m_strDBPassword & ";"
            Else
                'We couldn't find the db info in the registry
                m_strConnectionString = "DATABASE=" & g_strDatabaseName & ";" & _
                "SERVER=" & g_strServerName & ";" & _
                "UID=sa;" & _
                "PWD=;"
                m_strServer = g_strServerName
                m_strDBName = g_strDatabaseName
                m_strDBUserName = "sa"
                m_strDBPassword = ""
            End If
        Else
            'In this mode we are doing our nightly "unit testing" or in other words
            'autoexecuting unit tests.
            m_strConnectionString = "DATABASE=" & g_strDatabaseName & ";" & _
            "SERVER=" & g_strServerName & ";" & _
            "UID=sa;" & _
            "PWD=;"
            m_strServer = g_strServerName
            m_strDBName = g_strDatabaseName
            m_strDBUserName = "sa"
            m_strDBPassword = ""
        End If
    End Function

    ''' <summary>
    ''' Sets both the instance fields and the shared string, so other instances switch to this
    ''' server on their next call that reads the shared field.
    ''' </summary>
    Sub New(ByVal sServer As String, ByVal sDatabase As String, ByVal sUsername As String, ByVal sPassword As String)
        m_strServer = sServer
        m_strDBName = sDatabase
        m_strDBUserName = sUsername
        m_strDBPassword = sPassword
        m_strConnectionString = "DATABASE=" & sDatabase & ";SERVER=" & sServer & ";UID=" & sUsername & ";PWD=" & sPassword & ";"
        m_sqlConnection = New SqlConnection(m_strConnectionString)
    End Sub
    ''' <summary>
    ''' The caller owns the returned connection and must close it. On failure strError holds the
    ''' message, and conn is Nothing if construction failed or an unopened connection if Open
    ''' failed.
    ''' </summary>
    Function OpenConnection(ByRef conn As SqlConnection, ByRef strError As String) As Boolean
        OpenConnection = False
        conn = Nothing
        Try
            conn = New SqlConnection(m_strConnectionString)
            conn.Open()
            OpenConnection = True
        Catch ex As Exception
            strError = ex.Message
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Returns False on any exception and closes the connection; the row count from ExecuteNonQuery
    ''' is discarded.
    ''' </summary>
    Function RunSql(ByVal strQuery As String) As Boolean
        Dim cmd As SqlCommand
        Dim conn As SqlConnection = Nothing

        RunSql = True '(assume success)
        Try
            conn = New SqlConnection(m_strConnectionString)
            conn.Open()
            cmd = New SqlCommand
            With cmd
                .CommandText = strQuery
                .Connection = conn
                .CommandType = CommandType.Text
                .ExecuteNonQuery()
            End With
            Disconnect(conn)
        Catch ex As Exception
            RunSql = False
            If Not conn Is Nothing Then conn.Close()
        End Try
    End Function
    Function RunSql(ByVal strQuery As String, ByRef objDataReader As SqlDataReader) As Boolean
        Dim cmd As SqlCommand
        Dim sqlConn As SqlConnection
        Dim strConnectionString As String = m_strConnectionString
        sqlConn = New SqlConnection(strConnectionString)
        sqlConn.Open()
        cmd = New SqlCommand(strQuery, sqlConn)
        ' CloseConnection ties the connection's life to the reader, so the caller must close the
        ' reader to release it. There is no Try here: errors propagate, and True is the only value
        ' returned.
        objDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
        RunSql = True
    End Function
    Function RunSqlIntoTable(ByVal strQuery As String, ByVal strTableName As String, ByRef objDT As DataTable) As Boolean
        Dim cmd As SqlCommand
        Dim sqlConn As SqlConnection
        Dim da As SqlDataAdapter
        Dim ds As DataSet
        Dim strConnectionString As String

        RunSqlIntoTable = False


        strConnectionString = m_strConnectionString
        sqlConn = New SqlConnection(strConnectionString)
        sqlConn.Open()
        da = New SqlDataAdapter
        ' Mapping the adapter's default source table name "Table" to strTableName makes Fill load
        ' the rows into the table of that name.
        da.TableMappings.Add("Table", strTableName)
        cmd = New SqlCommand(strQuery, sqlConn)
        cmd.CommandType = CommandType.Text
        da.SelectCommand = cmd

        ds = New DataSet
        ' Adding the caller's table first means that if its TableName equals strTableName, Fill
        ' loads into it and keeps its columns; otherwise Fill creates a new table and objDT is
        ' repointed to that one. Add throws if objDT is Nothing or already belongs to another
        ' DataSet.
        ds.Tables.Add(objDT)
        da.Fill(ds)
        ' The connection closes only on the success path; errors from Open or Fill propagate to
        ' the caller.
        sqlConn.Close()
        objDT = ds.Tables(strTableName)
        RunSqlIntoTable = True
    End Function
    Function RunSql(ByVal strQuery As String, ByVal strTableName As String, ByRef objDT As DataTable) As Boolean
        Dim cmd As SqlCommand
        Dim sqlConn As SqlConnection
        Dim da As SqlDataAdapter
        Dim ds As DataSet
        Dim strConnectionString As String

        RunSql = False


        strConnectionString = m_strConnectionString
        sqlConn = New SqlConnection(strConnectionString)
        sqlConn.Open()
        da = New SqlDataAdapter
        da.TableMappings.Add("Table", strTableName)
        cmd = New SqlCommand(strQuery, sqlConn)
        cmd.CommandType = CommandType.Text
        da.SelectCommand = cmd
        ' Unlike RunSqlIntoTable this starts from an empty DataSet, so objDT is always replaced by
        ' a new table built from the result's schema.
        ds = New DataSet(strTableName)
        da.Fill(ds)
        sqlConn.Close()

        objDT = ds.Tables(strTableName)
        RunSql = True

    End Function
    Function RunSql(ByVal sSql As String, ByVal strTableName As String) As DataSet
        Dim cmd As New SqlCommand
        Dim conn As SqlConnection = Nothing
        Dim da As New SqlDataAdapter
        Dim ds As New DataSet
        Dim strConnectionString As String = m_strConnectionString

        ' Connect returns an unopened connection; Fill opens and closes it itself when it starts
        ' closed, so Disconnect below finds it already closed.
        conn = Connect(strConnectionString)
        With cmd
            .Connection = conn
            .CommandText = sSql
            .CommandType = CommandType.Text
        End With
        With da
            .SelectCommand = cmd
            .Fill(ds, strTableName)
        End With
        Disconnect(conn)

        RunSql = ds

    End Function

    Function RunSqlRtnOneValue(ByVal strQuery As String, ByRef rtnValue As Object) As Boolean
        Dim cmd As SqlCommand
        Dim sqlConn As SqlConnection


        Try
            sqlConn = New SqlConnection(m_strConnectionString)
            sqlConn.Open()
            cmd = New SqlCommand(strQuery, sqlConn)
            cmd.CommandType = CommandType.Text
            ' ExecuteScalar gives the first column of the first row, Nothing when there are no
            ' rows and DBNull for a null value; any exception makes the result False.
            rtnValue = cmd.ExecuteScalar()
            sqlConn.Close()

            RunSqlRtnOneValue = True
        Catch
            RunSqlRtnOneValue = False
            If Not sqlConn Is Nothing Then sqlConn.Close()
        End Try
    End Function
    Sub ReadMyData(ByVal strQuery As String)
        Dim sqlConn As SqlConnection
        Dim cmd As SqlCommand
        Dim dataReader As SqlDataReader
        Dim strConnectionString As String

        strConnectionString = m_strConnectionString
        sqlConn = New SqlConnection(strConnectionString)
        cmd = New SqlCommand(strQuery, sqlConn)
        sqlConn.Open()

        dataReader = cmd.ExecuteReader()

        Do While dataReader.Read()
            ' Prints each row to the console and expects column 0 to be an Int32 and column 1 a
            ' non-null string; other types or nulls make GetInt32 or GetString throw.
            Console.WriteLine(dataReader.GetInt32(0) & _
                          ", " & dataReader.GetString(1))
        Loop

        dataReader.Close()
        sqlConn.Close()

    End Sub
    ''' <summary>
    ''' Prepares but runs nothing: it returns an unopened connection and an adapter holding the
    ''' select text and a text update command, so the caller must add update parameters, Fill and
    ''' call Update. The result is always True.
    ''' </summary>
    Function Update(ByVal strSelectQuery As String, ByVal strUpdateQuery As String, ByRef objConn As SqlConnection, ByRef objDA As SqlDataAdapter) As Boolean
        Dim strConnectionString As String
        Update = True
        strConnectionString = m_strConnectionString
        objConn = New SqlConnection(strConnectionString)

        objDA = New SqlDataAdapter(strSelectQuery, objConn)
        objDA.UpdateCommand = New SqlCommand()
        objDA.UpdateCommand.Connection = objConn
        objDA.UpdateCommand.CommandText = strUpdateQuery

    End Function
    Function NonQuerySP(ByRef Params() As SqlParameter, ByVal SpName As String) As Integer
        Dim i As Long

        NonQuerySP = 0
        Try
            ' The instance's connection is opened on first use and left open, so repeated calls on
            ' the same object share it.
            If m_sqlConnection.State <> ConnectionState.Open Then
                m_sqlConnection.Open()
            End If

            Dim cmdSP As New SqlCommand

            With cmdSP
                .CommandText = SpName  'set stored procedure name
                'begin adding all the passed params
                For i = 0 To UBound(Params)
                    .Parameters.Add(Params(i))
                Next
                .Connection = m_sqlConnection
                .CommandType = CommandType.StoredProcedure
            End With 'cmdSP
            NonQuerySP = cmdSP.ExecuteNonQuery

        Catch eError As Exception
            ' Callers receive a plain Exception carrying only the original message, not its type
            ' or inner exception.
            Throw New System.Exception(eError.Message)
        Finally
        End Try 'try
    End Function

    'overload
    Function Connect(ByVal strConn As String) As SqlConnection
        ' A non-empty argument is used as is; otherwise a string is built from the instance fields
        ' with the Server, User ID, Password and Database keywords. The connection is returned
        ' unopened.
        Connect = Nothing
        If strConn.Length > 0 Then
            Connect = New SqlConnection(strConn)
        Else
            Connect = New SqlConnection("Server=" & m_strServer & ";User ID=" & m_strDBUserName & ";Password=" & m_strDBPassword & ";Database=" & m_strDBName & ";")
        End If
    End Function
    Function Connect() As SqlConnection
        Connect = Nothing
        ' Same choice as the other overload, but between the shared string and the instance
        ' fields.
        If m_strConnectionString.Length > 0 Then
            Connect = New SqlConnection(m_strConnectionString)
        Else
            Connect = New SqlConnection("Server=" & m_strServer & ";User ID=" & m_strDBUserName & ";Password=" & m_strDBPassword & ";Database=" & m_strDBName & ";")
        End If
    End Function
    Function ConnectAndOpen() As SqlConnection
        ConnectAndOpen = Nothing
        If m_strConnectionString.Length > 0 Then
            ConnectAndOpen = New SqlConnection(m_strConnectionString)
        Else
            ConnectAndOpen = New SqlConnection("Server=" & m_strServer & ";User ID=" & m_strDBUserName & ";Password=" & m_strDBPassword & ";Database=" & m_strDBName & ";")
        End If
        ' Open errors propagate to the caller, who owns the opened connection and must close it.
        ConnectAndOpen.Open()
    End Function

    Private Sub Disconnect(ByVal oCn As SqlConnection)
        ' Only a connection that is not already closed gets closed.
        If Not oCn Is Nothing And oCn.State <> ConnectionState.Closed Then
            oCn.Close()
        End If
        oCn = Nothing
    End Sub

End Class
