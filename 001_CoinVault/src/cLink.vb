Imports System.Data.SqlClient
''' <summary>
''' One row of the Links table, plus the list, load, search, insert, update and delete routines for
''' it. Each routine returns True on success and adds readable messages to the caller's errorList.
''' </summary>
Public Class cLink
	'local variable(s) to hold property value(s)
	Private m_iLinkID As Integer 'local copy
	Private m_strLinkName As String 'local copy
	Private m_strLinkURL As String 'local copy

	Public Sub New()
		MyBase.New()
		' -1 marks an instance that has not been loaded from or saved to the table.
		m_iLinkID = -1
		m_strLinkName = ""
		m_strLinkURL = ""
	End Sub

	Public Property LinkID() As Integer
		Get
			LinkID = m_iLinkID
		End Get
		Set(ByVal value As Integer)
			m_iLinkID = value
		End Set
	End Property

	Public Property LinkName() As String
		Get
			LinkName = m_strLinkName
		End Get
		Set(ByVal value As String)
			m_strLinkName = value
		End Set
	End Property

	Public Property LinkURL() As String
		Get
			LinkURL = m_strLinkURL
		End Get
		Set(ByVal value As String)
			m_strLinkURL = value
		End Set
	End Property

	Public Function GetLinks(ByVal iSortID As Integer, ByRef objDT As DataTable, ByRef objDS As DataSet, ByRef strTableName As String, ByRef errorList As ArrayList) As Boolean
		Dim bResults As Boolean = False
		Dim errorSource As String 'holds routine name in case of error
		Dim strSql As String 'holds sql string
		Dim objAccess As cSQLAccess = Nothing 'object for sql access methods

		Try
			Dim iCount As Integer
			Dim bValid As Boolean

			bValid = True
			' Without an error list the function returns False and records nothing.
			If Not IsReference(errorList) Then
				bValid = False
			End If

			If bValid Then
				'load sql
				strSql = "select LinkID,LinkURL,LinkName from Links"

				'create an instance of the data access object
				objAccess = New cSQLAccess

				'create an empty data table object to use to populate
				'calling page datatable structure with data returned
				If Not IsNothing(strTableName) Then
					' A missing or empty table name defaults to "Link". The name goes back to the
					' caller through ByRef.
					If (strTableName.Length = 0) Then
						strTableName = "Link"
					End If
				Else
					strTableName = "Link"
				End If

				'this table name is important
				'it's the name of the datatable returned
				'by the function and used by the calling function 

				'execute the query and store the results
				'in the datatable of the dataset supplied by the calling page
				objDS = objAccess.RunSql(strSql, strTableName)

				' The table must be looked up by the same name that was passed to RunSql.
				objDT = objDS.Tables(strTableName)

				iCount = objDT.Rows.Count

				'set result value based on number of transactions found
				If iCount > 0 Then
					bResults = True
				End If
				objAccess = Nothing
			End If
		Catch ex As Exception
			'capture error data
			Dim errorDescription As String 'error message
			errorDescription = "Error Description < " & ex.Message & "> "
			errorDescription = errorDescription & "Error Source < " & ex.Source & "> "
			errorDescription = errorDescription & "Function < cLink.GetLinks > "

			errorList.Add(errorDescription)
		Finally
			If (Not IsNothing(objAccess)) Then
				objAccess = Nothing
			End If
		End Try

		Return bResults
	End Function

	''' <summary>
	''' Loads the row whose ID is in LinkID into this instance and into objDS. Set LinkID first.
	''' </summary>
	Public Function GetLink(ByRef objDS As DataSet, ByRef errorList As ArrayList) As Boolean
		Dim bResults As Boolean = False
		Dim strSql As String 'holds sql string
		Dim objAccess As cSQLAccess = Nothing 'object for sql access methods

		Try
			Dim bValid As Boolean

			bValid = True

			If Not IsReference(errorList) Then
				bValid = False
			ElseIf (Len(Trim(m_iLinkID)) = 0) Then
				bValid = False
				errorList.Add("Link ID not specified")
			End If

			If bValid Then
				'load sql
				strSql = "select * from Links L where Linkid = :1"
				' The integer ID is inserted as its decimal text, so an ID of 42 gives "select *
				' from Links L where Linkid = 42".
				strSql = Replace(strSql, ":1", m_iLinkID)

				Dim iCount As Integer
				Dim strTableName As String
				Dim objDT As DataTable

				'create an instance of the data access object
				strTableName = "Link"
				objAccess = New cSQLAccess

				'create an empty data table object to use to populate
				'calling page datatable structure with data returned
				objDS = objAccess.RunSql(strSql, strTableName)

				'this table name is important
				'it's the name of the datatable returned
				'by the function and used by the calling function 

				'execute the query and store the results
				'in the datatable of the dataset supplied by the calling page
				objDT = objDS.Tables(strTableName)

				iCount = objDT.Rows.Count

				'set result value based on number of transactions found
				If iCount > 0 Then
					' The fields are filled from the first row only. When no row is found they
					' keep their earlier values.
					m_iLinkID = objDT.Rows(0)("LinkID")
					m_strLinkName = objDT.Rows(0)("LinkName")
					m_strLinkURL = objDT.Rows(0)("LinkURL")

					bResults = True
				End If
				objAccess = Nothing
			End If
		Catch ex As Exception
			'capture error data
			Dim errorDescription As String 'error message
			errorDescription = "Error Description < " & ex.Message & "> "
			errorDescription = errorDescription & "Error Source < " & ex.Source & "> "
			' The query text is added to the message only in debug mode.
			If (g_bDebug) Then
				errorDescription = errorDescription & "Query < " & strSql & "> "
			End If
			errorDescription = errorDescription & "Function < cLink.GetLink > "

			errorList.Add(errorDescription)
		Finally
			If (Not IsNothing(objAccess)) Then
				objAccess = Nothing
			End If
		End Try

		Return bResults
	End Function

	Public Function SearchLink(ByVal iSortID As Integer, ByRef objDT As DataTable, ByRef objDS As DataSet, ByRef strTableName As String, ByRef vSearchResultsOut As Object, ByRef errorList As ArrayList) As Boolean
		Dim strSql As String 'holds sql string
		Dim bResults As Boolean = False
		Dim objAccess As cSQLAccess = Nothing 'object for sql access methods

		Try
			Dim bValid As Boolean

			bValid = True

			If Not IsReference(errorList) Then
				bValid = False
			End If

			If bValid Then
				strSql = ""
				Dim strWhere As String
				Dim strSearchFor As String
				Dim strOrderBy As String

				If (GenerateLinkWhere(strWhere, strSearchFor)) Then
					vSearchResultsOut = strSearchFor

					strSql = strSql & strWhere & strOrderBy

					Dim iCount As Integer

					'create an instance of the data access object
					objAccess = New cSQLAccess
					strTableName = "Link"

					'create an empty data table object to use to populate
					'calling page datatable structure with data returned
					objDS = objAccess.RunSql(strSql, strTableName)

					'this table name is important
					'it's the name of the datatable returned
					'by the function and used by the calling function 

					'execute the query and store the results
					'in the datatable of the dataset supplied by the calling page
					objDT = objDS.Tables(strTableName)

					iCount = objDT.Rows.Count

					'set result value based on number of transactions found
					If iCount > 0 Then
						bResults = True
					End If
					objAccess = Nothing
				Else
					' When no condition is built, no query runs and vSearchResultsOut holds this
					' message in place of search text.
					vSearchResultsOut = "No search criteria specified"
				End If
			End If
		Catch ex As Exception
			'capture error data
			Dim errorDescription As String 'error message
			errorDescription = "Error Description < " & ex.Message & "> "
			errorDescription = errorDescription & "Error Source < " & ex.Source & "> "
			If (g_bDebug) Then
				errorDescription = errorDescription & "Query < " & strSql & "> "

			End If
			errorDescription = errorDescription & "Function < cLink.SearchLink > "

			errorList.Add(errorDescription)
		Finally
			If (Not IsNothing(objAccess)) Then
				objAccess = Nothing
			End If
		End Try

		Return bResults
	End Function

	Private Function GenerateLinkWhere(ByRef strWhereOut As String, ByRef strSearchFor As String) As Boolean
		Dim bResults As Boolean = False
		'remove last AND from search string
		If bResults Then
			'check for further conditions
			If Len(strSearchFor) > 7 Then
				strSearchFor = Left(strSearchFor, Len(strSearchFor) - 2)
			End If
		End If

		strWhereOut = vbNullString

		Return bResults
	End Function

	''' <summary>
	''' iFormAction 1 inserts a row and writes the new ID back into iLinkID. Any other value updates
	''' the row with ID iLinkID.
	''' </summary>
	Public Function LinkUpdate(ByVal iFormAction As Integer, ByRef iLinkID As Object, ByRef errorList As ArrayList) As Boolean
		Dim errorSource As String 'holds routine name in case of error
		Dim bResults As Boolean = False
		Dim cmd As SqlCommand 'holds sql insert object
		Dim cn As SqlConnection 'holds connection object
		Dim strSql As String 'holds sql string
		Dim objAccess As cSQLAccess = Nothing 'object for sql access methods

		Try
			Dim bValid As Boolean

			bValid = True

			If Not IsReference(errorList) Then
				bValid = False
			ElseIf (iFormAction = FormAction.Edit) And (IsDBNull(iLinkID)) Then
				bValid = False
				errorList.Add("Link ID not specified")
			ElseIf (iFormAction = FormAction.Edit) And (Len(iLinkID) = 0) Then
				bValid = False
				errorList.Add("Link ID not specified")
			ElseIf (iFormAction = FormAction.Edit) And (Not IsNumeric(iLinkID)) Then
				bValid = False
				errorList.Add("Link ID must be a numeric value")
			End If

			If bValid Then
				Dim objParam As SqlParameter 'holds sql parameters
				Dim objDict As Hashtable 'holds validated form data
				Dim valCheck As Object

				objDict = New Hashtable
				' Name and URL are read from this instance, not from parameters, so set LinkName
				' and LinkURL before calling. Only the validated values placed in objDict are
				' written to the table.
				valCheck = ValidateLinkData(iFormAction, objDict, errorList)
				If (CBool(valCheck)) Then
					If (iFormAction = FormAction.Add) Then
						' The batch ends with SCOPE_IDENTITY() so that ExecuteScalar returns the
						' new row's ID from this insert.
						strSql = "insert into Links (LinkName,LinkURL,DateCreated) values (@LinkName,@LinkURL,@DateCreated); select SCOPE_IDENTITY()"
					Else
						strSql = "update Links set LinkName = @LinkName, LinkURL = @LinkURL where LinkID = @LinkID"
					End If

					'create data connector object to add record with
					objAccess = New cSQLAccess
					cn = objAccess.ConnectAndOpen

					'create insert command based on data connector
					cmd = New SqlCommand(strSql, cn)

					If (iFormAction = FormAction.Add) Then
						' The creation date is set only on insert, so an update leaves it
						' unchanged. Now() is local time.
						objParam = New SqlParameter("@DateCreated", SqlDbType.DateTime, 8)
						cmd.Parameters.Add(objParam)
						cmd.Parameters("@DateCreated").Value = Now()
					End If

					'append parameters to command object
					'passing length of fields is essential
					'for optimizing db performance
					objParam = New SqlParameter("@LinkName", SqlDbType.VarChar, 50)
					cmd.Parameters.Add(objParam)
					cmd.Parameters("@LinkName").Value = objDict("LinkName")

					objParam = New SqlParameter("@LinkURL", SqlDbType.VarChar, 100)
					cmd.Parameters.Add(objParam)
					cmd.Parameters("@LinkURL").Value = objDict("LinkURL")

					If (iFormAction <> FormAction.Add) Then
						objParam = New SqlParameter("@LinkID", SqlDbType.Int, 4)
						cmd.Parameters.Add(objParam)
						cmd.Parameters("@LinkID").Value = iLinkID
					End If

					'setup command object & add record
					cmd.CommandText = strSql
					cmd.Connection = cn
					If (iFormAction = FormAction.Add) Then
						' SCOPE_IDENTITY() comes back as a decimal, so it is converted before
						' being handed back to the caller through the ByRef iLinkID.
						iLinkID = CLng(cmd.ExecuteScalar())
					Else : cmd.ExecuteNonQuery()
					End If

					cn.Close()
					objParam = Nothing

					bResults = True
				End If
			End If
		Catch ex As Exception
			'capture error data
			Dim errorDescription As String 'error message
			errorDescription = "Error Description < " & ex.Message & "> "
			errorDescription = errorDescription & "Error Source < " & ex.Source & "> "
			If (g_bDebug) Then
				errorDescription = errorDescription & "Query < " & strSql & "> "
			End If
			errorDescription = errorDescription & "Function < cLink.LinkUpdate > "
			errorList.Add(errorDescription)
		Finally
			If (Not IsNothing(cn)) Then
				cn.Close()
				cn = Nothing
			End If
			If (Not IsNothing(cmd)) Then
				cmd = Nothing
			End If
			If (Not IsNothing(objAccess)) Then
				objAccess = Nothing
			End If
		End Try

		Return bResults
	End Function

	''' <summary>
	''' Removes the row with the given ID and returns True once the delete has run.
	''' </summary>
	Public Function LinkDelete(ByVal iLinkID As Integer, ByRef errorList As ArrayList) As Boolean
		Dim bResults As Boolean = False
		Dim cmd As SqlCommand 'holds sql update object
		Dim cn As SqlConnection 'holds connection object
		Dim strSql As String 'holds sql string
		Dim objAccess As cSQLAccess = Nothing 'object for sql access methods

		Try
			Dim bValid As Boolean

			bValid = True

			If Not IsReference(errorList) Then
				bValid = False
			ElseIf (Len(Trim(iLinkID)) = 0) Then
				bValid = False
				errorList.Add("Link ID not specified")
			ElseIf (Not IsNumeric(iLinkID)) Then
				bValid = False
				errorList.Add("Link ID must be a numeric value")
			End If

			If bValid Then
				objAccess = New cSQLAccess
				cn = objAccess.ConnectAndOpen

				cmd = New SqlCommand

				strSql = "DELETE FROM Links WHERE LinkID = :1"
				' An ID of 7 gives "DELETE FROM Links WHERE LinkID = 7". The result is True even
				' when no row matches, because the affected-row count is not checked.
				strSql = Replace(strSql, ":1", iLinkID)
				cmd.CommandText = strSql
				cmd.Connection = cn
				cmd.ExecuteNonQuery()
				cn.Close()
				bResults = True
			End If
		Catch ex As Exception
			'capture error data
			Dim errorDescription As String 'error message
			errorDescription = "Error Description < " & ex.Message & "> "
			errorDescription = errorDescription & "Error Source < " & ex.Source & "> "
			If (g_bDebug) Then
				errorDescription = errorDescription & "Query < " & strSql & "> "
			End If
			errorDescription = errorDescription & "Function < cLinkTx.LinkDelete > "
			errorList.Add(errorDescription)
		Finally
			If (Not IsNothing(cn)) Then
				cn.Close()
				cn = Nothing
			End If
			If (Not IsNothing(cmd)) Then
				cmd = Nothing
			End If
			If (Not IsNothing(objAccess)) Then
				objAccess = Nothing
			End If
		End Try

		Return bResults
	End Function

	''' <summary>
	''' Checks the instance's name and URL and copies the accepted values into objDict under
	''' "LinkName" and "LinkURL".
	''' </summary>
	Private Function ValidateLinkData(ByVal iOp As Integer, ByRef objDict As Object, ByRef errorList As ArrayList) As Object
		' This holds a Boolean in an Object, and the caller reads it with CBool.
		Dim bValid As Object = True
		Dim objValidator As cUtils = New cUtils
		Dim vResult As Object

		'validate link name
		If (Not objValidator.CheckString(Me.m_strLinkName, vResult, "", 1, 50, False, 0)) Then
			errorList.Add("Link Name must be between 1 and 50 characters")
			bValid = False
		Else
			objDict("LinkName") = vResult
		End If

		'validate link URL
		If (Not objValidator.CheckString(Me.m_strLinkURL, vResult, "", 1, 100, False, 0)) Then
			errorList.Add("Link URL must be between 1 and 100 characters")
			bValid = False
		Else
			objDict("LinkURL") = vResult
		End If

		objValidator = Nothing

		Return bValid
	End Function
End Class
