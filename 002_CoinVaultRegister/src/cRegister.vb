' Keeps the application's registration or trial state in one small file in isolated storage scoped
' to the current user and this assembly. Registering checks the entered number against a fixed
' list, then encrypts it and stores it with the name and today's date; starting a trial stores an
' encrypted trial marker the same way. NumDaysLeftInTrial reads the file back and counts days only
' for the trial marker. Writes use CreateNew, so an existing file must be removed with
' DeleteIsolatedStorage before another write succeeds.
Option Explicit On 

Imports System.IO
Imports System.IO.IsolatedStorage

Public Class cRegister

    ''' <summary>
    ''' Upper bound 5 gives six slots; SetSN fills indexes 0 to 4.
    ''' </summary>
    Private m_arrSN(5) As String
    ''' <summary>
    ''' Stored encrypted in place of a registration number, so NumDaysLeftInTrial can tell a trial
    ''' from a registration after decrypting.
    ''' </summary>
    Private m_strTrailNum As String = "TRIAL"

    Public Sub SetSN()
        m_arrSN(0) = "8976524"
        m_arrSN(1) = "8026472"
        m_arrSN(2) = "9620293"
        m_arrSN(3) = "2203965"
        m_arrSN(4) = "1927383"
    End Sub

    ''' <summary>
    ''' Refills the list on each call, so no prior SetSN is needed; stops at the first exact match,
    ''' and any exception leaves the result False.
    ''' </summary>
    Public Function IsRegistrationNumValid(ByVal strEnteredRegNum As String) As Boolean
        Dim i As Integer
        Dim bolValidRegNum As Boolean = False

        Try

            SetSN()
            For i = 0 To m_arrSN.GetUpperBound(0)
                If strEnteredRegNum = m_arrSN(i) Then
                    bolValidRegNum = True
                    Exit For
                End If
            Next

        Catch e As System.Exception
        Finally
        End Try

        Return bolValidRegNum
    End Function

    ''' <summary>
    ''' Reads nothing and returns False on every call.
    ''' </summary>
    Public Function HasThisAppBeenRegistered() As Boolean

        Dim bolAppRegistered As Boolean = False

        bolAppRegistered = False

        Return bolAppRegistered

    End Function

    ''' <summary>
    ''' Returns True only when the number validated and the file was written; otherwise the reason
    ''' goes into errorList. An existing file, such as one from a trial, makes the write throw, and
    ''' that message is added instead.
    ''' </summary>
    Public Function RegisterThisApp(ByVal strName As String, ByVal strRegNum As String, ByRef errorList As System.Collections.ArrayList) As Boolean

        Dim sStart As Date
        Dim strEncryptedRegNum As String
        Dim bolWasAppRegistered As Boolean = False

        Try
            If Me.IsRegistrationNumValid(strRegNum) = True Then
                ' The same key string is used wherever the stored number is encrypted or
                ' decrypted, so NumDaysLeftInTrial can compare what was written.
                strEncryptedRegNum = EncryptData(strRegNum, "&%#@?,:*")
                sStart = Now.Date()
                WriteIsolatedStorage(strName, strEncryptedRegNum, sStart)
                bolWasAppRegistered = True
            Else
                errorList.Add("Registration number is not valid.")
            End If

        Catch e As System.Exception
            errorList.Add(e.Message)
        Finally
        End Try

        Return bolWasAppRegistered

    End Function

    Public Function StartTrialPeriod(ByVal strName As String, ByRef errorList As System.Collections.ArrayList) As Boolean
        Dim sStart As Date
        Dim strEncryptedRegNum As String
        Dim bolWasAppTrialStarted As Boolean = False

        Try
            strEncryptedRegNum = EncryptData(m_strTrailNum, "&%#@?,:*")
            sStart = Now.Date()
            WriteIsolatedStorage(strName, strEncryptedRegNum, sStart)
            bolWasAppTrialStarted = True

        Catch e As System.Exception
            errorList.Add(e.Message)
        Finally
        End Try

        Return bolWasAppTrialStarted
    End Function

    ''' <summary>
    ''' Returns 0 when the file is missing or unreadable, since the exception is swallowed, and when
    ''' the stored number is not the trial marker. A trial started 12 days ago gives 30 - 12 = 18;
    ''' after 35 days the result is -5.
    ''' </summary>
    Public Function NumDaysLeftInTrial() As Integer
        Dim startDate As Date
        Dim strEncryptedRegNum As String
        Dim strName As String
        Dim strDecryptedRegNum As String
        Dim numUsedDays, iDays As Integer

        iDays = 0

        Try
            'Get the registration info
            Call ReadIsolatedStorage(strName, strEncryptedRegNum, startDate)
            strDecryptedRegNum = DecryptData(strEncryptedRegNum, "&%#@?,:*")
            'Only get the number of days left if this is the trial version
            If strDecryptedRegNum = m_strTrailNum Then
                ' Counts day boundaries crossed since the stored midnight, so the value grows by
                ' one at each midnight.
                numUsedDays = CType(DateDiff(DateInterval.Day, startDate, Now()), Integer)
                iDays = 30 - numUsedDays
            End If

        Catch e As System.Exception
        Finally
        End Try

        Return iDays

    End Function

    ''' <summary>
    ''' Writes three lines in the order ReadIsolatedStorage reads them: name, encrypted number,
    ''' date.
    ''' </summary>
    Public Function WriteIsolatedStorage(ByVal strName As String, ByVal strRegNum As String, ByVal strDate As Date)
        Dim MyIsolatedStorage As IsolatedStorageFile
        Dim objStorage As Object
        Dim myISFileWriter As StreamWriter

        'Get the application's isolated storage

        MyIsolatedStorage = IsolatedStorageFile.GetStore( _
            IsolatedStorageScope.User Or IsolatedStorageScope.Assembly, Nothing, Nothing)

        'Create a write-only file in the application's 
        'isolated storage

        myISFileWriter = New StreamWriter(New _
            IsolatedStorageFileStream("CoinVault.txt", _
            FileMode.CreateNew, MyIsolatedStorage))
        myISFileWriter.WriteLine(strName)
        myISFileWriter.WriteLine(strRegNum)
        ' The date is written as current-culture text and parsed back with CType under the current
        ' culture, so both calls need the same culture settings.
        myISFileWriter.WriteLine(strDate)
        myISFileWriter.Close()
        MyIsolatedStorage.Close()
        MyIsolatedStorage = Nothing

        WriteIsolatedStorage = objStorage
    End Function

    ''' <summary>
    ''' FileMode.Open throws if the file is absent; callers handle that in their own Try blocks.
    ''' </summary>
    Private Function ReadIsolatedStorage( _
        ByRef strName As String, _
        ByRef strRegNum As String, _
        ByRef strDate As Date)

        Dim myISFile As IsolatedStorageFile
        Dim myISFileReader As StreamReader

        'Get the application's isolated storage

        myISFile = IsolatedStorageFile.GetStore( _
                IsolatedStorageScope.User Or IsolatedStorageScope.Assembly, Nothing, Nothing)

        myISFileReader = New StreamReader( _
        New IsolatedStorageFileStream( _
        "CoinVault.txt", FileMode.Open, myISFile))
        strName = myISFileReader.ReadLine
        strRegNum = myISFileReader.ReadLine
        strDate = CType(myISFileReader.ReadLine, Date)

        myISFileReader.Close()
        myISFile.Close()

        myISFile = Nothing
    End Function

    ''' <summary>
    ''' Any failure, including a missing file, is ignored, so it can run before a fresh write.
    ''' </summary>
    Public Function DeleteIsolatedStorage()
        Dim theFile As IsolatedStorageFile
        Dim objStorage As Object

        Try

            'Get the application's isolated storage

            theFile = IsolatedStorageFile.GetStore( _
                            IsolatedStorageScope.User Or IsolatedStorageScope.Assembly, Nothing, Nothing)
            theFile.DeleteFile("CoinVault.txt")
            theFile = Nothing
        Catch e As Exception
        End Try

        DeleteIsolatedStorage = objStorage
    End Function

End Class
