''' <summary>
''' Holds one vendor's company, address and two-contact details and moves them between the Vendor
''' table and callers. Reads go through cSQLAccess.RunSql, which returns a DataSet; the table inside
''' it is then looked up by the same name that was passed in. Writes take a connection from
''' cSQLAccess.ConnectAndOpen and run parameterized SqlCommands. GetVendor fills the private fields
''' from one row keyed by VendorID, and VendorUpdate reads those same fields back through
''' ValidateVendorData, so the properties must hold the wanted values before an add or edit. Most
''' methods report failure by returning False and appending text to a caller-supplied ArrayList
''' instead of throwing, and OptionGetVendors builds on GetVendors to return a name/ID list headed
''' by a placeholder row.
''' </summary>
Public Class cVendor
    ''' <summary>
    ''' Key that GetVendor and SearchVendor do not take as a parameter: GetVendor reads this field,
    ''' so it must be set through VendorID before that call. A new object starts with 0.
    ''' </summary>
    Private m_iVendorID As Integer
    ''' <summary>
    ''' Every string field starts as "" so a new object's properties return empty strings rather
    ''' than Nothing until GetVendor or a setter replaces them.
    ''' </summary>
    Private m_strContact1Name As String = ""
    Private m_strContact1Title As String = ""
    Private m_strContact1Phone As String = ""
    Private m_strContact1Cell As String = ""
    Private m_strContact1Email As String = ""
    Private m_strContact2Name As String = ""
    Private m_strContact2Title As String = ""
    Private m_strContact2Phone As String = ""
    Private m_strContact2Cell As String = ""
    Private m_strContact2Email As String = ""
    Private m_strCompanyName As String = ""
    Private m_strAddr1 As String = ""
    Private m_strAddr2 As String = ""
    Private m_strCity As String = ""
    Private m_strState As String = ""
    Private m_strCountry As String = ""
    Private m_strPhone As String = ""
    Private m_strFax As String = ""
    Private m_strURL As String = ""
    Private m_strAcctNum As String = ""
    Private m_strComments As String = ""

    ''' <summary>
    ''' Sort codes for GetVendors and SearchVendor. Callers may pass the negative of a code to get
    ''' descending order, so -1 means by VendorID descending.
    ''' </summary>
    Public Enum VendorSortIDs
        ByVendorID = 1
    End Enum

    Public Property VendorID() As Integer
        Get
            Return m_iVendorID
        End Get
        Set(ByVal Value As Integer)
            m_iVendorID = Value
        End Set
    End Property
    ''' <summary>
    ''' Setters store values exactly as given. Length rules are enforced only later, when
    ''' ValidateVendorData runs during VendorUpdate.
    ''' </summary>
    Public Property Contact1Name() As String
        Get
            Return m_strContact1Name
        End Get
        Set(ByVal Value As String)
            m_strContact1Name = Value
        End Set
    End Property
    Public Property Contact1Title() As String
        Get
            Return m_strContact1Title
        End Get
        Set(ByVal Value As String)
            m_strContact1Title = Value
        End Set
    End Property
    Public Property Contact1Phone() As String
        Get
            Return m_strContact1Phone
        End Get
        Set(ByVal Value As String)
            m_strContact1Phone = Value
        End Set
    End Property
    Public Property Contact1Cell() As String
        Get
            Return m_strContact1Cell
        End Get
        Set(ByVal Value As String)
            m_strContact1Cell = Value
        End Set
    End Property
    Public Property Contact1Email() As String
        Get
            Return m_strContact1Email
        End Get
        Set(ByVal Value As String)
            m_strContact1Email = Value
        End Set
    End Property
    Public Property Contact2Name() As String
        Get
            Return m_strContact2Name
        End Get
        Set(ByVal Value As String)
            m_strContact2Name = Value
        End Set
    End Property
    Public Property Contact2Title() As String
        Get
            Return m_strContact2Title
        End Get
        Set(ByVal Value As String)
            m_strContact2Title = Value
        End Set
    End Property
    Public Property Contact2Phone() As String
        Get
            Return m_strContact2Phone
        End Get
        Set(ByVal Value As String)
            m_strContact2Phone = Value
        End Set
    End Property
    Public Property Contact2Cell() As String
        Get
            Return m_strContact2Cell
        End Get
        Set(ByVal Value As String)
            m_strContact2Cell = Value
        End Set
    End Property
    Public Property Contact2Email() As String
        Get
            Return m_strContact2Email
        End Get
        Set(ByVal Value As String)
            m_strContact2Email = Value
        End Set
    End Property
    Public Property CompanyName() As String
        Get
            Return m_strCompanyName
        End Get
        Set(ByVal Value As String)
            m_strCompanyName = Value
        End Set
    End Property
    Public Property Addr1() As String
        Get
            Return m_strAddr1
        End Get
        Set(ByVal Value As String)
            m_strAddr1 = Value
        End Set
    End Property
    Public Property Addr2() As String
        Get
            Return m_strAddr2
        End Get
        Set(ByVal Value As String)
            m_strAddr2 = Value
        End Set
    End Property
    Public Property City() As String
        Get
            Return m_strCity
        End Get
        Set(ByVal Value As String)
            m_strCity = Value
        End Set
    End Property
    Public Property State() As String
        Get
            Return m_strState
        End Get
        Set(ByVal Value As String)
            m_strState = Value
        End Set
    End Property
    Public Property Country() As String
        Get
            Return m_strCountry
        End Get
        Set(ByVal Value As String)
            m_strCountry = Value
        End Set
    End Property
    Public Property Phone() As String
        Get
            Return m_strPhone
        End Get
        Set(ByVal Value As String)
            m_strPhone = Value
        End Set
    End Property
    Public Property Fax() As String
        Get
            Return m_strFax
        End Get
        Set(ByVal Value As String)
            m_strFax = Value
        End Set
    End Property
    Public Property URL() As String
        Get
            Return m_strURL
        End Get
        Set(ByVal Value As String)
            m_strURL = Value
        End Set
    End Property
    Public Property AcctNum() As String
        Get
            Return m_strAcctNum
        End Get
        Set(ByVal Value As String)
            m_strAcctNum = Value
        End Set
    End Property
    Public Property Comments() As String
        Get
            Return m_strComments
        End Get
        Set(ByVal Value As String)
            m_strComments = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns a DataView over a two-column table (ItemName, ItemID) built from GetVendors, with a
    ''' "-- Select Item --" row first. iSelectedIndex comes back as the row position of the vendor
    ''' whose ID equals iVendorIDChk, or 0 when nothing matches or the lookup fails. iSortID goes
    ''' straight to GetVendors, so its sign sets the direction. If an exception is caught, the
    ''' function ends without reaching a Return and yields Nothing.
    ''' </summary>
    Public Function OptionGetVendors(ByVal iSortID As Integer, ByRef iSelectedIndex As Integer, Optional ByVal iVendorIDChk As Object = 0) As System.Collections.ICollection
        ' Reset before anything else so that the placeholder position is what the caller sees when
        ' no vendor matches or an error occurs.
        iSelectedIndex = 0
        Try
            Dim bReturn As Boolean
            Dim objDT As DataTable
            Dim objDS As DataSet
            Dim strTableName As String
            Dim objErrors As System.Collections.ArrayList
            Dim objDataView As DataView
            Dim objDR As DataRow
            Dim objDTForGrid As DataTable
            '	set up data grid
            objDTForGrid = New DataTable()
            ' Both columns are typed String, so IDs are stored as text; the -1 put in the header
            ' row is held as "-1".
            objDTForGrid.Columns.Add(New DataColumn("ItemName", GetType(String)))
            objDTForGrid.Columns.Add(New DataColumn("ItemID", GetType(String)))
            '   add header row values
            objDR = objDTForGrid.NewRow
            ' The placeholder always sits at row 0, ahead of every vendor row. The index
            ' arithmetic in the loop below depends on this.
            objDR(0) = "-- Select Item --"
            objDR(1) = -1
            objDTForGrid.Rows.Add(objDR)
            objDR = Nothing
            bReturn = True
            If bReturn Then
                ' A fresh list is handed to GetVendors, so any error text it records stays local
                ' and is not returned to this method's caller.
                objErrors = New System.Collections.ArrayList()
                ' When GetVendors returns False, because there were no rows or an error occurred,
                ' the loop is skipped and the view holds only the placeholder.
                If GetVendors(iSortID, objDT, objDS, strTableName, objErrors) Then
                    Dim iLoop As Integer
                    ' Counting starts at 1 because row 0 is the placeholder. Example: vendors 5, 9
                    ' and 12 come back in that order and iVendorIDChk is 9; the match is the
                    ' second vendor row, so iSelectedIndex becomes 2.
                    iLoop = 1
                    For Each objRow As DataRow In objDT.Rows
                        objDR = objDTForGrid.NewRow
                        objDR(0) = objRow.Item("CompanyName").ToString()
                        objDR(1) = objRow.Item("VendorID").ToString()
                        objDTForGrid.Rows.Add(objDR)
                        ' VendorID is converted to Long so that the late-bound comparison with the
                        ' Object parameter is numeric. The default iVendorIDChk of 0 matches only
                        ' a vendor whose ID is 0.
                        Dim lngID As Long = CType(objRow.Item("VendorID"), Long)
                        ' The index is overwritten on every match, so if several rows share the
                        ' ID, the last one wins.
                        If iVendorIDChk = lngID Then
                            iSelectedIndex = iLoop
                        End If
                        objDR = Nothing
                        iLoop = iLoop + 1
                    Next
                End If

                ' Rows keep insertion order, placeholder first, and the DataView is returned as
                ' the ICollection.
                objDataView = New DataView(objDTForGrid)
                Return objDataView
            End If
        Catch ex As Exception
            Dim strError As String = "Error Description < " & ex.Message & "> "
            strError = strError & "Error Source < " & ex.Source & "> "
            strError = strError & "Function < cVendor.OptionGetVendors > "

        Finally

        End Try
    End Function

    ''' <summary>
    ''' Fetches company names and URLs for vendors whose URL is longer than one character. The
    ''' result comes back through objDT and objDS under the name in strTableName. Returns True only
    ''' when at least one row came back; zero rows gives False with no message added to errorList.
    ''' </summary>
    Public Function GetVendorLinks(ByVal iSortID As Integer, ByRef objDT As DataTable, ByRef objDS As DataSet, ByRef strTableName As String, ByRef errorList As System.Collections.ArrayList) As Boolean
        Dim bReturn As Boolean = False
        Dim strSql As String
        Dim objSQLAccess As cSQLAccess = Nothing
        Dim iRecCount As Integer
        Try
            Dim bAllGood As Boolean = True

            ' With no list there is nowhere to report errors, so nothing is queried and False is
            ' returned.
            If Not IsReference(errorList) Then
                bAllGood = False
            End If

            If bAllGood Then

                ' "URL is not null" drops nulls, and "len(URL) > 1" drops empty and
                ' single-character URLs.
                strSql = "select CompanyName,URL from Vendor where URL is not null and len(URL) > 1"
                objSQLAccess = New cSQLAccess()
                ' A Nothing or empty name falls back to "Vendor". A name supplied by the caller is
                ' kept. Either way the name is passed back ByRef so that it matches the table
                ' inside objDS.
                If Not IsNothing(strTableName) Then
                    If strTableName.Length = 0 Then
                        strTableName = "Vendor"
                    End If
                Else
                    strTableName = "Vendor"
                End If
                ' The same name given to RunSql is used on the next line to pick the DataTable out
                ' of the returned DataSet.
                objDS = objSQLAccess.RunSql(strSql, strTableName)
                objDT = objDS.Tables(strTableName)
                iRecCount = objDT.Rows.Count
                If iRecCount > 0 Then
                    bReturn = True
                End If
                objSQLAccess = Nothing
            End If
        Catch ex As Exception
            Dim strError As String = "Error Description < " & ex.Message & "> "
            strError = strError & "Error Source < " & ex.Source & "> "
            strError = strError & "Function < cVendor.GetVendorLinks > "
            ' One formatted line per exception is appended. objDT and objDS keep whatever they
            ' held when the exception occurred.
            errorList.Add(strError)
        Finally
            If Not IsNothing(objSQLAccess) Then
                objSQLAccess = Nothing
            End If
        End Try

        Return bReturn

    End Function

    ''' <summary>
    ''' Lists summary columns for every vendor, ordered according to iSortID. The ":1" marker in the
    ''' SQL text is replaced with the ORDER BY clause; when the code matches no known sort that
    ''' clause is empty and the database returns rows in no set order. Returns True only when at
    ''' least one row came back.
    ''' </summary>
    Public Function GetVendors(ByVal iSortID As VendorSortIDs, ByRef objDT As DataTable, ByRef objDS As DataSet, ByRef strTableName As String, ByRef errorList As System.Collections.ArrayList) As Boolean
        Dim strSQL As String

        Dim bReturn As Boolean = False
        Dim strWhere As String = ""
        Dim objSQLAccess As cSQLAccess = Nothing
        Dim strOrderBy As String
        Dim iSortDir As Integer
        Dim strSortDir As String
        Dim iRecCount As Integer
        Try
            Dim bAllGood As Boolean = True

            If Not IsReference(errorList) Then
                bAllGood = False
            End If

            If bAllGood Then
                strSQL = "select VendorID,CompanyName,Phone,URL,Contact1Name,Contact2Name from Vendor V  :1"
                ' The sign carries the direction. A negative code adds " desc"; otherwise
                ' strSortDir stays Nothing, which VB concatenation treats as an empty string.
                If iSortID < 0 Then
                    strSortDir = " desc"
                End If

                ' Example: iSortID = -1 gives iSortDir = 1 and strOrderBy " order by Vendorid";
                ' after the join below it becomes " order by Vendorid desc".
                iSortDir = Math.Abs(iSortID)
                If iSortDir = VendorSortIDs.ByVendorID Then
                    strOrderBy = " order by Vendorid"
                End If

                strOrderBy = strOrderBy & strSortDir
                ' Replace substitutes the ORDER BY text for ":1" at the end of the query.
                strSQL = Replace(strSQL, ":1", strOrderBy)
                objSQLAccess = New cSQLAccess()
                ' The default name here is "Vendors", while GetVendorLinks defaults to "Vendor".
                ' The chosen name goes back to the caller ByRef.
                If IsNothing(strTableName) Then
                    strTableName = "Vendors"
                Else
                    If strTableName.Length = 0 Then
                        strTableName = "Vendors"
                    End If
                End If
                ' The table is picked from the DataSet by the same name that was passed to RunSql.
                objDS = objSQLAccess.RunSql(strSQL, strTableName)
                objDT = objDS.Tables(strTableName)
                iRecCount = objDT.Rows.Count
                If iRecCount > 0 Then
                    bReturn = True
                End If
            End If
        Catch ex As Exception
            Dim strError As String = "Error Description < " & ex.Message & "> "
            strError = strError & "Error Source < " & ex.Source & "> "
            strError = strError & "Function < cVendor.GetVendors > "
            errorList.Add(strError)
        Finally
            If Not IsNothing(objSQLAccess) Then
                objSQLAccess = Nothing
            End If
        End Try

        Return bReturn
    End Function
    ''' <summary>
    ''' Loads the vendor whose ID is in m_iVendorID into every private field and returns the raw
    ''' result in objDS. Returns True only when a row was found; with no row the fields are left as
    ''' they were and no message is added.
    ''' </summary>
    Public Function GetVendor(ByRef objDS As DataSet, ByRef errorList As System.Collections.ArrayList) As Boolean
        Dim strSQL As String

        Dim bReturn As Boolean = False
        Dim objSQLAccess As cSQLAccess = Nothing
        Dim iRecCount As Integer
        Try
            Dim bAllGood As Boolean = True

            If Not IsReference(errorList) Then
                bAllGood = False
            ElseIf Len(Trim(m_iVendorID)) = 0 Then
                bAllGood = False
                errorList.Add("Vendor ID not specified")
            End If


            If bAllGood Then

                strSQL = "select * from Vendor V where V.VendorID = :1"
                ' m_iVendorID is an Integer, so the text substituted for ":1" is only digits, with
                ' a possible minus sign. For example, 42 gives "where V.VendorID = 42".
                strSQL = Replace(strSQL, ":1", m_iVendorID)
                Dim strTableName As String
                strTableName = "Vendors"
                objSQLAccess = New cSQLAccess()
                objDS = objSQLAccess.RunSql(strSQL, strTableName)
                Dim objDT As DataTable
                objDT = objDS.Tables(strTableName)
                iRecCount = objDT.Rows.Count
                If iRecCount > 0 Then
                    ' Only the first row is copied, even if more come back.
                    m_iVendorID = CType(objDT.Rows(0).Item("VendorID"), Integer)
                    ' Each column is assigned straight to a String field, so a DBNull column
                    ' raises a conversion error. The catch records it and the method returns
                    ' False, but fields assigned before that column have already been overwritten.
                    m_strContact1Name = objDT.Rows(0).Item("Contact1Name")
                    m_strContact1Title = objDT.Rows(0).Item("Contact1Title")
                    m_strContact1Phone = objDT.Rows(0).Item("Contact1Phone")
                    m_strContact1Cell = objDT.Rows(0).Item("Contact1Cell")
                    m_strContact1Email = objDT.Rows(0).Item("Contact1Email")
                    m_strContact2Name = objDT.Rows(0).Item("Contact2Name")
                    m_strContact2Title = objDT.Rows(0).Item("Contact2Title")
                    m_strContact2Phone = objDT.Rows(0).Item("Contact2Phone")
                    m_strContact2Cell = objDT.Rows(0).Item("Contact2Cell")
                    m_strContact2Email = objDT.Rows(0).Item("Contact2Email")
                    m_strCompanyName = objDT.Rows(0).Item("CompanyName")
                    m_strAddr1 = objDT.Rows(0).Item("Addr1")
                    m_strAddr2 = objDT.Rows(0).Item("Addr2")
                    m_strCity = objDT.Rows(0).Item("City")
                    m_strState = objDT.Rows(0).Item("State")
                    m_strCountry = objDT.Rows(0).Item("Country")
                    m_strPhone = objDT.Rows(0).Item("Phone")
                    m_strFax = objDT.Rows(0).Item("Fax")
                    m_strURL = objDT.Rows(0).Item("URL")
                    m_strAcctNum = objDT.Rows(0).Item("AcctNum")
                    m_strComments = objDT.Rows(0).Item("Comments")
                    bReturn = True
                End If
            End If
        Catch ex As Exception
            Dim strError As String = "Error Description < " & ex.Message & "> "
            strError = strError & "Error Source < " & ex.Source & "> "
            ' When g_bDebug is set, the query text is added to the message so the failing
            ' statement can be seen.
            If g_bDebug Then
                strError = strError & "Query < " & strSQL & "> "
            End If

            strError = strError & "Function < cVendor.GetVendor > "
            errorList.Add(strError)
        Finally
            If Not IsNothing(objSQLAccess) Then
                objSQLAccess = Nothing
            End If
        End Try

        Return bReturn
    End Function
    ''' <summary>
    ''' Searches vendors by the current CompanyName value, because the filter comes from
    ''' GenerateVendorWhere rather than from the parameters. vSearchResultsOut receives a readable
    ''' summary of the criteria, or "No search criteria specified" when the name check fails; in
    ''' that case errorList also holds the length message. Returns True only when rows are found.
    ''' </summary>
    Public Function SearchVendor(ByVal iGroupID As Integer, ByVal iAccountID As Integer, ByVal iSortID As VendorSortIDs, ByRef objDT As DataTable, ByRef objDS As DataSet, ByRef strTableName As String, ByRef vSearchResultsOut As Object, ByRef errorList As System.Collections.ArrayList) As Boolean
        Dim strSQL As String

        Dim bReturn As Boolean = False
        Dim strWhere As String = ""
        Dim strSearchFor As String
        Dim objSQLAccess As cSQLAccess = Nothing
        Try
            Dim bAllGood As Boolean = True

            If Not IsReference(errorList) Then
                bAllGood = False
            ElseIf Len(Trim(iGroupID)) = 0 Then
                errorList.Add("Group ID not specified")
                bAllGood = False
            ElseIf Not IsNumeric(iGroupID) Then
                bAllGood = False
                errorList.Add("Group ID must be a numeric value")
            ElseIf Len(Trim(iAccountID)) = 0 Then
                bAllGood = False
                errorList.Add("Account ID not specified")
            ElseIf Not IsNumeric(iAccountID) Then
                bAllGood = False
                errorList.Add("Account ID must be a numeric value")
            End If


            If bAllGood Then
                strSQL = "select VendorID,CompanyName,Phone,URL,Contact1Name,Contact2Name from Vendor V "
                If GenerateVendorWhere(strWhere, strSearchFor, errorList) Then
                    ' The condition starts with " and ", which is dropped after the where.
                    strWhere = " where " & Mid(strWhere, Len(" and "))
                    vSearchResultsOut = strSearchFor

                    Dim strOrderBy As String = ""
                    Dim strSortDir As String
                    Dim iSortDir As Integer
                    Dim iRecCount As Integer

                    ' Same sign convention as GetVendors: a negative code adds " desc", and a
                    ' Nothing strSortDir concatenates as empty.
                    If iSortID < 0 Then
                        strSortDir = " desc"
                    End If

                    iSortDir = Math.Abs(iSortID)
                    If iSortDir = VendorSortIDs.ByVendorID Then
                        strOrderBy = " order by Vendorid"
                    End If

                    strOrderBy = strOrderBy & strSortDir
                    ' Example: CompanyName "Acme" with iSortID 1 gives "... from Vendor V  where
                    ' CompanyName like '%Acme%' order by Vendorid". Mid from position 5 keeps the
                    ' space that follows "and".
                    strSQL = strSQL & strWhere & strOrderBy
                    objSQLAccess = New cSQLAccess()
                    ' strTableName must not be Nothing here, because its Length is read directly.
                    ' An empty string becomes "Vendors".
                    If strTableName.Length = 0 Then
                        strTableName = "Vendors"
                    End If
                    objDS = objSQLAccess.RunSql(strSQL, strTableName)
                    ' The table is looked up by the same name handed to RunSql.
                    objDT = objDS.Tables(strTableName)
                    iRecCount = objDT.Rows.Count
                    If iRecCount > 0 Then
                        bReturn = True
                    End If
                Else
                    ' Reached when GenerateVendorWhere returns False; its own message has already
                    ' been added to errorList.
                    vSearchResultsOut = "No search criteria specified"
                End If
            End If
        Catch ex As Exception
            Dim strError As String = "Error Description < " & ex.Message & "> "
            strError = strError & "Error Source < " & ex.Source & "> "
            If g_bDebug Then
                strError = strError & "Query < " & strSQL & "> "
            End If
            strError = strError & "Function < cVendor.SearchVendor > "
            errorList.Add(strError)
        Finally
            If Not IsNothing(objSQLAccess) Then
                objSQLAccess = Nothing
            End If
        End Try

        Return bReturn
    End Function
    ''' <summary>
    ''' Checks m_strCompanyName for a length of 1 to 20 and, when it passes, adds a like clause and
    ''' a "Company Name = ..." summary entry. Returns True only when a clause was added and every
    ''' check passed. Otherwise the error message is in errorList.
    ''' </summary>
    Private Function GenerateVendorWhere(ByRef strWhereOut As String, ByRef strSearchFor As String, ByRef errorList As System.Collections.ArrayList) As Boolean
        ' Success needs both flags to be true. Any further check added in the With block must
        ' append " and ..." to strWhere and "Label = value, " to strSearchFor, so that the
        ' trimming logic here and in SearchVendor still works.
        Dim bAllGood As Boolean = True
        Dim bWhereAdded As Boolean = False
        Dim strWhere As String
        Dim objUtils As cUtils
        Dim strParseOut As Object
        objUtils = New cUtils
        With objUtils
            ' The 20-character limit here is tighter than the 60 allowed for CompanyName when a
            ' vendor is saved through ValidateVendorData.
            If Not .CheckString(m_strCompanyName, strParseOut, "", 1, 20, True, 0) Then
                errorList.Add("Company Name must be between 1 and 20 characters")
                bAllGood = False
            Else
                ' Single quotes are doubled so the value stays inside the SQL string literal; for
                ' example, O'Brien becomes like '%O''Brien%'. The % on both sides makes this a
                ' contains match. strWhere starts as Nothing and concatenates as empty.
                strWhere = strWhere & " and CompanyName like '%" & Replace(CStr(strParseOut), "'", "''") & "%'"
                strSearchFor = strSearchFor & "Company Name = " & strParseOut & ", "
                bWhereAdded = True
            End If

        End With

        If bWhereAdded And bAllGood Then
            ' This strips the trailing ", " from the summary text. For example, "Company Name =
            ' Acme, " (21 characters) becomes "Company Name = Acme".
            If Len(strSearchFor) > 7 Then
                strSearchFor = Microsoft.VisualBasic.Left(strSearchFor, Len(strSearchFor) - 2)
            End If
        Else
            ' Forcing False when any check failed keeps callers from treating a partial clause as
            ' usable criteria.
            bWhereAdded = False
        End If
        ' strWhereOut is assigned even when the method returns False, so callers must test the
        ' return value before using it.
        strWhereOut = strWhere
        objUtils = Nothing
        Return bWhereAdded
    End Function

    ''' <summary>
    ''' Inserts a new vendor or updates an existing one from the current property values.
    ''' ValidateVendorData must pass before any SQL runs. On Add, the new identity value is written
    ''' back into iVendorID; any other iFormAction updates the row whose ID is iVendorID. Returns
    ''' True once the statement executes without error, whether or not an update matched a row.
    ''' </summary>
    Public Function VendorUpdate(ByVal iFormAction As Integer, ByRef iVendorID As Object, ByRef errorList As System.Collections.ArrayList) As Boolean
        Dim bReturn As Boolean = False
        Dim strSQL As String
        Dim cmdCreate As SqlClient.SqlCommand
        Dim conHR As SqlClient.SqlConnection
        Dim objSQLAccess As cSQLAccess = Nothing

        Try
            Dim bAllGood As Boolean = True

            If Not IsReference(errorList) Then
                bAllGood = False
            ElseIf iFormAction = FormAction.Edit And Len(iVendorID) = 0 Then
                bAllGood = False
                errorList.Add("Vendor ID not specified")
            ElseIf iFormAction = FormAction.Edit And Not IsNumeric(iVendorID) Then
                bAllGood = False
                errorList.Add("Vendor ID must be a numeric value")
            End If


            If bAllGood Then

                ' ValidateVendorData fills this table with each field's checked value, keyed by
                ' column name, and those keys feed the parameters below.
                Dim objDict As New Collections.Hashtable
                If ValidateVendorData(iFormAction, objDict, errorList) Then

                    If iFormAction = FormAction.Add Then
                        ' The trailing "select SCOPE_IDENTITY()" returns the identity created by
                        ' this insert in the same batch, and ExecuteScalar reads that value.
                        strSQL = "insert into Vendor (Contact1Name,Contact1Title,Contact1Phone,Contact1Cell,Contact1Email,Contact2Name,Contact2Title,Contact2Phone,Contact2Cell,Contact2Email,CompanyName,Addr1,Addr2,City,State,Country,Phone,Fax,URL,AcctNum,Comments,DateCreated,DateUpdated) " & _
                                 "values (@Contact1Name,@Contact1Title,@Contact1Phone,@Contact1Cell,@Contact1Email,@Contact2Name,@Contact2Title,@Contact2Phone,@Contact2Cell,@Contact2Email,@CompanyName,@Addr1,@Addr2,@City,@State,@Country,@Phone,@Fax,@URL,@AcctNum,@Comments,@DateCreated,@DateUpdated); " & _
                                  "select SCOPE_IDENTITY()"
                    Else
                        ' DateCreated is absent from the update, so a row keeps its original
                        ' creation time.
                        strSQL = "update Vendor set Contact1Name = @Contact1Name,Contact1Title = @Contact1Title,Contact1Phone = @Contact1Phone,Contact1Cell = @Contact1Cell,Contact1Email = @Contact1Email,Contact2Name = @Contact2Name,Contact2Title = @Contact2Title,Contact2Phone = @Contact2Phone,Contact2Cell = @Contact2Cell,Contact2Email = @Contact2Email," & _
                                 "CompanyName = @CompanyName,Addr1 = @Addr1, Addr2 = @Addr2,City = @City,State = @State,Country = @Country,Phone = @Phone,Fax = @Fax,URL = @URL,AcctNum = @AcctNum,Comments = @Comments,DateUpdated = @DateUpdated where VendorID = @VendorID"
                    End If
                    objSQLAccess = New cSQLAccess
                    ' This connection is closed after execution and again in Finally;
                    ' SqlConnection.Close may be called more than once.
                    conHR = objSQLAccess.ConnectAndOpen
                    cmdCreate = New SqlClient.SqlCommand(strSQL, conHR)
                    Dim parmSQL As SqlClient.SqlParameter
                    If iFormAction = FormAction.Add Then
                        ' The parameters added mirror the placeholders in the chosen SQL text.
                        ' @DateCreated appears only in the insert, and @VendorID only in the
                        ' update.
                        parmSQL = New _
                        SqlClient.SqlParameter("@DateCreated", SqlDbType.DateTime, 8)
                        cmdCreate.Parameters.Add(parmSQL)
                        cmdCreate.Parameters("@DateCreated").Value = Now()
                    End If

                    ' Each parameter size equals the maximum length checked in ValidateVendorData:
                    ' 60 for names, emails, addresses, city and URL; 30 for titles; 20 for
                    ' phone-style fields, state, country and account number; 1000 for comments.
                    parmSQL = New _
                        SqlClient.SqlParameter("@Contact1Name", SqlDbType.VarChar, 60)
                    cmdCreate.Parameters.Add(parmSQL)
                    ' Every key exists here, because any failed field makes ValidateVendorData
                    ' return False and this block is then skipped.
                    cmdCreate.Parameters("@Contact1Name").Value = objDict("Contact1Name")

                    parmSQL = New _
                        SqlClient.SqlParameter("@Contact1Title", SqlDbType.VarChar, 30)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Contact1Title").Value = objDict("Contact1Title")

                    parmSQL = New _
                        SqlClient.SqlParameter("@Contact1Phone", SqlDbType.VarChar, 20)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Contact1Phone").Value = objDict("Contact1Phone")

                    parmSQL = New _
                        SqlClient.SqlParameter("@Contact1Cell", SqlDbType.VarChar, 20)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Contact1Cell").Value = objDict("Contact1Cell")

                    parmSQL = New _
                        SqlClient.SqlParameter("@Contact1Email", SqlDbType.VarChar, 60)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Contact1Email").Value = objDict("Contact1Email")

                    parmSQL = New _
                        SqlClient.SqlParameter("@Contact2Name", SqlDbType.VarChar, 60)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Contact2Name").Value = objDict("Contact2Name")

                    parmSQL = New _
                        SqlClient.SqlParameter("@Contact2Title", SqlDbType.VarChar, 30)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Contact2Title").Value = objDict("Contact2Title")

                    parmSQL = New _
                        SqlClient.SqlParameter("@Contact2Phone", SqlDbType.VarChar, 20)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Contact2Phone").Value = objDict("Contact2Phone")

                    parmSQL = New _
                        SqlClient.SqlParameter("@Contact2Cell", SqlDbType.VarChar, 20)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Contact2Cell").Value = objDict("Contact2Cell")

                    parmSQL = New _
                        SqlClient.SqlParameter("@Contact2Email", SqlDbType.VarChar, 60)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Contact2Email").Value = objDict("Contact2Email")

                    parmSQL = New _
                        SqlClient.SqlParameter("@CompanyName", SqlDbType.VarChar, 60)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@CompanyName").Value = objDict("CompanyName")

                    parmSQL = New _
                        SqlClient.SqlParameter("@Addr1", SqlDbType.VarChar, 60)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Addr1").Value = objDict("Addr1")

                    parmSQL = New _
                        SqlClient.SqlParameter("@Addr2", SqlDbType.VarChar, 60)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Addr2").Value = objDict("Addr2")

                    parmSQL = New _
                        SqlClient.SqlParameter("@City", SqlDbType.VarChar, 60)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@City").Value = objDict("City")

                    parmSQL = New _
                        SqlClient.SqlParameter("@State", SqlDbType.VarChar, 20)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@State").Value = objDict("State")

                    parmSQL = New _
                        SqlClient.SqlParameter("@Country", SqlDbType.VarChar, 20)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Country").Value = objDict("Country")

                    parmSQL = New _
                        SqlClient.SqlParameter("@Phone", SqlDbType.VarChar, 20)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Phone").Value = objDict("Phone")

                    parmSQL = New _
                        SqlClient.SqlParameter("@Fax", SqlDbType.VarChar, 20)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Fax").Value = objDict("Fax")

                    parmSQL = New _
                        SqlClient.SqlParameter("@URL", SqlDbType.VarChar, 60)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@URL").Value = objDict("URL")

                    parmSQL = New _
                        SqlClient.SqlParameter("@AcctNum", SqlDbType.VarChar, 20)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@AcctNum").Value = objDict("AcctNum")

                    parmSQL = New _
                       SqlClient.SqlParameter("@Comments", SqlDbType.VarChar, 1000)
                    cmdCreate.Parameters.Add(parmSQL)
                    cmdCreate.Parameters("@Comments").Value = objDict("Comments")

                    parmSQL = New _
                        SqlClient.SqlParameter("@DateUpdated", SqlDbType.DateTime, 8)
                    cmdCreate.Parameters.Add(parmSQL)
                    ' Both dates come from the local clock through Now().
                    cmdCreate.Parameters("@DateUpdated").Value = Now()

                    ' @VendorID is typed BigInt, and the Object held in iVendorID is converted
                    ' when the command runs.
                    If iFormAction <> FormAction.Add Then
                        parmSQL = New _
                            SqlClient.SqlParameter("@VendorID", SqlDbType.BigInt)
                        cmdCreate.Parameters.Add(parmSQL)
                        cmdCreate.Parameters("@VendorID").Value = iVendorID
                    End If

                    ' The constructor already set both CommandText and Connection, so these
                    ' assignments leave them unchanged.
                    cmdCreate.CommandText = strSQL
                    cmdCreate.Connection = conHR
                    If iFormAction = FormAction.Add Then
                        Dim lID As Long
                        ' SCOPE_IDENTITY arrives as a Decimal, and CType turns it into a Long
                        ' before it is handed back through iVendorID.
                        lID = CType(cmdCreate.ExecuteScalar, Long)
                        iVendorID = lID
                    Else
                        cmdCreate.ExecuteNonQuery()
                    End If

                    conHR.Close()
                    conHR = Nothing
                    parmSQL = Nothing
                    cmdCreate = Nothing
                    ' Reached only when the insert or update ran without throwing.
                    bReturn = True
                End If
            End If
        Catch ex As Exception
            Dim strError As String = "Error Description < " & ex.Message & "> "
            strError = strError & "Error Source < " & ex.Source & "> "
            If g_bDebug Then
                strError = strError & "Query < " & strSQL & "> "
            End If
            strError = strError & "Function < cVendor.VendorAdd > "
            errorList.Add(strError)
        Finally
            If Not IsNothing(conHR) Then
                conHR.Close()
                conHR = Nothing
            End If
            If Not IsNothing(cmdCreate) Then
                cmdCreate = Nothing
            End If
            If Not IsNothing(objSQLAccess) Then
                objSQLAccess = Nothing
            End If
        End Try

        Return bReturn
    End Function
    ''' <summary>
    ''' Deletes the Vendor row with the given ID. True means the DELETE ran without error, whether
    ''' or not a row existed.
    ''' </summary>
    Public Function VendorDelete(ByVal iVendorID As Integer, ByRef errorList As System.Collections.ArrayList) As Boolean
        Dim bReturn As Boolean = False
        Dim strSQL As String
        Dim cmdDelete As SqlClient.SqlCommand
        Dim conHR As SqlClient.SqlConnection
        Dim objSQLAccess As cSQLAccess = Nothing

        Try
            Dim bAllGood As Boolean = True

            If Not IsReference(errorList) Then
                bAllGood = False
            ElseIf Len(Trim(iVendorID)) = 0 Then
                bAllGood = False
                errorList.Add("Vendor ID not specified")
            ElseIf Not IsNumeric(iVendorID) Then
                bAllGood = False
                errorList.Add("Vendor ID must be a numeric value")
            End If
            If bAllGood Then
                objSQLAccess = New cSQLAccess
                conHR = objSQLAccess.ConnectAndOpen

                cmdDelete = New SqlClient.SqlCommand

                strSQL = "DELETE FROM Vendor WHERE Vendorid = :1"
                ' iVendorID is an Integer, so only digits and a possible minus sign enter the
                ' statement; for example, 42 gives "DELETE FROM Vendor WHERE Vendorid = 42".
                strSQL = Replace(strSQL, ":1", iVendorID)

                cmdDelete.CommandText = strSQL
                cmdDelete.Connection = conHR
                cmdDelete.ExecuteNonQuery()

                conHR.Close()
                bReturn = True
            End If

        Catch ex As Exception
            ' Inside a Catch block the VB Err object reflects the same exception as ex. Here it
            ' also supplies an error number.
            Dim strError As String = "Error Description < " & Err.Description & "> "
            strError = strError & "Error Number < " & Err.Number & "> "
            strError = strError & "Error Source < " & Err.Source & "> "
            If g_bDebug Then
                strError = strError & "Query < " & strSQL & "> "
            End If
            strError = strError & "Function < cVendor.VendorDelete > "
            errorList.Add(strError)
        Finally
            ' Closes the connection if the Try block threw before its own Close. Calling Close
            ' again after a success does no harm.
            If Not IsNothing(conHR) Then
                conHR.Close()
                conHR = Nothing
            End If
            If Not IsNothing(cmdDelete) Then
                cmdDelete = Nothing
            End If
            If Not IsNothing(objSQLAccess) Then
                objSQLAccess = Nothing
            End If
        End Try
        Return bReturn
    End Function
    ''' <summary>
    ''' Checks each field with cUtils.CheckString and copies the passing values into objDict under
    ''' the column names VendorUpdate binds. Checks do not stop at the first failure, so errorList
    ''' gets one message per bad field and the result is False if any field failed. The result is a
    ''' Boolean boxed in Object, and VendorUpdate tests it directly.
    ''' </summary>
    Private Function ValidateVendorData(ByVal iOp As Integer, ByRef objDict As Collections.Hashtable, ByRef errorList As System.Collections.ArrayList) As Object
        Dim objReturn As Object
        objReturn = True
        ' objParse is reused for every field. The value stored in objDict is whatever objParse
        ' holds right after that field's own CheckString call.
        Dim objParse As Object
        Dim objUtils As New cUtils()
        With objUtils
            ' In each call the 1 and the upper limit match the range given in that call's error
            ' message.
            If Not .CheckString(m_strContact1Name, objParse, "", 1, 60, True, 0) Then
                errorList.Add("Contact 1 Name must be between 1 and 60 characters")
                objReturn = False
            Else
                objDict("Contact1Name") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strContact1Title, objParse, "", 1, 30, True, 0) Then
                errorList.Add("Contact 1 Title must be between 1 and 30 characters")
                objReturn = False
            Else
                objDict("Contact1Title") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strContact1Phone, objParse, "", 1, 20, True, 0) Then
                errorList.Add("Contact 1 Phone must be between 1 and 20 characters")
                objReturn = False
            Else
                objDict("Contact1Phone") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strContact1Cell, objParse, "", 1, 20, True, 0) Then
                errorList.Add("Contact 1 Cell must be between 1 and 20 characters")
                objReturn = False
            Else
                objDict("Contact1Cell") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strContact1Email, objParse, "", 1, 60, True, 0) Then
                errorList.Add("Contact 1 Email must be between 1 and 60 characters")
                objReturn = False
            Else
                objDict("Contact1Email") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strContact2Name, objParse, "", 1, 60, True, 0) Then
                errorList.Add("Contact 2 Name must be between 1 and 60 characters")
                objReturn = False
            Else
                objDict("Contact2Name") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strContact2Title, objParse, "", 1, 30, True, 0) Then
                errorList.Add("Contact 2 Title must be between 1 and 30 characters")
                objReturn = False
            Else
                objDict("Contact2Title") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strContact2Phone, objParse, "", 1, 20, True, 0) Then
                errorList.Add("Contact 2 Phone must be between 1 and 20 characters")
                objReturn = False
            Else
                objDict("Contact2Phone") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strContact2Cell, objParse, "", 1, 20, True, 0) Then
                errorList.Add("Contact 2 Cell must be between 1 and 20 characters")
                objReturn = False
            Else
                objDict("Contact2Cell") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strContact2Email, objParse, "", 1, 60, True, 0) Then
                errorList.Add("Contact 2 Email must be between 1 and 60 characters")
                objReturn = False
            Else
                objDict("Contact2Email") = objParse
            End If
        End With

        With objUtils
            ' CompanyName is the only call that passes False as the sixth argument; every other
            ' field passes True.
            If Not .CheckString(m_strCompanyName, objParse, "", 1, 60, False, 0) Then
                errorList.Add("Company Name must be between 1 and 60 characters")
                objReturn = False
            Else
                objDict("CompanyName") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strAddr1, objParse, "", 1, 60, True, 0) Then
                errorList.Add("Address 1 must be between 1 and 60 characters")
                objReturn = False
            Else
                objDict("Addr1") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strAddr2, objParse, "", 1, 60, True, 0) Then
                errorList.Add("Address 2 must be between 1 and 60 characters")
                objReturn = False
            Else
                objDict("Addr2") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strCity, objParse, "", 1, 60, True, 0) Then
                errorList.Add("City must be between 1 and 60 characters")
                objReturn = False
            Else
                objDict("City") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strState, objParse, "", 1, 20, True, 0) Then
                errorList.Add("State must be between 1 and 20 characters")
                objReturn = False
            Else
                objDict("State") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strCountry, objParse, "", 1, 20, True, 0) Then
                errorList.Add("Country must be between 1 and 20 characters")
                objReturn = False
            Else
                objDict("Country") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strPhone, objParse, "", 1, 20, True, 0) Then
                errorList.Add("Phone must be between 1 and 20 characters")
                objReturn = False
            Else
                objDict("Phone") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strFax, objParse, "", 1, 20, True, 0) Then
                errorList.Add("Fax must be between 1 and 20 characters")
                objReturn = False
            Else
                objDict("Fax") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strURL, objParse, "", 1, 60, True, 0) Then
                errorList.Add("Web Address must be between 1 and 60 characters")
                objReturn = False
            Else
                objDict("URL") = objParse
            End If
        End With

        With objUtils
            If Not .CheckString(m_strAcctNum, objParse, "", 1, 20, True, 0) Then
                errorList.Add("Account Number must be between 1 and 20 characters")
                objReturn = False
            Else
                objDict("AcctNum") = objParse
            End If
        End With

        With objUtils
            ' Comments may be up to 1000 characters, the same size as the @Comments parameter in
            ' VendorUpdate.
            If Not .CheckString(m_strComments, objParse, "", 1, 1000, True, 0) Then
                errorList.Add("Comments must be between 1 and 1000 characters")
                objReturn = False
            Else
                objDict("Comments") = objParse
            End If
        End With

        objUtils = Nothing

        ' True only if no check above set objReturn to False.
        Return objReturn
    End Function


End Class
