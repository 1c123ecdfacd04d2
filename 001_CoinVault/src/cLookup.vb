''' <summary>
''' Reads and writes rows of the Lookup table, where each row belongs to a group named by LookupCode
''' and holds a display name, a value, a sort order and notes. The properties hold one row:
''' GetLookup fills them from the database, and LookupUpdate reads the name, code and notes from
''' them through ValidateLookupData, so callers set these properties before an insert or update.
''' GetLookupValues returns all rows of one code ordered by SortOrder, and OptionGetLookupValues
''' turns that result into a two-column list for selection controls. Most methods report problems by
''' adding messages to a caller-supplied ArrayList and return True only on success.
''' </summary>
Public Class cLookup

#Region "Variables and Constants - (module scope)"

    ''' <summary>
    ''' Starts at -1 and changes only when GetLookup loads a row or a caller sets LookupID;
    ''' LookupUpdate and LookupDelete take the row ID as an argument, not from this field.
    ''' </summary>
    Private m_iLookupID As Integer = -1
    ''' <summary>
    ''' Defaults to empty strings, so ValidateLookupData rejects an unset name or code when it
    ''' checks for at least one character.
    ''' </summary>
    Private m_strLookupCode As String = ""
    Private m_strLookupName As String = ""
    Private m_strLookupValue As String = ""
    Private m_strSortOrder As String = ""
    Private m_strNotes As String = ""
#End Region

#Region "Public Properties"

    Public Property LookupID() As Integer
        Get
            Return m_iLookupID
        End Get
        Set(ByVal Value As Integer)
            m_iLookupID = Value
        End Set
    End Property

    Public Property LookupCode() As String
        Get
            Return m_strLookupCode
        End Get
        Set(ByVal Value As String)
            m_strLookupCode = Value
        End Set
    End Property

    Public Property LookupName() As String
        Get
            Return m_strLookupName
        End Get
        Set(ByVal Value As String)
            m_strLookupName = Value
        End Set
    End Property

    Public Property LookupValue() As String
        Get
            Return m_strLookupValue
        End Get
        Set(ByVal Value As String)
            m_strLookupValue = Value
        End Set
    End Property

    Public Property SortOrder() As String
        Get
            Return m_strSortOrder
        End Get
        Set(ByVal Value As String)
            m_strSortOrder = Value
        End Set
    End Property

    Public Property Notes() As String
        Get
            Return m_strNotes
        End Get
        Set(ByVal Value As String)
            m_strNotes = Value
        End Set
    End Property
#End Region

#Region "Public Methods"

    Public Function OptionGetLookupValues(ByVal strLookupName As String, _
            ByVal iSortID As Integer, ByRef iSelectedIndex As Integer, _
            Optional ByVal iLookupIDChk As Object = 0) As System.Collections.ICollection

        Dim objDT As DataTable
        Dim objDS As DataSet
        Dim blnOK As Boolean
        Dim objRow As DataRow
        Dim objOptionTable As DataTable
        Dim strTable As String
        Dim iRow As Integer
        Dim drw As DataRow
        Dim objView As DataView
        Dim alParams As ArrayList
        Dim lLookupID As Long

        ' Set before the Try so the caller gets 0, the placeholder row, when no row matches or an
        ' exception is raised.
        iSelectedIndex = 0
        Try
            ' Builds the option table by hand: a placeholder row first, then one row per lookup
            ' entry, with the name in ItemName and the LookupValue text in ItemID.
            objOptionTable = New DataTable
            objOptionTable.Columns.Add(New DataColumn("ItemName", GetType(System.String)))
            objOptionTable.Columns.Add(New DataColumn("ItemID", GetType(System.String)))
            objRow = objOptionTable.NewRow()
            objRow(0) = "-- Select Item --"
            ' The ItemID column is typed String, so -1 is stored as the text "-1".
            objRow(1) = -1
            objOptionTable.Rows.Add(objRow)
            objRow = Nothing
            blnOK = True
            If blnOK = True Then
                alParams = New ArrayList
                ' alParams is passed in the error-list position, so validation and query messages
                ' go into this local list and are not returned to the caller.
                blnOK = Me.GetLookupValues(strLookupName, iSortID, objDT, objDS, strTable, alParams)
                ' Counting starts at 1 because row 0 of the option table is the placeholder, so
                ' iRow matches the index of the row just added.
                iRow = 1
                ' GetLookupValues returns False when the code has no rows, so the view then holds
                ' only the placeholder row.
                If blnOK = True Then
                    For Each drw In objDT.Rows
                        objRow = objOptionTable.NewRow()
                        objRow(0) = drw("LookupName").ToString
                        objRow(1) = drw("LookupValue").ToString()
                        objOptionTable.Rows.Add(objRow)
                        ' The comparison uses LookupValue, not LookupID. With values 5, 7 and 9
                        ' and iLookupIDChk = 7, the second entry matches and iSelectedIndex
                        ' becomes 2. A LookupValue that cannot convert to Long raises an exception
                        ' here.
                        lLookupID = drw("LookupValue")
                        ' When more than one row matches, the last match wins, because later rows
                        ' overwrite iSelectedIndex.
                        If iLookupIDChk = lLookupID Then
                            iSelectedIndex = iRow
                        End If
                        objRow = Nothing
                        iRow += 1
                    Next
                End If
                ' The result is returned as a DataView over the table, which satisfies the
                ' ICollection return type.
                objView = New DataView(objOptionTable)
                Return objView
            End If
        Catch excep As Exception
            Dim strMsg As String
            strMsg = "Error Description < " & excep.Message & "> "
            strMsg = strMsg & "Error Source < " & excep.Source & "> "
            strMsg = strMsg & "Function < cLookup.OptionGetLookupValues > "
        Finally
        End Try

    End Function


    Public Function GetLookupName(ByVal strLookupCode As String, ByVal strLookupValue As String, _
                ByRef strNameOut As String, ByRef errorList As ArrayList) As Boolean
        Dim blnOK As Boolean = False
        Dim objData As cSQLAccess = Nothing
        Dim strQuery As String
        Try
            Dim blnValid As Boolean
            ' Cleared first so the caller sees an empty name when validation or the query fails.
            strNameOut = ""
            blnValid = True
            ' Checks run in order and stop at the first failure, so at most one validation message
            ' is added for each call.
            If Len(Trim$(strLookupCode)) = 0 Then
                errorList.Add("Lookup code not specified")
                blnValid = False
            ElseIf IsNothing(strLookupCode) Then
                errorList.Add("Lookup code not specified")
                blnValid = False
            ElseIf Len(Trim$(strLookupValue)) = 0 Then
                errorList.Add("Lookup value not specified")
                blnValid = False
            ElseIf IsNothing(strLookupValue) Then
                errorList.Add("Lookup value not specified")
                blnValid = False
            ElseIf Not IsNumeric(strLookupValue) Then
                errorList.Add("Lookup value must be a numeric value")
                blnValid = False
            End If
            If blnValid = True Then
                ' Both code and value must match, so the same value can appear under different
                ' codes and still give a single name.
                strQuery = "select LookupName from dbo.Lookup where LookupCode = ':1' and LookupValue = :2"
                strQuery = Replace(strQuery, ":1", Replace(strLookupCode, "'", "''"))
                strQuery = Replace(strQuery, ":2", strLookupValue)
                objData = New cSQLAccess
                ' blnOK depends only on the result of RunSqlRtnOneValue; the name comes back
                ' through strNameOut.
                If objData.RunSqlRtnOneValue(strQuery, strNameOut) Then
                    blnOK = True
                End If
            End If
        Catch excep As Exception
            Dim strMsg As String
            strMsg = "Error Description < " & excep.Message & "> "
            strMsg = strMsg & "Error Source < " & excep.Source & "> "
            ' The query text is added to the message only when g_bDebug is set.
            If g_bDebug Then
                strMsg = strMsg & "Query < " & strQuery & "> "
            End If
            strMsg = strMsg & "Function < cLookup.GetLookupName > "
            errorList.Add(strMsg)
        Finally
            If Not IsNothing(objData) Then
                objData = Nothing
            End If
        End Try
        Return blnOK

    End Function


    Public Function GetLookupValues(ByVal strLookupCode As String, _
            ByVal iSortID As Integer, _
            ByRef objDT As DataTable, ByRef objDS As DataSet, _
            ByRef strTableName As String, ByRef errorList As ArrayList) As Boolean
        Dim strQuery As String
        Dim objData As cSQLAccess = Nothing
        Dim blnOK As Boolean = False
        Try
            Dim blnValid As Boolean = True
            ' The error list is checked before any message is added to it; without a valid list
            ' the method returns False and runs no query.
            If Not IsReference(errorList) Then
                blnValid = False
            Else
                If Len(Trim$(strLookupCode)) = 0 Then
                    errorList.Add("Lookup Code not specified")
                    blnValid = False
                End If
            End If
            If blnValid = True Then
                ' Rows are ordered by SortOrder, and a null Notes comes back as an empty string,
                ' so readers of the Notes column need no DBNull check.
                strQuery = "select LookupID,LookupValue,LookupName,SortOrder, IsNull(Notes,'') as [Notes] from Lookup where LookupCode = ':1' order by SortOrder"
                strQuery = Replace(strQuery, ":1", Replace(strLookupCode, "'", "''"))
                objData = New cSQLAccess
                ' A Nothing or empty table name becomes "Lookup". Because the parameter is ByRef,
                ' the caller gets back the name actually used to find the table in the DataSet.
                If Not IsNothing(strTableName) Then
                    If strTableName.Length = 0 Then
                        strTableName = "Lookup"
                    End If
                Else
                    strTableName = "Lookup"
                End If
                objDS = objData.RunSql(strQuery, strTableName)
                ' The table is looked up by the same name given to RunSql, so the two must stay in
                ' step.
                objDT = objDS.Tables(strTableName)
                Dim iCount As Integer = objDT.Rows.Count()
                ' objDS and objDT are still returned when the code has no rows; only the return
                ' value tells the caller the set is empty.
                If iCount > 0 Then
                    blnOK = True
                End If
                objData = Nothing
            End If
        Catch excep As Exception
            Dim strMsg As String
            strMsg = "Error Description < " & excep.Message & "> "
            strMsg = strMsg & "Error Source < " & excep.Source & "> "
            strMsg = strMsg & "Function < cLookup.GetLookupValues > "
            errorList.Add(strMsg)
        Finally
            If Not IsNothing(objData) Then
                objData = Nothing
            End If
        End Try
        Return blnOK
    End Function

    Public Function GetLookup(ByVal iLookupID As Integer, ByRef errorList As ArrayList) As Boolean
        Dim strQuery As String
        Dim objData As cSQLAccess = Nothing
        Dim blnOK As Boolean = False
        Try
            Dim blnValid As Boolean = True
            If Not IsReference(errorList) Then
                blnValid = False
            Else
                ' The integer is converted to text for the length check.
                If Len(Trim$(iLookupID)) = 0 Then
                    blnValid = False
                    errorList.Add("Lookup ID not specified")
                End If
            End If
            If blnValid = True Then

                ' The integer ID is substituted directly into the query; reading columns by name
                ' below means the table must supply LookupID, LookupCode, LookupName, LookupValue,
                ' SortOrder and Notes.
                strQuery = "select * from Lookup L where Lookupid = :1"

                strQuery = Replace(strQuery, ":1", iLookupID)
                Dim strTable As String = "Lookup"

                objData = New cSQLAccess
                Dim objDS As DataSet = objData.RunSql(strQuery, strTable)
                Dim objDT As DataTable = objDS.Tables(strTable)
                Dim iCount As Integer = objDT.Rows.Count()
                ' When no row has this ID, the fields keep their earlier values and the method
                ' returns False.
                If iCount > 0 Then
                    ' Only the first row is read; each column is converted to the field's type, so
                    ' a null in any column except Notes raises an exception and is reported
                    ' through errorList.
                    m_iLookupID = objDT.Rows(0).Item("LookupID")
                    m_strLookupCode = objDT.Rows(0).Item("LookupCode")
                    m_strLookupName = objDT.Rows(0).Item("LookupName")
                    m_strLookupValue = objDT.Rows(0).Item("LookupValue")
                    m_strSortOrder = objDT.Rows(0).Item("SortOrder")
                    ' Notes is the only column checked for DBNull, and a null becomes an empty
                    ' string.
                    If Not IsDBNull(objDT.Rows(0).Item("Notes")) Then
                        m_strNotes = objDT.Rows(0).Item("Notes")
                    Else
                        m_strNotes = ""
                    End If
                    blnOK = True
                End If
                objData = Nothing
            End If
        Catch excep As Exception
            Dim strMsg As String
            strMsg = "Error Description < " & excep.Message & "> "
            strMsg = strMsg & "Error Source < " & excep.Source & "> "
            If g_bDebug Then
                strMsg = strMsg & "Query < " & strQuery & "> "
            End If
            strMsg = strMsg & "Function < cLookup.GetLookup > "
            errorList.Add(strMsg)
        Finally
            If Not IsNothing(objData) Then
                objData = Nothing
            End If
        End Try
        Return blnOK
    End Function

    Public Function SearchLookup(ByVal iSortID As Integer, _
                ByRef objDT As DataTable, ByRef objDS As DataSet, _
                ByRef strTableName As String, ByRef vSearchResultsOut As Object, ByRef errorList As ArrayList) As Boolean
        Dim strQuery As String
        Dim objData As cSQLAccess = Nothing
        Dim blnOK As Boolean = False
        Try
            Dim blnValid As Boolean = True
            ' Only the error list is validated here; the search criteria come from
            ' GenerateLookupWhere.
            If Not IsReference(errorList) Then
                blnValid = False
            End If
            If blnValid = True Then
                Dim strWhere As String
                Dim strOrderBy As String
                Dim strSearchFor As String
                strQuery = ""
                ' generate the Where clause
                If GenerateLookupWhere(strWhere, strSearchFor) Then
                    ' The search description is returned through vSearchResultsOut before the
                    ' query runs, so the caller sees it even when no rows match.
                    vSearchResultsOut = strSearchFor
                    strQuery = strQuery & strWhere & strOrderBy
                    objData = New cSQLAccess
                    ' The table name is always set to "Lookup", whatever the caller passed in.
                    strTableName = "Lookup"
                    objDS = objData.RunSql(strQuery, strTableName)
                    objDT = objDS.Tables(strTableName)
                    Dim iCount As Integer = objDT.Rows.Count()
                    If iCount > 0 Then
                        blnOK = True
                    End If
                    objData = Nothing
                Else
                    ' When GenerateLookupWhere returns False, this message goes back instead of
                    ' results, no query runs, and the method returns False.
                    vSearchResultsOut = "No search criteria specified"
                End If
            End If
        Catch excep As Exception
            Dim strMsg As String
            strMsg = "Error Description < " & excep.Message & "> "
            strMsg = strMsg & "Error Source < " & excep.Source & "> "
            If g_bDebug Then
                strMsg = strMsg & "Query < " & strQuery & "> "
            End If
            strMsg = strMsg & "Function < cLookup.SearchLookup > "
            errorList.Add(strMsg)
        Finally
            If Not IsNothing(objData) Then
                objData = Nothing
            End If
        End Try
        Return blnOK
    End Function

    Private Function GenerateLookupWhere(ByRef strWhereOut As String, ByRef strSearchFor As String) As Boolean
        Dim blnSearchEntered As Boolean = False

        ' The trim removes the last two characters from a description longer than seven
        ' characters.
        If blnSearchEntered Then
            If Len(strSearchFor) > 7 Then
                strSearchFor = Left$(strSearchFor, Len(strSearchFor) - 2)
            End If
        End If
        Dim strWhere As String
        strWhereOut = strWhere
        Return blnSearchEntered
    End Function

    ''' <summary>
    ''' Inserts when iFormAction is FormAction.Add and otherwise updates the row with LookupID
    ''' iLookupID.
    ''' </summary>
    Public Function LookupUpdate(ByVal iFormAction As Integer, ByVal iGroupID As Integer, _
            ByRef iLookupID As Object, ByRef errorList As ArrayList) As Boolean
        Dim blnOK As Boolean = False
        Dim strSQL As String
        Dim objDict As Hashtable
        Dim objData As cSQLAccess = Nothing
        Dim objCmd As SqlClient.SqlCommand
        Dim objParam As SqlClient.SqlParameter
        Dim objCn As SqlClient.SqlConnection
        Dim lLookupID As Long
        Try
            Dim blnValid As Boolean
            blnValid = True
            If Not IsReference(errorList) Then
                blnValid = False
            Else
                ' The ID checks that follow apply only to FormAction.Delete; for an update,
                ' iLookupID is passed straight to the @LookupID parameter.
                If Len(Trim$(iGroupID)) = 0 Then
                    blnValid = False
                    errorList.Add("Group ID not specified")
                ElseIf Not IsNumeric(iGroupID) Then
                    blnValid = False
                    errorList.Add("Group ID must be a numeric value")
                ElseIf iFormAction = FormAction.Delete And IsDBNull(iLookupID) Then
                    blnValid = False
                    errorList.Add("Lookup ID not specified")
                ElseIf iFormAction = FormAction.Delete And Len(iLookupID) = 0 Then
                    blnValid = False
                    errorList.Add("Lookup ID not specified")
                ElseIf iFormAction = FormAction.Delete And Not IsNumeric(iLookupID) Then
                    blnValid = False
                    errorList.Add("Lookup ID must be a numeric value")
                End If
            End If
            If blnValid = True Then
                objDict = New Hashtable
                ' ValidateLookupData checks the name, code and notes held in this object's
                ' properties and copies the accepted values into objDict, which supplies every
                ' text parameter below.
                If ValidateLookupData(iFormAction, objDict, errorList) Then

                    If iFormAction = FormAction.Add Then

                        ' LookupValue is stored as text but converted to int for the maximum;
                        ' isnull gives 0 for a code with no rows, so the first entry gets value 1
                        ' and sort order 0.
                        strSQL = "select isnull(max(convert(int,LookupValue)),0) from Lookup where LookupCode = ':1'"
                        strSQL = Replace(strSQL, ":1", Replace(objDict("LookupCode"), "'", "''"))
                        Dim iValue As Integer
                        objData = New cSQLAccess
                        ' Exit Function leaves the return value at its default of False; the
                        ' Finally block still runs.
                        If Not objData.RunSqlRtnOneValue(strSQL, iValue) Then
                            errorList.Add("Unable to get last Lookup value")
                            objData = Nothing
                            Exit Function
                        End If
                        objData = Nothing
                        ' A new entry's value and sort order come from the highest value its
                        ' code has. With values 1 to 3 for the code, the new row gets
                        ' LookupValue 4 and SortOrder 3, also after an earlier row is deleted.
                        objDict("LookupValue") = iValue + 1
                        objDict("SortOrder") = iValue
                        ' SCOPE_IDENTITY() returns the identity created by this insert, so
                        ' ExecuteScalar gives the new LookupID.
                        strSQL = "insert into Lookup (LookupCode,LookupName,LookupValue,SortOrder,Notes) values (@LookupCode,@LookupName,@LookupValue,@SortOrder,@Notes); select SCOPE_IDENTITY()"
                    Else
                        ' The update changes name, notes and code, but leaves LookupValue and
                        ' SortOrder as they were when the row was added.
                        strSQL = "update Lookup set LookupName = @LookupName, Notes = @Notes, LookupCode = @LookupCode where LookupID = @LookupID"
                    End If

                    ' Add the record.
                    objData = New cSQLAccess
                    ' One connection from cSQLAccess is used for the command; it is closed here on
                    ' success and again in Finally.
                    objCn = objData.ConnectAndOpen()
                    objCmd = New SqlClient.SqlCommand(strSQL, objCn)
                    If iFormAction = FormAction.Add Then
                        ' Only an insert supplies value and sort order; only an update supplies
                        ' the row ID. The value parameter is VarChar(10), matching the text column
                        ' that the max query converts.
                        objParam = New SqlClient.SqlParameter("@LookupValue", SqlDbType.VarChar, 10)
                        objCmd.Parameters.Add(objParam)
                        objCmd.Parameters("@LookupValue").Value = objDict("LookupValue")

                        objParam = New SqlClient.SqlParameter("@SortOrder", SqlDbType.Int, 4)
                        objCmd.Parameters.Add(objParam)
                        objCmd.Parameters("@SortOrder").Value = objDict("SortOrder")
                    Else
                        objParam = New SqlClient.SqlParameter("@LookupID", SqlDbType.Int, 4)
                        objCmd.Parameters.Add(objParam)
                        objCmd.Parameters("@LookupID").Value = iLookupID
                    End If

                    objParam = New SqlClient.SqlParameter("@LookupCode", SqlDbType.VarChar, 50)
                    objCmd.Parameters.Add(objParam)
                    objCmd.Parameters("@LookupCode").Value = objDict("LookupCode")

                    objParam = New SqlClient.SqlParameter("@LookupName", SqlDbType.VarChar, 50)
                    objCmd.Parameters.Add(objParam)
                    objCmd.Parameters("@LookupName").Value = objDict("LookupName")

                    ' The Notes parameter allows up to 200 characters, the same limit
                    ' ValidateLookupData checks.
                    objParam = New SqlClient.SqlParameter("@Notes", SqlDbType.VarChar, 200)
                    objCmd.Parameters.Add(objParam)
                    objCmd.Parameters("@Notes").Value = objDict("Notes")

                    objCmd.CommandText = strSQL
                    objCmd.Connection = objCn
                    If iFormAction = FormAction.Add Then
                        ' Insert the record and obtain the Inserted ID value.
                        lLookupID = objCmd.ExecuteScalar
                        ' The new ID goes back through the ByRef iLookupID, so after an add the
                        ' caller holds the ID of the inserted row.
                        iLookupID = lLookupID
                    Else
                        objCmd.ExecuteNonQuery()
                    End If
                    objCn.Close()
                    objParam = Nothing
                    blnOK = True
                End If
            End If
        Catch excep As Exception
            Dim strMsg As String
            strMsg = "Error Description < " & excep.Message & "> "
            strMsg = strMsg & "Error Source < " & excep.Source & "> "
            If g_bDebug Then
                strMsg = strMsg & "Query < " & strSQL & "> "
            End If
            strMsg = strMsg & "Function < cLookup.LookupUpdate > "
            errorList.Add(strMsg)
        Finally
            ' Close is called again after the close in the Try block; calling Close on a closed
            ' SqlConnection is allowed, so this covers both the success and the exception paths.
            If Not IsNothing(objCn) Then
                objCn.Close()
                objCn = Nothing
            End If
            If Not IsNothing(objCmd) Then
                objCmd = Nothing
            End If
            If Not IsNothing(objData) Then
                objData = Nothing
            End If
        End Try
        Return blnOK
    End Function

    Public Function LookupDelete(ByVal iLookupID As Integer, _
             ByRef errorList As ArrayList) As Boolean

        Dim objData As cSQLAccess = Nothing
        Dim blnOK As Boolean = False
        Dim strSQL As String
        Dim objCmd As SqlClient.SqlCommand
        Dim objCn As SqlClient.SqlConnection

        Try
            Dim blnValid As Boolean = True
            If Not IsReference(errorList) Then
                blnValid = False
            Else
                ' The integer is converted to text for these checks before the ID goes into the
                ' statement.
                If Len(Trim(iLookupID)) = 0 Then
                    blnValid = False
                    errorList.Add("Lookup ID not specified")
                ElseIf Not IsNumeric(iLookupID) Then
                    blnValid = False
                    errorList.Add("Lookup ID must be a numeric value")
                End If
            End If
            If blnValid = True Then

                objData = New cSQLAccess
                objCn = objData.ConnectAndOpen()
                objCmd = New SqlClient.SqlCommand()
                strSQL = "DELETE FROM Lookup WHERE LookupID = :1"
                ' The integer ID is substituted into the statement text; no parameters are used
                ' for the delete.
                strSQL = Replace(strSQL, ":1", iLookupID)
                objCmd.CommandText = strSQL
                objCmd.Connection = objCn
                ' blnOK is set once ExecuteNonQuery returns, whether or not a row had this ID.
                objCmd.ExecuteNonQuery()
                objCn.Close()
                blnOK = True
            End If
        Catch excep As Exception
            Dim strMsg As String
            strMsg = "Error Description < " & excep.Message & "> "
            strMsg = strMsg & "Error Source < " & excep.Source & "> "
            If g_bDebug Then
                strMsg = strMsg & "Query < " & strSQL & "> "
            End If
            ' The text in this message names the function as cLookupTx.LookupDelete.
            strMsg = strMsg & "Function < cLookupTx.LookupDelete > "
            errorList.Add(strMsg)
        Finally
            If Not IsNothing(objCn) Then
                objCn.Close()
                objCn = Nothing
            End If
            If Not IsNothing(objCmd) Then
                objCmd = Nothing
            End If
            If Not IsNothing(objData) Then
                objData = Nothing
            End If
        End Try
        Return blnOK
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Each field is checked even after an earlier one fails, so one call can add up to three
    ''' messages; the result is a Boolean held in an Object.
    ''' </summary>
    Private Function ValidateLookupData(ByVal iOp As Integer, ByRef objDict As Object, ByRef errorList As ArrayList) As Object
        Dim blnOK As Object = True
        Dim objUtils As cUtils = New cUtils
        Dim objValue As Object

        ' Reads the fields behind the LookupName, LookupCode and Notes properties, not any
        ' parameter, so the caller must set those properties before LookupUpdate.
        If Not objUtils.CheckString(m_strLookupName, objValue, "", 1, 50, False) Then
            errorList.Add("Lookup Name must be between 1 and 50 characters")
            blnOK = False
        Else
            ' Only values that pass their check go into the dictionary; LookupUpdate then passes
            ' them on as the command parameters.
            objDict("LookupName") = objValue
        End If
        If Not objUtils.CheckString(m_strLookupCode, objValue, "", 1, 50, False) Then
            errorList.Add("Lookup Code must be between 1 and 50 characters")
            blnOK = False
        Else
            objDict("LookupCode") = objValue
        End If
        ' Notes is checked against 1 to 200 characters, and its last CheckString argument is True
        ' where the name and code checks pass False.
        If Not objUtils.CheckString(m_strNotes, objValue, "", 1, 200, True) Then
            errorList.Add("Notes must be between 1 and 200 characters")
            blnOK = False
        Else
            objDict("Notes") = objValue
        End If
        objUtils = Nothing
        Return blnOK
    End Function

#End Region


End Class
