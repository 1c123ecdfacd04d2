Option Explicit On 

Imports System
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

Imports Microsoft.Win32

Module modCommon

#Region "Public Enumerations"

    ''' <summary>
    ''' Action codes start at 1, so a zero held in an Int32 matches no member.
    ''' </summary>
    Public Enum FormAction As Int32
        Add = 1
        Edit = 2
        Delete = 3
        Search = 4
        List = 5
        DoNothing = 6
        Action = 7
    End Enum

    Public Enum FormListMode As Int32
        Search = 1
        List = 2
    End Enum

    Public Enum InitialGridRow As Int32
        Top = 1
        Bottom = 2
    End Enum

    ''' <summary>
    ''' NoError is 0, so a zero code means validation passed and any nonzero value names a kind of
    ''' failure.
    ''' </summary>
    Public Enum ValidationErrCode As Int32
        NoError = 0
        NotDefined = 1
        NotNumeric = 2
        NoValue = 3
        LengthExceeded = 4
        LengthShortage = 5
        ValueTooLow = 6
        ValueTooHigh = 7
        Other = 8
    End Enum

    Public Enum ReportType As Int32
        NotDefined = 0
        ProfitLoss = 1
        Travel = 2
    End Enum

    ''' <summary>
    ''' These are the four cases FormDateFromToQuery branches on.
    ''' </summary>
    Public Enum SearchDateOptions As Int32
        AllDates = 1
        Today = 2
        Year = 3
        FromTo = 4
    End Enum

#End Region

#Region "Public Constants"

    Public Const APP_TITLE As String = "Coin Vault"

    Public Const GRID_WIDTH_ID_COL As Int32 = 25
    Public Const GRID_WIDTH_DATE_COL As Int32 = 120
    Public Const GRID_WIDTH_CATEGORY_COL As Int32 = 125
    Public Const GRID_WIDTH_AMOUNT_COL As Int32 = 75
    Public Const GRID_WIDTH_DESC_COL As Int32 = 300

    Public Const LOOKUP_CODE_CATEGORY As String = "CATEGORYTYPE"
    Public Const LOOKUP_CODE_CONDITION As String = "COINCONDITION"
    Public Const LOOKUP_CODE_QTYTYPE As String = "QTYTYPE"
    Public Const LOOKUP_CODE_BASEDON As String = "BASEDON"
    Public Const LOOKUP_CODE_LOCATION As String = "LOCATION"
    Public Const LOOKUP_CODE_PRICING As String = "PRICING"
    Public Const LOOKUP_CODE_VENDOR As String = "VENDOR"
    Public Const LOOKUP_CODE_LINKS As String = "LINKS"

    Public Const EMAIL_FROM_VALRAVEX As String = "thewebstore-noreply@valravex.com"
    Public Const EMAIL_BCC_TESTER As String = "thewebstore-testers@valravex.com"
    Public Const EMAIL_VALRAVEX_ADMIN As String = "thewebstore-mgr@valravex.com"

    Public Const CATEGORY_SORT_CATEGORY_ID As Int32 = 1
    Public Const CATEGORY_SORT_NAME As Int32 = 2

    ''' <summary>
    ''' Root uses 0 while the "select" and "all" choices use -1 and -2, so the three special IDs
    ''' never collide with each other.
    ''' </summary>
    Public Const CATEGORY_ROOT_ID As Int32 = 0
    Public Const CATEGORY_SELECT_ID As Int32 = -1
    Public Const CATEGORY_ALL_ID As Int32 = -2

    Public Const CATEGORY_TYPE_ID_COINS As Int32 = 1

    Public Const EXPENSE_SORT_EXPENSE_ID As Int32 = 1
    Public Const EXPENSE_SORT_TYPE_ID As Int32 = 2
    Public Const EXPENSE_SORT_EXPENSE_DATE As Int32 = 3

    Public Const INCOME_SORT_INCOME_ID As Int32 = 1
    Public Const INCOME_SORT_TYPE_ID As Int32 = 2
    Public Const INCOME_SORT_INCOME_DATE As Int32 = 3

    Public Const TRAVEL_SORT_TRAVEL_ID As Int32 = 1
    Public Const TRAVEL_SORT_TYPE_ID As Int32 = 2
    Public Const TRAVEL_SORT_TRAVEL_DATE As Int32 = 3

    Public Const ACCOUNT_SORT_ACCOUNT_ID As Int32 = 1
    Public Const ACCOUNT_SORT_TYPE_ID As Int32 = 2
    Public Const ACCOUNT_SORT_ACCOUNT_NAME As Int32 = 3

    Public Const TOTAL_AMOUNT_SIZE As Int32 = 9999999
    Public Const HOURLY_RATE_SIZE As Int32 = 8
    Public Const TYPE_IDS_SIZE As Int32 = 5
    Public Const IDENTITY_IDS_SIZE As Int32 = 10
    Public Const HOURS_SIZE As Int32 = 8
    Public Const PRODUCT_CODE_SIZE As Int32 = 20

    ''' <summary>
    ''' Key text for EncryptData and DecryptData; only its first eight characters are used, and
    ''' changing it stops passwords saved under the old text from decrypting back to what was typed.
    ''' </summary>
    Public Const ENCRYPTION_KEY As String = "CHANGE_ME_KEY"

    Public Const LOGIN_NAME_SIZE As Int32 = 20
    Public Const PASSWORD_SIZE As Int32 = 20

    Public Const BILL_SALUTATION_SIZE As Int32 = 10
    Public Const BILL_TITLE_SIZE As Int32 = 20
    Public Const BILL_NAME_SIZE As Int32 = 50
    Public Const BILL_FNAME_SIZE As Int32 = 50
    Public Const BILL_MI_SIZE As Int32 = 1
    Public Const BILL_LNAME_SIZE As Int32 = 60
    Public Const BILL_CONAME_SIZE As Int32 = 50
    Public Const BILL_ADDR1_SIZE As Int32 = 50
    Public Const BILL_ADDR2_SIZE As Int32 = 50
    Public Const BILL_ADDR3_SIZE As Int32 = 50
    Public Const BILL_CITY_SIZE As Int32 = 60
    Public Const BILL_STATE_SIZE As Int32 = 20
    Public Const BILL_STATENAME_SIZE As Int32 = 25
    Public Const BILL_PROVINCE_SIZE As Int32 = 50
    Public Const BILL_ZIP_SIZE As Int32 = 20
    Public Const BILL_COUNTRY_SIZE As Int32 = 50
    Public Const BILL_HPHONE_SIZE As Int32 = 30
    Public Const BILL_WPHONE_SIZE As Int32 = 30
    Public Const BILL_EMAIL_SIZE As Int32 = 50
    Public Const BILL_FAX_SIZE As Int32 = 20
    Public Const BILL_URL_SIZE As Int32 = 100

    Public Const SHIP_SALUTATION_SIZE As Int32 = 10
    Public Const SHIP_NAME_SIZE As Int32 = 50
    Public Const SHIP_FNAME_SIZE As Int32 = 50
    Public Const SHIP_MI_SIZE As Int32 = 1
    Public Const SHIP_LNAME_SIZE As Int32 = 60
    Public Const SHIP_CONAME_SIZE As Int32 = 50
    Public Const SHIP_DEPT_SIZE As Int32 = 30
    Public Const SHIP_TITLE_SIZE As Int32 = 20
    Public Const SHIP_ADDR1_SIZE As Int32 = 50
    Public Const SHIP_ADDR2_SIZE As Int32 = 50
    Public Const SHIP_ADDR3_SIZE As Int32 = 50
    Public Const SHIP_CITY_SIZE As Int32 = 60
    Public Const SHIP_STATE_SIZE As Int32 = 20
    Public Const SHIP_ZIP_SIZE As Int32 = 20
    Public Const SHIP_COUNTRY_SIZE As Int32 = 50
    Public Const SHIP_HPHONE_SIZE As Int32 = 30
    Public Const SHIP_WPHONE_SIZE As Int32 = 30
    Public Const SHIP_EMAIL_SIZE As Int32 = 50
    Public Const SHIP_FAX_SIZE As Int32 = 20

    Public Const IP_ADDR_SIZE As Int32 = 15

    Public Const SHOPPER_ID_SIZE As Int32 = 32
    Public Const ZERO_SHOPPER_ID As String = "00000000000000000000000000000000"

    Public Const NON_US_STATE_CODE As String = "XX"
    Public Const NON_US_STATE_NAME As String = "Non-U.S."

#End Region

#Region "Forms Declarations"

    Public g_strWebSite As String = "http://localhost/renvono/"
    Public g_strDatabaseName As String = "CoinVault"
    Public g_strServerName As String = "localhost"

    Public g_bDebug As Boolean = True
    Public g_bTestMode As Boolean = False
    Public g_iGroupID As Int32 = 1
    Public g_iAccountID As Int32 = 1
    Public g_strShopperID As String = "LA5MQSTGJ6S92PXU0022B2WUWA500439"
    Public g_strCompanyID As String = "1"

    Public m_bUserValidated As Boolean = False
    Public m_bDoLogin As Boolean = True

    ''' <summary>
    ''' Each shared form reference starts as Nothing, so code that reuses one must test for Nothing
    ''' before touching it.
    ''' </summary>
    Public g_frmSplit As frmSplit = Nothing
    Public g_frmCategoryList As frmCategoryList = Nothing
    Public g_frmCoinList As frmCoinList = Nothing
    Public g_frmLookupList As frmLookupList = Nothing
    Public g_frmCoinEdit As frmCoinEdit = Nothing
    Public g_frmUserList As frmUserList = Nothing
    Public g_frmLinkList As frmLinkList = Nothing
    Public g_frmVendorList As frmVendorList = Nothing

    Public g_iConditionIDInitial As Int32 = 9
    Public g_iConditionBasisIDInitial As Int32 = 2
    Public g_iQtyTypeIDInitial As Int32 = 1

    ''' <summary>
    ''' VB array bounds are upper indices, so this holds 11 rows by 3 columns of untyped values.
    ''' </summary>
    Public g_arrAccounts(10, 2) As Object
    Public g_bReloadGrid As Boolean = False

    Public g_bColYear As Boolean = True
    Public g_bColOtherDesignation As Boolean = True
    Public g_bColQuantity As Boolean = True
    Public g_bColType As Boolean = True
    Public g_bColCategory As Boolean = True
    Public g_bColCondition As Boolean = True
    Public g_bColConditionBasis As Boolean = True
    Public g_bColLocation As Boolean = True
    Public g_bColWanted As Boolean = True
    Public g_bColPurchasePrice As Boolean = True
    Public g_bColPurchaseUnits As Boolean = True
    Public g_bColPurchaseDate As Boolean = True
    Public g_bColPurchasedFrom As Boolean = True
    Public g_bColPurchasePO As Boolean = True
    Public g_bColForSale As Boolean = True
    Public g_bColCurrentValue As Boolean = True
    Public g_bColCurrentValueUnits As Boolean = True
    Public g_bColCurrentValueDate As Boolean = True
    Public g_bColID As Boolean = True
    Public g_bColDescription As Boolean = True

#End Region

#Region "Common declarations"

    ''' <summary>
    ''' OKOnly is 0, so each OK-only style here reduces to its icon flag; the question style is
    ''' OKCancel (1) plus Question (32), giving 33.
    ''' </summary>
    Public m_objMsgBoxStyleEntryError As MsgBoxStyle = CType(MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, MsgBoxStyle)
    Public m_objMsgBoxStyleAppError As MsgBoxStyle = CType(MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, MsgBoxStyle)
    Public m_objMsgBoxStyleScreenBuildError As MsgBoxStyle = CType(MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, MsgBoxStyle)
    Public m_objMsgBoxStyleSuccess As MsgBoxStyle = CType(MsgBoxStyle.OKOnly + MsgBoxStyle.Information, MsgBoxStyle)
    Public m_objMsgBoxStyleQues As MsgBoxStyle = CType(MsgBoxStyle.OKCancel + MsgBoxStyle.Question, MsgBoxStyle)

#End Region


    ''' <summary>
    ''' Deletes the application's key tree under the current user's SOFTWARE key and returns True,
    ''' typed as Object. Any exception is swallowed without a message and gives False. This includes
    ''' a missing parent key, which leaves a Nothing reference.
    ''' </summary>
    Public Function ClearCoinVaultFromRegistry()
        Dim Result As Object = False
        Try
            ' Write access on the parent is needed for DeleteSubKeyTree on its child.
            Dim HKCUSoftware As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
            Dim HKCUPribeLix As RegistryKey = HKCUSoftware.OpenSubKey("PribeLix", True)
            ' DeleteSubKeyTree throws when the subkey is absent, so a second call after a
            ' successful one returns False.
            HKCUPribeLix.DeleteSubKeyTree("CoinVault")
            Result = True
        Catch ex As Exception
        Finally
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Opens or creates the two nested subkeys under HKCU\SOFTWARE, then writes the four connection
    ''' values as strings. On any exception it shows the message and source and returns False.
    ''' </summary>
    Public Function CreateDBSettingsInRegistry(ByVal strServerName As String, ByVal strDBName As String, ByVal strDBUserName As String, ByVal strDBPassword As String) As Boolean
        Dim Result As Boolean = True
        Dim HKCUCoinVault As RegistryKey
        Dim HKCUPribeLix As RegistryKey
        Dim HKCUSoftware As RegistryKey
        Try
            HKCUSoftware = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
            HKCUPribeLix = HKCUSoftware.OpenSubKey("PribeLix", True)
            ' OpenSubKey returns Nothing for an absent key, and CreateSubKey then makes it
            ' writable, so a first run needs no prior setup.
            If IsNothing(HKCUPribeLix) Then
                HKCUPribeLix = HKCUSoftware.CreateSubKey("PribeLix")
            End If
            HKCUCoinVault = HKCUPribeLix.OpenSubKey("CoinVault", True)
            If IsNothing(HKCUCoinVault) Then
                HKCUCoinVault = HKCUPribeLix.CreateSubKey("CoinVault")
            End If
            HKCUCoinVault.SetValue("ServerName", strServerName)
            HKCUCoinVault.SetValue("DBName", strDBName)
            HKCUCoinVault.SetValue("DBUserName", strDBUserName)
            HKCUCoinVault.SetValue("DBPassword", strDBPassword)

        Catch ex As Exception
            Result = False
            Dim strMessage As String = "Error Creating DB Settings In Registry. " & vbCrLf
            strMessage = strMessage & "Error message < " & ex.Message & " > " & vbCrLf
            strMessage = strMessage & "Error source < " & ex.Source & " > " & vbCrLf
            MsgBox(strMessage, m_objMsgBoxStyleAppError, APP_TITLE)
        Finally
            ' Closing in Finally releases handles on success and failure alike; each test skips
            ' keys that were never opened because an earlier step threw.
            If Not IsNothing(HKCUCoinVault) Then HKCUCoinVault.Close()
            If Not IsNothing(HKCUPribeLix) Then HKCUPribeLix.Close()
            If Not IsNothing(HKCUSoftware) Then HKCUSoftware.Close()
            HKCUCoinVault = Nothing
            HKCUPribeLix = Nothing
            HKCUSoftware = Nothing
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' The ByRef parameters are filled only when both nested subkeys exist, and True means all four
    ''' values were read. If one value is missing, GetValue returns Nothing and ToString throws. The
    ''' catch then returns False, possibly after earlier parameters were already overwritten.
    ''' </summary>
    Public Function ReadDBSettingsFromRegistry(ByRef strServerName As String, ByRef strDBName As String, ByRef strDBUserName As String, ByRef strDBPassword As String) As Boolean
        Dim Result As Boolean = False
        Try
            Dim HKCUSoftware As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
            Dim HKCUPribeLix As RegistryKey = HKCUSoftware.OpenSubKey("PribeLix")
            If Not IsNothing(HKCUPribeLix) Then
                Dim HKCUCoinVault As RegistryKey = HKCUPribeLix.OpenSubKey("CoinVault")
                If Not IsNothing(HKCUCoinVault) Then
                    strServerName = HKCUCoinVault.GetValue("ServerName").ToString()
                    strDBName = HKCUCoinVault.GetValue("DBName").ToString()
                    strDBUserName = HKCUCoinVault.GetValue("DBUserName").ToString()
                    strDBPassword = HKCUCoinVault.GetValue("DBPassword").ToString()
                    Result = True
                End If
            End If
        Catch ex As Exception
            Result = False
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Uses the same key path as CreateDBSettingsInRegistry, but the password is run through
    ''' EncryptData first. ReadLoginFromRegistry must therefore decrypt it with the same key text
    ''' and vector.
    ''' </summary>
    Public Function CreateLoginInRegistry(ByVal strLogin As String, ByVal strPassword As String, ByVal strUserID As String) As Boolean
        Dim Result As Boolean = True
        Dim HKCUCoinVault As RegistryKey
        Dim HKCUPribeLix As RegistryKey
        Dim HKCUSoftware As RegistryKey
        Try
            ' Encrypting before any key is opened means an encryption failure stops the method
            ' before anything is written.
            Dim strEncrPwd As String = EncryptData(strPassword, ENCRYPTION_KEY)
            HKCUSoftware = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
            HKCUPribeLix = HKCUSoftware.OpenSubKey("PribeLix", True)
            If IsNothing(HKCUPribeLix) Then
                HKCUPribeLix = HKCUSoftware.CreateSubKey("PribeLix")
            End If
            HKCUCoinVault = HKCUPribeLix.OpenSubKey("CoinVault", True)
            If IsNothing(HKCUCoinVault) Then
                HKCUCoinVault = HKCUPribeLix.CreateSubKey("CoinVault")
            End If
            HKCUCoinVault.SetValue("UserName", strLogin)
            ' The lowercase value name must match the name ReadLoginFromRegistry reads.
            HKCUCoinVault.SetValue("password", strEncrPwd)
            HKCUCoinVault.SetValue("UserID", strUserID)

        Catch ex As Exception
            Result = False
            Dim strMessage As String = "Error Creating Login In Registry. " & vbCrLf
            strMessage = strMessage & "Error message < " & ex.Message & " > " & vbCrLf
            strMessage = strMessage & "Error source < " & ex.Source & " > " & vbCrLf
            MsgBox(strMessage, m_objMsgBoxStyleAppError, APP_TITLE)
        Finally
            HKCUCoinVault = Nothing
            HKCUPribeLix = Nothing
            HKCUSoftware = Nothing
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Returns True only when both subkeys exist, all three values are present and the password
    ''' decrypts. A DecryptData exception, like any other, is swallowed and gives False.
    ''' </summary>
    Public Function ReadLoginFromRegistry(ByRef strLogin As String, ByRef strPassword As String, ByRef strUserID As String) As Boolean
        Dim Result As Boolean = False
        Try
            Dim HKCUSoftware As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
            Dim HKCUPribeLix As RegistryKey = HKCUSoftware.OpenSubKey("PribeLix")
            If Not IsNothing(HKCUPribeLix) Then
                Dim HKCUCoinVault As RegistryKey = HKCUPribeLix.OpenSubKey("CoinVault")
                If Not IsNothing(HKCUCoinVault) Then
                    strLogin = HKCUCoinVault.GetValue("UserName").ToString()
                    Dim strEncrPwd As String = HKCUCoinVault.GetValue("password").ToString()
                    strUserID = HKCUCoinVault.GetValue("UserID").ToString()
                    strPassword = DecryptData(strEncrPwd, ENCRYPTION_KEY)
                    Result = True
                End If
            End If
        Catch ex As Exception
            Result = False
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Encrypts the UTF-8 bytes of the text with DES, using the provider's default CBC mode and
    ''' PKCS7 padding, and returns Base64. The key is the first eight characters of strEncrKey, and
    ''' the vector is fixed. A five-byte input pads to one eight-byte block and gives 12 Base64
    ''' characters. An eight-byte input gains a full padding block, so 16 bytes give 24 characters.
    ''' </summary>
    Public Function EncryptData( _
                ByVal strText As String, _
                ByVal strEncrKey As String) As String

        Dim des As DESCryptoServiceProvider

        '---holds Key---
        Dim byKey As Byte() = New Byte(-1) {}

        '---the IV is used to increase the strength of the key---
        Dim IV As Byte() = {10, 20, 30, 40, 50, 60, 70, 80}
        Dim encryptstream As CryptoStream
        Dim memstr As MemoryStream

        Try
            ' Key text shorter than eight characters makes Substring throw. Characters that take
            ' more than one UTF-8 byte give more than eight key bytes, which DES rejects. Both
            ' cases surface as the wrapped exception below.
            byKey = System.Text.Encoding.UTF8.GetBytes(strEncrKey.Substring(0, 8))
            des = New DESCryptoServiceProvider()

            Dim inputByteArray() As Byte = Encoding.UTF8.GetBytes(strText)

            memstr = New MemoryStream()
            encryptstream = New CryptoStream(memstr, _
                          des.CreateEncryptor(byKey, IV), CryptoStreamMode.Write)
            encryptstream.Write(inputByteArray, 0, inputByteArray.Length)
            ' FlushFinalBlock writes the padded last block; reading memstr before it would lose
            ' the final bytes.
            encryptstream.FlushFinalBlock()
            encryptstream.Close()

            Return Convert.ToBase64String(memstr.ToArray())

        Catch ex As Exception

            ' Only the inner message survives, so callers always receive a plain Exception
            ' whatever failed.
            Throw New Exception("Encrypt Data error: " & ex.Message)

        Finally

            'perform Cleanup.
            If Not IsNothing(des) Then des = Nothing
            If Not IsNothing(memstr) Then memstr = Nothing
            If Not IsNothing(encryptstream) Then encryptstream = Nothing

        End Try

    End Function 'Encrypt     (string strText; string strEncrKey)

    ''' <summary>
    ''' Reverses EncryptData: it decodes Base64, decrypts with DES using the same
    ''' first-eight-character key and vector, then decodes UTF-8. Input that is not Base64, or whose
    ''' length is not a whole number of blocks, throws. That error is rewrapped the same way as
    ''' EncryptData's.
    ''' </summary>
    Public Function DecryptData( _
                ByVal strText As String, _
                ByVal strDecrKey As String) As String

        Dim des As DESCryptoServiceProvider

        '---holds Key---
        Dim byKey As Byte() = New Byte(-1) {}

        '---the IV is used to increase the strength of the key---
        Dim IV As Byte() = {10, 20, 30, 40, 50, 60, 70, 80}
        Dim inputByteArray(strText.Length) As Byte
        Dim decryptstream As CryptoStream
        Dim memstr As MemoryStream
        Dim utf As Encoding = Encoding.UTF8

        Try

            byKey = System.Text.Encoding.UTF8.GetBytes(strDecrKey.Substring(0, 8))

            des = New DESCryptoServiceProvider()
            inputByteArray = Convert.FromBase64String(strText)
            memstr = New MemoryStream()
            decryptstream = New CryptoStream(memstr, des.CreateDecryptor(byKey, IV), _
                CryptoStreamMode.Write)
            decryptstream.Write(inputByteArray, 0, inputByteArray.Length)
            ' FlushFinalBlock checks and strips the padding; without it the last block stays
            ' inside the transform and the text comes back short.
            decryptstream.FlushFinalBlock()
            ' Decoding as UTF-8 matches the encoding EncryptData used, so non-ASCII text
            ' round-trips.
            Return utf.GetString(memstr.ToArray())

        Catch ex As Exception

            Throw New Exception("Decrypt Data error: " & ex.Message)

        Finally

            'perform Cleanup.
            If Not IsNothing(des) Then des = Nothing
            If Not IsNothing(memstr) Then memstr = Nothing
            If Not IsNothing(decryptstream) Then decryptstream = Nothing
            If Not IsNothing(utf) Then utf = Nothing

        End Try

    End Function ' Decrypt    ( String strText; String strDecrKey ) 

    ''' <summary>
    ''' Adds a CRLF after every item, so "A" and "B" give "A", CRLF, "B", CRLF. An empty list
    ''' returns Nothing rather than an empty string. strError starts as Nothing, which VB
    ''' concatenation treats as empty.
    ''' </summary>
    Public Function ConvertErrorArrayToString(ByRef errorList As ArrayList) As String
        If errorList.Count() = 0 Then
            Return Nothing
        End If

        Dim i As Integer
        Dim strError As String

        For i = 0 To errorList.Count() - 1
            strError = strError & errorList(i) & vbCrLf
        Next
        Return strError
    End Function

    ''' <summary>
    ''' For the chosen option, builds a SQL BETWEEN fragment, a caption for display and optional
    ''' from/to strings. Dates are in month/day/year form, and each day is covered from 12:00 AM to
    ''' 11:59:59 PM. The fragment holds only the range, so the caller supplies the column and
    ''' operator before it.
    ''' </summary>
    Public Function FormDateFromToQuery( _
        ByVal iOption As SearchDateOptions, _
        ByRef objDict As Hashtable, _
        ByRef strWhere As String, _
        ByRef strSearchFor As String, _
        Optional ByRef datFromOut As String = "", _
        Optional ByRef datToOut As String = "" _
        ) As Boolean

        Dim theDateStr As String
        Dim datFrom As String
        Dim datTo As String
        Dim Result As Boolean

        ' Now is turned into text and parsed back under the same culture, then split into numeric
        ' parts.
        If (iOption = SearchDateOptions.Today) Then
            theDateStr = Now()
            Dim month As Integer = DateAndTime.Month(CType(theDateStr, DateTime))
            Dim year As Integer = DateAndTime.Year(CType(theDateStr, DateTime))
            Dim day As Integer = DateAndTime.Day(CType(theDateStr, DateTime))
            ' Parts are joined without leading zeros, so month 3, day 5 of year Y gives 3/5/Y.
            datFrom = month & "/" & day & "/" & year
            datFromOut = datFrom & " 12:00 AM"
            datTo = month & "/" & day & "/" & year
            datToOut = datTo & " 11:59:59 PM"
            strWhere = " BETWEEN '" & datFrom & " 12:00 AM' AND '" & _
                                datTo & " 11:59:59 PM'"
            strSearchFor = " Date between: " & datFrom & " and " & datTo
            Result = True

        ElseIf (iOption = SearchDateOptions.Year) Then
            ' Hashtable.Item returns Nothing for an absent "Year" key, and the Length call then
            ' throws. An empty or non-numeric value instead leaves Result False and every ByRef
            ' argument untouched.
            theDateStr = objDict.Item("Year")
            If (theDateStr.Length() > 0) AndAlso IsNumeric(theDateStr) Then
                ' The year text is used as entered, so the range runs from the first to the last
                ' day of that year.
                datFrom = "01/01/" & theDateStr
                datFromOut = datFrom & " 12:00 AM"
                datTo = "12/31/" & theDateStr
                datToOut = datTo & " 11:59:59 PM"
                strWhere = " BETWEEN '" & datFrom & " 12:00 AM' AND '" & _
                                    datTo & " 11:59:59 PM'"
                strSearchFor = " Date between: " & datFrom & " and " & datTo
                Result = True
            End If

        ElseIf (iOption = SearchDateOptions.FromTo) Then
            ' datFrom sets the whole day
            Dim strDateFrom As String = Nothing
            Dim strDateTo As String = Nothing
            ' Both entries must convert to DateTime, and an unparseable one makes CType throw
            ' uncaught. Any time of day in them is dropped, and From and To are used in the order
            ' given.
            strDateFrom = objDict.Item("From")
            strDateTo = objDict.Item("To")

            Dim month As Integer = DateAndTime.Month(CType(strDateFrom, DateTime))
            Dim year As Integer = DateAndTime.Year(CType(strDateFrom, DateTime))
            Dim day As Integer = DateAndTime.Day(CType(strDateFrom, DateTime))
            datFrom = month & "/" & day & "/" & year
            datFromOut = datFrom & " 12:00 AM"

            month = DateAndTime.Month(CType(strDateTo, DateTime))
            year = DateAndTime.Year(CType(strDateTo, DateTime))
            day = DateAndTime.Day(CType(strDateTo, DateTime))

            datTo = month & "/" & day & "/" & year
            datToOut = datTo & " 11:59:59 PM"

            strWhere = " BETWEEN '" & datFrom & " 12:00 AM' AND '" & _
                                datTo & " 11:59:59 PM'"

            strSearchFor = " Date between: " & datFrom & " and " & datTo
            Result = True

        ElseIf (iOption = SearchDateOptions.AllDates) Then
            ' nothing is to be set here
        End If

        ' Result is never set for AllDates or for a Year value that fails its check, so both
        ' return False.
        Return Result
    End Function

    ''' <summary>
    ''' Hands the address to the user's browser.
    ''' </summary>
    Public Sub LaunchIE(ByVal strAddress As String)
        ' Windows hands an address to the default browser itself; on Unix xdg-open does.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            System.Diagnostics.Process.Start("xdg-open", strAddress)
        Else
            System.Diagnostics.Process.Start(strAddress)
        End If
    End Sub

    ''' <summary>
    ''' Binds a read-only grid to a table of objDS whose view takes no new rows: Mono's DataGrid
    ''' otherwise edits row 0 of an empty list when it takes the focus, and throws.
    ''' </summary>
    Public Sub BindReadOnlyGrid(ByVal objGrid As DataGrid, ByVal objDS As DataSet, ByVal strMember As String)
        ' The grid's BindingContext hands out the same CurrencyManager the grid binds to. Turning
        ' off AllowNew on its DataView before SetDataBinding therefore means the grid never shows
        ' an append row. The cast expects strMember to name a table, whose list is a DataView.
        CType(CType(objGrid.BindingContext(objDS, strMember), CurrencyManager).List, DataView).AllowNew = False
        objGrid.SetDataBinding(objDS, strMember)
    End Sub

    ''' <summary>
    ''' Binds a read-only grid to an empty table until its rows are loaded, since Mono's DataGrid
    ''' needs a data source when it loses the focus.
    ''' </summary>
    Public Sub BindReadOnlyGrid(ByVal objGrid As DataGrid, ByVal strMember As String)
        Dim objDS As New DataSet
        ' The added table has no columns; naming it strMember lets the member path resolve when
        ' the overload above binds it.
        objDS.Tables.Add(strMember)
        BindReadOnlyGrid(objGrid, objDS, strMember)
    End Sub

    Public Function GetPathForAttachments() As String
        ' Starts from the folder holding the executing assembly.
        Dim strPathForAttach As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)
        ' The cut is made at the last folder named bin, not at the letters inside another name.
        Dim iPos As Integer = InStrRev(strPathForAttach & Path.DirectorySeparatorChar, Path.DirectorySeparatorChar & "bin" & Path.DirectorySeparatorChar)
        ' Appending a separator lets a path that ends in a bin folder match as well. For
        ' C:\App\bin\Debug the match is at position 7, and Left keeps C:\App\ with its trailing
        ' separator. With no bin folder, the assembly folder itself is used.
        If iPos > 0 Then
            strPathForAttach = Left(strPathForAttach, iPos)
        End If
        If Not strPathForAttach.EndsWith("\") Then
            strPathForAttach = strPathForAttach & "\"
        End If

        strPathForAttach = strPathForAttach & "Attachments"
        ' The Attachments folder is created on first use. CreateDirectory failures, such as
        ' missing permission, are not caught here and reach the caller.
        If Not Directory.Exists(strPathForAttach) Then
            Directory.CreateDirectory(strPathForAttach)
        End If
        If Not strPathForAttach.EndsWith("\") Then
            strPathForAttach = strPathForAttach & "\"
        End If
        ' The returned path always ends in a backslash, so callers can append a file name
        ' directly.
        Return strPathForAttach
    End Function

End Module
