''' <summary>
''' Holds settings shared across the program: constants for grid column widths, lookup codes, sort
''' codes and field lengths, enumerations for form modes and validation results, global flags and
''' defaults, and standard message box styles. It also saves the user's login under the current
''' user's registry hive. CreateLoginInRegistry encrypts the password with EncryptData before
''' writing it, and ReadLoginFromRegistry reverses this with DecryptData, so both depend on the same
''' key and IV. FormDateFromToQuery turns a date-range choice into a SQL BETWEEN fragment and
''' display text, and GetPathForAttachments finds or creates an attachments folder beside the
''' application. Every member is module-level, so its value is state shared by the whole program.
''' </summary>
Module modCommon

#Region " Constants and Enumerations are defined here: "
    Public Const APP_TITLE As String = "Coin Vault"

    'Column widths and captions for grid list:
    Public Const GRID_WIDTH_ID_COL As Integer = 25
    Public Const GRID_WIDTH_DATE_COL As Integer = 120
    Public Const GRID_WIDTH_CATEGORY_COL As Integer = 125
    Public Const GRID_WIDTH_AMOUNT_COL As Integer = 75
    Public Const GRID_WIDTH_DESC_COL As Integer = 300

    'Lookup code values
    Public Const LOOKUP_CODE_CATEGORY As String = "CATEGORYTYPE"
    Public Const LOOKUP_CODE_CONDITION As String = "COINCONDITION"
    Public Const LOOKUP_CODE_QTYTYPE As String = "QTYTYPE"
    Public Const LOOKUP_CODE_BASEDON As String = "BASEDON"
    Public Const LOOKUP_CODE_LOCATION As String = "LOCATION"
    Public Const LOOKUP_CODE_PRICING As String = "PRICING"
    Public Const LOOKUP_CODE_VENDOR As String = "VENDOR"
    Public Const LOOKUP_CODE_LINKS As String = "LINKS"

    'Email formats
    Public Const EMAIL_FROM_VALRAVEX As String = ""
    Public Const EMAIL_BCC_TESTER As String = ""
    Public Const EMAIL_VALRAVEX_ADMIN As String = ""

    ''' <summary>
    ''' NotDefined is explicitly 0, so an unassigned ReportType variable holds NotDefined rather
    ''' than a real report.
    ''' </summary>
    Public Enum ReportType
        NotDefined = 0
        ProfitLoss = 1
        Travel = 2
    End Enum

#End Region

#Region " Math related Enumerations: "

    ''' <summary>
    ''' No member has an explicit value, so they number from NoError = 0 to Other = 8 in declaration
    ''' order. Inserting or reordering members changes every later number, which matters wherever
    ''' these codes are stored or compared as integers.
    ''' </summary>
    Public Enum ValidationErrCode
        NoError
        NotDefined
        NotNumeric
        NoValue
        LengthExceeded
        LengthShortage
        ValueTooLow
        ValueTooHigh
        Other
    End Enum

#End Region

#Region " Forms related Enumerations: "
    ''' <summary>
    ''' Numbering starts at 1 with no zero member, so a FormAction variable left at its default of 0
    ''' matches none of these names.
    ''' </summary>
    Public Enum FormAction
        Add = 1
        Edit = 2
        Delete = 3
        Search = 4
        List = 5
        DoNothing = 6
        Action = 7
    End Enum

    Public Enum FormListMode
        Search = 1
        List = 2
    End Enum

    Public Enum InitialGridRow
        Top = 1
        Bottom = 2
    End Enum

    Public Enum SearchDateOptions
        AllDates = 1
        Today = 2
        Year = 3
        FromTo = 4
    End Enum

    'Search screen Sort By options:
    Public Const CATEGORY_SORT_CATEGORY_ID As Integer = 1
    ''' <summary>
    ''' The sort codes for categories, expenses, income, travel and accounts reuse the same values 1
    ''' to 3, so a sort code only has meaning together with the screen it belongs to.
    ''' </summary>
    Public Const CATEGORY_SORT_NAME As Integer = 2
    Public Const CATEGORY_ROOT_ID As Integer = 0
    Public Const CATEGORY_SELECT_ID As Integer = -1
    Public Const CATEGORY_ALL_ID As Integer = -2
    Public Const CATEGORY_TYPE_ID_COINS As Integer = 1
    Public Const EXPENSE_SORT_EXPENSE_ID As Integer = 1
    Public Const EXPENSE_SORT_TYPE_ID As Integer = 2
    Public Const EXPENSE_SORT_EXPENSE_DATE As Integer = 3
    Public Const INCOME_SORT_INCOME_ID As Integer = 1
    Public Const INCOME_SORT_TYPE_ID As Integer = 2
    Public Const INCOME_SORT_INCOME_DATE As Integer = 3
    Public Const TRAVEL_SORT_TRAVEL_ID As Integer = 1
    Public Const TRAVEL_SORT_TYPE_ID As Integer = 2
    Public Const TRAVEL_SORT_TRAVEL_DATE As Integer = 3
    Public Const ACCOUNT_SORT_ACCOUNT_ID As Integer = 1
    Public Const ACCOUNT_SORT_TYPE_ID As Integer = 2
    Public Const ACCOUNT_SORT_ACCOUNT_NAME As Integer = 3
    Public Const TOTAL_AMOUNT_SIZE As Integer = 9999999
    Public Const HOURLY_RATE_SIZE As Integer = 8
    Public Const TYPE_IDS_SIZE As Integer = 5
    Public Const IDENTITY_IDS_SIZE As Integer = 10
    Public Const HOURS_SIZE As Integer = 8
    Public Const PRODUCT_CODE_SIZE As Integer = 20

    ''' <summary>
    ''' EncryptData and DecryptData take the first eight characters of this key as the DES key, so
    ''' it must keep at least eight single-byte characters. Changing it makes passwords already
    ''' stored in the registry undecryptable, and ReadLoginFromRegistry then returns False.
    ''' </summary>
    Public Const ENCRYPTION_KEY As String = "&%#@?,:*"
    Public Const LOGIN_NAME_SIZE As Integer = 20
    Public Const PASSWORD_SIZE As Integer = 20

    'constants for customer information:
    Public Const BILL_SALUTATION_SIZE As Integer = 10
    Public Const BILL_TITLE_SIZE As Integer = 20
    Public Const BILL_NAME_SIZE As Integer = 50
    Public Const BILL_FNAME_SIZE As Integer = 50
    Public Const BILL_MI_SIZE As Integer = 1
    Public Const BILL_LNAME_SIZE As Integer = 60
    Public Const BILL_CONAME_SIZE As Integer = 50
    Public Const BILL_ADDR1_SIZE As Integer = 50
    Public Const BILL_ADDR2_SIZE As Integer = 50
    Public Const BILL_ADDR3_SIZE As Integer = 50
    Public Const BILL_CITY_SIZE As Integer = 60
    Public Const BILL_STATE_SIZE As Integer = 20
    Public Const BILL_STATENAME_SIZE As Integer = 25
    Public Const BILL_PROVINCE_SIZE As Integer = 50
    Public Const BILL_ZIP_SIZE As Integer = 20
    Public Const BILL_COUNTRY_SIZE As Integer = 50
    Public Const BILL_HPHONE_SIZE As Integer = 30
    Public Const BILL_WPHONE_SIZE As Integer = 30
    Public Const BILL_EMAIL_SIZE As Integer = 50
    Public Const BILL_FAX_SIZE As Integer = 20
    Public Const BILL_URL_SIZE As Integer = 100

    Public Const SHIP_SALUTATION_SIZE As Integer = 10
    Public Const SHIP_NAME_SIZE As Integer = 50
    Public Const SHIP_FNAME_SIZE As Integer = 50
    Public Const SHIP_MI_SIZE As Integer = 1
    Public Const SHIP_LNAME_SIZE As Integer = 60
    Public Const SHIP_CONAME_SIZE As Integer = 50
    Public Const SHIP_DEPT_SIZE As Integer = 30
    Public Const SHIP_TITLE_SIZE As Integer = 20
    Public Const SHIP_ADDR1_SIZE As Integer = 50
    Public Const SHIP_ADDR2_SIZE As Integer = 50
    Public Const SHIP_ADDR3_SIZE As Integer = 50
    Public Const SHIP_CITY_SIZE As Integer = 60
    Public Const SHIP_STATE_SIZE As Integer = 20
    Public Const SHIP_ZIP_SIZE As Integer = 20
    Public Const SHIP_COUNTRY_SIZE As Integer = 50
    Public Const SHIP_HPHONE_SIZE As Integer = 30
    Public Const SHIP_WPHONE_SIZE As Integer = 30
    Public Const SHIP_EMAIL_SIZE As Integer = 50
    Public Const SHIP_FAX_SIZE As Integer = 20

    Public Const IP_ADDR_SIZE As Integer = 15
    Public Const SHOPPER_ID_SIZE As Integer = 32
    ''' <summary>
    ''' Its length equals SHOPPER_ID_SIZE, which is 32 characters.
    ''' </summary>
    Public Const ZERO_SHOPPER_ID As String = "00000000000000000000000000000000"

    Public Const NON_US_STATE_CODE As String = "XX"
    Public Const NON_US_STATE_NAME As String = "Non-U.S."

    Public g_bDebug As Boolean = True

    'Some global application constants:
    Public g_iGroupID As Integer = 1
    Public g_iAccountID As Integer = 1
    Public g_strShopperID As String = "LA5MQSTGJ6S92PXU0022B2WUWA500439"
    Public g_strCompanyID As String = "1"
    Public m_bUserValidated As Boolean = False
    Public m_bDoLogin As Boolean = True
    'Default ID values when adding a coin
    Public g_iConditionIDInitial As Integer = 9 'Unknown
    Public g_iConditionBasisIDInitial As Integer = 2 '50-50
    Public g_iQtyTypeIDInitial As Integer = 1 'Coins

    'Get all accounts user has access to:
    '0 element = account name
    '1 element = account id (int)
    '2 element = account type (int)
    Public g_arrAccounts(10, 2) As Object

    'coin columns
    Public g_bReloadGrid As Boolean = False
    ''' <summary>
    ''' Each flag stands for one coin grid column. Every flag starts True, so all columns start out
    ''' switched on.
    ''' </summary>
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

#Region " Message Box Styles: "

    'style of the message box used in most cases when the error is due to user not entering/selecting data, etc.
    Public m_objMsgBoxStyleEntryError As MsgBoxStyle = CType(MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle)

    'style used when app error occurrs
    Public m_objMsgBoxStyleAppError As MsgBoxStyle = CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle)

    'style used when app screen build error occurrs
    Public m_objMsgBoxStyleScreenBuildError As MsgBoxStyle = CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle)

    'style used when success info message should be displayed
    Public m_objMsgBoxStyleSuccess As MsgBoxStyle = CType(MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MsgBoxStyle)

    'style used when a question should be asked
    Public m_objMsgBoxStyleQues As MsgBoxStyle = CType(MsgBoxStyle.Question + MsgBoxStyle.OkCancel, MsgBoxStyle)

#End Region

#Region " Login/Register Functions: "

    ''' <summary>
    ''' Writes three values under SOFTWARE, then a vendor subkey, then the application subkey, all
    ''' in the current user's hive, creating either subkey if it is missing. Returns False and shows
    ''' a critical message if any step throws. The password is encrypted first, so if encryption
    ''' fails nothing is written.
    ''' </summary>
    Public Function CreateLoginInRegistry(ByVal strLogin As String, ByVal strPassword As String, _
            ByVal strUserID As String) As Boolean
        Dim blnOK As Boolean = True
        Dim objSubKey1 As Microsoft.Win32.RegistryKey
        Dim objSubKey2 As Microsoft.Win32.RegistryKey
        Dim objSubKey3 As Microsoft.Win32.RegistryKey

        Try
            ' EncryptData wraps any failure in a new Exception, which the Catch below reports to
            ' the user.
            Dim strEncrPwd As String = EncryptData(strPassword, ENCRYPTION_KEY)

            ' True opens the key writable, which CreateSubKey and SetValue need on the child keys.
            objSubKey1 = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
            objSubKey2 = objSubKey1.OpenSubKey("PribeLix", True)
            If IsNothing(objSubKey2) Then
                'subkey does not exist:
                objSubKey2 = objSubKey1.CreateSubKey("PribeLix")
            End If

            objSubKey3 = objSubKey2.OpenSubKey("CoinVault", True)
            If IsNothing(objSubKey3) Then
                'subkey does not exist:
                objSubKey3 = objSubKey2.CreateSubKey("CoinVault")
            End If
            ' SetValue with a String argument stores a string value and overwrites any earlier
            ' login.
            objSubKey3.SetValue("UserName", strLogin)
            objSubKey3.SetValue("password", strEncrPwd)
            objSubKey3.SetValue("UserID", strUserID)
        Catch exp As Exception
            blnOK = False
            Dim strError As String = "Error Creating Login In Registry. " & ControlChars.NewLine

            strError = strError & "Error message < " & exp.Message & " > " & ControlChars.NewLine
            strError = strError & "Error source < " & exp.Source & " > " & ControlChars.NewLine
            MsgBox(strError, m_objMsgBoxStyleAppError, APP_TITLE)
        Finally
            ' Keys are closed child first, in the reverse order of opening.
            If Not IsNothing(objSubKey3) Then objSubKey3.Close()
            If Not IsNothing(objSubKey2) Then objSubKey2.Close()
            If Not IsNothing(objSubKey1) Then objSubKey1.Close()
            objSubKey3 = Nothing
            objSubKey2 = Nothing
            objSubKey1 = Nothing
        End Try

        Return blnOK
    End Function

    ''' <summary>
    ''' Returns True only when the full subkey path exists and all three values are read and
    ''' decrypted. Every failure is silent and yields False. The ByRef outputs are assigned one by
    ''' one, so a failure on a later value can leave strLogin already overwritten.
    ''' </summary>
    Public Function ReadLoginFromRegistry(ByRef strLogin As String, ByRef strPassword As String, _
            ByRef strUserID As String) As Boolean
        Dim blnOK As Boolean = False

        Try
            Dim strEncrPwd As String
            Dim objSubKey1 As Microsoft.Win32.RegistryKey
            Dim objSubKey2 As Microsoft.Win32.RegistryKey
            Dim objSubKey3 As Microsoft.Win32.RegistryKey

            objSubKey1 = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
            ' Without the True argument this subkey and the next one open read-only, which is
            ' enough for GetValue.
            objSubKey2 = objSubKey1.OpenSubKey("PribeLix")
            If Not IsNothing(objSubKey2) Then
                'sub key exists:
                objSubKey3 = objSubKey2.OpenSubKey("CoinVault")
                If Not IsNothing(objSubKey3) Then
                    'sub key exists:
                    strLogin = objSubKey3.GetValue("UserName").ToString
                    strEncrPwd = objSubKey3.GetValue("password").ToString
                    strUserID = objSubKey3.GetValue("UserID").ToString
                    ' A stored password that is not valid Base64, or that does not decrypt with
                    ' the current key, throws here and also produces False.
                    strPassword = DecryptData(strEncrPwd, ENCRYPTION_KEY)
                    blnOK = True
                    objSubKey3.Close()
                End If
                objSubKey2.Close()
            End If
            objSubKey1.Close()
        Catch exp As Exception
            blnOK = False
            'this error is not displayed on screen; if it occurs we will be asking user for login again.
        End Try

        Return blnOK
    End Function


#End Region

#Region " Most commonly used functions: "

    '''	<summary>
    '''	Encrypts a string.
    '''	</summary>
    '''	<param name="strText">string to encrypt</param>
    ''' <param name="strEncrKey">key used for encryption</param>
    '''	<returns>Encrypted string</returns>
    Public Function EncryptData(ByVal strText As String, ByVal strEncrKey As String) As String
        ' The key and IV must match those in DecryptData byte for byte, or stored values cannot be
        ' decrypted.
        Dim byKey() As Byte = {}
        Dim des As System.Security.Cryptography.DESCryptoServiceProvider
        Dim IV() As Byte = {10, 20, 30, 40, 50, 60, 70, 80}
        Dim cs As System.Security.Cryptography.CryptoStream
        Dim ms As System.IO.MemoryStream
        Dim inputByteArray As Byte()

        Try
            ' DES needs an 8-byte key. Eight single-byte characters give exactly 8 UTF-8 bytes,
            ' while a key shorter than eight characters makes Substring throw.
            byKey = System.Text.Encoding.UTF8.GetBytes(strEncrKey.Substring(0, 8))
            des = New System.Security.Cryptography.DESCryptoServiceProvider()
            inputByteArray = System.Text.Encoding.UTF8.GetBytes(strText)
            ms = New System.IO.MemoryStream()
            cs = New System.Security.Cryptography.CryptoStream(ms, des.CreateEncryptor(byKey, IV), System.Security.Cryptography.CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' FlushFinalBlock writes the last padded block, and the memory stream stays incomplete
            ' without it. For example, 5 bytes of input become one 8-byte block, which Base64
            ' encodes as 12 characters.
            cs.FlushFinalBlock()
            cs.Close()
            ' Base64 turns the binary ciphertext into text that can be stored as a registry
            ' string.
            Return Convert.ToBase64String(ms.ToArray())
        Catch exp As Exception
            'this error is handled by the calling function:
            Throw New Exception("Encrypt Data error: " & exp.Message)
        Finally
            If Not IsNothing(des) Then
                des = Nothing
            End If
            If Not IsNothing(ms) Then
                ms = Nothing
            End If
            If Not IsNothing(cs) Then
                cs = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Decrypt encrypted string.
    ''' </summary>
    '''	<param name="strText">string to decrypt, as was encrypted by EncryptData function</param>
    ''' <param name="strDecrKey">key to be used for decryption</param>
    '''	<returns>decrypted string</returns>
    Public Function DecryptData(ByVal strText As String, ByVal strDecrKey As String) As String
        Dim inputByteArray() As Byte
        Dim byKey() As Byte = {}
        Dim des As System.Security.Cryptography.DESCryptoServiceProvider
        Dim IV() As Byte = {10, 20, 30, 40, 50, 60, 70, 80}
        Dim cs As System.Security.Cryptography.CryptoStream
        Dim encoding As System.Text.Encoding
        Dim ms As System.IO.MemoryStream

        ' This array is replaced by the result of FromBase64String below.
        ReDim inputByteArray(strText.Length)
        encoding = System.Text.Encoding.UTF8

        Try
            byKey = System.Text.Encoding.UTF8.GetBytes(strDecrKey.Substring(0, 8))
            des = New System.Security.Cryptography.DESCryptoServiceProvider()
            ' Input that is not valid Base64 throws a FormatException here, which is rethrown as a
            ' Decrypt Data error.
            inputByteArray = Convert.FromBase64String(strText)
            ms = New System.IO.MemoryStream()
            cs = New System.Security.Cryptography.CryptoStream(ms, des.CreateDecryptor(byKey, IV), System.Security.Cryptography.CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' Wrong key bytes or damaged ciphertext usually fail here because of a padding error.
            cs.FlushFinalBlock()
            ' The plaintext is read as UTF-8 to mirror the UTF-8 encoding in EncryptData.
            Return encoding.GetString(ms.ToArray())
        Catch exp As Exception
            'this error is handled by the calling function:
            Throw New Exception("Decrypt Data error: " & exp.Message)
        Finally
            If Not IsNothing(des) Then
                des = Nothing
            End If
            If Not IsNothing(ms) Then
                ms = Nothing
            End If
            If Not IsNothing(cs) Then
                cs = Nothing
            End If
            If Not IsNothing(encoding) Then
                encoding = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Joins the items and adds a newline after each one, the last included. An empty list returns
    ''' Nothing rather than an empty string, because strErrText is never initialised. Items that are
    ''' Nothing add an empty line.
    ''' </summary>
    Public Function ConvertErrorArrayToString(ByRef errorList As ArrayList) As String
        Dim i As Integer
        Dim strErrText As String

        '********************************************************************
        'Name: ConvertErrorArrayToString
        'Type: function
        'Desc: converts array of errors passed in by reference into string.
        '********************************************************************

        'Code starts below:
        If errorList.Count <> 0 Then
            For i = 0 To errorList.Count - 1
                strErrText = strErrText & errorList(i) & ControlChars.NewLine
            Next
        End If
        ConvertErrorArrayToString = strErrText
    End Function

    ''' <summary>
    ''' Each branch assigns the ByRef outputs only when it succeeds, so on a False result they keep
    ''' whatever the caller passed in.
    ''' </summary>
    Public Function FormDateFromToQuery(ByVal iOption As SearchDateOptions, _
            ByRef objDict As Hashtable, ByRef strWhere As String, ByRef strSearchFor As String, _
            Optional ByRef datFromOut As String = "", Optional ByRef datToOut As String = "") As Boolean
        '************************************************************************************
        'Name: FormDateFromToQuery
        'Type: function
        'Desc: creates dates and where clause from passed in values.
        '      When called, iOption defines which "Day" option user selected:
        '       = 1: all dates
        '       = 2: today (that day)
        '       = 3: year specified in objDict("Year")
        '       = 4: dates specified in objDict(From) and objDict(To)
        '      Returns: date from and date to in strings datFromOut and datToOut.
        '      If successful, filled in where clause in strWhere and search
        '      criteria in strSearchFor plus true as method's return value.
        '      Hashtable stores values from/to for option to the year, dd/mm/yyyy format, sets to "" if
        '      option not selected, so that option can be determined in function.
        '      If no proper data returns false as success
        '************************************************************************************

        'Code starts below:
        Dim strFromDateFormatted As String
        Dim strToDateFormatted As String
        Dim bSuccess As Boolean
        Dim iDay As Integer
        Dim iMonth As Integer
        Dim iYear As Integer

        ' The built dates use unpadded month/day/year order regardless of the machine's culture,
        ' so the SQL text always follows that layout.
        If iOption = SearchDateOptions.Today Then
            'get date and insert for today for both form and to date:
            Dim strTodayDate As String = Now

            ' Now is stored as a String and cast back to Date, and both conversions use the
            ' current culture, so the round trip yields the same calendar day.
            iMonth = Month(CType(strTodayDate, Date))
            iYear = Year(CType(strTodayDate, Date))
            iDay = DateAndTime.Day(CType(strTodayDate, Date))

            ' For example, month 3 and day 7 give "3/7/" followed by the four-digit year, with no
            ' leading zeros.
            strFromDateFormatted = iMonth & "/" & iDay & "/" & iYear
            datFromOut = strFromDateFormatted & " 12:00 AM"
            strToDateFormatted = iMonth & "/" & iDay & "/" & iYear
            datToOut = strToDateFormatted & " 11:59:59 PM"

            ' strWhere starts with BETWEEN and has no column name, so the caller must put the
            ' column in front. The 11:59:59 PM upper bound makes the whole last day inclusive.
            strWhere = " BETWEEN '" & strFromDateFormatted & " 12:00 AM' AND '" & strToDateFormatted & " 11:59:59 PM'"
            strSearchFor = " Date between: " & strFromDateFormatted & " and " & strToDateFormatted
            bSuccess = True
        ElseIf iOption = SearchDateOptions.Year Then
            'get year and form a date for beg of year and end of yr 
            Dim strYear As String = objDict("Year")

            ' An empty year string leaves every output unchanged and returns False.
            If strYear.Length > 0 Then
                'year is selected:
                strFromDateFormatted = "01/01/" & strYear
                datFromOut = strFromDateFormatted & " 12:00 AM"
                ' A year range always runs from the first of January to the thirty-first of
                ' December of the given year.
                strToDateFormatted = "12/31/" & strYear
                datToOut = strToDateFormatted & " 11:59:59 PM"

                strWhere = " BETWEEN '" & strFromDateFormatted & " 12:00 AM' AND '" & strToDateFormatted & " 11:59:59 PM'"
                strSearchFor = " Date between: " & strFromDateFormatted & " and " & strToDateFormatted
                bSuccess = True
            End If
        ElseIf iOption = SearchDateOptions.FromTo Then
            'if from and to have values then convert them to the proper date format:
            Dim strDateFrom As String = Nothing
            Dim strDateTo As String = Nothing

            strDateFrom = objDict("From")
            strDateTo = objDict("To")

            ' CType parses the From and To text with the current culture, and text that is not a
            ' date throws an InvalidCastException that is not caught here.
            iMonth = Month(CType(strDateFrom, Date))
            iYear = Year(CType(strDateFrom, Date))
            iDay = DateAndTime.Day(CType(strDateFrom, Date))

            strFromDateFormatted = iMonth & "/" & iDay & "/" & iYear
            datFromOut = strFromDateFormatted & " 12:00 AM"
            iMonth = Month(CType(strDateTo, Date))
            iYear = Year(CType(strDateTo, Date))
            iDay = DateAndTime.Day(CType(strDateTo, Date))

            ' The order of From and To is not checked, so a To earlier than From produces a
            ' BETWEEN that matches no rows.
            strToDateFormatted = iMonth & "/" & iDay & "/" & iYear
            datToOut = strToDateFormatted & " 11:59:59 PM"

            strWhere = " BETWEEN '" & strFromDateFormatted & " 12:00 AM' AND '" & strToDateFormatted & " 11:59:59 PM'"
            strSearchFor = " Date between: " & strFromDateFormatted & " and " & strToDateFormatted
            bSuccess = True
        ElseIf iOption = SearchDateOptions.AllDates Then
        End If

        Return bSuccess
    End Function

#End Region

#Region " Load user's expense attach. location FUNCTIONS: "

    ''' <summary>
    ''' Builds the attachments folder path next to the executing assembly, creates the folder if
    ''' needed, and returns the path with a trailing backslash.
    ''' </summary>
    Public Function GetPathForAttachments() As String
        Dim sPath As String
        Dim iBinPos As Integer

        sPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        ' The cut is made at the last folder named bin, not at the letters inside another name.
        iBinPos = InStrRev(sPath & System.IO.Path.DirectorySeparatorChar, System.IO.Path.DirectorySeparatorChar & "bin" & System.IO.Path.DirectorySeparatorChar)
        ' For example, an assembly in C:\App\bin\Debug is searched as C:\App\bin\Debug\ and the
        ' match starts at position 7. Left then keeps C:\App\ with its separator. A path without a
        ' bin folder is used whole.
        sPath = If(iBinPos > 0, Left(sPath, iBinPos), sPath)
        ' Adds a backslash only when one is missing, so the folder name is never joined straight
        ' onto the parent name.
        sPath &= If(sPath.EndsWith("\"), "", "\")
        sPath &= "Attachments"
        If Not System.IO.Directory.Exists(sPath) Then
            ' CreateDirectory also creates any missing parent folders and throws on failure, for
            ' example when access is denied. This function does not catch that exception.
            System.IO.Directory.CreateDirectory(sPath)
        End If
        ' The trailing separator lets callers append a file name directly.
        sPath &= If(sPath.EndsWith("\"), "", "\")
        Return sPath
    End Function

#End Region

End Module
