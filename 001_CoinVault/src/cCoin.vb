''' <summary>
''' Holds one coin's editable fields and moves them between callers and the Coin and CoinImage
''' tables. GetCoin fills the fields from one joined row. GetCoins and SearchCoin return DataTables
''' for a group and account; SearchCoin builds its filter with GenerateCoinWhere from whatever
''' fields the caller set. CoinUpdate runs ValidateCoinData to copy the checked fields into a
''' Hashtable, binds them as SqlClient parameters for an insert or update, and then saves each
''' filled image slot through CoinImageUpdate, whose bytes GetCoinImage later turns back into a
''' Bitmap. CoinDelete removes a coin's images through CoinImageDelete before it removes the coin
''' row. The data methods report failures by adding messages to the caller's errorList and returning
''' False instead of throwing.
''' </summary>
Public Class cCoin
    ''' <summary>
    ''' Each method that builds SQL declares its own local sqlText, which hides this field inside
    ''' that method.
    ''' </summary>
    Private sqlText As String
    Private strError As String
    Private nDepts As Integer
    ''' <summary>
    ''' ID fields start at -1. For the lookup IDs, GenerateCoinWhere treats a checked value of -1 or
    ''' -2 as no filter, and ValidateCoinData rejects those values for the IDs a coin must have.
    ''' </summary>
    Private m_iCategoryID As Integer = -1
    Private m_iCoinID As Integer = -1
    ''' <summary>
    ''' Money, year, quantity and dates are kept as the text the caller supplied. The cUtils checks
    ''' in GenerateCoinWhere and ValidateCoinData decide whether that text is usable, and the code
    ''' goes on with vVal rather than with the field.
    ''' </summary>
    Private m_strPurchasePrice As String = ""
    Private m_strCurrentValue As String = ""
    Private m_strDescription As String = ""
    Private m_strCoinYear As String = ""
    Private m_strCoinMint As String = ""
    Private m_strCoinOther As String = ""
    Private m_iConditionID As Integer = -1
    Private m_iConditionBasisID As Integer = -1
    Private m_iLocationID As Integer = -1
    Private m_strQuantity As String = ""
    Private m_iQtyType As Integer = -1
    ''' <summary>
    ''' Only "=", "&gt;" or "&lt;" is accepted when a quantity is searched. The operator is spliced
    ''' as typed between C.Quantity and the number, so "&gt;" with quantity 5 gives " and C.Quantity
    ''' &gt; 5".
    ''' </summary>
    Private m_strQtyCompare As String = ""
    Private m_iTypeID As Integer = -1
    ''' <summary>
    ''' In a search only True adds a filter, so False means "either" rather than "not for sale". On
    ''' save the flag is stored as it stands.
    ''' </summary>
    Private m_bForSale As Boolean = False
    Private m_bWanted As Boolean = False
    ''' <summary>
    ''' Catalog ID text for the Coin.ID column. GetCoin reads it back, and a search matches it as a
    ''' substring.
    ''' </summary>
    Private m_strID As String = ""
    ''' <summary>
    ''' GetCoin turns a NULL unit or vendor column into -1 through IsNull in its query, so these
    ''' fields hold -1 both before a load and after loading a coin with no unit or vendor.
    ''' </summary>
    Private m_iPurchUnitID As Integer = -1
    Private m_iCurrentUnitID As Integer = -1
    Private m_strPurchDate As String = ""
    Private m_strCurrentDate As String = ""
    Private m_iPurchVendorID As Integer = -1
    Private m_strPurchPO As String = ""
    ''' <summary>
    ''' Path of a local file for image slot 1. CoinImageUpdate opens this path to read the bytes and
    ''' stores only the name part. When the checked value is empty, CoinUpdate leaves slot 1 alone.
    ''' </summary>
    Private m_strImageFile1 As String = ""
    Private m_strImageFile2 As String = ""
    Private m_strImageFile3 As String = ""
    ''' <summary>
    ''' Title for slot 1. CoinImageUpdate refuses a slot whose title is blank, so a file without a
    ''' title adds "Image Title not specified" and that slot is not written.
    ''' </summary>
    Private m_strImageDesc1 As String = ""
    Private m_strImageDesc2 As String = ""
    Private m_strImageDesc3 As String = ""
    ''' <summary>
    ''' Filled only by GetCoinImage from the FileName stored for slot 1. It is kept apart from
    ''' ImageFile1, which is the source path used when saving.
    ''' </summary>
    Private m_strImageFilename1 As String = ""
    Private m_strImageFilename2 As String = ""
    Private m_strImageFilename3 As String = ""
    ''' <summary>
    ''' Each form mode is passed unchanged to CoinImageUpdate as its action, and only Add inserts.
    ''' With this default of DoNothing, a save updates the slot's existing image row rather than
    ''' creating one.
    ''' </summary>
    Private m_iImage1FormMode As Integer = FormAction.DoNothing
    Private m_iImage2FormMode As Integer = FormAction.DoNothing
    Private m_iImage3FormMode As Integer = FormAction.DoNothing
    Private m_strSearchDateFrom As String = ""
    Private m_strSearchDateTo As String = ""
    Private m_strSearchYear As String = ""
    Private m_bSearchAllDates As Boolean = False
    Private m_bSearchToday As Boolean = False
    Private m_bSearchYear As Boolean = False
    Private m_bSearchFromToDate As Boolean = False
    Private Const LOCATION_SIZE As Integer = 50
    ''' <summary>
    ''' DESCRIPTION_SIZE, COIN_MINT_SIZE, COIN_OTHER_SIZE, PURCH_PO_SIZE and CATALOG_ID_SIZE each
    ''' serve as the maximum in the cUtils length check and as the VarChar size of the matching
    ''' parameter in CoinUpdate. IMAGE_DESC_SIZE and IMAGE_FILENAME_SIZE do the same for the image
    ''' checks and CoinImageUpdate, so changing one constant moves both limits together.
    ''' </summary>
    Private Const DESCRIPTION_SIZE As Integer = 500
    ''' <summary>
    ''' Two characters is enough for the longest mint code accepted by the checks, "CC".
    ''' </summary>
    Private Const COIN_MINT_SIZE As Integer = 2
    Private Const CONDITION_SIZE As Integer = 50
    Private Const COIN_OTHER_SIZE As Integer = 25
    Private Const IMAGE_DESC_SIZE As Integer = 50
    Private Const IMAGE_FILENAME_SIZE As Integer = 50
    Private Const PURCH_PO_SIZE As Integer = 20
    Private Const CATALOG_ID_SIZE As Integer = 20

    ''' <summary>
    ''' Ascending keys are positive, and each descending key is the negation of its partner; for
    ''' example ByCoinYear is 3 and ByCoinYearDesc is -3.
    ''' </summary>
    Public Enum CoinSortIDs As Integer
        ByCoinID = 1
        ByTypeID = 2
        ByCoinYear = 3
        ByCoinMint = 4
        ByCategory = 5
        ByCondition = 6
        ByLocation = 7
        ByPurchasePrice = 8
        ByCurrentValue = 9
        ByQty = 10
        ByCoinOther = 11
        ByCoinIDDesc = -1
        ByTypeIDDesc = -2
        ByCoinYearDesc = -3
        ByCoinMintDesc = -4
        ByCategoryDesc = -5
        ByConditionDesc = -6
        ByLocationDesc = -7
        ByPurchasePriceDesc = -8
        ByCurrentValueDesc = -9
        ByQtyDesc = -10
        ByCoinOtherDesc = -11
    End Enum

    Public Property CategoryID() As Integer
        Get
            Return m_iCategoryID
        End Get
        Set(ByVal Value As Integer)
            m_iCategoryID = Value
        End Set
    End Property

    Public Property CoinID() As Integer
        Get
            Return m_iCoinID
        End Get
        Set(ByVal Value As Integer)
            m_iCoinID = Value
        End Set
    End Property

    Public Property PurchasePrice() As String
        Get
            Return m_strPurchasePrice
        End Get
        Set(ByVal Value As String)
            m_strPurchasePrice = Value
        End Set
    End Property

    Public Property CurrentValue() As String
        Get
            Return m_strCurrentValue
        End Get
        Set(ByVal Value As String)
            m_strCurrentValue = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    Public Property CoinYear() As String
        Get
            Return m_strCoinYear
        End Get
        Set(ByVal Value As String)
            m_strCoinYear = Value
        End Set
    End Property

    Public Property CoinMint() As String
        Get
            Return m_strCoinMint
        End Get
        Set(ByVal Value As String)
            m_strCoinMint = Value
        End Set
    End Property

    Public Property CoinOther() As String
        Get
            Return m_strCoinOther
        End Get
        Set(ByVal Value As String)
            m_strCoinOther = Value
        End Set
    End Property

    Public Property ConditionID() As Integer
        Get
            Return m_iConditionID
        End Get
        Set(ByVal Value As Integer)
            m_iConditionID = Value
        End Set
    End Property

    Public Property ConditionBasisID() As Integer
        Get
            Return m_iConditionBasisID
        End Get
        Set(ByVal Value As Integer)
            m_iConditionBasisID = Value
        End Set
    End Property

    Public Property TypeID() As Integer
        Get
            Return m_iTypeID
        End Get
        Set(ByVal Value As Integer)
            m_iTypeID = Value
        End Set
    End Property

    Public Property LocationID() As Integer
        Get
            Return m_iLocationID
        End Get
        Set(ByVal Value As Integer)
            m_iLocationID = Value
        End Set
    End Property

    Public Property PurchUnitID() As Integer
        Get
            Return m_iPurchUnitID
        End Get
        Set(ByVal Value As Integer)
            m_iPurchUnitID = Value
        End Set
    End Property

    Public Property CurrentUnitID() As Integer
        Get
            Return m_iCurrentUnitID
        End Get
        Set(ByVal Value As Integer)
            m_iCurrentUnitID = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text. A non-empty quantity in a search also needs QuantityCompare, or the search
    ''' adds "Invalid Compare Quantity entered" and fails.
    ''' </summary>
    Public Property Quantity() As String
        Get
            Return m_strQuantity
        End Get
        Set(ByVal Value As String)
            m_strQuantity = Value
        End Set
    End Property

    Public Property QuantityType() As Integer
        Get
            Return m_iQtyType
        End Get
        Set(ByVal Value As Integer)
            m_iQtyType = Value
        End Set
    End Property

    ''' <summary>
    ''' Used only by GenerateCoinWhere, and only when Quantity holds a value.
    ''' </summary>
    Public Property QuantityCompare() As String
        Get
            Return m_strQtyCompare
        End Get
        Set(ByVal Value As String)
            m_strQtyCompare = Value
        End Set
    End Property

    ''' <summary>
    ''' Its value is bound as an Int parameter on save, which stores True as 1 and False as 0.
    ''' </summary>
    Public Property ForSale() As Boolean
        Get
            Return m_bForSale
        End Get
        Set(ByVal Value As Boolean)
            m_bForSale = Value
        End Set
    End Property

    Public Property Wanted() As Boolean
        Get
            Return m_bWanted
        End Get
        Set(ByVal Value As Boolean)
            m_bWanted = Value
        End Set
    End Property

    Public Property ID() As String
        Get
            Return m_strID
        End Get
        Set(ByVal Value As String)
            m_strID = Value
        End Set
    End Property

    Public Property PurchDate() As String
        Get
            Return m_strPurchDate
        End Get
        Set(ByVal Value As String)
            m_strPurchDate = Value
        End Set
    End Property

    Public Property CurrentDate() As String
        Get
            Return m_strCurrentDate
        End Get
        Set(ByVal Value As String)
            m_strCurrentDate = Value
        End Set
    End Property

    Public Property PurchVendorID() As Integer
        Get
            Return m_iPurchVendorID
        End Get
        Set(ByVal Value As Integer)
            m_iPurchVendorID = Value
        End Set
    End Property

    Public Property PurchPO() As String
        Get
            Return m_strPurchPO
        End Get
        Set(ByVal Value As String)
            m_strPurchPO = Value
        End Set
    End Property

    ''' <summary>
    ''' Must name a readable file whenever it is set, because CoinUpdate passes the checked value
    ''' straight to CoinImageUpdate, which opens it with a FileStream.
    ''' </summary>
    Public Property ImageFile1() As String
        Get
            Return m_strImageFile1
        End Get
        Set(ByVal Value As String)
            m_strImageFile1 = Value
        End Set
    End Property

    Public Property ImageFile2() As String
        Get
            Return m_strImageFile2
        End Get
        Set(ByVal Value As String)
            m_strImageFile2 = Value
        End Set
    End Property

    Public Property ImageFile3() As String
        Get
            Return m_strImageFile3
        End Get
        Set(ByVal Value As String)
            m_strImageFile3 = Value
        End Set
    End Property

    Public Property ImageDesc1() As String
        Get
            Return m_strImageDesc1
        End Get
        Set(ByVal Value As String)
            m_strImageDesc1 = Value
        End Set
    End Property

    Public Property ImageDesc2() As String
        Get
            Return m_strImageDesc2
        End Get
        Set(ByVal Value As String)
            m_strImageDesc2 = Value
        End Set
    End Property

    Public Property ImageDesc3() As String
        Get
            Return m_strImageDesc3
        End Get
        Set(ByVal Value As String)
            m_strImageDesc3 = Value
        End Set
    End Property

    ''' <summary>
    ''' CoinUpdate passes this value as the action for slot 1, so a caller filling a slot for the
    ''' first time sets it to FormAction.Add before saving.
    ''' </summary>
    Public Property Image1FormMode() As Integer
        Get
            Return m_iImage1FormMode
        End Get
        Set(ByVal Value As Integer)
            m_iImage1FormMode = Value
        End Set
    End Property

    Public Property Image2FormMode() As Integer
        Get
            Return m_iImage2FormMode
        End Get
        Set(ByVal Value As Integer)
            m_iImage2FormMode = Value
        End Set
    End Property

    Public Property Image3FormMode() As Integer
        Get
            Return m_iImage3FormMode
        End Get
        Set(ByVal Value As Integer)
            m_iImage3FormMode = Value
        End Set
    End Property

    Public Property SearchDateFrom() As String
        Get
            Return m_strSearchDateFrom
        End Get
        Set(ByVal Value As String)
            m_strSearchDateFrom = Value
        End Set
    End Property

    Public Property SearchDateTo() As String
        Get
            Return m_strSearchDateTo
        End Get
        Set(ByVal Value As String)
            m_strSearchDateTo = Value
        End Set
    End Property

    Public Property SearchYear() As String
        Get
            Return m_strSearchYear
        End Get
        Set(ByVal Value As String)
            m_strSearchYear = Value
        End Set
    End Property

    Public Property SearchAllDatesInd() As Boolean
        Get
            Return m_bSearchAllDates
        End Get
        Set(ByVal Value As Boolean)
            m_bSearchAllDates = Value
        End Set
    End Property

    Public Property SearchTodayInd() As Boolean
        Get
            Return m_bSearchToday
        End Get
        Set(ByVal Value As Boolean)
            m_bSearchToday = Value
        End Set
    End Property

    Public Property SearchYearInd() As Boolean
        Get
            Return m_bSearchYear
        End Get
        Set(ByVal Value As Boolean)
            m_bSearchYear = Value
        End Set
    End Property

    Public Property SearchFromToDateInd() As Boolean
        Get
            Return m_bSearchFromToDate
        End Get
        Set(ByVal Value As Boolean)
            m_bSearchFromToDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Fills objDS and objDT with the coins of one group and account, optionally narrowed to a
    ''' category and a type. Returns True only when at least one row comes back. Zero rows also
    ''' gives False, with nothing added to errorList, so a False result does not by itself mean an
    ''' error.
    ''' </summary>
    Public Function GetCoins(ByVal iGroupID As Integer, ByVal iAccountID As Integer, ByVal iSortID As CoinSortIDs, ByRef objDT As DataTable, ByRef objDS As DataSet, ByRef strTableName As String, ByRef errorList As ArrayList, Optional ByVal iCategoryID As Integer = -1, Optional ByVal iTypeID As Integer = -1) As Boolean
        '---------------------------------------------------------------
        'get Coins for specified Group/Account 
        '---------------------------------------------------------------
        Dim bOk As Boolean = False
        Dim sqlText, sqlSort As String
        Dim dbAccess As cSQLAccess
        Dim strWhere As String = ""

        dbAccess = Nothing
        Try
            Dim bEverythingOk As Boolean = True

            If Not IsReference(errorList) Then
                bEverythingOk = False
            ElseIf Len(Trim(CStr(iGroupID))) = 0 Then
                errorList.Add("Group ID not specified")
                bEverythingOk = False
            ElseIf Not IsNumeric(iGroupID) Then
                bEverythingOk = False
                errorList.Add("Group ID must be a numeric value")
            ElseIf Len(Trim(CStr(iAccountID))) = 0 Then
                bEverythingOk = False
                errorList.Add("Account ID not specified")
            ElseIf Not IsNumeric(iAccountID) Then
                bEverythingOk = False
                errorList.Add("Account ID must be a numeric value")
            End If

            If bEverythingOk Then
                ' The inner joins on the QTYTYPE, COINCONDITION, BASEDON and LOCATION lookups drop
                ' any coin whose code has no matching Lookup row. The PRICING and VENDOR joins are
                ' outer, so a missing unit or vendor only yields an empty name. YearMint joins
                ' year and mint: 1921 with "D" gives "1921-D", and an empty mint gives just
                ' "1921".
                sqlText = "select C.CoinID,C.CoinYear,C.CoinMint,C.ConditionID,C.LocationID,C.CategoryID," & _
                    "Isnull(C.Description,'') as [Description]," & _
                    "Isnull(C.CoinOther,'') as [CoinOther]," & _
                    "C.Quantity,C.QtyType,C.ConditionBasisID," & _
                    " case when C.CoinMint = '' then CONVERT(varchar(10),C.CoinYear) else CONVERT(varchar(10),C.CoinYear) + '-' + CONVERT(varchar(2),C.CoinMint) end as [YearMint], " & _
                    " case when C.Wanted = 1 then CONVERT(varchar(10),'Yes') else CONVERT(varchar(10),'No') end as [WantedText]," & _
                    " case when C.ForSale = 1 then CONVERT(varchar(10),'Yes') else CONVERT(varchar(10),'No') end as [ForSaleText]," & _
                    " (select categoryname from category where categoryid = C.categoryid) 'categoryname'," & _
                    "C.PurchasePrice,C.CurrentValue,C.Wanted,C.ForSale,Isnull(C.ID,'') as [CatalogID]," & _
                    "Isnull(C.PurchPO,'') as [PurchPO],C.PurchUnitID,C.CurrentUnitID,C.PurchVendorID," & _
                    "C.PurchDate as [PurchDate],C.CurrentDate as [CurrentDate],L1.LookupName as [QtyTypeName],L2.LookupName as [ConditionName],L3.LookupName as [ConditionBasisName]," & _
                    "L4.LookupName as [LocationName]," & _
                    "IsNull(L5.LookupName,'') as [PurchUnitName],IsNull(L6.LookupName,'') as [CurrentUnitName],IsNull(L7.LookupName,'') as [PurchVendorName]" & _
                    "from Coin C inner join Lookup L1 on L1.LookupCode = 'QTYTYPE' and L1.LookupValue = C.QtyType " & _
                    "inner join Lookup L2 on L2.LookupCode = 'COINCONDITION' and L2.LookupValue = C.ConditionID " & _
                    "inner join Lookup L3 on L3.LookupCode = 'BASEDON' and L3.LookupValue = C.ConditionBasisID " & _
                    "inner join Lookup L4 on L4.LookupCode = 'LOCATION' and L4.LookupValue = C.LocationID " & _
                    "left outer join Lookup L5 on L5.LookupCode = 'PRICING' and L5.LookupValue = C.PurchUnitID " & _
                    "left outer join Lookup L6 on L6.LookupCode = 'PRICING' and L6.LookupValue = C.CurrentUnitID " & _
                    "left outer join Lookup L7 on L7.LookupCode = 'VENDOR' and L7.LookupValue = C.PurchVendorID " & _
                    "where C.groupid = :1 and C.AccountID = :2 :3 :4 "
                ' The placeholders are plain text replacements, not parameters. :3 receives the
                ' category and type filters and :4 the sort clause, so each must appear exactly once
                ' in the query text.
                sqlText = Replace(sqlText, ":1", iGroupID)
                sqlText = Replace(sqlText, ":2", iAccountID)

                ' strWhere starts empty, so when neither filter applies :3 is replaced by nothing
                ' and the WHERE ends at the account test.
                If Len(iCategoryID) <> 0 Then
                    If IsNumeric(iCategoryID) Then
                        ' Select and All both mean no category filter.
                        If Not iCategoryID = CATEGORY_SELECT_ID And Not iCategoryID = CATEGORY_ALL_ID Then
                            strWhere = " and C.CategoryID = " & CStr(iCategoryID)
                        End If
                    End If
                End If

                If Len(iTypeID) <> 0 Then
                    If IsNumeric(iTypeID) Then
                        ' A type ID of -1, the default, adds no type filter. Category 7 with type
                        ' 3 turns :3 into " and C.CategoryID = 7 and C.TypeID = 3".
                        If iTypeID <> -1 Then
                            strWhere = strWhere & " and C.TypeID = " & CStr(iTypeID)
                        End If
                    End If
                End If

                sqlText = Replace(sqlText, ":3", strWhere)

                '-----------------------------------
                '--- set up sort sequence
                '-----------------------------------
                sqlSort = "order by C.CoinYear, C.CoinMint, C.CoinOther"

                sqlText = Replace(sqlText, ":4", sqlSort)

                dbAccess = New cSQLAccess
                ' strTableName is passed ByRef, so the "Coins" default reaches the caller, who
                ' needs the same name to find the table in objDS.
                If strTableName.Length = 0 Then
                    strTableName = "Coins"
                End If
                ' The table is taken from the returned DataSet under the same name that was handed
                ' to RunSql.
                objDS = dbAccess.RunSql(sqlText, strTableName)
                objDT = objDS.Tables(strTableName)
                Dim nRows As Integer = objDT.Rows.Count
                If nRows > 0 Then
                    bOk = True
                End If

            End If

        Catch Excep As Exception
            ' The message carries the exception text, its source and the method name, so messages
            ' from several methods can sit in one errorList and still be told apart.
            Dim errorMsg As String = "Error Description < " & Excep.Message & "> "
            errorMsg = errorMsg & "Error Source < " & Excep.Source & "> "
            errorMsg = errorMsg & "Function < cCoin.GetCoins > "
            errorList.Add(errorMsg)
        Finally
            ' Setting dbAccess to Nothing only drops this reference; nothing here closes a
            ' connection.
            If Not IsNothing(dbAccess) Then
                dbAccess = Nothing
            End If
        End Try

        Return bOk

    End Function

    ''' <summary>
    ''' Loads one coin by CoinID into this object's fields and returns True when the row exists. If
    ''' no row matches, the fields keep their previous values and False comes back with no message.
    ''' Because the query uses the same inner lookup joins as GetCoins, a coin with a missing
    ''' quantity type, condition, basis or location lookup also reads as not found.
    ''' </summary>
    Public Function GetCoin(ByVal iCoinID As Integer, ByRef errorList As ArrayList) As Boolean

        Dim bOk As Boolean = False
        Dim bEverythingOK As Boolean
        Dim sqlText As String
        Dim dbAccess As cSQLAccess = Nothing

        Try
            bEverythingOK = True
            If Not IsReference(errorList) Then
                bEverythingOK = False
            ElseIf Len(Trim(CStr(iCoinID))) = 0 Then
                bEverythingOK = False
                errorList.Add("Coin ID not specified")
            End If

            If bEverythingOK Then
                ' Unlike GetCoins, this query wraps the unit and vendor IDs in IsNull(...,'-1'),
                ' so a NULL column arrives as -1. The direct assignments to the Integer fields
                ' below would throw on DBNull. The raw C.ID column is selected alongside the
                ' CatalogID alias.
                sqlText = "select C.CoinID,C.CoinYear,C.CoinMint,C.ConditionID,C.LocationID,C.CategoryID," & _
                    "Isnull(C.Description,'') as [Description]," & _
                    "Isnull(C.CoinOther,'') as [CoinOther]," & _
                    "C.Quantity,C.QtyType,C.ConditionBasisID," & _
                    "(select categoryname from category where categoryid = C.categoryid) 'categoryname'," & _
                    "C.PurchasePrice,C.CurrentValue,C.Wanted,C.ForSale,C.ID,Isnull(C.ID,'') as [CatalogID]," & _
                    "Isnull(C.PurchPO,'') as [PurchPO],IsNull(C.PurchUnitID,'-1') as [PurchUnitID],IsNull(C.CurrentUnitID,'-1') as [CurrentUnitID],IsNull(C.PurchVendorID,'-1') as [PurchVendorID]," & _
                    "C.PurchDate,C.CurrentDate,L1.LookupName as [QtyTypeName],L2.LookupName as [ConditionName],L3.LookupName as [ConditionBasisName]," & _
                    "L4.LookupName as [LocationName]," & _
                    "IsNull(L5.LookupName,'') as [PurchUnitName],IsNull(L6.LookupName,'') as [CurrentUnitName],IsNull(L7.LookupName,'') as [PurchVendorName]" & _
                    "from Coin C inner join Lookup L1 on L1.LookupCode = 'QTYTYPE' and L1.LookupValue = C.QtyType " & _
                    "inner join Lookup L2 on L2.LookupCode = 'COINCONDITION' and L2.LookupValue = C.ConditionID " & _
                    "inner join Lookup L3 on L3.LookupCode = 'BASEDON' and L3.LookupValue = C.ConditionBasisID " & _
                    "inner join Lookup L4 on L4.LookupCode = 'LOCATION' and L4.LookupValue = C.LocationID " & _
                    "left outer join Lookup L5 on L5.LookupCode = 'PRICING' and L5.LookupValue = C.PurchUnitID " & _
                    "left outer join Lookup L6 on L6.LookupCode = 'PRICING' and L6.LookupValue = C.CurrentUnitID " & _
                    "left outer join Lookup L7 on L7.LookupCode = 'VENDOR' and L7.LookupValue = C.PurchVendorID " & _
                    "where C.CoinID = :1"
                ' iCoinID is an Integer, so the text put in place of :1 is a plain number.
                sqlText = Replace(sqlText, ":1", iCoinID)

                Dim nRows As Integer
                Dim objDS As DataSet
                Dim objDT As DataTable
                Dim strTable As String

                strTable = "Coins"
                dbAccess = New cSQLAccess
                objDS = dbAccess.RunSql(sqlText, strTable)
                objDT = objDS.Tables(strTable)
                nRows = objDT.Rows.Count

                If nRows > 0 Then
                    ' Only row 0 is read; any further rows are ignored.
                    m_iCategoryID = objDT.Rows(0)("CategoryID")
                    m_iCoinID = objDT.Rows(0)("CoinID")
                    ' Columns that may be NULL are tested with IsDBNull first, because assigning
                    ' DBNull to a String field throws. A NULL becomes an empty string here.
                    If Not IsDBNull(objDT.Rows(0)("PurchasePrice")) Then
                        m_strPurchasePrice = objDT.Rows(0)("PurchasePrice")
                    Else
                        m_strPurchasePrice = ""
                    End If

                    If Not IsDBNull(objDT.Rows(0)("CurrentValue")) Then
                        m_strCurrentValue = objDT.Rows(0)("CurrentValue")
                    Else
                        m_strCurrentValue = ""
                    End If

                    ' CoinOther cannot be DBNull because the query wraps it in IsNull. Year, mint,
                    ' quantity, quantity type and the lookup IDs are assigned without a test, so a
                    ' NULL in any of them lands in the Catch and the method returns False.
                    m_strCoinYear = objDT.Rows(0)("CoinYear")
                    m_strCoinMint = objDT.Rows(0)("CoinMint")
                    m_strCoinOther = objDT.Rows(0)("CoinOther")
                    m_iConditionID = objDT.Rows(0)("ConditionID")
                    m_iConditionBasisID = objDT.Rows(0)("ConditionBasisID")
                    m_iLocationID = objDT.Rows(0)("LocationID")
                    m_iPurchUnitID = objDT.Rows(0)("PurchUnitID")
                    m_iCurrentUnitID = objDT.Rows(0)("CurrentUnitID")
                    m_iPurchVendorID = objDT.Rows(0)("PurchVendorID")

                    ' The date columns come back as DateTime, and storing them in String fields
                    ' turns them into text in the current culture's date format.
                    If Not IsDBNull(objDT.Rows(0)("PurchDate")) Then
                        m_strPurchDate = objDT.Rows(0)("PurchDate")
                    Else
                        m_strPurchDate = ""
                    End If
                    If Not IsDBNull(objDT.Rows(0)("CurrentDate")) Then
                        m_strCurrentDate = objDT.Rows(0)("CurrentDate")
                    Else
                        m_strCurrentDate = ""
                    End If

                    If Not IsDBNull(objDT.Rows(0)("PurchPO")) Then
                        m_strPurchPO = objDT.Rows(0)("PurchPO")
                    Else
                        m_strPurchPO = ""
                    End If
                    m_strQuantity = objDT.Rows(0)("Quantity")
                    m_iQtyType = objDT.Rows(0)("QtyType")

                    If Not IsDBNull(objDT.Rows(0)("Description")) Then
                        m_strDescription = objDT.Rows(0)("Description")
                    Else
                        m_strDescription = ""
                    End If

                    ' The Wanted and ForSale bit columns convert straight to the Boolean fields.
                    m_bWanted = objDT.Rows(0)("Wanted")
                    m_bForSale = objDT.Rows(0)("ForSale")
                    ' This reads the raw ID column, not the IsNull'ed CatalogID alias, which is
                    ' why it needs its own DBNull test.
                    If Not IsDBNull(objDT.Rows(0)("ID")) Then
                        m_strID = objDT.Rows(0)("ID")
                    Else
                        m_strID = ""
                    End If
                    bOk = True
                End If
            End If
        Catch excep As Exception
            Dim errorMsg As String = "Error Description < " & excep.Message & "> "
            errorMsg = errorMsg & "Error Source < " & excep.Source & "> "
            ' The SQL text is added to the message only when g_bDebug is set.
            If g_bDebug Then
                errorMsg = errorMsg & "Query < " & sqlText & "> "
            End If
            errorMsg = errorMsg & "Function < cCoin.GetCoin > "
            errorList.Add(errorMsg)
        Finally
            If Not IsNothing(dbAccess) Then
                dbAccess = Nothing
            End If
        End Try

        Return bOk

    End Function

    ''' <summary>
    ''' Runs a filtered coin query for one group and account and puts a readable summary of the
    ''' criteria in vSearchResultsOut. Returns True only when rows come back. When no criteria were
    ''' given, or any field failed its check, no query runs and vSearchResultsOut reads "No search
    ''' criteria specified"; any validation messages are left in errorList.
    ''' </summary>
    Public Function SearchCoin(ByVal iGroupID As Integer, ByVal iAccountID As Integer, ByVal iSortID As CoinSortIDs, ByRef objDT As DataTable, ByRef objDS As DataSet, ByRef strTableName As String, ByRef vSearchResultsOut As Object, ByRef errorList As ArrayList) As Boolean
        '---------------------------------------------
        'search for a Coin based on passed criteria
        '---------------------------------------------
        Dim sqlText As String
        Dim bOK As Boolean = False
        Dim bEverythingOK As Boolean
        Dim dbAccess As cSQLAccess = Nothing
        Dim sqlWhere As String
        Dim strSearchFor As String
        Dim sqlSortClause As String

        Try
            bEverythingOK = True
            '-----------------------------------------------
            '--- See if passed params are usable
            '-----------------------------------------------
            If Not IsReference(errorList) Then
                bEverythingOK = False
            ElseIf Len(Trim(CStr(iGroupID))) = 0 Then
                errorList.Add("Group ID not specified")
                bEverythingOK = False
            ElseIf Not IsNumeric(iGroupID) Then
                bEverythingOK = False
                errorList.Add("Group ID must be a numeric value")
            ElseIf Len(Trim(CStr(iAccountID))) = 0 Then
                bEverythingOK = False
                errorList.Add("Account ID not specified")
            ElseIf Not IsNumeric(iAccountID) Then
                bEverythingOK = False
                errorList.Add("Account ID must be a numeric value")
            End If

            If bEverythingOK Then
                ' The select list matches GetCoins column for column, so code that reads one
                ' result can read the other.
                sqlText = "select C.CoinID,C.CoinYear,C.CoinMint,C.ConditionID,C.LocationID,C.CategoryID," & _
                    "Isnull(C.Description,'') as [Description]," & _
                    "Isnull(C.CoinOther,'') as [CoinOther]," & _
                    "C.Quantity,C.QtyType,C.ConditionBasisID," & _
                    " case when C.CoinMint = '' then CONVERT(varchar(10),C.CoinYear) else CONVERT(varchar(10),C.CoinYear) + '-' + CONVERT(varchar(2),C.CoinMint) end as [YearMint], " & _
                    " case when C.Wanted = 1 then CONVERT(varchar(10),'Yes') else CONVERT(varchar(10),'No') end as [WantedText]," & _
                    " case when C.ForSale = 1 then CONVERT(varchar(10),'Yes') else CONVERT(varchar(10),'No') end as [ForSaleText]," & _
                    " (select categoryname from category where categoryid = C.categoryid) 'categoryname'," & _
                    "C.PurchasePrice,C.CurrentValue,C.Wanted,C.ForSale,Isnull(C.ID,'') as [CatalogID]," & _
                    "Isnull(C.PurchPO,'') as [PurchPO],C.PurchUnitID,C.CurrentUnitID,C.PurchVendorID," & _
                    "C.PurchDate as [PurchDate],C.CurrentDate as [CurrentDate],L1.LookupName as [QtyTypeName],L2.LookupName as [ConditionName],L3.LookupName as [ConditionBasisName]," & _
                    "L4.LookupName as [LocationName]," & _
                    "IsNull(L5.LookupName,'') as [PurchUnitName],IsNull(L6.LookupName,'') as [CurrentUnitName],IsNull(L7.LookupName,'') as [PurchVendorName]" & _
                    "from Coin C inner join Lookup L1 on L1.LookupCode = 'QTYTYPE' and L1.LookupValue = C.QtyType " & _
                    "inner join Lookup L2 on L2.LookupCode = 'COINCONDITION' and L2.LookupValue = C.ConditionID " & _
                    "inner join Lookup L3 on L3.LookupCode = 'BASEDON' and L3.LookupValue = C.ConditionBasisID " & _
                    "inner join Lookup L4 on L4.LookupCode = 'LOCATION' and L4.LookupValue = C.LocationID " & _
                    "left outer join Lookup L5 on L5.LookupCode = 'PRICING' and L5.LookupValue = C.PurchUnitID " & _
                    "left outer join Lookup L6 on L6.LookupCode = 'PRICING' and L6.LookupValue = C.CurrentUnitID " & _
                    "left outer join Lookup L7 on L7.LookupCode = 'VENDOR' and L7.LookupValue = C.PurchVendorID "

                ' Each fragment GenerateCoinWhere returns starts with " and ", so putting the
                ' group and account test in front gives a whole WHERE clause, for example " WHERE
                ' C.groupid = 2 and C.AccountID = 5 and C.CoinYear = 1921".
                If GenerateCoinWhere(sqlWhere, strSearchFor, errorList) Then
                    sqlWhere = " WHERE C.groupid = " & CStr(iGroupID) & " and C.AccountID = " & CStr(iAccountID) & sqlWhere
                    vSearchResultsOut = "Search for: " & strSearchFor

                    '-----------------------------------
                    '--- set up sort sequence
                    '-----------------------------------
                    sqlSortClause = "order by C.CoinYear, C.CoinMint, C.CoinOther"

                    sqlText = (sqlText & sqlWhere) & sqlSortClause
                    dbAccess = New cSQLAccess
                    If strTableName.Length = 0 Then
                        strTableName = "Coins"
                    End If
                    objDS = dbAccess.RunSql(sqlText, strTableName)
                    objDT = objDS.Tables(strTableName)
                    ' As in GetCoins, an empty result gives False without any message.
                    Dim nRows As Integer = objDT.Rows.Count
                    If nRows > 0 Then
                        bOK = True
                    End If
                Else
                    vSearchResultsOut = "No search criteria specified"
                End If

            End If
        Catch Excep As Exception
            Dim errorMsg As String = "Error Description < " & Excep.Message & "> "
            errorMsg = errorMsg & "Error Source < " & Excep.Source & "> "
            If g_bDebug Then
                errorMsg = errorMsg & "Query < " & sqlText & "> "
            End If
            errorMsg = errorMsg & "Function < cCoin.SearchCoin > "
            errorList.Add(errorMsg)
        Finally
            If Not IsNothing(dbAccess) Then
                dbAccess = Nothing
            End If
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Checks each search field with cUtils. For each field that holds a value, it appends a " and
    ''' column ..." fragment to strWhereOut and a "Label = value, " piece to strSearchFor. It keeps
    ''' going after a failed check, so one call collects every message in errorList. Returns True
    ''' only when something was found and no check failed. strWhereOut is written even when the
    ''' result is False.
    ''' </summary>
    Private Function GenerateCoinWhere(ByRef strWhereOut As String, ByRef strSearchFor As String, ByRef errorList As ArrayList) As Boolean
        '----------------------------------------------------------------
        'generate WHERE clauses based on Coin values entered 
        '----------------------------------------------------------------
        Dim bOk As Boolean = True
        Dim bFoundSomething As Boolean = False
        Dim strWhere As String
        Dim vVal As Object
        Dim vComp As String
        Dim nCompType As Integer
        Dim iIntID As Integer

        ' One cUtils instance serves all the checks below. Each check leaves its result in vVal,
        ' which is reused for every field.
        Dim objUtils As New cUtils

        'year (1700 - 3000)
        If Not objUtils.CheckNumeric(m_strCoinYear, vVal, 0, 1700, 3000, True, 0) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("Coin Year must be entered")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Coin Year must be numeric")
            ElseIf nCompType = ValidationErrCode.ValueTooLow Then
                errorList.Add("Coin Year must be >= 1700")
            ElseIf nCompType = ValidationErrCode.ValueTooHigh Then
                errorList.Add("Coin Year must be <= 3000")
            Else
                errorList.Add("Invalid Coin Year entered")
            End If
            bOk = False
        Else
            ' Only a non-zero vVal filters. A year of "1921" adds " and C.CoinYear = 1921" and
            ' "Coin Year = 1921, ".
            If Not vVal = 0 Then
                strWhere = strWhere & " and C.CoinYear = " & vVal
                strSearchFor = strSearchFor & "Coin Year = " & vVal & ", "
                bFoundSomething = True
            End If
        End If

        '--- mint (up to 2 chars)
        If Not objUtils.CheckString(m_strCoinMint, vVal, "", 0, COIN_MINT_SIZE, True, 0) Then
            ' Text longer than COIN_MINT_SIZE fails here, before the list of accepted mint letters
            ' is checked.
            errorList.Add("Coin Mint must be no more than " & COIN_MINT_SIZE & " characters")
            bOk = False
        ElseIf Not m_strCoinMint = "P" And _
        Not m_strCoinMint = "p" And _
        Not m_strCoinMint = "S" And _
        Not m_strCoinMint = "s" And _
        Not m_strCoinMint = "D" And _
        Not m_strCoinMint = "d" And _
        Not m_strCoinMint = "cc" And _
        Not m_strCoinMint = "CC" And _
        Not m_strCoinMint = "o" And _
        Not m_strCoinMint = "O" And _
        Not m_strCoinMint = "" And _
        Not m_strCoinMint = "" And _
        Not m_strCoinMint = " " Then
            ' Anything outside P, S, D, O and CC, in either case, or blank is refused.
            errorList.Add("Coin Mint must be either P or S or D")
            bOk = False
        ElseIf Not vVal = "" Then
            ' Lower-case letters pass the test above and are upper-cased here, so "cc" searches
            ' and is summarised as "CC".
            vVal = UCase(vVal)
            strWhere = strWhere & " and C.CoinMint = '" & vVal & "'"
            strSearchFor = strSearchFor & "Coin Mint = " & vVal & ", "
            bFoundSomething = True
        End If

        'Other Coin Designation (25 chars) 
        If Not objUtils.CheckString(m_strCoinOther, vVal, "", 1, COIN_OTHER_SIZE, True, 0) Then
            errorList.Add("Other Coin Designation must be between 1 and " & COIN_OTHER_SIZE & " characters")
            bOk = False
        Else
            ' CoinOther, Description, ID and PurchPO are matched with LIKE '%...%', so a value
            ' matches anywhere inside the column. Single quotes are doubled first, so d'or becomes
            ' d''or inside the SQL literal.
            If Not vVal = "" Then
                strWhere = strWhere & " and C.CoinOther like '%" & Replace(vVal, "'", "''") & "%'"
                strSearchFor = strSearchFor & "Other Coin Designation = " & vVal & ", "
                bFoundSomething = True
            End If
        End If

        '--- category ID (1 - 10)
        If Not objUtils.CheckID(m_iCategoryID, vVal, 0, 1, IDENTITY_IDS_SIZE, True, nCompType) Then
            If nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Category ID must be numeric")
                bOk = False
            Else
                errorList.Add("Invalid Category ID selected")
                bOk = False
            End If
        Else
            ' The Select marker adds nothing. Root or All adds no clause but still counts as a
            ' criterion, so a search on all categories alone returns True with an empty strWhere
            ' and lists every coin of the account.
            iIntID = vVal
            If Not iIntID = CATEGORY_SELECT_ID Then
                If iIntID = CATEGORY_ROOT_ID Or iIntID = CATEGORY_ALL_ID Then
                    strSearchFor = strSearchFor & "All Categories, "
                    bFoundSomething = True
                Else
                    strWhere = strWhere & " and C.CategoryID = " & vVal
                    Dim objCategory As New cCategory
                    ' vComp receives the category name for the summary. If the name lookup fails,
                    ' the raw ID is shown instead and the search still goes on.
                    If objCategory.GetCategoryName(iIntID, vComp, errorList) Then
                        strSearchFor = strSearchFor & "Category = " & vComp & ", "
                    Else
                        strSearchFor = strSearchFor & "Category ID = " & iIntID & ", "
                    End If
                    objCategory = Nothing
                    bFoundSomething = True
                End If
            End If
        End If


        '--- condition ID (1 - 10)
        If Not objUtils.CheckID(m_iConditionID, vVal, 0, 1, IDENTITY_IDS_SIZE, True, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Condition must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Condition ID must be numeric")
            Else
                errorList.Add("Invalid Condition ID selected")
            End If
            bOk = False
        Else
            ' -2 and -1 mean nothing was chosen, and 0 is skipped as well, so only a real
            ' condition ID adds a filter and a summary piece.
            If Not (vVal = "-2" Or vVal = "-1") Then
                If Not vVal = 0 Then
                    strWhere = strWhere & " and C.ConditionID = " & vVal & ""
                    Dim objLookup As New cLookup
                    If objLookup.GetLookupName(LOOKUP_CODE_CONDITION, vVal, vComp, errorList) Then
                        strSearchFor = strSearchFor & "Condition = " & vComp & ", "
                    Else
                        strSearchFor = strSearchFor & "Condition ID = " & m_iConditionID & ", "
                    End If
                    objLookup = Nothing
                    bFoundSomething = True
                End If
            End If
        End If

        '--- location ID (1 - 10)
        If Not objUtils.CheckID(m_iLocationID, vVal, 0, 1, IDENTITY_IDS_SIZE, True, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Location must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Location ID must be numeric")
            Else
                errorList.Add("Invalid Location ID selected")
            End If
            bOk = False
        Else
            If Not (vVal = "-2" Or vVal = "-1") Then
                If Not vVal = 0 Then
                    strWhere = strWhere & " and C.LocationID = " & vVal & ""
                    Dim objLookup As New cLookup
                    If objLookup.GetLookupName(LOOKUP_CODE_LOCATION, vVal, vComp, errorList) Then
                        strSearchFor = strSearchFor & "Location = " & vComp & ", "
                    Else
                        strSearchFor = strSearchFor & "Location ID = " & m_iLocationID & ", "
                    End If
                    objLookup = Nothing
                    bFoundSomething = True
                End If

            End If
        End If

        '--- purchase price (1 - 9999999)
        If Not objUtils.RequestMoneyAsNumber(m_strPurchasePrice, vVal, "", 0, TOTAL_AMOUNT_SIZE, True, 0) Then
            errorList.Add("Purchase Price must be between 1 and " & TOTAL_AMOUNT_SIZE & " digits")
            bOk = False
        Else
            If Not vVal = "" Then
                ' Money is compared with plain equality, so a price of 12.5 finds only coins
                ' priced at exactly 12.5.
                strWhere = strWhere & " and C.PurchasePrice = " & vVal
                strSearchFor = strSearchFor & "Purchase Price = " & vVal & ", "
                bFoundSomething = True
            End If
        End If

        '--- value (1 - 9999999)
        If Not objUtils.RequestMoneyAsNumber(m_strCurrentValue, vVal, "", 0, TOTAL_AMOUNT_SIZE, True, 0) Then
            errorList.Add("Current Value must be between 1 and " & TOTAL_AMOUNT_SIZE & " digits")
            bOk = False
        Else
            If Not vVal = "" Then
                strWhere = strWhere & " and C.CurrentValue = " & vVal
                strSearchFor = strSearchFor & "Current Value = " & vVal & ", "
                bFoundSomething = True
            End If
        End If

        '--- Description (max char)
        If Not objUtils.CheckString(m_strDescription, vVal, "", 1, DESCRIPTION_SIZE, True, 0) Then
            errorList.Add("Description must be between 1 and " & DESCRIPTION_SIZE & " characters")
            bOk = False
        Else
            If Not vVal = "" Then
                strWhere = strWhere & " and C.description like '%" & Replace(vVal, "'", "''") & "%'"
                strSearchFor = strSearchFor & "Description = " & vVal & ", "
                bFoundSomething = True
            End If
        End If

        '--- Quantity (0 - 1000)
        If Not objUtils.CheckNumeric(m_strQuantity, vVal, "", 0, 1000, True, 0) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("Quantity must be entered")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Quantity must be numeric")
            ElseIf nCompType = ValidationErrCode.ValueTooLow Then
                errorList.Add("Quantity must be >= 0")
            ElseIf nCompType = ValidationErrCode.ValueTooHigh Then
                errorList.Add("Quantity must be <= 1000")
            Else
                errorList.Add("Invalid Quantity entered")
            End If
            bOk = False
        Else
            If Not vVal = "" Then
                ' The operator is checked only when a quantity is given. It goes into both the SQL
                ' and the summary as typed: "<" with 10 gives " and C.Quantity < 10" and "Quantity
                ' < 10, ".
                If Not m_strQtyCompare = "=" And _
                Not m_strQtyCompare = ">" And _
                Not m_strQtyCompare = "<" Then
                    errorList.Add("Invalid Compare Quantity entered")
                    bOk = False
                Else
                    strWhere = strWhere & " and C.Quantity " & m_strQtyCompare & " " & vVal
                    strSearchFor = strSearchFor & "Quantity " & m_strQtyCompare & " " & vVal & ", "
                    bFoundSomething = True
                End If
            End If
        End If

        '--- Quantity Type ID (1 - 10)
        If Not objUtils.CheckID(m_iQtyType, vVal, 0, 1, IDENTITY_IDS_SIZE, True, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Quantity Type must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Quantity Type must be numeric")
            Else
                errorList.Add("Invalid Quantity Type selected")
            End If
            bOk = False
        Else
            ' Unlike condition and location, quantity type and condition basis have no test for 0,
            ' so a value of 0 that passes CheckID filters on that column being 0.
            If Not (vVal = "-2" Or vVal = "-1") Then
                strWhere = strWhere & " and C.QtyType = " & vVal & ""
                Dim objLookup As New cLookup
                If objLookup.GetLookupName(LOOKUP_CODE_QTYTYPE, vVal, vComp, errorList) Then
                    strSearchFor = strSearchFor & "Quantity Type = " & vComp & ", "
                Else
                    strSearchFor = strSearchFor & "Quantity Type ID = " & m_iQtyType & ", "
                End If
                objLookup = Nothing
                bFoundSomething = True
            End If
        End If

        '--- Condition Basis ID (1 - 10)
        If Not objUtils.CheckID(m_iConditionBasisID, vVal, 0, 1, IDENTITY_IDS_SIZE, True, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Condition Basis must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Condition Basis must be numeric")
            Else
                errorList.Add("Invalid Condition Basis selected")
            End If
            bOk = False
        Else
            If Not (vVal = "-2" Or vVal = "-1") Then
                strWhere = strWhere & " and C.ConditionBasisID = " & vVal & ""
                Dim objLookup As New cLookup
                If objLookup.GetLookupName(LOOKUP_CODE_BASEDON, vVal, vComp, errorList) Then
                    strSearchFor = strSearchFor & "Condition Basis = " & vComp & ", "
                Else
                    strSearchFor = strSearchFor & "Condition Basis ID = " & m_iConditionBasisID & ", "
                End If
                objLookup = Nothing
                bFoundSomething = True
            End If
        End If

        '--- wanted value may be True or False
        If m_bWanted Then
            ' CInt(True) is -1 in VB, so Math.Abs makes it 1 to match the stored bit. ForSale
            ' below follows the same rule.
            strWhere = strWhere & " and C.Wanted = " & Math.Abs(CInt(m_bWanted))
            strSearchFor = strSearchFor & "Wanted = checked, "
            bFoundSomething = True
        End If

        '--- for sale value may be True or False
        If m_bForSale Then
            strWhere = strWhere & " and C.ForSale = " & Math.Abs(CInt(m_bForSale))
            strSearchFor = strSearchFor & "For Sale = checked, "
            bFoundSomething = True
        End If

        '--- default ID (1 - 20)
        If Not objUtils.CheckString(m_strID, vVal, "", 1, CATALOG_ID_SIZE, True, 0) Then
            errorList.Add("ID must be between 1 and " & CATALOG_ID_SIZE & " characters")
            bOk = False
        Else
            If Not vVal = "" Then
                strWhere = strWhere & " and C.ID like '%" & Replace(vVal, "'", "''") & "%'"
                strSearchFor = strSearchFor & "ID = " & vVal & ", "
                bFoundSomething = True
            End If
        End If

        '--- Purchased Unit ID (1 - 10)
        If Not objUtils.CheckID(m_iPurchUnitID, vVal, 0, 1, IDENTITY_IDS_SIZE, True, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Purchase Unit must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Purchase Unit ID must be numeric")
            Else
                errorList.Add("Invalid Purchase Unit ID selected")
            End If
            bOk = False
        Else
            If Not (vVal = "-2" Or vVal = "-1") Then
                ' The purchase unit, current value unit and vendor skip -2, -1 and 0 just as
                ' condition and location do.
                If Not vVal = 0 Then
                    strWhere = strWhere & " and C.PurchUnitID = " & vVal & ""
                    Dim objLookup As New cLookup
                    If objLookup.GetLookupName(LOOKUP_CODE_PRICING, vVal, vComp, errorList) Then
                        strSearchFor = strSearchFor & "Purchase Unit = " & vComp & ", "
                    Else
                        strSearchFor = strSearchFor & "Purchase Unit ID = " & m_iPurchUnitID & ", "
                    End If
                    objLookup = Nothing
                    bFoundSomething = True
                End If
            End If
        End If

        '--- Current Value Unit ID (1 - 10)
        If Not objUtils.CheckID(m_iCurrentUnitID, vVal, 0, 1, IDENTITY_IDS_SIZE, True, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Current Value Unit must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Current Value Unit ID must be numeric")
            Else
                errorList.Add("Invalid Current Value Unit ID selected")
            End If
            bOk = False
        Else
            If Not (vVal = "-2" Or vVal = "-1") Then
                If Not vVal = 0 Then
                    strWhere = strWhere & " and C.CurrentUnitID = " & vVal & ""
                    Dim objLookup As New cLookup
                    If objLookup.GetLookupName(LOOKUP_CODE_PRICING, vVal, vComp, errorList) Then
                        strSearchFor = strSearchFor & "Current Value Unit = " & vComp & ", "
                    Else
                        strSearchFor = strSearchFor & "Current Value Unit ID = " & m_iCurrentUnitID & ", "
                    End If
                    objLookup = Nothing
                    bFoundSomething = True
                End If
            End If
        End If

        '--- Purchased Vendor ID (1 - 10)
        If Not objUtils.CheckID(m_iPurchVendorID, vVal, 0, 1, IDENTITY_IDS_SIZE, True, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Purchase Vendor must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Purchase Vendor ID must be numeric")
            Else
                errorList.Add("Invalid Purchase Vendor ID selected")
            End If
            bOk = False
        Else
            If Not (vVal = "-2" Or vVal = "-1") Then
                If Not vVal = 0 Then
                    strWhere = strWhere & " and C.PurchVendorID = " & vVal & ""
                    Dim objLookup As New cLookup
                    If objLookup.GetLookupName(LOOKUP_CODE_VENDOR, vVal, vComp, errorList) Then
                        strSearchFor = strSearchFor & "Purchase Vendor = " & vComp & ", "
                    Else
                        strSearchFor = strSearchFor & "Purchase Vendor ID = " & m_iPurchVendorID & ", "
                    End If
                    objLookup = Nothing
                    bFoundSomething = True
                End If
            End If
        End If

        ' An empty date adds no filter. A filled date is compared for equality inside quotes, so
        ' only rows whose stored DateTime equals that exact moment match.
        If m_strPurchDate.Length > 0 Then
            ' The same field is passed as both input and output, so whatever form ValidateDate
            ' writes back becomes the stored date used in the clause and the summary.
            If Not objUtils.ValidateDate(m_strPurchDate, m_strPurchDate, Nothing) Then
                errorList.Add("Purchase Date is invalid")
                bOk = False
            Else
                strWhere = strWhere & " and C.PurchDate = '" & m_strPurchDate & "' "
                strSearchFor = strSearchFor & "Purchase Date = " & m_strPurchDate & ", "
                bFoundSomething = True
            End If
        End If

        If m_strCurrentDate.Length > 0 Then
            If Not objUtils.ValidateDate(m_strCurrentDate, m_strCurrentDate, Nothing) Then
                errorList.Add("Current Value Date is invalid")
                bOk = False
            Else
                strWhere = strWhere & " and C.CurrentDate = '" & m_strCurrentDate & "' "
                strSearchFor = strSearchFor & "Current Value Date = " & m_strCurrentDate & ", "
                bFoundSomething = True
            End If
        End If

        '--- Purchase PO/Invoice # (1 - 20)
        If Not objUtils.CheckString(m_strPurchPO, vVal, "", 1, PURCH_PO_SIZE, True, 0) Then
            errorList.Add("Purchase PO/Invoice # must be between 1 and " & PURCH_PO_SIZE & " characters")
            bOk = False
        Else
            If Not vVal = "" Then
                strWhere = strWhere & " and C.PurchPO like '%" & Replace(vVal, "'", "''") & "%'"
                strSearchFor = strSearchFor & "Purchase PO/Invoice # = " & vVal & ", "
                bFoundSomething = True
            End If
        End If

        ' Every summary piece ends in ", ", so the last two characters are cut: "Coin Year = 1921,
        ' Coin Mint = D, " becomes "Coin Year = 1921, Coin Mint = D".
        If bFoundSomething And bOk Then
            If Len(strSearchFor) > 7 Then
                strSearchFor = Left(strSearchFor, Len(strSearchFor) - 2)
            End If
        Else
            ' Any failed check forces False even when other criteria were found, so SearchCoin
            ' runs no query and reports no criteria while the real reasons sit in errorList.
            bFoundSomething = False
        End If
        ' The fragments are handed back whatever the result; SearchCoin uses them only when the
        ' result is True.
        strWhereOut = strWhere

        objUtils = Nothing

        Return bFoundSomething

    End Function

    ''' <summary>
    ''' Inserts a new coin when iFormAction is FormAction.Add; any other action updates the coin
    ''' named by iCoinID. ValidateCoinData must first accept every field. After the coin row is
    ''' written, each image slot with a file is saved. On insert the new identity comes back through
    ''' iCoinID. The result is True once the coin row is written, whatever the image saves report,
    ''' because their failures only add messages to errorList.
    ''' </summary>
    Public Function CoinUpdate(ByVal iFormAction As Integer, ByVal iGroupID As Integer, ByVal iAccountID As Integer, ByRef iCoinID As Object, ByRef errorList As ArrayList) As Boolean

        Dim bOk As Boolean = False
        Dim sqlText As String
        Dim dbCommand As SqlClient.SqlCommand
        Dim dbConnect As SqlClient.SqlConnection
        Dim dbAccess As cSQLAccess = Nothing
        Dim objParam As SqlClient.SqlParameter
        ' ValidateCoinData fills this Hashtable with keys named after the Coin columns and the
        ' image slots, and each parameter below reads its value from it by key.
        Dim dnCoins As New Hashtable
        Dim iImageOK As Integer

        Try
            Dim bEverythingOk As Boolean = True

            '---------------------------
            '--- initial edits
            '------------------------------
            If Not IsReference(errorList) Then
                bEverythingOk = False
            ElseIf Len(Trim(CStr(iGroupID))) = 0 Then
                bEverythingOk = False
                errorList.Add("Group ID not specified")
            ElseIf Not IsNumeric(iGroupID) Then
                bEverythingOk = False
                errorList.Add("Group ID must be a numeric value")
            ElseIf Len(Trim(CStr(iAccountID))) = 0 Then
                bEverythingOk = False
                errorList.Add("Account ID not specified")
            ElseIf Not IsNumeric(iAccountID) Then
                bEverythingOk = False
                errorList.Add("Account ID must be a numeric value")
            ElseIf iFormAction = FormAction.Edit And Len(iCoinID) = 0 Then
                bEverythingOk = False
                errorList.Add("Coin ID not specified")
            ElseIf iFormAction = FormAction.Edit And Not IsNumeric(iCoinID) Then
                bEverythingOk = False
                errorList.Add("Coin ID must be a numeric value")
            End If

            If bEverythingOk Then
                '-----------------------------------------------
                '--- Edit the data
                '-----------------------------------------------
                If ValidateCoinData(iFormAction, dnCoins, errorList) Then

                    ' The insert and SELECT SCOPE_IDENTITY() run as one batch, so ExecuteScalar
                    ' gets the identity made by this insert rather than one from a trigger or
                    ' another session.
                    If iFormAction = FormAction.Add Then
                        sqlText = "insert into Coin " & _
                        "(GroupID,AccountID,CategoryID,Description,TypeID,PurchasePrice," & _
                        "CurrentValue,CoinYear,CoinMint,CoinOther,ConditionID,LocationID,Quantity,QtyType,PurchUnitID,CurrentUnitID,PurchVendorID,PurchDate,CurrentDate,PurchPO,ConditionBasisID,ID,Wanted,ForSale,DateCreated,DateUpdated) " & _
                        "values (@GroupID,@AccountID,@CategoryID,@Description,@TypeID,@PurchasePrice," & _
                        "@CurrentValue,@CoinYear,@CoinMint,@CoinOther,@ConditionID,@LocationID,@Quantity,@QtyType,@PurchUnitID,@CurrentUnitID,@PurchVendorID,@PurchDate,@CurrentDate,@PurchPO,@ConditionBasisID,@ID,@Wanted,@ForSale,@DateCreated,@DateUpdated); select SCOPE_IDENTITY()"
                    Else
                        sqlText = "update Coin " & _
                        "set CategoryID = @CategoryID,PurchasePrice = @PurchasePrice," & _
                        "CurrentValue = @CurrentValue,CoinYear = @CoinYear,CoinMint = @CoinMint,CoinOther = @CoinOther,ConditionID = @ConditionID,LocationID = @LocationID,Quantity = @Quantity," & _
                        "QtyType = @QtyType,CurrentUnitID = @CurrentUnitID,PurchUnitID = @PurchUnitID,PurchVendorID = @PurchVendorID,PurchDate = @PurchDate,CurrentDate = @CurrentDate,PurchPO = @PurchPO,Description = @Description,TypeID = @TypeID,DateUpdated = @DateUpdated,ConditionBasisID = @ConditionBasisID,ID = @ID,Wanted = @Wanted,ForSale = @ForSale where CoinID = :1"
                        ' The ID goes into the text rather than a parameter. The IsNumeric check
                        ' above covers it only when the action is Edit.
                        sqlText = Replace(sqlText, ":1", CStr(iCoinID))
                    End If

                    dbAccess = New cSQLAccess
                    dbConnect = dbAccess.ConnectAndOpen
                    dbCommand = New SqlClient.SqlCommand(sqlText, dbConnect)

                    ' GroupID, AccountID and DateCreated are bound only for an insert, because the
                    ' update text never changes the owner or the creation time.
                    If iFormAction = FormAction.Add Then
                        objParam = New SqlClient.SqlParameter("@GroupID", SqlDbType.Int, 4)
                        dbCommand.Parameters.Add(objParam)
                        dbCommand.Parameters("@GroupID").Value = iGroupID

                        objParam = New SqlClient.SqlParameter("@AccountID", SqlDbType.Int, 4)
                        dbCommand.Parameters.Add(objParam)
                        dbCommand.Parameters("@AccountID").Value = iAccountID

                        objParam = New SqlClient.SqlParameter("@DateCreated", SqlDbType.DateTime, 8)
                        dbCommand.Parameters.Add(objParam)
                        dbCommand.Parameters("@DateCreated").Value = Now
                    End If

                    objParam = New SqlClient.SqlParameter("@CategoryID", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@CategoryID").Value = dnCoins("CategoryID")

                    objParam = New SqlClient.SqlParameter("@TypeID", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@TypeID").Value = dnCoins("TypeID")

                    objParam = New SqlClient.SqlParameter("@ConditionID", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@ConditionID").Value = dnCoins("ConditionID")

                    objParam = New SqlClient.SqlParameter("@ConditionBasisID", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@ConditionBasisID").Value = dnCoins("ConditionBasisID")

                    objParam = New SqlClient.SqlParameter("@PurchasePrice", SqlDbType.Decimal, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@PurchasePrice").Value = dnCoins("PurchasePrice")

                    objParam = New SqlClient.SqlParameter("@CurrentValue", SqlDbType.Decimal, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@CurrentValue").Value = dnCoins("CurrentValue")

                    objParam = New SqlClient.SqlParameter("@CoinYear", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@CoinYear").Value = dnCoins("CoinYear")

                    objParam = New SqlClient.SqlParameter("@CoinMint", SqlDbType.VarChar, COIN_MINT_SIZE)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@CoinMint").Value = dnCoins("CoinMint")

                    objParam = New SqlClient.SqlParameter("@CoinOther", SqlDbType.VarChar, COIN_OTHER_SIZE)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@CoinOther").Value = dnCoins("CoinOther")

                    objParam = New SqlClient.SqlParameter("@Description", SqlDbType.VarChar, DESCRIPTION_SIZE)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@Description").Value = dnCoins("Description")

                    objParam = New SqlClient.SqlParameter("@LocationID", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@LocationID").Value = dnCoins("LocationID")

                    objParam = New SqlClient.SqlParameter("@Quantity", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@Quantity").Value = dnCoins("Quantity")

                    objParam = New SqlClient.SqlParameter("@QtyType", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@QtyType").Value = dnCoins("QtyType")

                    ' The Boolean flags are bound as Int parameters, which carry True as 1 and
                    ' False as 0.
                    objParam = New SqlClient.SqlParameter("@ForSale", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@ForSale").Value = dnCoins("ForSale")

                    objParam = New SqlClient.SqlParameter("@Wanted", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@Wanted").Value = dnCoins("Wanted")

                    objParam = New SqlClient.SqlParameter("@PurchUnitID", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@PurchUnitID").Value = dnCoins("PurchUnitID")

                    objParam = New SqlClient.SqlParameter("@CurrentUnitID", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@CurrentUnitID").Value = dnCoins("CurrentUnitID")

                    objParam = New SqlClient.SqlParameter("@PurchVendorID", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@PurchVendorID").Value = dnCoins("PurchVendorID")

                    objParam = New SqlClient.SqlParameter("@PurchPO", SqlDbType.VarChar, PURCH_PO_SIZE)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@PurchPO").Value = dnCoins("PurchPO")

                    ' ValidateCoinData stores DBNull.Value for a blank date, so the column is
                    ' written as NULL.
                    objParam = New SqlClient.SqlParameter("@PurchDate", SqlDbType.DateTime, 8)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@PurchDate").Value = dnCoins("PurchDate")

                    objParam = New SqlClient.SqlParameter("@CurrentDate", SqlDbType.DateTime, 8)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@CurrentDate").Value = dnCoins("CurrentDate")

                    objParam = New SqlClient.SqlParameter("@ID", SqlDbType.VarChar, CATALOG_ID_SIZE)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@ID").Value = dnCoins("ID")

                    objParam = New SqlClient.SqlParameter("@DateUpdated", SqlDbType.DateTime, 8)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@DateUpdated").Value = Now

                    dbCommand.CommandText = sqlText
                    dbCommand.Connection = dbConnect

                    ' SCOPE_IDENTITY() returns a numeric value that ExecuteScalar hands back as a
                    ' Decimal. Assigning it to a Long converts it, and because iCoinID is ByRef
                    ' the caller and the image saves below both get the new ID.
                    If iFormAction = FormAction.Add Then
                        Dim newID As Long
                        newID = dbCommand.ExecuteScalar()
                        iCoinID = newID
                    Else
                        dbCommand.ExecuteNonQuery()
                    End If
                    ' The connection is closed before the images are saved. Each CoinImageUpdate
                    ' opens its own connection, so the coin row and its images are written in
                    ' separate steps with no shared transaction.
                    dbConnect.Close()
                    dbConnect = Nothing
                    objParam = Nothing
                    dbCommand = Nothing

                    ' A slot is saved only when its checked file name is non-empty; a slot left
                    ' blank keeps whatever image is already stored for it.
                    If Len(dnCoins("ImageFilename1")) > 0 Then
                        ' The slot's form mode decides insert or update. Add inserts a CoinImage
                        ' row; any other value, including the default DoNothing, updates the row
                        ' already stored for this coin and slot.
                        If Not CoinImageUpdate(m_iImage1FormMode, iCoinID, 1, dnCoins("ImageFilename1"), dnCoins("ImageDesc1"), iImageOK, errorList) Then
                            'just let it throw last error
                        End If
                    End If

                    If Len(dnCoins("ImageFilename2")) > 0 Then
                        If Not CoinImageUpdate(m_iImage2FormMode, iCoinID, 2, dnCoins("ImageFilename2"), dnCoins("ImageDesc2"), iImageOK, errorList) Then
                            'just let it throw last error
                        End If
                    End If

                    If Len(dnCoins("ImageFilename3")) > 0 Then
                        If Not CoinImageUpdate(m_iImage3FormMode, iCoinID, 3, dnCoins("ImageFilename3"), dnCoins("ImageDesc3"), iImageOK, errorList) Then
                            'just let it throw last error
                        End If
                    End If

                    ' This is reached even when a slot save failed, so True means the coin row was
                    ' written, not that every image was.
                    bOk = True
                End If
            End If

        Catch excep As Exception
            Dim errorMsg As String = "Error Description < " & excep.Message & "> "
            errorMsg = errorMsg & "Error Source < " & excep.Source & "> "
            If g_bDebug Then
                errorMsg = errorMsg & "Query < " & sqlText & "> "
            End If
            errorMsg = errorMsg & "Function < cCoin.CoinAdd > "
            errorList.Add(errorMsg)
        Finally
            ' The Finally closes the connection again for the path where an exception skipped the
            ' explicit Close above.
            If Not IsNothing(dbConnect) Then
                dbConnect.Close()
                dbConnect = Nothing
            End If
            If Not IsNothing(dbCommand) Then
                dbCommand = Nothing
            End If
            If Not IsNothing(dbAccess) Then
                dbAccess = Nothing
            End If
        End Try

        Return bOk

    End Function

    ''' <summary>
    ''' Reads a local image file into memory and stores its bytes, its size, its name without the
    ''' directory and its title in CoinImage for one coin and slot. FormAction.Add inserts a row and
    ''' returns its identity through iCoinImageID; any other action updates the row matched by
    ''' CoinID and Slot. A blank file name or title stops it before the file is opened.
    ''' </summary>
    Public Function CoinImageUpdate(ByVal iFormAction As Integer, ByVal iCoinID As Integer, ByVal iSlot As Integer, ByVal strImageFilename As String, ByVal strDesc As String, ByRef iCoinImageID As Integer, ByRef errorList As ArrayList) As Boolean

        Dim bOk As Boolean = False
        Dim sqlText As String
        Dim dbCommand As SqlClient.SqlCommand
        Dim dbConnect As SqlClient.SqlConnection
        Dim dbAccess As cSQLAccess = Nothing
        Dim objParam As SqlClient.SqlParameter

        Try
            Dim bEverythingOk As Boolean = True

            '---------------------------
            '--- initial edits
            '--------------------------
            If Not IsReference(errorList) Then
                bEverythingOk = False
            ElseIf Len(Trim(CStr(iCoinID))) = 0 Then
                bEverythingOk = False
                errorList.Add("Coin ID not specified")
            ElseIf Not IsNumeric(iCoinID) Then
                bEverythingOk = False
                errorList.Add("Coin ID must be a numeric value")
            ElseIf Len(Trim(CStr(iSlot))) = 0 Then
                bEverythingOk = False
                errorList.Add("Slot not specified")
            ElseIf Not IsNumeric(iSlot) Then
                bEverythingOk = False
                errorList.Add("Slot must be a numeric value")
            ElseIf Len(Trim(strImageFilename)) = 0 Then
                bEverythingOk = False
                errorList.Add("Image Filename not specified")
            ElseIf Len(Trim(strDesc)) = 0 Then
                bEverythingOk = False
                errorList.Add("Image Title not specified")
            ElseIf iFormAction = FormAction.Edit And Len(iCoinID) = 0 Then
                bEverythingOk = False
                errorList.Add("Coin ID not specified")
            ElseIf iFormAction = FormAction.Edit And Not IsNumeric(iCoinID) Then
                bEverythingOk = False
                errorList.Add("Coin ID must be a numeric value")
            End If

            If bEverythingOk Then
                Dim byteImage() As Byte
                Dim nImageSize As Integer = 0
                ' FileShare.Read lets other readers open the file at the same time. A missing or
                ' locked file throws, and the Catch turns that into a message.
                Dim fFileStream As New IO.FileStream(strImageFilename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                nImageSize = fFileStream.Length
                ReDim byteImage(nImageSize)
                fFileStream.Read(byteImage, 0, nImageSize)
                fFileStream.Close()
                fFileStream = Nothing

                ' The insert form again batches SCOPE_IDENTITY() with the insert, so ExecuteScalar
                ' returns the new CoinImage ID.
                If iFormAction = FormAction.Add Then
                    sqlText = "insert into CoinImage " & _
                    "(CoinID,Slot,FileName,Description,FileImage,ImageSize,DateCreated,DateUpdated) " & _
                    "values (@CoinID,@Slot,@FileName,@Description,@FileImage,@ImageSize,@DateCreated,@DateUpdated); select SCOPE_IDENTITY()"
                Else
                    ' If no row yet exists for this coin and slot, the update changes nothing and
                    ' the method still returns True. A slot being filled for the first time
                    ' therefore needs FormAction.Add.
                    sqlText = "update CoinImage " & _
                    "set FileName = @FileName,Description = @Description,FileImage = @FileImage,ImageSize = @ImageSize, DateUpdated = @DateUpdated where CoinID = :1 and Slot = :2"
                    sqlText = Replace(sqlText, ":1", CStr(iCoinID))
                    sqlText = Replace(sqlText, ":2", CStr(iSlot))
                End If

                dbAccess = New cSQLAccess
                dbConnect = dbAccess.ConnectAndOpen
                dbCommand = New SqlClient.SqlCommand(sqlText, dbConnect)

                ' CoinID and Slot are parameters only on insert; the update puts them into its
                ' WHERE text instead.
                If iFormAction = FormAction.Add Then
                    objParam = New SqlClient.SqlParameter("@CoinID", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@CoinID").Value = iCoinID

                    objParam = New SqlClient.SqlParameter("@Slot", SqlDbType.Int, 4)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@Slot").Value = iSlot

                    objParam = New SqlClient.SqlParameter("@DateCreated", SqlDbType.DateTime, 8)
                    dbCommand.Parameters.Add(objParam)
                    dbCommand.Parameters("@DateCreated").Value = Now
                End If

                objParam = New SqlClient.SqlParameter("@Description", SqlDbType.VarChar, IMAGE_DESC_SIZE)
                dbCommand.Parameters.Add(objParam)
                dbCommand.Parameters("@Description").Value = strDesc

                ' SqlDbType.Image carries the raw byte array with no size limit set here.
                objParam = New SqlClient.SqlParameter("@FileImage", SqlDbType.Image)
                dbCommand.Parameters.Add(objParam)
                dbCommand.Parameters("@FileImage").Value = byteImage

                objParam = New SqlClient.SqlParameter("@ImageSize", SqlDbType.Int, 4)
                dbCommand.Parameters.Add(objParam)
                ' The stored size is what GetCoinImage later uses to decide how many bytes to hand
                ' to the Bitmap.
                dbCommand.Parameters("@ImageSize").Value = nImageSize

                ' FileInfo.Name drops the directory, so "scans\front.jpg" is stored as
                ' "front.jpg", and that name is the value limited by IMAGE_FILENAME_SIZE in the
                ' parameter.
                Dim fFileInfo As New IO.FileInfo(strImageFilename)
                Dim strFilename As String = fFileInfo.Name

                objParam = New SqlClient.SqlParameter("@FileName", SqlDbType.VarChar, IMAGE_FILENAME_SIZE)
                dbCommand.Parameters.Add(objParam)
                dbCommand.Parameters("@FileName").Value = strFilename

                objParam = New SqlClient.SqlParameter("@DateUpdated", SqlDbType.DateTime, 8)
                dbCommand.Parameters.Add(objParam)
                dbCommand.Parameters("@DateUpdated").Value = Now

                dbCommand.CommandText = sqlText
                dbCommand.Connection = dbConnect

                If iFormAction = FormAction.Add Then
                    Dim newID As Long
                    newID = dbCommand.ExecuteScalar()
                    iCoinImageID = newID
                Else
                    dbCommand.ExecuteNonQuery()
                End If
                dbConnect.Close()
                dbConnect = Nothing
                objParam = Nothing
                dbCommand = Nothing

                bOk = True
            End If

        Catch excep As Exception
            Dim errorMsg As String = "Error Description < " & excep.Message & "> "
            errorMsg = errorMsg & "Error Source < " & excep.Source & "> "
            If g_bDebug Then
                errorMsg = errorMsg & "Query < " & sqlText & "> "
            End If
            errorMsg = errorMsg & "Function < cCoin.CoinImageUpdate > "
            errorList.Add(errorMsg)
        Finally
            If Not IsNothing(dbConnect) Then
                dbConnect.Close()
                dbConnect = Nothing
            End If
            If Not IsNothing(dbCommand) Then
                dbCommand = Nothing
            End If
            If Not IsNothing(dbAccess) Then
                dbAccess = Nothing
            End If
        End Try

        Return bOk

    End Function

    ''' <summary>
    ''' Deletes all of a coin's images first, then the coin row, and only if the image delete
    ''' succeeded, so a failed image delete leaves the coin in place. Returns True once the
    ''' statements run, even when no coin had that ID.
    ''' </summary>
    Public Function CoinDelete(ByVal iCoinID As Integer, ByRef errorList As ArrayList) As Boolean
        '------------------------------------------------
        'delete 1 Coin 
        '------------------------------------------------
        Dim bOk As Boolean = False
        Dim sqlDelete As String
        Dim dbDelCommand As SqlClient.SqlCommand
        Dim dbDelConnect As SqlClient.SqlConnection
        Dim dbAccess As cSQLAccess = Nothing

        Try
            Dim bEverythingOk As Boolean = True

            If Not IsReference(errorList) Then
                bEverythingOk = False
            ElseIf Len(Trim(CStr(iCoinID))) = 0 Then
                bEverythingOk = False
                errorList.Add("Coin ID not specified")
            ElseIf Not IsNumeric(iCoinID) Then
                bEverythingOk = False
                errorList.Add("Coin ID must be a numeric value")
            End If

            If bEverythingOk Then
                ' CoinImageDelete uses its own connection, so the two deletes are not one
                ' transaction. If the coin delete then fails, the images are already gone.
                If CoinImageDelete(iCoinID, errorList) Then

                    dbAccess = New cSQLAccess
                    dbDelConnect = dbAccess.ConnectAndOpen

                    dbDelCommand = New SqlClient.SqlCommand
                    sqlDelete = "DELETE FROM Coin WHERE Coinid = :1"
                    ' iCoinID is an Integer, so only a number can replace :1.
                    sqlDelete = Replace(sqlDelete, ":1", iCoinID)
                    dbDelCommand.CommandText = sqlDelete
                    dbDelCommand.Connection = dbDelConnect
                    dbDelCommand.ExecuteNonQuery()
                    dbDelConnect.Close()

                    bOk = True
                End If
            End If
        Catch Excep As Exception
            ' The message is built from the VB Err object, which the Catch fills from the same
            ' exception, and it also includes the error number.
            Dim errorMsg As String = "Error Description < " & Err.Description & "> "
            errorMsg = errorMsg & "Error Number < " & CStr(Err.Number) & "> "
            errorMsg = errorMsg & "Error Source < " & Err.Source & "> "
            If g_bDebug Then
                errorMsg = errorMsg & "Query < " & sqlDelete & "> "
            End If
            errorMsg = errorMsg & "Function < cCoin.CoinDelete > "
            errorList.Add(errorMsg)
        Finally
            If Not IsNothing(dbDelConnect) Then
                dbDelConnect.Close()
                dbDelConnect = Nothing
            End If
            If Not IsNothing(dbDelCommand) Then
                dbDelCommand = Nothing
            End If
            If Not IsNothing(dbAccess) Then
                dbAccess = Nothing
            End If
        End Try

        Return bOk

    End Function

    ''' <summary>
    ''' Checks each coin field that CoinUpdate saves and copies each accepted value into objDict
    ''' under the key CoinUpdate binds from. It keeps going after a failure so every message is
    ''' collected. Returns True only when no check failed. The return type is Object, and CoinUpdate
    ''' tests the result as a Boolean.
    ''' </summary>
    Private Function ValidateCoinData(ByVal iOp As Integer, ByRef objDict As Hashtable, ByRef errorList As ArrayList)

        Dim bOK As Object = True
        Dim nCompType As Integer
        Dim vVal, vComp As Object

        Dim objUtils As New cUtils

        '--- year (1700 - 3000)
        If Not objUtils.CheckNumeric(m_strCoinYear, vVal, 0, 1700, 3000, False, 0) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("Coin Year must be entered")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Coin Year must be numeric")
            ElseIf nCompType = ValidationErrCode.ValueTooLow Then
                errorList.Add("Coin Year must be >= 1700")
            ElseIf nCompType = ValidationErrCode.ValueTooHigh Then
                errorList.Add("Coin Year must be <= 3000")
            Else
                errorList.Add("Invalid Coin Year entered")
            End If
            bOK = False
        Else
            ' The checked year is stored, not the raw field text.
            objDict("CoinYear") = vVal
        End If

        '--- mint (up to 2 chars)
        If Not objUtils.CheckString(m_strCoinMint, vVal, "", 0, COIN_MINT_SIZE, False, 0) Then
            errorList.Add("Coin Mint must be no more than " & COIN_MINT_SIZE & " characters")
            bOK = False
        ElseIf Not m_strCoinMint = "P" And _
        Not m_strCoinMint = "p" And _
        Not m_strCoinMint = "S" And _
        Not m_strCoinMint = "s" And _
        Not m_strCoinMint = "D" And _
        Not m_strCoinMint = "d" And _
        Not m_strCoinMint = "o" And _
        Not m_strCoinMint = "O" And _
        Not m_strCoinMint = "cc" And _
        Not m_strCoinMint = "CC" And _
        Not m_strCoinMint = "" And _
        Not m_strCoinMint = "" And _
        Not m_strCoinMint = " " Then
            errorList.Add("Coin Mint must be either P or S or D")
            bOK = False
        Else
            ' Lower-case codes are accepted above and stored upper-cased, so "s" is saved as "S".
            vVal = UCase(vVal)
            objDict("CoinMint") = vVal
        End If

        'Other Coin Designation
        If Not objUtils.CheckString(m_strCoinOther, vVal, "", 1, COIN_OTHER_SIZE, True, 0) Then
            errorList.Add("Coin Other Designation must be between 1 and " & COIN_OTHER_SIZE & " digits")
            bOK = False
        Else
            objDict("CoinOther") = vVal
        End If

        '--- category ID (1 - 10)
        If Not objUtils.CheckID(m_iCategoryID, vVal, 0, 1, IDENTITY_IDS_SIZE, False, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A category must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Category ID must be numeric")
            Else
                errorList.Add("Invalid Category ID selected")
            End If
            bOK = False
        ElseIf vVal = "-2" Or vVal = "-1" Then
            ' A -1 or -2 that passes CheckID still counts as nothing selected. This makes
            ' category, condition, condition basis, location, type and quantity type required for
            ' a save.
            errorList.Add("A category must be selected")
            bOK = False
        Else
            objDict("CategoryID") = vVal
        End If

        '--- condition ID (1 - 10)
        If Not objUtils.CheckID(m_iConditionID, vVal, 0, 1, IDENTITY_IDS_SIZE, False, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Condition must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Condition ID must be numeric")
            Else
                errorList.Add("Invalid Condition ID selected")
            End If
            bOK = False
        ElseIf vVal = "-2" Or vVal = "-1" Then
            errorList.Add("A Condition must be selected")
            bOK = False
        Else
            objDict("ConditionID") = vVal
        End If

        '--- condition Basis ID (1 - 10)
        If Not objUtils.CheckID(m_iConditionBasisID, vVal, 0, 1, IDENTITY_IDS_SIZE, False, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Condition Basis must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Condition Basis ID must be numeric")
            Else
                errorList.Add("Invalid Condition ID selected")
            End If
            bOK = False
        ElseIf vVal = "-2" Or vVal = "-1" Then
            errorList.Add("A Condition Basis must be selected")
            bOK = False
        Else
            objDict("ConditionBasisID") = vVal
        End If

        '--- Location ID (1 - 10)
        If Not objUtils.CheckID(m_iLocationID, vVal, 0, 1, IDENTITY_IDS_SIZE, False, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Location must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Location ID must be numeric")
            Else
                errorList.Add("Invalid Location ID selected")
            End If
            bOK = False
        ElseIf vVal = "-2" Or vVal = "-1" Then
            errorList.Add("A Location must be selected")
            bOK = False
        Else
            objDict("LocationID") = vVal
        End If

        '--- type ID (1 - 10)
        If Not objUtils.CheckID(m_iTypeID, vVal, 0, 1, IDENTITY_IDS_SIZE, False, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Type must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Type ID must be numeric")
            Else
                errorList.Add("Invalid Type ID selected")
            End If
            bOK = False
        ElseIf vVal = "-2" Or vVal = "-1" Then
            errorList.Add("A Type must be selected")
            bOK = False
        Else
            objDict("TypeID") = vVal
        End If

        '--- purchase price (1 - 9999999)
        If Not objUtils.RequestMoneyAsNumber(m_strPurchasePrice, vVal, 0, 0, TOTAL_AMOUNT_SIZE, True, 0) Then
            errorList.Add("Purchase Price must be between 1 and " & TOTAL_AMOUNT_SIZE & " digits")
            bOK = False
        Else
            objDict("PurchasePrice") = vVal
        End If

        '--- current value (1 - 9999999)
        If Not objUtils.RequestMoneyAsNumber(m_strCurrentValue, vVal, 0, 0, TOTAL_AMOUNT_SIZE, True, 0) Then
            errorList.Add("Current Value must be between 1 and " & TOTAL_AMOUNT_SIZE & " digits")
            bOK = False
        Else
            objDict("CurrentValue") = vVal
        End If

        '--- Description (max char)
        If Not objUtils.CheckString(m_strDescription, vVal, "", 1, DESCRIPTION_SIZE, True, 0) Then
            errorList.Add("Description must be between 1 and " & DESCRIPTION_SIZE & " digits")
            bOK = False
        Else
            objDict("Description") = vVal
        End If

        '--- Quantity (0 - 1000)
        If Not objUtils.CheckNumeric(m_strQuantity, vVal, 0, 0, 1000, False, 0) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("Quantity must be entered")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Quantity must be numeric")
            ElseIf nCompType = ValidationErrCode.ValueTooLow Then
                errorList.Add("Quantity must be >= 0")
            ElseIf nCompType = ValidationErrCode.ValueTooHigh Then
                errorList.Add("Quantity must be <= 1000")
            Else
                errorList.Add("Invalid Quantity entered")
            End If
            bOK = False
        Else
            objDict("Quantity") = vVal
        End If

        '--- Quantity Type ID (1 - 10)
        If Not objUtils.CheckID(m_iQtyType, vVal, 0, 1, IDENTITY_IDS_SIZE, False, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Quantity Type must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Quantity Type must be numeric")
            Else
                errorList.Add("Invalid Quantity Type selected")
            End If
            bOK = False
        ElseIf vVal = "-2" Or vVal = "-1" Then
            errorList.Add("A Quantity Type must be selected")
            bOK = False
        Else
            objDict("QtyType") = vVal
        End If

        '--- file names (1 - 50)
        If Not objUtils.CheckString(m_strImageFile1, vVal, "", 1, IMAGE_FILENAME_SIZE, True, 0) Then
            errorList.Add("1st Image file name must be between 1 and " & IMAGE_FILENAME_SIZE & " digits")
            bOK = False
        Else
            ' An empty checked name is stored too, and CoinUpdate then skips slot 1; the other two
            ' slots behave the same.
            objDict("ImageFilename1") = vVal
        End If

        If Not objUtils.CheckString(m_strImageFile2, vVal, "", 1, IMAGE_FILENAME_SIZE, True, 0) Then
            errorList.Add("2nd Image file name must be between 1 and " & IMAGE_FILENAME_SIZE & " digits")
            bOK = False
        Else
            objDict("ImageFilename2") = vVal
        End If

        If Not objUtils.CheckString(m_strImageFile3, vVal, "", 1, IMAGE_FILENAME_SIZE, True, 0) Then
            errorList.Add("3rd Image file name must be between 1 and " & IMAGE_FILENAME_SIZE & " digits")
            bOK = False
        Else
            objDict("ImageFilename3") = vVal
        End If

        '--- file descs (1 - 50)
        If Not objUtils.CheckString(m_strImageDesc1, vVal, "", 1, IMAGE_DESC_SIZE, True, 0) Then
            errorList.Add("Image Title 1 must be between 1 and " & IMAGE_DESC_SIZE & " digits")
            bOK = False
        Else
            objDict("ImageDesc1") = vVal
        End If

        If Not objUtils.CheckString(m_strImageDesc2, vVal, "", 1, IMAGE_DESC_SIZE, True, 0) Then
            errorList.Add("Image Title 2 must be between 1 and " & IMAGE_DESC_SIZE & " digits")
            bOK = False
        Else
            objDict("ImageDesc2") = vVal
        End If

        If Not objUtils.CheckString(m_strImageDesc3, vVal, "", 1, IMAGE_DESC_SIZE, True, 0) Then
            errorList.Add("Image Title 3 must be between 1 and " & IMAGE_DESC_SIZE & " digits")
            bOK = False
        Else
            objDict("ImageDesc3") = vVal
        End If

        '--- default ID (1 - 20)
        If Not objUtils.CheckString(m_strID, vVal, "", 1, CATALOG_ID_SIZE, True, 0) Then
            errorList.Add("ID must be between 1 and " & CATALOG_ID_SIZE & " characters")
            bOK = False
        Else
            objDict("ID") = vVal
        End If

        '--- Wanted value may be True or False
        objDict("Wanted") = m_bWanted

        '--- For Sale value may be True or False
        objDict("ForSale") = m_bForSale

        '--- Purchased Unit ID (1 - 10) ... if blank, will default to "-1"
        If Not objUtils.CheckID(m_iPurchUnitID, vVal, 0, 1, IDENTITY_IDS_SIZE, True, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Purchase Unit must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Purchase Unit ID must be numeric")
            Else
                errorList.Add("Invalid Purchase Unit ID selected")
            End If
            bOK = False
        Else
            ' Unlike the required IDs, a -1 purchase unit, current value unit or vendor is stored
            ' as it stands.
            objDict("PurchUnitID") = vVal
        End If

        '--- Current Value Unit ID (1 - 10) ... if blank, will default to "-1"
        If Not objUtils.CheckID(m_iCurrentUnitID, vVal, 0, 1, IDENTITY_IDS_SIZE, True, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Current Value Unit must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Current Value Unit ID must be numeric")
            Else
                errorList.Add("Invalid Current Value Unit ID selected")
            End If
            bOK = False
        Else
            objDict("CurrentUnitID") = vVal
        End If

        '--- Purchased Vendor ID (1 - 10) ... if blank, will default to "-1"
        If Not objUtils.CheckID(m_iPurchVendorID, vVal, 0, 1, IDENTITY_IDS_SIZE, True, nCompType) Then
            If nCompType = ValidationErrCode.NoValue Then
                errorList.Add("A Purchase Vendor must be selected")
            ElseIf nCompType = ValidationErrCode.NotNumeric Then
                errorList.Add("Purchase Vendor ID must be numeric")
            Else
                errorList.Add("Invalid Purchase Vendor ID selected")
            End If
            bOK = False
        Else
            objDict("PurchVendorID") = vVal
        End If


        If m_strPurchDate.Length > 0 Then
            ' As in the search, the date field is passed as both input and output, so the form
            ' written back by ValidateDate is what gets stored in objDict.
            If Not objUtils.ValidateDate(m_strPurchDate, m_strPurchDate, Nothing) Then
                errorList.Add("Purchase Date is invalid")
                bOK = False
            Else
                objDict("PurchDate") = m_strPurchDate
            End If
        Else
            ' DBNull.Value makes CoinUpdate write NULL, rather than an empty string that the
            ' DateTime parameter would have to convert.
            objDict("PurchDate") = DBNull.Value
        End If

        If m_strCurrentDate.Length > 0 Then
            If Not objUtils.ValidateDate(m_strCurrentDate, m_strCurrentDate, Nothing) Then
                errorList.Add("Current Value Date is invalid")
                bOK = False
            Else
                objDict("CurrentDate") = m_strCurrentDate
            End If
        Else
            objDict("CurrentDate") = DBNull.Value
        End If

        If Not objUtils.CheckString(m_strPurchPO, vVal, "", 1, PURCH_PO_SIZE, True, 0) Then
            errorList.Add("ID must be between 1 and " & PURCH_PO_SIZE & " characters")
            bOK = False
        Else
            objDict("PurchPO") = vVal
        End If

        objUtils = Nothing

        Return bOK

    End Function


    ''' <summary>
    ''' Loads the image stored for one coin and slot into objBitmap and keeps its file name and
    ''' title in that slot's fields. Returns False with no message when the slot has no row.
    ''' </summary>
    Public Function GetCoinImage(ByVal iCoinID As Integer, ByVal iSlot As Integer, ByRef objBitmap As System.Drawing.Bitmap, ByRef errorList As ArrayList) As Boolean

        Dim sqlCoinImage As String
        Dim bOk As Boolean = False
        Dim dbAccess As cSQLAccess = Nothing

        Try
            Dim bEverythingOK As Boolean = True

            If Not IsReference(errorList) Then
                bEverythingOK = False
            ElseIf Len(Trim(CStr(iCoinID))) = 0 Then
                bEverythingOK = False
                errorList.Add("Coin ID not specified")
            ElseIf Not IsNumeric(iCoinID) Then
                bEverythingOK = False
                errorList.Add("Coin ID must be a numeric value")
            ElseIf Len(Trim(CStr(iSlot))) = 0 Then
                bEverythingOK = False
                errorList.Add("Slot not specified")
            ElseIf Not IsNumeric(iSlot) Then
                bEverythingOK = False
                errorList.Add("Slot must be a numeric value")
            End If

            If bEverythingOK Then
                sqlCoinImage = "select CI.CoinID,CI.FileName,CI.Description," & _
                                "CI.FileImage,CI.ImageSize from CoinImage CI where CI.CoinID = :1 and CI.Slot = :2"
                ' Both values are Integers, so only numbers replace :1 and :2.
                sqlCoinImage = Replace(sqlCoinImage, ":1", iCoinID)
                sqlCoinImage = Replace(sqlCoinImage, ":2", iSlot)

                Dim nRows As Integer
                Dim objDS As DataSet
                Dim objDT As DataTable
                Dim strTable As String

                strTable = "CoinImage"
                dbAccess = New cSQLAccess
                objDS = dbAccess.RunSql(sqlCoinImage, strTable)
                objDT = objDS.Tables(strTable)
                nRows = objDT.Rows.Count

                If nRows > 0 Then
                    Dim nImageSize As Integer = 0
                    Dim objStream As IO.MemoryStream
                    Dim bytImage() As Byte

                    ' The stored ImageSize, not the length of the returned column, decides how
                    ' many bytes are written to the stream.
                    nImageSize = objDT.Rows(0)("ImageSize")
                    ReDim bytImage(nImageSize)
                    objStream = New IO.MemoryStream
                    bytImage = objDT.Rows(0)("FileImage")
                    ' After Write the stream position is at the end of the data; the stream is
                    ' then handed to the Bitmap constructor.
                    objStream.Write(bytImage, 0, nImageSize)
                    ' objStream is not closed here. A Bitmap built from a stream needs that stream
                    ' for as long as the bitmap is used, so closing it in this method would break
                    ' later drawing.
                    objBitmap = New Bitmap(objStream)
                    ' Slots other than 1, 2 and 3 still return the bitmap but keep no file name or
                    ' title.
                    Select Case iSlot
                        Case 1
                            m_strImageFilename1 = objDT.Rows(0)("FileName")
                            m_strImageDesc1 = objDT.Rows(0)("Description")
                        Case 2
                            m_strImageFilename2 = objDT.Rows(0)("FileName")
                            m_strImageDesc2 = objDT.Rows(0)("Description")
                        Case 3
                            m_strImageFilename3 = objDT.Rows(0)("FileName")
                            m_strImageDesc3 = objDT.Rows(0)("Description")
                    End Select
                    bOk = True
                End If
            End If
        Catch excep As Exception
            Dim errorMsg As String = "Error Description < " & excep.Message & "> "
            errorMsg = errorMsg & "Error Source < " & excep.Source & "> "
            If g_bDebug Then
                errorMsg = errorMsg & "Query < " & sqlCoinImage & "> "
            End If
            errorMsg = errorMsg & "Function < cCoin.GetCoinImage > "
            errorList.Add(errorMsg)
        Finally
            If Not IsNothing(dbAccess) Then
                dbAccess = Nothing
            End If
        End Try

        Return bOk

    End Function

    ''' <summary>
    ''' Removes every CoinImage row of the coin, across all slots, in one statement. Returns True
    ''' once it runs, including when the coin had no images. CoinDelete calls it before deleting the
    ''' coin row.
    ''' </summary>
    Public Function CoinImageDelete(ByVal iCoinID As Integer, ByRef errorList As ArrayList) As Boolean
        '------------------------------------------------
        'delete 1 CoinImage 
        '------------------------------------------------
        Dim bOk As Boolean = False
        Dim sqlDelete As String
        Dim dbDelCommand As SqlClient.SqlCommand
        Dim dbDelConnect As SqlClient.SqlConnection
        Dim dbAccess As cSQLAccess = Nothing

        Try
            Dim bEverythingOk As Boolean = True

            If Not IsReference(errorList) Then
                bEverythingOk = False
            ElseIf Len(Trim(CStr(iCoinID))) = 0 Then
                bEverythingOk = False
                errorList.Add("Coin ID not specified")
            ElseIf Not IsNumeric(iCoinID) Then
                bEverythingOk = False
                errorList.Add("Coin ID must be a numeric value")
            End If

            If bEverythingOk Then
                dbAccess = New cSQLAccess
                dbDelConnect = dbAccess.ConnectAndOpen

                dbDelCommand = New SqlClient.SqlCommand
                sqlDelete = "DELETE FROM CoinImage WHERE Coinid = :1"
                ' CStr of an Integer gives a plain number for :1.
                sqlDelete = Replace(sqlDelete, ":1", CStr(iCoinID))
                dbDelCommand.CommandText = sqlDelete
                dbDelCommand.Connection = dbDelConnect
                dbDelCommand.ExecuteNonQuery()
                dbDelConnect.Close()

                ' The affected row count from ExecuteNonQuery is not read, so zero deleted rows
                ' still counts as success.
                bOk = True
            End If
        Catch Excep As Exception
            Dim errorMsg As String = "Error Description < " & Err.Description & "> "
            errorMsg = errorMsg & "Error Number < " & CStr(Err.Number) & "> "
            errorMsg = errorMsg & "Error Source < " & Err.Source & "> "
            If g_bDebug Then
                errorMsg = errorMsg & "Query < " & sqlDelete & "> "
            End If
            errorMsg = errorMsg & "Function < cCoin.CoinImageDelete > "
            errorList.Add(errorMsg)
        Finally
            If Not IsNothing(dbDelConnect) Then
                dbDelConnect.Close()
                dbDelConnect = Nothing
            End If
            If Not IsNothing(dbDelCommand) Then
                dbDelCommand = Nothing
            End If
            If Not IsNothing(dbAccess) Then
                dbAccess = Nothing
            End If
        End Try

        Return bOk

    End Function

End Class
