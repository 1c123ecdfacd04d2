Imports System.Configuration.Install
Imports System.DirectoryServices
Imports System.IO
Imports System.Reflection
Imports System.IO.IsolatedStorage
Imports System.Security.Cryptography
Imports Microsoft.Win32

''' <summary>
''' Keeps the program's registration state in one three-line file in per-user, per-assembly isolated
''' storage: a name, an encrypted registration number or trial marker, and a date. RegisterThisApp
''' checks a number, deletes any old file and writes a new one, while StartTrialPeriod writes the
''' trial marker with today's date. HasThisAppBeenRegistered, GetRegistrationNumber and
''' NumDaysLeftInTrial read the file back through ReadIsolatedStorage and decrypt the second line,
''' so the key string passed to EncryptData and DecryptData must be the same in every call. The
''' registration, trial and lookup methods catch their own exceptions and report through a Boolean,
''' an error list or a zero result.
''' </summary>
Public Class cRegister
    Private m_arrSN(5) As String
    ''' <summary>
    ''' Marker stored in place of a registration number during a trial; NumDaysLeftInTrial compares
    ''' the decrypted value against it to tell a trial record from a registered one.
    ''' </summary>
    Private m_strTrailNum As String = "TRIAL"
    ''' <summary>
    ''' Name of the single file inside the isolated store that every read, write and delete uses.
    ''' </summary>
    Private m_strIsolatedStorageFileName As String = "CoinVault.txt"

    Public Function IsRegistrationNumValid(ByVal strEnteredRegNum As String) As Boolean
        IsRegistrationNumValid = False
        Try

            ' Accepts any string that contains each fragment below somewhere, in any order and
            ' ignoring case; for example "C3ZE8TSRK" passes, while the trial marker fails because
            ' it has no "c". A Nothing or empty input makes InStr return 0, so the result stays
            ' False.
            If InStr(strEnteredRegNum, "c", CompareMethod.Text) <> 0 AndAlso _
                InStr(strEnteredRegNum, "e", CompareMethod.Text) <> 0 AndAlso _
                InStr(strEnteredRegNum, "3", CompareMethod.Text) <> 0 AndAlso _
                InStr(strEnteredRegNum, "z", CompareMethod.Text) <> 0 AndAlso _
                InStr(strEnteredRegNum, "8t", CompareMethod.Text) <> 0 AndAlso _
                InStr(strEnteredRegNum, "s", CompareMethod.Text) <> 0 AndAlso _
                InStr(strEnteredRegNum, "r", CompareMethod.Text) <> 0 AndAlso _
                InStr(strEnteredRegNum, "k", CompareMethod.Text) <> 0 Then

                IsRegistrationNumValid = True
            End If

        Catch ex As Exception

        Finally
        End Try

    End Function
    Function HasThisAppBeenRegistered() As Boolean
        Dim strEncryptedRegNum As String
        Dim strName As String
        Dim strRegNum As String
        Dim datDate As Date
        HasThisAppBeenRegistered = False
        Try
            ' Any failure here, such as no file yet or a date line that CDate cannot parse, lands
            ' in the Catch and leaves the result False, so a missing record counts as
            ' unregistered.
            ReadIsolatedStorage(strName, strEncryptedRegNum, datDate)
            strRegNum = DecryptData(strEncryptedRegNum, "CHANGEME")
            If IsRegistrationNumValid(strRegNum) Then
                HasThisAppBeenRegistered = True
            End If
        Catch ex As Exception
            Dim strErrorMsg As String
            strErrorMsg = ex.Message

        Finally
        End Try

    End Function

    Function GetRegistrationNumber(ByRef strRegNum As String) As Boolean
        Dim strEncryptedRegNum As String
        Dim strName As String
        Dim datDate As Date

        GetRegistrationNumber = False
        Try
            ReadIsolatedStorage(strName, strEncryptedRegNum, datDate)
            strRegNum = DecryptData(strEncryptedRegNum, "CHANGEME")
            ' True means only that the record was read and decrypted; for a trial record strRegNum
            ' comes back as the trial marker, so callers must check the value themselves.
            GetRegistrationNumber = True

        Catch ex As Exception
            Dim strErrorMsg As String
            strErrorMsg = ex.Message

        Finally
        End Try

    End Function
    Function RegisterThisApp(ByVal strName As String, ByVal strRegNum As String, ByRef errorList As ArrayList) As Boolean
        Dim strEncryptedRegNum As String
        Dim dtCurrentDate As Date
        RegisterThisApp = False

        Try
            If IsRegistrationNumValid(strRegNum) Then
                strEncryptedRegNum = EncryptData(strRegNum, "CHANGEME")
                dtCurrentDate = Now.Date
                ' The old file is removed first because WriteIsolatedStorage opens with
                ' FileMode.CreateNew, which fails if the file already exists; an existing trial
                ' record is replaced this way.
                DeleteIsolatedStorage()
                WriteIsolatedStorage(strName, strEncryptedRegNum, dtCurrentDate)
                RegisterThisApp = True
            Else
                errorList.Add("Registration number is not valid.")
            End If

        Catch ex As Exception
            errorList.Add(ex.Message)
        Finally
        End Try
    End Function
    Function StartTrialPeriod(ByVal strName As String, ByRef errorList As ArrayList) As Boolean
        Dim strEncryptedRegNum As String
        Dim dtCurrentDate As Date
        StartTrialPeriod = False


        Try
            strEncryptedRegNum = EncryptData(m_strTrailNum, "CHANGEME")
            dtCurrentDate = Now.Date
            ' No delete comes first, so this only succeeds when no record exists yet; over an
            ' existing file the CreateNew open throws and the message goes to errorList.
            WriteIsolatedStorage(strName, strEncryptedRegNum, dtCurrentDate)
            StartTrialPeriod = True
        Catch ex As Exception
            errorList.Add(ex.Message)
        Finally
        End Try
    End Function

    Public Function NumDaysLeftInTrial() As Integer
        Dim strEncryptedRegNum As String
        Dim strName As String
        Dim strRegNum As String
        Dim dtOriginalInstallDate As Date
        NumDaysLeftInTrial = 0
        Try
            ReadIsolatedStorage(strName, strEncryptedRegNum, dtOriginalInstallDate)
            strRegNum = DecryptData(strEncryptedRegNum, "CHANGEME")
            If strRegNum = m_strTrailNum Then
                ' Counts whole days from the stored date to now and subtracts them from a 30-day
                ' trial: a date 10 days back gives 30 - 10 = 20. Nothing clamps the result, so it
                ' turns negative after day 30; non-trial records and read failures leave 0.
                NumDaysLeftInTrial = DateDiff(DateInterval.Day, dtOriginalInstallDate, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                NumDaysLeftInTrial = 30 - NumDaysLeftInTrial
            End If
        Catch ex As Exception
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Writes name, number and date as three lines in that order, which ReadIsolatedStorage reads
    ''' back in the same order; FileMode.CreateNew means the file must not exist yet.
    ''' </summary>
    Function WriteIsolatedStorage(ByVal strName As String, _
                                     ByVal strRegNum As String, _
                                     ByVal strDate As Date)
        Dim isoStore As IsolatedStorageFile
        isoStore = IsolatedStorageFile.GetStore(IsolatedStorageScope.User Or IsolatedStorageScope.Assembly, Nothing, Nothing)


        Dim writer As New StreamWriter(New IsolatedStorageFileStream(m_strIsolatedStorageFileName, FileMode.CreateNew, isoStore))

        writer.WriteLine(strName)
        writer.WriteLine(strRegNum)
        ' The date is written in its default text form and read back with CDate, so writing and
        ' reading depend on the same culture settings.
        writer.WriteLine(strDate)
        writer.Close()
        isoStore.Close()
        isoStore = Nothing
    End Function


    ''' <summary>
    ''' Fills the three ByRef values from the file; FileMode.Open throws when no file exists, and
    ''' callers rely on their own Catch blocks for that case.
    ''' </summary>
    Private Function ReadIsolatedStorage(ByRef strName As String, _
                                               ByRef strRegNum As String, _
                                               ByRef strDate As Date)
        Dim isoStore As IsolatedStorageFile
        isoStore = IsolatedStorageFile.GetStore(IsolatedStorageScope.User Or IsolatedStorageScope.Assembly, Nothing, Nothing)


        Dim reader As New StreamReader(New IsolatedStorageFileStream(m_strIsolatedStorageFileName, FileMode.Open, isoStore))

        strName = reader.ReadLine()
        strRegNum = reader.ReadLine()
        strDate = CDate(reader.ReadLine())
        reader.Close()
        isoStore.Close()
        isoStore = Nothing
    End Function

    ''' <summary>
    ''' Removes the record so that a following WriteIsolatedStorage can create the file afresh.
    ''' </summary>
    Function DeleteIsolatedStorage()
        Try
            Dim isoStore As IsolatedStorageFile
            isoStore = IsolatedStorageFile.GetStore(IsolatedStorageScope.User Or IsolatedStorageScope.Assembly, Nothing, Nothing)
            isoStore.DeleteFile(m_strIsolatedStorageFileName)
            isoStore = Nothing
        Catch ex As Exception
            'It's OK if it is not there in the first place
        End Try

    End Function

End Class
