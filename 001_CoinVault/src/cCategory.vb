''' <summary>
''' Holds one category's fields and runs its list, lookup, save and delete queries. CategoryUpdate
''' saves the values in these properties, so set them before calling it.
''' </summary>
Public Class cCategory

	' Private variables
	Dim sqlText As String
	Dim strError As String
	Dim nDepts As Integer

	' Application control variables
	Private g_bDebug As Boolean

	' Class properties
	Private m_iCategoryID As Integer = -1
	Private m_iParentID As Integer = -1
	Private m_strCategoryName As String = ""
	Private m_strCategoryDesc As String = ""
	Private m_iCategoryTypeID As Integer = -1

	' ********************************************************************************
	' Class property methods
	' ********************************************************************************
	Public Property CategoryID() As Integer
		Get
			Return m_iCategoryID
		End Get
		Set(ByVal Value As Integer)
			m_iCategoryID = Value
		End Set
	End Property
	Public Property ParentID() As Integer
		Get
			Return m_iParentID
		End Get
		Set(ByVal Value As Integer)
			m_iParentID = Value
		End Set
	End Property
	Public Property CategoryName() As String
		Get
			Return m_strCategoryName
		End Get
		Set(ByVal Value As String)
			m_strCategoryName = Value
		End Set
	End Property
	Public Property CategoryDesc() As String
		Get
			Return m_strCategoryDesc
		End Get
		Set(ByVal Value As String)
			m_strCategoryDesc = Value
		End Set
	End Property
	Public Property CategoryTypeID() As Integer
		Get
			Return m_iCategoryTypeID
		End Get
		Set(ByVal Value As Integer)
			m_iCategoryTypeID = Value
		End Set
	End Property
	' ********************************************************************************
	' Description: OptionGetCategories
	'				Gets Categories and puts them in a DataView
	' Parameters:	iGroupID - Group for which to get categories
	'				iTypeID - get categories related to a particular type
	'				iSortID - What sort order? 1 = Code, 2 = Name
	'				iSelectedIndex - set to the index of the item to be initially selected
	'              iCategoryIDChk - The ID of the Category to be initially selected - optional
	'				bShowRoot - add additional option to allow user to select "Root Category"
	'				bShowAll - add additional option to allow user to select all categories including subs
	' Returns:		ICollection of categories to populate a dropdown
	' ********************************************************************************
	Public Function OptionGetCategories(ByVal iGroupID As Integer, ByVal iTypeID As Integer,
									 ByVal iSortID As Integer, ByRef iSelectedIndex As Integer,
									  Optional ByVal iCategoryIDChk As Object = 0, Optional ByVal bShowRoot As Boolean = True,
									  Optional ByVal bShowAll As Boolean = True) As ICollection

		Dim strErrorString As String

		Try
			Dim dt1 As DataTable
			Dim objDS As DataSet
			Dim objDT As DataTable
			Dim objDR As DataRow
			Dim bResults As Boolean
			Dim iIndex As Integer
			Dim errorList As ArrayList
			Dim strTableName As String
			Dim drItem As DataRow

			' The selection defaults to the last special row added ("Root Category" if shown, else
			' "All Categories"). It is counted one-based here and turned zero-based at the end.
			iSelectedIndex = 0
			iIndex = 1
			dt1 = New DataTable
			'Add the columns we want to use
			dt1.Columns.Add(New DataColumn("ItemName", GetType(String)))
			dt1.Columns.Add(New DataColumn("ItemID", GetType(Integer)))
			'Add a new row
			drItem = dt1.NewRow
			' ID -1 is the "nothing chosen" value. The same -1 is the default for the type and
			' parent fields, and ValidateCategoryData rejects it.
			drItem(0) = "-- Select Category --"
			drItem(1) = CATEGORY_SELECT_ID
			dt1.Rows.Add(drItem)

			If bShowAll Then
				drItem = dt1.NewRow
				drItem(0) = "-- All Categories --"
				' ID -2 stands for every category, including subcategories. It never matches a
				' real CategoryID.
				drItem(1) = CATEGORY_ALL_ID
				dt1.Rows.Add(drItem)
				iIndex += 1
				iSelectedIndex = iIndex
			End If

			If bShowRoot Then
				drItem = dt1.NewRow
				drItem(0) = "Root Category"
				' ID 0 is the root. GetCategories shows '-- root category --' for any ParentID
				' with no matching category row, which includes 0.
				drItem(1) = CATEGORY_ROOT_ID
				dt1.Rows.Add(drItem)
				iIndex += 1
				iSelectedIndex = iIndex
			End If

			drItem = Nothing

			bResults = True

			If Len(Trim$(iGroupID)) = 0 Then
				bResults = False
			End If

			If bResults Then

				errorList = New ArrayList
				strTableName = ""

				If Len(iCategoryIDChk) = 0 Then
					iCategoryIDChk = 0
				End If

				'Get the Categories
				If GetCategories(iGroupID, iTypeID, iSortID, objDT, objDS, strTableName, errorList) Then

					'Populate Data Table
					For Each objDR In objDT.Rows
						'Put the info in to dt1
						drItem = dt1.NewRow
						drItem(0) = objDR("CategoryName").ToString
						drItem(1) = objDR("CategoryID").ToString
						dt1.Rows.Add(drItem)
						Dim lCategoryID As Long = objDR("CategoryID")

						' A matching category overrides the default selection. The +1 offsets the
						' decrement below, so the result lands on this row's zero-based index.
						If iCategoryIDChk = lCategoryID Then
							iSelectedIndex = iIndex + 1
						End If

						drItem = Nothing
						iIndex += 1
					Next
				End If

				' Converts to a zero-based row index. With both special rows shown and no match, 3
				' becomes 2, the "Root Category" row. With no special rows and no match, 0 becomes
				' -1.
				iSelectedIndex -= 1
				'Create a view of the new table and return it
				Dim dv As New DataView(dt1)
				' If an exception is thrown, the function reaches End Function without a Return,
				' so the caller gets Nothing rather than a view.
				Return dv
			End If

		Catch excpError As Exception
			strErrorString = "Error Description < " & excpError.Message & "> "
			strErrorString &= "Error Source < " & excpError.Source & "> "
			strErrorString &= "Function < cCategory.OptionGetCategories > "
		Finally

		End Try

	End Function
	Public Function GetCategoryName(ByVal iCategoryID As Integer, ByRef strNameOut As String,
										  ByRef errorList As ArrayList) As Boolean

		' *************************************************************************************************
		' Description:	Returns the name of a category
		'
		' Parameters:	iCategoryID - ID of the category whose name we want
		' Returns:		Boolean - True - The Category name was successfully found
		'							 False - The Category name was not found
		'				string referenced parameter set to name of category if found
		'				errorList - array list of errors
		' *************************************************************************************************

		' Local variable declarations
		Dim sqlText As String
		Dim strError As String
		Dim objAccess As cSQLAccess = Nothing
		Dim bSuccess As Boolean = False

		Try
			Dim bValidates As Boolean

			' Cleared first so a failed lookup never leaves the caller's earlier value in place.
			strNameOut = ""
			'Validate if we've got what we need to search for the Category Name
			bValidates = True
			' Parameters must be specified
			If Len(Trim$(iCategoryID)) = 0 Then
				errorList.Add("Category ID not specified")
				bValidates = False
			ElseIf IsNothing(iCategoryID) = True Then
				errorList.Add("Category ID not specified")
				bValidates = False
			End If
			If bValidates Then
				sqlText = "select C.categoryname from category C where C.categoryid = :1"
				' iCategoryID is an Integer, so only its digits (and a leading minus) go into the
				' SQL text.
				sqlText = Replace(sqlText, ":1", iCategoryID)
				objAccess = New cSQLAccess
				If objAccess.RunSqlRtnOneValue(sqlText, strNameOut) Then
					bSuccess = True
				End If
			End If

		Catch excpError As Exception
			strError = "Error Description < " & excpError.Message & "> "
			strError &= "Error Source < " & excpError.Source & "> "
			If g_bDebug Then
				strError &= "Query < " & sqlText & "> "
			End If
			strError &= "Function < cCategory.GetCategoryName > "
			errorList.add(strError)
		Finally
			If Not IsNothing(objAccess) Then
				objAccess = Nothing
			End If
		End Try

		Return bSuccess

	End Function
	' ********************************************************************************
	' Description: GetCategories
	'				Gets Categories from the database
	' Parameters:	iGroupID - Within which group
	'				iTypeID - restrict to a category type, -1 for all types
	'				iSortID - Sort order to validate: 1 = Code, 2 = Name
	'				objDT - collection of categories to add to
	'				objDS - collection of categories to add to
	'				strTableName - Table Name, optional
	'				errorList - array list of errors
	'				iParentID - restrict to a parent category, optional
	' Returns:		True - Categories returned
	'				False - No Categories found
	' ********************************************************************************
	Public Function GetCategories(ByVal iGroupID As Integer, ByVal iTypeID As Integer,
								  ByVal iSortID As Integer, ByRef objDT As DataTable, ByRef objDS As DataSet,
								  ByRef strTableName As String, ByRef errorList As ArrayList, Optional ByVal iParentID As Integer = -1) As Boolean

		Dim sqlText As String
		Dim strError As String
		Dim strSort As String
		Dim strWhere As String = ""
		Dim iSortID2 As Integer
		Dim bSuccess As Boolean = False
		Dim objAccess As cSQLAccess = Nothing

		Try
			Dim bValidates As Boolean

			bValidates = True
			' Parameters must be specified
			If IsReference(errorList) = False Then
				bValidates = False
			ElseIf Len(Trim$(iGroupID)) = 0 Then
				errorList.Add("Group ID not specified")
				bValidates = False
			ElseIf IsNumeric(iGroupID) = False Then
				bValidates = False
				errorList.Add("Group ID must be a numeric value")
			ElseIf Len(Trim$(iTypeID)) = 0 Then
				errorList.Add("Type ID not specified")
				bValidates = False
			ElseIf IsNumeric(iTypeID) = False Then
				bValidates = False
				errorList.Add("Type ID must be a numeric value")
			ElseIf ValidateSort(iSortID, iSortID2, errorList) = False Then
				bValidates = False
			End If

			If bValidates Then
				' The inner join drops any category whose TypeID has no CATEGORYTYPE row in
				' Lookup. Such categories never appear in the list.
				sqlText = "select C1.Categoryid,C1.CategoryName,C1.ParentID,IsNull((select CategoryName from Category where CategoryID = C1.ParentID),'-- root category --') " & _
						  "as [ParentName],L.LookupName as [CategoryTypeName],C1.CategoryDesc from Category C1 " & _
						  "inner join Lookup L on L.LookupCode = 'CATEGORYTYPE' and L.LookupValue = C1.TypeID where C1.groupid = :1 :2 :3 :4"

				' Every value put into the placeholders is an Integer or a fixed string. Each
				' placeholder must be replaced, because a leftover ":n" is invalid SQL.
				sqlText = Replace(sqlText, ":1", iGroupID)

				If iTypeID <> -1 Then
					strWhere = " and C1.TypeID = " & iTypeID
				End If
				sqlText = Replace(sqlText, ":2", strWhere)

				' strWhere still holds the type filter at this point. The Else branch clears it
				' when there is no parent filter, so the type condition is not written into :3 a
				' second time.
				If IsNumeric(iParentID) Then
					If iParentID <> -1 Then
						strWhere = " and C1.ParentID = " & iParentID.ToString
					Else
						strWhere = ""
					End If
				End If

				sqlText = Replace(sqlText, ":3", strWhere)

				' The order is always type name, then category name. iSortID is only validated and
				' never changes this.
				strSort = "order by L.LookupName,C1.CategoryName"
				sqlText = Replace(sqlText, ":4", strSort)

				objAccess = New cSQLAccess
				' An empty table name defaults to "Category". Because the parameter is ByRef, the
				' caller sees the name actually used.
				If strTableName.Length = 0 Then
					strTableName = "Category"
				End If
				objDS = objAccess.RunSql(sqlText, strTableName)
				objDT = objDS.Tables(strTableName)

				Dim NumRows As Integer
				NumRows = objDT.Rows.Count
				' With zero rows the result is False, but objDT and objDS are still set to the
				' empty table.
				If NumRows > 0 Then
					bSuccess = True
				End If

				objAccess = Nothing
			End If
		Catch excpError As Exception
			strError = "Error Description < " & excpError.Message & "> "
			strError &= "Error Source < " & excpError.Source & "> "
			strError &= "Function < cCategory.GetCategories > "
			errorList.Add(strError)
		Finally
			If Not IsNothing(objAccess) Then
				objAccess = Nothing
			End If
		End Try

		Return bSuccess
	End Function

	' ********************************************************************************
	' Description: GetCategory
	'				Gets a category
	' Parameters:	iCategoryID - Which category?
	'				errorList - array list of errors
	' Returns:		True - Category returned
	'				False - No Category found
	' ********************************************************************************
	Public Function GetCategory(ByVal iCategoryID As Integer, ByRef errorList As ArrayList) As Boolean

		Dim sqlText As String
		Dim strError As String
		Dim bSuccess As Boolean = False
		Dim objAccess As cSQLAccess = Nothing

		Try
			Dim bValidates As Boolean

			bValidates = True
			' Parameters must be specified
			If IsReference(errorList) = False Then
				bValidates = False
			ElseIf Len(Trim$(iCategoryID)) = 0 Then
				bValidates = False
				errorList.Add("Category ID not specified")
			End If
			If bValidates Then
				sqlText = "select * from Category C where Categoryid = :1"
				sqlText = Replace(sqlText, ":1", iCategoryID)

				Dim objDS As DataSet
				Dim objDT As DataTable
				Dim NumRows As Integer
				Dim strTableName As String

				strTableName = "Category"
				objAccess = New cSQLAccess
				objDS = objAccess.RunSql(sqlText, strTableName)
				objDT = objDS.Tables(strTableName)

				NumRows = objDT.Rows.Count
				If NumRows > 0 Then
					' These casts run in order. A NULL in any column throws into the Catch,
					' leaving the fields before it already overwritten and the ones after it
					' unchanged.
					m_iCategoryID = objDT.Rows(0).Item("CategoryID")
					m_iParentID = objDT.Rows(0).Item("ParentID")
					m_strCategoryName = objDT.Rows(0).Item("CategoryName")
					m_strCategoryDesc = objDT.Rows(0).Item("CategoryDesc")
					m_iCategoryTypeID = objDT.Rows(0).Item("TypeID")
					bSuccess = True
				End If
				objAccess = Nothing
			End If
		Catch excpError As Exception
			strError = "Error Description < " & excpError.Message & "> "
			strError &= "Error Source < " & excpError.Source & "> "
			If g_bDebug Then
				strError &= "Query < " & sqlText & "> "
			End If
			strError &= "Function < cCategory.GetCategory > "
			errorList.Add(strError)
		Finally
			If Not IsNothing(objAccess) Then
				objAccess = Nothing
			End If
		End Try

		Return bSuccess
	End Function

	' ********************************************************************************
	' Description: SearchCategory
	'				Searches for a category
	' Parameters:	iSortID - What sort order? 1= Code, 2 = Name
	'				objDT - collection of categories to add to
	'				objDS - collection of categories to add to
	'				strTableName - Table Name, optional
	'				vSearchResultsOut - contains an error message in the event of a search failure (nothing found)
	'				errorList - array list of errors
	' Returns:		True - Category found
	'				False - No Category found
	' ********************************************************************************
	Public Function SearchCategory(ByVal iSortID As Integer, ByRef objDT As DataTable, ByRef objDS As DataSet,
								   ByRef strTableName As String, ByRef vSearchResultsOut As Object,
								   ByRef errorList As ArrayList) As Boolean

		Dim sqlText As String
		Dim strError As String
		Dim sortStr As String
		Dim strWhere As String
		Dim strSearchFor As String
		Dim iSortID2 As Integer
		Dim bSuccess As Boolean = False
		Dim strSelect As String
		Dim objAccess As cSQLAccess = Nothing

		Try
			Dim bValidates As Boolean

			bValidates = True
			' Parameters must be specified
			If IsReference(errorList) = False Then
				bValidates = False
			ElseIf ValidateSort(iSortID, iSortID2, errorList) = False Then
				bValidates = False
			End If

			If bValidates Then
				sqlText = ""
				If GenerateCategoryWhere(strWhere, strSearchFor) Then
					vSearchResultsOut = strSearchFor

					' Generate sort string
					sortStr = ""
					If iSortID < 0 Then
						strSelect = " desc"
					End If
					If iSortID2 = 1 Then
						sortStr = " order by C.Categoryid"
					ElseIf iSortID2 = 2 Then
						sortStr = " order by C.CategoryName"
					End If
					strSelect = sortStr & strSelect

					' Generate select statement
					sqlText = sqlText & strWhere & strSelect

					objAccess = New cSQLAccess
					strTableName = "Category"
					objDS = objAccess.RunSql(sqlText, strTableName)
					objDT = objDS.Tables(strTableName)
					Dim NumRows As Integer
					NumRows = objDT.Rows.Count
					If NumRows > 0 Then
						bSuccess = True
					End If
					objAccess = Nothing
				Else
					vSearchResultsOut = "No search criteria specified"
				End If
			End If
		Catch excpError As Exception
			strError = "Error Description < " & excpError.Message & "> "
			strError &= "Error Source < " & excpError.Source & "> "
			If g_bDebug Then
				strError &= "Query < " & sqlText & "> "
			End If
			strError &= "Function < cCategory.SearchCategory > "
			errorList.Add(strError)
		Finally
			If Not IsNothing(objAccess) Then
				objAccess = Nothing
			End If
		End Try

		Return bSuccess
	End Function

	' ********************************************************************************
	' Description: GenerateCategoryWhere
	'				Generate SQL Where clause based on form values
	' Parameters:	strWhereOut -  the generated where clause
	'				strSearchFor - search text
	' Returns:		True - search criteria were generated
	'				False - no search criteria
	' ********************************************************************************
	Private Function GenerateCategoryWhere(ByRef strWhereOut As String, ByRef strSearchFor As String) As Boolean

		Dim strWhere As String
		Dim bValidates As Boolean = False

		If bValidates Then
			If Len(strSearchFor) > 7 Then
				' Strip out the last " x "
				strSearchFor = Left(strSearchFor, Len(strSearchFor) - 2)
			End If
		End If
		strWhereOut = strWhere

		Return bValidates
	End Function

	' ********************************************************************************
	' Description: ValidateSort
	'				Validates a sort value and returns sort option index
	' Parameters:	iSortID
	'				iSortIDOut - Sort as numeric
	'				errorList - array list of errors
	' Returns:		True - gets a sort as an index
	'				False - Failed with error
	' ********************************************************************************
	Private Function ValidateSort(ByVal iSortID As Integer, ByRef iSortIDOut As Integer, ByRef errorList As ArrayList) As Boolean
		Dim bSuccess As Boolean = False

		If Len(Trim$(iSortID)) = 0 Then
			errorList.add("A Category sort must be specified")
		ElseIf IsNumeric(iSortID) = False Then
			errorList.add("The Category sort must be a numeric value")
		Else
			' The sign carries the direction and the absolute value picks the column. For example,
			' -2 validates as 2 (by name), and SearchCategory adds " desc" for the negative value.
			iSortIDOut = Math.Abs(iSortID)
			If iSortIDOut <> 1 And iSortIDOut <> 2 Then
				errorList.add("An invalid Category sort was specified")
			Else
				bSuccess = True
			End If
		End If
		Return bSuccess
	End Function
	' *************************************************************************************************
	' Description:  Inserts a new Category or updates an existing Category
	'
	' Parameters:	iFormAction - FormAction.Add = insert, FormAction.Edit = update
	'				iGroupID - Group of the Category
	'				iCategoryID - ID to update upon, set to the new ID on insert
	'				errorList - array list of errors
	' Returns:		True - The Category was successfully saved
	'				False - The Category was not saved
	' *************************************************************************************************
	Public Function CategoryUpdate(ByVal iFormAction As Integer, ByVal iGroupID As Integer,
								   ByRef iCategoryID As Object, ByRef errorList As ArrayList) As Boolean
		Dim sqlText As String
		Dim strError As String
		Dim bSuccess As Boolean = False
		Dim objAccess As cSQLAccess = Nothing
		Dim sqlConn As SqlClient.SqlConnection
		Dim sqlComm As SqlClient.SqlCommand
		Dim objParam As SqlClient.SqlParameter
		Dim CategoryIDNew As Long

		Try

			Dim bValidates As Boolean

			' Parameters must be specified
			bValidates = True
			If IsReference(errorList) = False Then
				bValidates = False
			ElseIf Len(Trim$(iGroupID)) = 0 Then
				bValidates = False
				errorList.add("Group ID not specified")
			ElseIf IsNumeric(iGroupID) = False Then
				bValidates = False
				errorList.add("Group ID must be a numeric value")
			ElseIf iFormAction = FormAction.Edit And IsDBNull(iCategoryID) Then
				bValidates = False
				errorList.add("Category ID not specified")
			ElseIf iFormAction = FormAction.Edit And Len(iCategoryID) = 0 Then
				bValidates = False
				errorList.add("Category ID not specified")
			ElseIf iFormAction = FormAction.Edit And IsNumeric(iCategoryID) = False Then
				bValidates = False
				errorList.add("Category ID must be a numeric value")
			End If

			If bValidates Then

				Dim objDict As New Hashtable
				' This validates the object's own properties, not any arguments. Only values that
				' pass are copied into objDict, and the parameters below are read from objDict.
				If ValidateCategoryData(iFormAction, objDict, errorList) Then

					' Only Add inserts. Every other iFormAction value takes the update path.
					If iFormAction = FormAction.Add Then
						sqlText = "insert into Category (GroupID,TypeID,ParentID,CategoryName,CategoryDesc) " & _
								  "values (@GroupID,@TypeID,@ParentID,@CategoryName,@CategoryDesc); select SCOPE_IDENTITY()"
					Else
						sqlText = "update Category set CategoryName = @CategoryName, CategoryDesc = @CategoryDesc, " & _
								  "TypeID = @TypeID, ParentID = @ParentID where CategoryID = @CategoryID"
					End If

					objAccess = New cSQLAccess
					sqlConn = objAccess.ConnectAndOpen

					sqlComm = New SqlClient.SqlCommand(sqlText, sqlConn)
					If iFormAction = FormAction.Add Then
						' GroupID is bound only on insert. An update never changes a category's
						' group.
						objParam = New SqlClient.SqlParameter("@GroupID", SqlDbType.Int, 4)
						sqlComm.Parameters.Add(objParam)
						sqlComm.Parameters("@GroupID").Value = iGroupID
					Else
						objParam = New SqlClient.SqlParameter("@CategoryID", SqlDbType.Int, 4)
						sqlComm.Parameters.Add(objParam)
						sqlComm.Parameters("@CategoryID").Value = iCategoryID
					End If
					objParam = New SqlClient.SqlParameter("@TypeID", SqlDbType.Int, 4)
					sqlComm.Parameters.Add(objParam)
					sqlComm.Parameters("@TypeID").Value = objDict.Item("TypeID")

					objParam = New SqlClient.SqlParameter("@ParentID", SqlDbType.Int, 4)
					sqlComm.Parameters.Add(objParam)
					sqlComm.Parameters("@ParentID").Value = objDict.Item("ParentID")

					objParam = New SqlClient.SqlParameter("@CategoryName", SqlDbType.NVarChar)
					sqlComm.Parameters.Add(objParam)
					sqlComm.Parameters("@CategoryName").Value = objDict.Item("CategoryName")

					objParam = New SqlClient.SqlParameter("@CategoryDesc", SqlDbType.NVarChar)
					sqlComm.Parameters.Add(objParam)
					sqlComm.Parameters("@CategoryDesc").Value = objDict.Item("CategoryDesc")

					sqlComm.CommandText = sqlText
					sqlComm.Connection = sqlConn
					If iFormAction = FormAction.Add Then
						' SCOPE_IDENTITY() returns the identity created by this insert in this
						' scope. It arrives as a decimal and is converted to Long, then handed
						' back through the ByRef iCategoryID.
						CategoryIDNew = sqlComm.ExecuteScalar()
						iCategoryID = CategoryIDNew
					Else
						sqlComm.ExecuteNonQuery()
					End If
					sqlConn.Close()

					objParam = Nothing
					bSuccess = True
				End If
			End If

		Catch excpError As Exception
			strError = "Error Description < " & excpError.Message & "> "
			strError &= "Error Source < " & excpError.Source & "> "
			If g_bDebug Then
				strError &= "Query < " & sqlText & "> "
			End If
			strError &= "Function < cCategory.CategoryUpdate > "
			errorList.add(strError)
		Finally
			If Not IsNothing(sqlConn) Then
				sqlConn.Close()
				sqlConn = Nothing
			End If
			If Not IsNothing(sqlComm) Then
				sqlComm = Nothing
			End If
			If Not IsNothing(objAccess) Then
				objAccess = Nothing
			End If
		End Try

		Return bSuccess
	End Function
	Public Function CategoryDelete(ByVal iCategoryID As Integer, ByRef errorList As ArrayList) As Boolean

		' Local variable declarations
		Dim sqlText As String
		Dim strError As String
		Dim bSuccess As Boolean = False
		Dim objAccess As cSQLAccess = Nothing
		Dim sqlConn As SqlClient.SqlConnection
		Dim sqlComm As SqlClient.SqlCommand

		Try
			Dim bValidates As Boolean

			bValidates = True
			' Parameters must be specified
			If IsReference(errorList) = False Then
				bValidates = False
			ElseIf Len(Trim$(iCategoryID)) = 0 Then
				bValidates = False
				errorList.add("Category ID not specified")
			ElseIf IsNumeric(iCategoryID) = False Then
				bValidates = False
				errorList.add("Category ID must be a numeric value")
			End If

			If bValidates Then
				objAccess = New cSQLAccess
				sqlConn = objAccess.ConnectAndOpen

				sqlComm = New SqlClient.SqlCommand
				sqlText = "DELETE FROM Category WHERE CategoryID = :1"
				sqlText = Replace(sqlText, ":1", iCategoryID)
				sqlComm.CommandText = sqlText
				sqlComm.Connection = sqlConn
				' The affected row count is ignored. Deleting an ID that does not exist still
				' returns True.
				sqlComm.ExecuteNonQuery()
				sqlConn.Close()
				bSuccess = True
			End If
		Catch excpError As Exception
			strError = "Error Description < " & excpError.Message & "> "
			strError &= "Error Source < " & excpError.Source & "> "
			If g_bDebug Then
				strError &= "Query < " & sqlText & "> "
			End If
			strError &= "Function < cCategoryTx.CategoryDelete > "
			errorList.add(strError)
		Finally
			If Not IsNothing(sqlConn) Then
				sqlConn.Close()
				sqlConn = Nothing
			End If
			If Not IsNothing(sqlComm) Then
				sqlComm = Nothing
			End If
			If Not IsNothing(objAccess) Then
				objAccess = Nothing
			End If
		End Try

		Return bSuccess
	End Function
	''' <summary>
	''' Checks the name, description, type and parent fields and copies the accepted values into
	''' objDict under their column names. It returns True only when every check passes.
	''' </summary>
	Private Function ValidateCategoryData(ByVal iOp As Integer, ByRef objDict As Object,
											  ByRef errorList As ArrayList) As Object

		Dim objUtils As cUtils
		Dim Value As Object
		Dim iReturnValue As Integer
		Dim bValidates As Object = True

		objUtils = New cUtils
		With objUtils

			' Test the category name
			If .CheckString(m_strCategoryName, Value, "", 1, 100, False, 0) = False Then
				errorList.add("Category Name must be between 1 and 100 characters")
				bValidates = False
			Else
				objDict("CategoryName") = Value
			End If

			' Test the category description
			If .CheckString(m_strCategoryDesc, Value, "", 1, 300, False, 0) = False Then
				errorList.add("Category Description must be between 1 and 300 characters")
				bValidates = False
			Else
				objDict("CategoryDesc") = Value
			End If

			' Test the type ID
			If .CheckID(m_iCategoryTypeID, Value, 0, 1, IDENTITY_IDS_SIZE, True, iReturnValue) = False Then
				If iReturnValue = ValidationErrCode.NotNumeric Then
					errorList.add("Type ID must be numeric")
					bValidates = False
				Else
					errorList.add("Invalid Type ID selected")
					bValidates = False
				End If
			Else
				' -1 is the "-- Select Category --" value. It can pass CheckID, so it is rejected
				' separately here.
				If CInt(Value) = -1 Then
					errorList.add("A Type ID must be selected")
					bValidates = False
				Else
					objDict("TypeID") = Value
				End If
			End If

			' Test the parent category ID
			If .CheckID(m_iParentID, Value, 0, 1, IDENTITY_IDS_SIZE, True, iReturnValue) = False Then
				If iReturnValue = ValidationErrCode.NotNumeric Then
					errorList.add("Parent ID must be numeric")
					bValidates = False
				Else
					errorList.add("Parent ID selected")
					bValidates = False
				End If
			Else
				' Only -1 is rejected here. The root value 0 from the dropdown is not refused by
				' this check.
				If CInt(Value) = -1 Then
					errorList.add("A Parent ID must be selected")
					bValidates = False
				Else
					objDict("ParentID") = Value
				End If
			End If

		End With
		objUtils = Nothing
		Return bValidates

	End Function

End Class
