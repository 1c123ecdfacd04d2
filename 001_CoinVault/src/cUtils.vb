' Validates and normalises form input, and holds helpers for e-mail addressing. The Check and
' Request functions share one contract: they take the raw value, a ByRef output, a placeholder
' written to the output on failure or on an accepted empty optional value, minimum and maximum
' limits, an optional flag and a ByRef error code, and they return True when the input passes.
' RequestMoneyAsNumber strips "$" through RemoveVarStringFromString and hands the rest to
' CheckNumeric. RequestMoneyAsCents pads and strips the text itself before its own checks.
' ValidateDate and the address lookups report problems by adding text to a caller-supplied
' ArrayList.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Runtime.InteropServices


#End Region

''' <summary>
''' None of the members are Shared, so callers need an instance, and each instance carries its own
''' debug flag.
''' </summary>
Public Class cUtils

#Region " Member Variables "

    ''' <summary>
    ''' Declaring the bound 12 gives thirteen slots, indexes 0 through 12.
    ''' </summary>
    Private g_arrMonths(12) As Object
    Private sqlText As String
    ''' <summary>
    ''' The catch blocks below declare a local strError that hides this field, so their messages are
    ''' not stored here.
    ''' </summary>
    Private strError As String
    Private nDepts As Integer
    ''' <summary>
    ''' Defaults to False. When True, the catch blocks add the query text to their error messages.
    ''' </summary>
    Private g_bDebug As Boolean

#End Region


    ''' <summary>
    ''' DateValue parses the text under the current culture and drops any time part. The Date is
    ''' then turned back into text for strDateOut, so the output takes the culture's short date
    ''' form. A value that does not parse leaves strDateOut as it was and returns False.
    ''' </summary>
    Function ValidateDate(ByVal strDate As String, ByRef strDateOut As String, Optional ByRef errorList As ArrayList = Nothing) As Boolean

        Dim bReturn As Boolean = True
        Try
            strDateOut = DateValue(strDate)

        Catch Excep As Exception

            ' The message is added only when the caller passed a list; without one, the caller
            ' only gets the False result.
            If Not IsNothing(errorList) Then
                errorList.Add("Date is invalid")
            End If
            bReturn = False
        Finally

        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' The result is True only when from, recipient, subj and importance each hold a non-blank
    ''' value after trimming. The same four checks are nested, so the first blank one decides the
    ''' result.
    ''' </summary>
    Function SendEMail(ByVal from As String, ByVal recipient As String, ByVal subj As String, ByVal body As String, ByVal importance As String, Optional ByVal cc As String = "", Optional ByVal bcc As String = "", Optional ByVal UseHtml As Boolean = False) As Boolean

        Dim bVisible As Boolean = False

        Dim bReturn As Boolean = True

        If Len(Trim(from)) = 0 Then
            bReturn = False
        Else
            If Len(Trim(recipient)) = 0 Then
                bReturn = False
            Else
                If Len(Trim(subj)) = 0 Then
                    bReturn = False
                Else
                    If Len(Trim(importance)) = 0 Then
                        bReturn = False
                    End If
                End If
            End If
        End If

        If bReturn = True Then
            bVisible = True
        End If

        Return bVisible

    End Function

    Function GetUserEmailAddr(ByVal vUserID As Object, ByRef strEmailAddrOut As String, ByRef strNameOut As String, ByRef errorList As ArrayList) As Boolean

        Dim strSQL As String

        Dim bReturn As Boolean = False
        Try
            Dim bGetData As Boolean = True

            ' A missing list stops the lookup without any message, because there is nowhere to put
            ' one.
            If Not IsReference(errorList) Then
                bGetData = False

            Else
                ' Trim converts the Object ID to text, so a value of only spaces counts as not
                ' specified.
                If Len(Trim(vUserID)) = 0 Then
                    bGetData = False
                    errorList.Add("User ID not specified")
                End If
            End If

            If bGetData = True Then

            End If
        Catch Excep As Exception

            ' The message is built from the Err object's description, number and source, and ends
            ' with the function name so the entry can be traced back here.
            Dim strError As String = "Error Description < " & Err.Description & "> "
            strError = strError & "Error Number < " & CStr(Err.Number) & "> "
            strError = strError & "Error Source < " & Err.Source & "> "
            If g_bDebug = True Then
                strError = strError & "Query < " & strSQL & "> "
            End If
            strError = strError & "Function < cUtils.GetUserEmailAddr > "

            errorList.Add(strError)

        Finally

        End Try
        ' Nothing above sets bReturn to True, so this returns False.
        Return bReturn
    End Function

    Function GetDeptEmailAddr(ByVal iDeptID As Integer, ByRef vEmailAddrOut As Object, ByRef vNameOut As Object, ByRef errorList As ArrayList) As Boolean

        Dim strSQL As String

        Dim bReturn As Boolean = False
        Try
            Dim bGetData As Boolean = True

            If Not IsReference(errorList) Then
                bGetData = False

            Else
                ' The Integer ID is turned into text before the length test, so 0 becomes "0" with
                ' length 1.
                If Len(Trim(iDeptID)) = 0 Then
                    bGetData = False
                    errorList.Add("Department ID not specified")
                End If
            End If

            If bGetData = True Then

            End If
        Catch Excep As Exception

            Dim strError As String = "Error Description < " & Err.Description & "> "
            strError = strError & "Error Number < " & CStr(Err.Number) & "> "
            strError = strError & "Error Source < " & Err.Source & "> "
            If g_bDebug = True Then
                strError = strError & "Query < " & strSQL & "> "
            End If
            strError = strError & "Function < cUtils.GetDeptEmailAddr > "

            errorList.Add(strError)

        Finally

        End Try
        Return bReturn
    End Function

    Function RequestMoneyAsNumber(ByVal strValue As Object, ByRef strOut As Object, ByVal strNoData As Object, ByVal strMin As Object, ByVal strMax As Object, ByVal bOptional As Object, Optional ByRef iErrCode As Integer = 0) As Boolean

        Dim bReturn As Boolean = False


        ' The optional branch returns the placeholder with True for an empty value, without
        ' calling CheckNumeric.
        If CBool(bOptional) = True Then

            If Len(strValue) = 0 Then
                strOut = strNoData
                bReturn = True
            Else
                ' This removes every "$", not just a leading one, so "1$2" becomes "12".
                strValue = RemoveVarStringFromString(strValue, "$")
                ' This copy is taken after "$" is removed, so it keeps the decimal point for the
                ' caller.
                Dim bkStrValue As String = CStr(strValue)

                ' The amount is range-checked as it stands, so "12", "12.5" and "12.50" are checked
                ' alike.
                bReturn = CheckNumeric(strValue, strOut, strNoData, strMin, strMax, bOptional, iErrCode)
                ' strOut receives the text with "$" removed but the decimal point kept when the
                ' check passes; for "$12.50" it becomes "12.50". A failure leaves strNoData there.
                If bReturn Then strOut = bkStrValue
            End If

        Else
            ' In this branch an empty value passes through unchanged, because
            ' RemoveVarStringFromString returns blank input as it is. CheckNumeric then sets
            ' NoValue and writes the placeholder.
            strValue = RemoveVarStringFromString(strValue, "$")
            Dim bkStrValue As String = CStr(strValue)
            bReturn = CheckNumeric(strValue, strOut, strNoData, strMin, strMax, bOptional, iErrCode)
            If bReturn Then strOut = bkStrValue
        End If
        Return bReturn
    End Function

    Function RequestMoneyAsCents(ByVal strValue As Object, ByRef strOut As Object, ByVal strNoData As Object, ByVal strMin As Object, ByVal strMax As Object, ByVal bOptional As Object, Optional ByRef iErrCode As Integer = 0) As Boolean

        Dim bReturn As Boolean = False
        Dim bGoOn As Boolean
        Dim vPointPos As Object

        ' Padding makes amounts carry two decimal digits before the point is removed: "12" and
        ' "12." both become "1200", and "12.5" becomes "1250". An empty value stays empty.
        vPointPos = InStr(1, strValue, ".")

        ' This empty branch does nothing on purpose, so that no ".00" is added and the empty-value
        ' checks below can still see an empty string.
        If Len(strValue) = 0 Then
        ElseIf vPointPos = 0 Then       'not if no .
            ' This runs before "$" is removed, so "$12" becomes "$12.00" and later "1200".
            strValue = strValue + ".00"
        Else
            ' With two or more digits after the point, nothing is added. "12.50" gives "1250", and
            ' "1.234" gives "1234".
            Dim strLen As Integer = strValue.length   'length of string
            If vPointPos = strLen Then
                strValue = strValue + "00"
            ElseIf vPointPos = strLen - 1 Then
                strValue = strValue + "0"
            End If
        End If

        strValue = RemoveVarStringFromString(strValue, "$")
        ' Every point is removed, not only the one that was found, so the result is a bare digit
        ' string.
        strValue = RemoveVarStringFromString(strValue, ".")


        bGoOn = True

        ' An empty value is accepted only when the field is optional. Otherwise it fails with
        ' NoValue, and the placeholder is written either way.
        If CBool(bOptional) = True Then

            If Len(strValue) = 0 Then
                strOut = strNoData
                bReturn = True
                bGoOn = False
            End If

        Else
            If Len(strValue) = 0 Then
                strOut = strNoData
                iErrCode = ValidationErrCode.NoValue
                bReturn = False
                bGoOn = False
            End If
        End If

        If bGoOn = True Then
            If IsNumeric(strValue) = False Then
                strOut = strNoData
                bReturn = False
                iErrCode = ValidationErrCode.NotNumeric
            Else
                ' The text is compared as a number here, so anything above 2147483647 cents is
                ' rejected as too long before the length checks run.
                If strValue > Integer.MaxValue Then
                    strOut = strNoData
                    iErrCode = ValidationErrCode.LengthExceeded
                    bReturn = False
                Else

                    ' The limits apply to the number of digits in cents, not to the amount. "12.5"
                    ' becomes "1250", which is four characters.
                    If Len(strValue) < CInt(strMin) Then
                        strOut = strNoData
                        iErrCode = ValidationErrCode.LengthShortage
                        bReturn = False
                    Else
                        If Len(strValue) > CInt(strMax) Then
                            strOut = strNoData
                            iErrCode = ValidationErrCode.LengthExceeded
                            bReturn = False
                        Else
                            ' The output is the digit string in cents, such as "1250", not a
                            ' numeric value.
                            strOut = strValue
                            bReturn = True
                        End If
                    End If
                End If
            End If
        End If

        Return bReturn

    End Function

    ''' <summary>
    ''' The search ignores case, so removing "t" also removes "T".
    ''' </summary>
    Function RemoveVarStringFromString(ByVal strStringIn As Object, ByVal strRemoveStringIn As Object) As Object


        'Separator string - takes whatever char is defined


        'Removes Separator string from a string

        ' eg input is string 1234-566-235T   sep is -

        ' output would be 1234566235T


        Dim strString As String = strStringIn
        Dim strRemoveString As String = strRemoveStringIn

        ' Blank input, including a string of only spaces, is returned unchanged without a search.
        If Len(Trim(strString)) = 0 Then
            RemoveVarStringFromString = strString
            Exit Function
        End If

        Dim vFoundPos As Object

        ' For an empty removal string, InStr returns 1, so the code goes on to the loop. Each pass
        ' then rebuilds the same text, and the For bound ends the loop with the input unchanged.
        vFoundPos = InStr(1, strString, strRemoveString, CompareMethod.Text)

        If vFoundPos = 0 Then
            RemoveVarStringFromString = strString
            Exit Function
        End If


        'otherwise until no more separators left

        Dim iStringOccurs As Integer
        Dim iStrLen As Integer
        Dim iSepLen As Integer
        Dim strPart1 As String
        Dim strPart2 As String

        Dim strTestCopy As String = strString

        ' Each pass removes the first match left in the text. The loop stops when none is found or
        ' after Len(strString) passes.
        For iStringOccurs = 0 To Len(strString) - 1

            vFoundPos = InStr(1, strTestCopy, strRemoveString, CompareMethod.Text)

            If vFoundPos = 0 Then
                Exit For
            Else
                iStrLen = Len(strTestCopy)
                iSepLen = Len(strRemoveString)

                ' For "1234-566-235T" and "-", the match is at 5. strPart1 is "1234", and strPart2
                ' takes the last 13 - 5 = 8 characters, "566-235T".
                strPart1 = Left(strTestCopy, vFoundPos - 1)
                vFoundPos = vFoundPos + iSepLen - 1
                strPart2 = Right(strTestCopy, iStrLen - vFoundPos)

                ' Joining the two parts can form a new match, which a later pass then removes.
                ' Removing "ab" from "aabb" gives "ab" and then "".
                strTestCopy = strPart1 & strPart2

            End If

        Next

        RemoveVarStringFromString = strTestCopy

    End Function

    ''' <summary>
    ''' Only the length is checked; the content is not.
    ''' </summary>
    Function CheckString(ByVal strValue As Object, ByRef strOut As Object, ByVal strNoData As Object, ByVal strMin As Object, ByVal strMax As Object, ByVal bOptional As Object, Optional ByRef iErrCode As Integer = 0) As Boolean

        Dim bReturn As Boolean = False
        If CBool(bOptional) = True Then
            If Len(strValue) = 0 Then
                strOut = strNoData
                bReturn = True
            Else
                If Len(strValue) < CInt(strMin) Then
                    strOut = strNoData
                    iErrCode = ValidationErrCode.LengthShortage
                    bReturn = False
                Else
                    If Len(strValue) > CInt(strMax) Then
                        strOut = strNoData
                        iErrCode = ValidationErrCode.LengthExceeded
                        bReturn = False
                    Else
                        strOut = strValue
                        bReturn = True
                    End If
                End If
            End If
        Else
            ' The required branch has no separate empty check. An empty value fails with
            ' LengthShortage when strMin is above 0, and passes as "" when strMin is 0.
            If Len(strValue) < CInt(strMin) Then
                strOut = strNoData
                iErrCode = ValidationErrCode.LengthShortage
                bReturn = False
            Else
                If Len(strValue) > CInt(strMax) Then
                    strOut = strNoData
                    iErrCode = ValidationErrCode.LengthExceeded
                    bReturn = False
                Else
                    strOut = strValue
                    bReturn = True
                End If
            End If
        End If
        Return bReturn
    End Function

    ''' <summary>
    ''' Unlike CheckNumeric, the limits here count characters, so "007" has length 3 whatever its
    ''' value. IsNumeric also lets through text such as "-5" or "1.5".
    ''' </summary>
    Function CheckID(ByVal strValue As Object, ByRef strOut As Object, ByVal strNoData As Object, ByVal strMin As Object, ByVal strMax As Object, ByVal bOptional As Object, Optional ByRef iErrCode As Integer = 0) As Boolean

        Dim bReturn As Boolean = False
        If CBool(bOptional) = True Then
            If Len(strValue) = 0 Then
                strOut = strNoData
                bReturn = True
            Else
                If IsNumeric(strValue) = False Then
                    strOut = strNoData
                    bReturn = False
                    iErrCode = ValidationErrCode.NotNumeric
                Else
                    If Len(strValue) < CInt(strMin) Then
                        strOut = strNoData
                        iErrCode = ValidationErrCode.LengthShortage
                        bReturn = False
                    Else
                        If Len(strValue) > CInt(strMax) Then
                            strOut = strNoData
                            iErrCode = ValidationErrCode.LengthExceeded
                            bReturn = False
                        Else
                            strOut = strValue
                            bReturn = True
                        End If
                    End If
                End If
            End If
        Else
            ' A required ID that is empty fails with NoValue before the numeric test, so the
            ' caller can tell a missing value from a wrong one.
            If Len(strValue) = 0 Then
                strOut = strNoData
                iErrCode = ValidationErrCode.NoValue
                bReturn = False
            Else
                If IsNumeric(strValue) = False Then
                    strOut = strNoData
                    bReturn = False
                    iErrCode = ValidationErrCode.NotNumeric
                Else
                    If Len(strValue) < CInt(strMin) Then
                        strOut = strNoData
                        iErrCode = ValidationErrCode.LengthShortage
                        bReturn = False
                    Else
                        If Len(strValue) > CInt(strMax) Then
                            strOut = strNoData
                            iErrCode = ValidationErrCode.LengthExceeded
                            bReturn = False
                        Else
                            strOut = strValue
                            bReturn = True
                        End If

                    End If
                End If
            End If
        End If
        Return bReturn
    End Function

    ''' <summary>
    ''' strMin and strMax must convert with CInt. The limits are compared with the rounded number,
    ''' while the output keeps the text as given.
    ''' </summary>
    Function CheckNumeric(ByVal strValue As Object, ByRef strOut As Object, ByVal strNoData As Object, ByVal strMin As Object, ByVal strMax As Object, ByVal bOptional As Object, Optional ByRef iErrCode As Integer = 0) As Boolean

        Dim bReturn As Boolean = False
        If CBool(bOptional) = True Then
            If Len(strValue) = 0 Then
                strOut = strNoData
                bReturn = True

            Else
                If IsNumeric(strValue) = False Then
                    strOut = strNoData
                    bReturn = False
                    iErrCode = ValidationErrCode.NotNumeric
                Else
                    ' A fractional value is rounded before the range test, so "12.5" is compared
                    ' as 12. The value is read as a Double, so text beyond the Integer range is
                    ' out of range rather than an overflow.
                    If Math.Round(CDbl(strValue)) < CInt(strMin) Then
                        strOut = strNoData
                        ' Both limits return ValueTooLow (code 6), so the caller cannot tell a low value
                        ' from a high one.
                        iErrCode = ValidationErrCode.ValueTooLow
                        bReturn = False
                    Else
                        If Math.Round(CDbl(strValue)) > CInt(strMax) Then
                            strOut = strNoData
                            iErrCode = ValidationErrCode.ValueTooLow
                            bReturn = False
                        Else
                            ' The text is passed through unrounded, so "12.4" with limits 12 and
                            ' 12 passes, and strOut is "12.4".
                            strOut = strValue
                            bReturn = True
                        End If
                    End If
                End If
            End If

        Else
            If Len(strValue) = 0 Then
                strOut = strNoData
                iErrCode = ValidationErrCode.NoValue
                bReturn = False
            Else
                If IsNumeric(strValue) = False Then
                    strOut = strNoData
                    bReturn = False
                    iErrCode = ValidationErrCode.NotNumeric
                Else
                    ' Math.Round rounds halves to the even neighbour here, so "12.5" tests as 12
                    ' and "13.5" as 14.
                    If Math.Round(CDbl(strValue)) < CInt(strMin) Then
                        strOut = strNoData
                        iErrCode = ValidationErrCode.ValueTooLow
                        bReturn = False
                    Else
                        If Math.Round(CDbl(strValue)) > CInt(strMax) Then
                            strOut = strNoData
                            iErrCode = ValidationErrCode.ValueTooLow
                            bReturn = False
                        Else
                            strOut = strValue
                            bReturn = True
                        End If
                    End If
                End If
            End If
        End If
        Return bReturn
    End Function


End Class
