Option Explicit On

Imports System
Imports System.Collections.ArrayList
Imports System.DBNull
Imports System.Collections
Imports System.Data
Imports System.Runtime.CompilerServices
Imports System.Data.SqlClient.SqlCommand

Public Class cUser

    ''' <summary>
    ''' Identifies the row that GetUser loads. GetUser overwrites this field and the five below from
    ''' the database, SearchUser turns all six into search filters through GenerateUserWhere, and
    ''' UserUpdate validates and saves them through ValidateUserData.
    ''' </summary>
    Private m_iUserID As Integer
    Private m_strFirstName As String = ""
    Private m_strLastName As String = ""
    Private m_strLoginName As String = ""
    Private m_strPassword As String = ""
    Private m_bEnabled As Boolean = False

    ''' <summary>
    ''' GetUsers and SearchUser read a negative sort ID as descending order. They use the absolute
    ''' value to pick the column, so -1 gives " order by Userid desc".
    ''' </summary>
    Public Enum UserSortIDs
        ByUserID = 1
    End Enum

    Public Property UserID() As Integer
        Get
            UserID = m_iUserID
        End Get
        Set(ByVal Value As Integer)
            m_iUserID = Value
        End Set
    End Property

    Public Property FirstName() As String
        Get
            FirstName = m_strFirstName
        End Get
        Set(ByVal Value As String)
            m_strFirstName = Value
        End Set
    End Property

    Public Property LastName() As String
        Get
            LastName = m_strLastName
        End Get
        Set(ByVal Value As String)
            m_strLastName = Value
        End Set
    End Property

    Public Property LoginName() As String
        Get
            LoginName = m_strLoginName
        End Get
        Set(ByVal Value As String)
            m_strLoginName = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Password = m_strPassword
        End Get
        Set(ByVal Value As String)
            m_strPassword = Value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Enabled = m_bEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_bEnabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Checks a login name and password against enabled rows in Users. It returns True only when
    ''' exactly one row matches, and then writes that row's UserID as text into strUserID. Zero or
    ''' several matches return False without adding any message to errorList.
    ''' </summary>
    Public Function ValidateClientLogin(ByVal strLoginName As String, ByVal strPassword As String, ByRef strUserID As String, ByRef errorList As ArrayList) As Boolean

        ' Validate Client User Login

        Dim bRetVal As Boolean = False
        Dim oDS As DataSet
        Dim oDT As DataTable
        Dim strTableName As String
        Dim strQuery As String
        Dim oData As cSQLAccess = Nothing
        Dim strAdminUser, strAdminPassword As String

        Try

            ValidateClientLogin = False

            ' With no errorList there is nowhere to report problems, so the function returns False
            ' quietly. The GoTo leaves the Try block, so the Finally block still runs.
            If IsNothing(errorList) Then
                GoTo ExitProc
            End If

            ' Trimming first means input made only of spaces also counts as missing.
            If Len(Trim(strLoginName)) = 0 Then
                errorList.Add("Login name not specified")
                GoTo ExitProc
            End If

            If Len(Trim(strPassword)) = 0 Then
                errorList.Add("Password not specified")
                GoTo ExitProc
            End If

            strTableName = "User"
            strQuery = _
                "select loginname,password,UserID from Users where loginname = ':1' " _
                & " and password = ':2' and enabled = 1"
            ' Single quotes in the input are doubled before being put inside the quoted literals.
            ' For example, O'Neil becomes O''Neil, so the value stays one string literal.
            strQuery = Replace(strQuery, ":1", Replace(strLoginName, "'", "''"))
            strQuery = Replace(strQuery, ":2", Replace(strPassword, "'", "''"))

            oData = New cSQLAccess
            oDS = oData.RunSql(strQuery, strTableName)
            ' The DataTable is looked up by the same name passed to RunSql, so the two strings
            ' must match.
            oDT = oDS.Tables(strTableName)

            If oDT.Rows.Count = 1 Then
                strUserID = oDT.Rows(0).Item("UserID").ToString
                ValidateClientLogin = True
                oDT = Nothing
            End If

        Catch ex As Exception

            Dim strError As String

            strError = "Error Validating Client Login." & vbCrLf
            strError = strError & "Error message < " & ex.Message & " > " & vbCrLf
            strError = strError & "Error source < " & ex.Source & " > " & vbCrLf
            ' Any failure, including one from RunSql, lands here. The function then returns the
            ' False it was set to at the start.
            errorList.Add(strError)

        Finally

            If Not IsNothing(oData) Then
                oData = Nothing
            End If

        End Try

ExitProc:

    End Function

    ''' <summary>
    ''' Loads every user, with no filter, into objDS and objDT. The table name is written back to
    ''' the caller through strTableName. It returns True only when at least one row came back. An
    ''' empty Users table still fills the outputs but returns False.
    ''' </summary>
    Public Function GetUsers(ByVal iSortID As UserSortIDs, ByRef objDT As DataTable, _
                ByRef objDS As DataSet, ByRef strTableName As String, ByRef errorList As ArrayList, _
                Optional ByVal iCategoryID As Integer = -1, Optional ByVal iTypeID As Integer = -1) As Boolean

        ' Return List of Users

        Dim strQuery As String, strWhere As String
        Dim strError As String
        Dim oDS As DataSet
        Dim iCount As Integer
        Dim strSort, strFinal As String
        Dim bRetVal As Boolean = False
        Dim oData As cSQLAccess = Nothing
        Dim iSort As Integer

        Try

            GetUsers = False
            strWhere = ""

            If Not IsReference(errorList) Then
                GoTo ExitProc
            End If

            strQuery = _
                    "select UserID, FirstName,LastName,LoginName,Password,Enabled,FirstName + ' ' + LastName as FullName from Users U " _
                    & " :1"

            ' The sort direction comes from the sign and the column from the absolute value. Only
            ' ByUserID (1 or -1) produces an order by column.
            If iSortID < 0 Then strSort = " desc"
            iSort = Math.Abs(iSortID)

            If iSort = UserSortIDs.ByUserID Then strFinal = " order by Userid"

            strFinal = strFinal & strSort

            ' The ":1" placeholder sits after the from clause, so the sort text becomes the end of
            ' the statement.
            strQuery = Replace(strQuery, ":1", strFinal)

            oData = New cSQLAccess
            ' An empty table name defaults to "Users". Because the parameter is ByRef, the caller
            ' learns which name to use when reading objDS.
            If strTableName.Length = 0 Then strTableName = "Users"
            objDS = oData.RunSql(strQuery, strTableName)
            objDT = objDS.Tables(strTableName)
            iCount = objDT.Rows.Count
            If iCount > 0 Then GetUsers = True

        Catch ex As Exception

            strError = "Error Description < " & ex.Message & "> "
            strError = strError & "Error Source < " & ex.Source & "> "
            strError = strError & "Function < cUser.GetUsers > "

            errorList.Add(strError)

        Finally
            If Not IsNothing(oData) Then
                oData = Nothing
            End If
        End Try

ExitProc:

    End Function

    ''' <summary>
    ''' Loads the user whose ID is in m_iUserID. On success it replaces every member field with the
    ''' first returned row, so this instance then mirrors the database. objDS receives the raw
    ''' result as well.
    ''' </summary>
    Public Function GetUser(ByRef objDS As DataSet, ByRef errorList As ArrayList) As Boolean

        ' User Details

        Dim bRetVal As Boolean = False
        Dim strError As String
        Dim oDS As DataSet
        Dim oDT As DataTable
        Dim iUsers As Integer
        Dim strTableName As String
        Dim strQuery As String
        Dim oData As cSQLAccess = Nothing

        Try

            GetUser = False

            If Not IsReference(errorList) Then
                GoTo ExitProc
            ElseIf Len(Trim(CStr(m_iUserID))) = 0 Then
                GetUser = False
                errorList.Add("User ID not specified")
                GoTo ExitProc
            End If

            strQuery = _
                    "select UserID, FirstName,LastName,LoginName,Password,Enabled,FirstName + ' ' + LastName as FullName from Users U " _
                    & "where U.UserID = :1"

            ' m_iUserID is an Integer, so its text is only digits and an optional minus sign. That
            ' is why it goes into the query without quotes.
            strQuery = Replace(strQuery, ":1", CStr(m_iUserID))

            strTableName = "Users"
            oData = New cSQLAccess
            objDS = oData.RunSql(strQuery, strTableName)
            oDT = objDS.Tables(strTableName)
            iUsers = oDT.Rows.Count

            If iUsers > 0 Then
                ' A null column value cannot be cast to String or Boolean here, so it would raise
                ' an error. That error is caught below and reported in errorList.
                m_iUserID = CType(oDT.Rows(0).Item("UserID"), Integer)
                m_strFirstName = CType(oDT.Rows(0).Item("FirstName"), String)
                m_strLastName = CType(oDT.Rows(0).Item("LastName"), String)
                m_strLoginName = CType(oDT.Rows(0).Item("LoginName"), String)
                m_strPassword = CType(oDT.Rows(0).Item("Password"), String)
                m_bEnabled = CType(oDT.Rows(0).Item("Enabled"), Boolean)
                GetUser = True
            End If

        Catch ex As Exception

            strError = "Error Description < " & ex.Message & "> "
            strError = strError & "Error Source < " & ex.Source & "> "
            ' The failing SQL is added to the message only when the global debug flag is on.
            If g_bDebug Then
                strError = strError & "Query < " & strQuery & "> "
            End If
            strError = strError & "Function < cUser.GetUser > "

            errorList.Add(strError)

        Finally
            If Not IsNothing(oData) Then
                oData = Nothing
            End If
        End Try

ExitProc:

    End Function

    ''' <summary>
    ''' Searches users with the values currently held in this instance's fields. The caller must set
    ''' FirstName, LastName, LoginName, Password and Enabled before calling. vSearchResultsOut
    ''' receives a readable summary of the criteria, or a notice when no criteria were built. The
    ''' query runs only when GenerateUserWhere succeeds.
    ''' </summary>
    Public Function SearchUser(ByVal iGroupID As Integer, ByVal iAccountID As Integer, _
                ByVal iSortID As UserSortIDs, ByRef objDT As DataTable, _
                ByRef objDS As DataSet, ByRef strTableName As String, ByRef vSearchResultsOut As Object, _
                ByRef errorList As ArrayList) As Boolean

        Dim strQuery As String, strWhere As String, strSearchFor As String
        Dim strError As String
        Dim oDS As DataSet
        Dim iCount As Integer
        Dim strSort, strFinal As String
        Dim bRetVal As Boolean = False
        Dim oData As cSQLAccess = Nothing
        Dim iSort As Integer

        ' Find the records that match the specific criteria
        ' pass in a table name for the data table
        ' pass in a data set that will be filled
        ' return the data table filled with the data

        Try

            SearchUser = False
            strWhere = ""
            strSearchFor = ""

            If Not IsReference(errorList) Then
                GoTo ExitProc
            ElseIf Len(Trim(CStr(iGroupID))) = 0 Then
                errorList.Add("Group ID not specified")
                GoTo ExitProc
            ElseIf Not IsNumeric(iGroupID) Then
                SearchUser = False
                errorList.Add("Group ID must be a numeric value")
                GoTo ExitProc
            ElseIf Len(Trim(CStr(iAccountID))) = 0 Then
                SearchUser = False
                errorList.Add("Account ID not specified")
                GoTo ExitProc
            ElseIf Not IsNumeric(iAccountID) Then
                SearchUser = False
                errorList.Add("Account ID must be a numeric value")
                GoTo ExitProc
            End If

            strQuery = _
                    "select UserID, FirstName,LastName,LoginName,Password,Enabled,FirstName + ' ' + LastName as FullName from Users U "

            ' Generate the where from the local data
            ' if no where data - don't even both to submit the request

            If GenerateUserWhere(strWhere, strSearchFor, errorList) Then
                ' Every condition starts with " and ", which the first one drops after the where.
                strWhere = " where " & Mid(strWhere, Len(" and "))
                ' The summary string is handed back even when no rows match, so the caller can
                ' show what was searched for.
                vSearchResultsOut = strSearchFor

                If iSortID < 0 Then strSort = " desc"
                iSort = Math.Abs(iSortID)

                If iSort = UserSortIDs.ByUserID Then strFinal = " order by Userid"

                strFinal = strFinal & strSort

                ' The finished statement is the base select, then the where clause, then the
                ' optional sort, with nothing between them.
                strQuery = strQuery & strWhere & strFinal

                oData = New cSQLAccess
                ' Same default as GetUsers: an empty table name becomes "Users" and goes back to
                ' the caller.
                If strTableName.Length = 0 Then strTableName = "Users"
                objDS = oData.RunSql(strQuery, strTableName)
                objDT = objDS.Tables(strTableName)
                iCount = objDT.Rows.Count
                If iCount > 0 Then SearchUser = True
            Else
                ' GenerateUserWhere returned False. That happens when any single field failed its
                ' check, not only when no field was given, so errorList may also hold field
                ' messages.
                vSearchResultsOut = "No search criteria specified"
            End If

        Catch ex As Exception

            strError = "Error Description < " & ex.Message & "> "
            strError = strError & "Error Source < " & ex.Source & "> "
            If g_bDebug Then
                strError = strError & "Query < " & strQuery & "> "
            End If
            strError = strError & "Function < cUser.SearchUser > "

            errorList.Add(strError)

        Finally

            If Not IsNothing(oData) Then
                oData = Nothing
            End If

        End Try

ExitProc:

    End Function

    ''' <summary>
    ''' Builds where conditions from the member fields. Each passing text field adds " and Column
    ''' like '%value%'", a substring match. It also adds a readable "Name = value, " pair to
    ''' strSearchFor. It returns True only if at least one condition was added and no field failed.
    ''' </summary>
    Private Function GenerateUserWhere(ByRef strWhereOut As String, ByRef strSearchFor As String, ByRef errorList As ArrayList) As Boolean

        Dim bValidData As Boolean = True
        Dim bAddedWhereData As Boolean = False
        Dim objCheck As New cUtils
        Dim strWhere As String, strOut As Object

        ' build a dynamic where from values

        strWhere = ""

        ' strOut receives the value as CheckString returned it. That returned value, not the raw
        ' field, is what goes into the query and the summary. The same variable is reused for each
        ' later field.
        If Not objCheck.CheckString(m_strFirstName, strOut, "", 1, 20, True, 0) Then
            errorList.Add("First name must be between 1 and 20 characters")
            bValidData = False
        Else
            ' Quotes are doubled so the value stays inside the like pattern's literal. Example: a
            ' first name of Jo gives " and FirstName like '%Jo%'".
            strWhere = strWhere & " and FirstName like '%" & Replace(CStr(strOut), "'", "''") & "%'"
            strSearchFor = strSearchFor & "First Name = " & strOut & ", "
            bAddedWhereData = True
        End If

        If Not objCheck.CheckString(m_strLastName, strOut, "", 1, 30, True, 0) Then
            errorList.Add("Last name must be between 1 and 30 characters")
            bValidData = False
        Else
            strWhere = strWhere & " and LastName like '%" & Replace(CStr(strOut), "'", "''") & "%'"
            strSearchFor = strSearchFor & "Last Name = " & strOut & ", "
            bAddedWhereData = True
        End If

        If Not objCheck.CheckString(m_strLoginName, strOut, "", 1, LOGIN_NAME_SIZE, True, 0) Then
            errorList.Add("Login name must be between 1 and 20 characters")
            bValidData = False
        Else
            strWhere = strWhere & " and LoginName like '%" & Replace(CStr(strOut), "'", "''") & "%'"
            strSearchFor = strSearchFor & "Login Name = " & strOut & ", "
            bAddedWhereData = True
        End If

        If Not objCheck.CheckString(m_strPassword, strOut, "", 1, PASSWORD_SIZE, True, 0) Then
            errorList.Add("Password must be between 1 and 20 characters")
            bValidData = False
        Else
            strWhere = strWhere & " and Password like '%" & Replace(CStr(strOut), "'", "''") & "%'"
            strSearchFor = strSearchFor & "Password = " & strOut & ", "
            bAddedWhereData = True
        End If

        ' A Boolean is always either False or True, so this test is never met. The Enabled
        ' condition is added on every call, and it compares as 1 or 0.
        If Not m_bEnabled = False And Not m_bEnabled = True Then
            errorList.Add("Invalid value for enabled")
            bValidData = False
        Else
            strWhere = strWhere & " and Enabled = " & IIf(m_bEnabled, "1", "0")
            strSearchFor = strSearchFor & "Enabled = " & CStr(m_bEnabled) & ", "
            bAddedWhereData = True
        End If

        ' One failed field cancels the whole where clause. Because Enabled always adds a
        ' condition, a True result here depends on every text field passing.
        If bAddedWhereData And bValidData Then
            ' Cut off the last comma
            If Len(strSearchFor) > 7 Then
                ' Drops the trailing ", ". For example, "Enabled = True, " becomes "Enabled =
                ' True". The length test guards Left against a string shorter than the two
                ' characters removed.
                strSearchFor = Left(strSearchFor, Len(strSearchFor) - 2)
            End If
        Else
            bAddedWhereData = False
        End If

        strWhereOut = strWhere
        objCheck = Nothing

        Return bAddedWhereData

    End Function

    ''' <summary>
    ''' Inserts a new user when iFormAction is FormAction.Add. Any other value updates the row whose
    ''' ID is in iUserID. The values come from this instance's fields after ValidateUserData checks
    ''' them. On insert, iUserID is overwritten with the new key.
    ''' </summary>
    Public Function UserUpdate(ByVal iFormAction As Integer, ByRef iUserID As Object, _
                ByRef errorList As ArrayList) As Boolean

        ' Add or update a user
        ' Pass in the cUser object with all the data filled in
        ' Pass in a error list array that will be filled with errors

        Dim strSQL As String
        Dim sqlParam As System.Data.SqlClient.SqlParameter
        Dim iCount As Integer, bEnabled As Boolean
        Dim objHT As Hashtable, strSearchFor As String
        Dim conn As System.Data.SqlClient.SqlConnection
        Dim cmd As System.Data.SqlClient.SqlCommand
        Dim oData As cSQLAccess = Nothing
        Dim bRetVal As Boolean = False
        Dim iNewKey As Long

        Try

            UserUpdate = False

            If Not IsReference(errorList) Then
                GoTo ExitProc
            ElseIf iFormAction = FormAction.Edit And Len(iUserID) = 0 Then
                UserUpdate = False
                errorList.Add("User ID not specified")
                GoTo ExitProc
            ElseIf iFormAction = FormAction.Edit And Not IsNumeric(iUserID) Then
                UserUpdate = False
                errorList.Add("User ID must be a numeric value")
                GoTo ExitProc
            End If

            objHT = New Hashtable
            ' ValidateUserData reports every bad field in errorList and returns its result as an
            ' Object, which is converted here. Nothing is written unless all fields pass.
            If Not CBool(ValidateUserData(iFormAction, objHT, errorList)) Then
                GoTo ExitProc
            End If

            If iFormAction = FormAction.Add Then
                ' Add
                strSQL = _
                      "insert into Users (FirstName,LastName,LoginName,Password,Enabled,DateCreated,DateUpdated)" _
                    & " values (@FirstName,@LastName,@LoginName,@Password,@Enabled,@DateCreated,@DateUpdated); select SCOPE_IDENTITY()"
            Else
                ' Update
                strSQL = _
                      "update Users set FirstName = @FirstName," _
                    & "LastName = @LastName," _
                    & "LoginName = @LoginName," _
                    & "Password = @Password," _
                    & "Enabled = @Enabled," _
                    & "DateUpdated = @DateUpdated" _
                    & " where UserID = @UserID"
            End If

            oData = New cSQLAccess
            ' The connection is opened before the command is built, so it is still open when the
            ' command executes.
            conn = oData.ConnectAndOpen
            cmd = New System.Data.SqlClient.SqlCommand(strSQL, conn)

            If iFormAction = FormAction.Add Then
                ' Add
                sqlParam = New System.Data.SqlClient.SqlParameter( _
                        "@DateCreated", System.Data.SqlDbType.DateTime, 8)

                cmd.Parameters.Add(sqlParam)
                cmd.Parameters("@DateCreated").Value = Now
            Else
                ' Update
                sqlParam = New System.Data.SqlClient.SqlParameter( _
                        "@UserID", System.Data.SqlDbType.Int, 4)

                cmd.Parameters.Add(sqlParam)
                cmd.Parameters("@UserID").Value = iUserID
            End If

            sqlParam = New System.Data.SqlClient.SqlParameter( _
                    "@FirstName", System.Data.SqlDbType.VarChar, 20)

            cmd.Parameters.Add(sqlParam)
            ' The Hashtable keys were written by ValidateUserData and must match these names
            ' exactly. A missing key would give a null value.
            cmd.Parameters("@FirstName").Value = objHT.Item("FirstName")

            sqlParam = New System.Data.SqlClient.SqlParameter( _
                    "@LastName", System.Data.SqlDbType.VarChar, 30)

            cmd.Parameters.Add(sqlParam)
            cmd.Parameters("@LastName").Value = objHT.Item("LastName")

            sqlParam = New System.Data.SqlClient.SqlParameter( _
                    "@LoginName", System.Data.SqlDbType.VarChar, 20)

            cmd.Parameters.Add(sqlParam)
            cmd.Parameters("@LoginName").Value = objHT.Item("LoginName")

            sqlParam = New System.Data.SqlClient.SqlParameter( _
                    "@Password", System.Data.SqlDbType.VarChar, 20)

            cmd.Parameters.Add(sqlParam)
            cmd.Parameters("@Password").Value = objHT.Item("Password")

            sqlParam = New System.Data.SqlClient.SqlParameter( _
                    "@Enabled", System.Data.SqlDbType.Int, 4)

            cmd.Parameters.Add(sqlParam)
            cmd.Parameters("@Enabled").Value = objHT.Item("Enabled")

            sqlParam = New System.Data.SqlClient.SqlParameter( _
                    "@DateUpdated", System.Data.SqlDbType.DateTime, 8)

            cmd.Parameters.Add(sqlParam)
            cmd.Parameters("@DateUpdated").Value = Now

            cmd.CommandText = strSQL
            cmd.Connection = conn

            If iFormAction = FormAction.Add Then
                ' SCOPE_IDENTITY comes back as a numeric value, and CType turns it into a Long
                ' before it is handed back through iUserID.
                iNewKey = CType(cmd.ExecuteScalar, Long)
                iUserID = iNewKey
            Else
                cmd.ExecuteNonQuery()
            End If

            ' Closing here covers the normal path. The Finally block closes again to cover errors,
            ' and closing an already closed SqlConnection does not raise an error.
            conn.Close()
            conn = Nothing
            sqlParam = Nothing
            cmd = Nothing
            UserUpdate = True

        Catch ex As Exception

            Dim strError As String

            strError = "Error Description < " & ex.Message & "> "
            strError = strError & "Error Source < " & ex.Source & "> "
            If g_bDebug Then
                strError = strError & "Query < " & strSQL & "> "
            End If
            strError = strError & "Function < cUser.UserAdd > "
            errorList.Add(strError)

        Finally

            If Not IsNothing(conn) Then
                conn.Close()
                conn = Nothing
            End If
            If Not IsNothing(cmd) Then
                cmd = Nothing
            End If
            If Not IsNothing(oData) Then
                oData = Nothing
            End If

        End Try

ExitProc:

    End Function

    ''' <summary>
    ''' Deletes the Users row with the given ID. It returns True whenever the statement runs without
    ''' error, because the number of rows affected is not checked. An ID that matches no row still
    ''' returns True.
    ''' </summary>
    Public Function UserDelete(ByVal iUserID As Integer, ByRef errorList As ArrayList) As Boolean

        ' Delete a user from the system
        ' Pass in the id of the user to delete
        ' Pass in a error list array that will be filled with errors

        Dim cmd As System.Data.SqlClient.SqlCommand
        Dim conn As System.Data.SqlClient.SqlConnection
        Dim oData As cSQLAccess = Nothing
        Dim bRetVal As Boolean = False
        Dim strSQL As String

        Try

            UserDelete = False

            If Not IsReference(errorList) Then
                GoTo ExitProc
            ElseIf Len(Trim(CStr(iUserID))) = 0 Then
                UserDelete = False
                errorList.Add("User ID not specified")
                GoTo ExitProc
            ElseIf Not IsNumeric(iUserID) Then
                UserDelete = False
                errorList.Add("User ID must be a numeric value")
                GoTo ExitProc
            End If

            oData = New cSQLAccess
            conn = oData.ConnectAndOpen
            cmd = New System.Data.SqlClient.SqlCommand

            strSQL = "DELETE FROM Users WHERE Userid = :1"
            ' iUserID is an Integer, so only digits and a minus sign can go into the statement.
            strSQL = Replace(strSQL, ":1", CStr(iUserID))
            cmd.CommandText = strSQL
            cmd.Connection = conn
            cmd.ExecuteNonQuery()
            conn.Close()

            UserDelete = True

        Catch ex As Exception

            Dim strError As String

            ' Inside a Catch block, Visual Basic also copies the exception into the Err object, so
            ' its description, number and source describe this same failure.
            strError = "Error Description < " & Err.Description & "> "
            strError = strError & "Error Number < " & CStr(Err.Number) & "> "
            strError = strError & "Error Source < " & Err.Source & "> "
            If g_bDebug Then
                strError = strError & "Query < " & strSQL & "> "
            End If
            strError = strError & "Function < cUser.UserDelete > "
            errorList.Add(strError)

        Finally

            If Not IsNothing(conn) Then
                conn.Close()
                conn = Nothing
            End If
            If Not IsNothing(cmd) Then
                cmd = Nothing
            End If
            If Not IsNothing(oData) Then
                oData = Nothing
            End If

        End Try

ExitProc:

    End Function

    ''' <summary>
    ''' Checks each field that UserUpdate writes. Each passing field goes into objDict under its
    ''' column name. All fields are checked even after one fails, so errorList gathers every problem
    ''' from a single call. Passing fields are stored even when the overall result is False.
    ''' </summary>
    Private Function ValidateUserData(ByVal iOp As Integer, _
                ByRef objDict As Hashtable, ByRef errorList As ArrayList) As Object

        Dim bValidData As Boolean = True
        Dim objCheck As New cUtils
        Dim strData As Object

        ' Validate all of the user data
        ' Fills the dictionary with the column name as a key and the value

        If Not objCheck.CheckString( _
                    m_strFirstName, strData, "", 1, 20, False, 0) Then
            errorList.Add("First name must be between 1 and 20 characters")
            bValidData = False
        Else
            ' strData holds CheckString's output for this field, and that output is the value
            ' UserUpdate later binds to @FirstName.
            objDict.Item("FirstName") = strData
        End If

        If Not objCheck.CheckString( _
                    m_strLastName, strData, "", 1, 30, False, 0) Then
            errorList.Add("Last name must be between 1 and 30 characters")
            bValidData = False
        Else
            objDict.Item("LastName") = strData
        End If

        If Not objCheck.CheckString( _
                    m_strLoginName, strData, "", 1, LOGIN_NAME_SIZE, False, 0) Then
            errorList.Add("Login name must be between 1 and 20 characters")
            bValidData = False
        Else
            objDict.Item("LoginName") = strData
        End If

        If Not objCheck.CheckString( _
                    m_strPassword, strData, "", 1, PASSWORD_SIZE, False, 0) Then
            errorList.Add("Password must be between 1 and 20 characters")
            bValidData = False
        Else
            objDict.Item("Password") = strData
        End If

        If Not m_bEnabled = False And Not m_bEnabled = True Then
            errorList.Add("Invalid value for enabled")
            bValidData = False
        Else
            ' Enabled is stored as its Boolean value and later bound to the Int parameter
            ' @Enabled.
            objDict.Item("Enabled") = m_bEnabled
        End If

        objCheck = Nothing
        ValidateUserData = bValidData

    End Function

End Class
