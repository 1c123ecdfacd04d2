' Builds and seeds the application's SQL Server database during setup and drops it during removal,
' as an installer class run by the .NET installation framework. The base Install calls
' OnAfterInstall, which reads computername, username and password from the install context, fills
' the two connection-string fields, passes the settings to CreateDBSettingsInRegistry and then
' runs CreateDBandTables. After that, Install starts a trial through cRegister when the app is not
' yet registered. Every seeding helper opens its own connection from m_strConnectStringCoinVault,
' so the fields must be set before CreateDBandTables runs. Uninstall drops the database named by
' cSQLAccess, deletes the isolated-storage file and calls ClearCoinVaultFromRegistry; Commit,
' Rollback and the commit events add only event-log entries to their base behavior.
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.IO
Imports System.IO.IsolatedStorage

''' <summary>
''' The RunInstaller(True) attribute is what makes InstallUtil and setup custom actions create this
''' class and call its Install, Commit, Rollback and Uninstall overrides.
''' </summary>
<RunInstaller(True)> Public Class cInstaller
    Inherits Installer

    ''' <summary>
    ''' Set only inside Install, where it is created, used for one log message and set back to
    ''' Nothing, so it is Nothing at every other point.
    ''' </summary>
    Public myInstallContext As InstallContext
    ''' <summary>
    ''' Both connection strings stay empty until OnAfterInstall builds them. The CoinVault string
    ''' names the new database and is the one every seeding helper opens. The master string names no
    ''' database and relies on ExecuteSQL switching to master after opening.
    ''' </summary>
    Dim m_strConnectStringCoinVault As String = ""
    Dim m_strConnectStringMaster As String = ""
    ''' <summary>
    ''' Spliced directly into the drop and create statements and into the CoinVault connection
    ''' string, so all three refer to the same database through this one value.
    ''' </summary>
    Dim m_strDBName As String = "CoinVault"
    ''' <summary>
    ''' Name of the embedded table-creation script that GetSQL loads from this assembly.
    ''' </summary>
    Dim m_strDBCreateFile As String = "CreateCoinVaultDB.sql"


    Public Sub New()
        ' The handlers are attached in the constructor so they are in place before the framework
        ' calls Commit; both events are raised from inside the base Commit.
        MyBase.New()
        ' Binds the Committed Event of the Installer to an Event Handler
        AddHandler Me.Committed, AddressOf MyInstaller_Committed
        ' Binds the Committing Event of the Installer to an Event Handler
        AddHandler Me.Committing, AddressOf MyInstaller_Committing
    End Sub

    Private Sub MyInstaller_Committing(ByVal sender As Object, ByVal e As InstallEventArgs)
        ' if you need a MessageBox.Show use a c:\command.com or c:\cmd.exe /k to display the MessageBox. Otherwise the Messagebox will not pop up
        Console.WriteLine("")
        Console.WriteLine("Committing Event occured.")
        Console.WriteLine("")

        Try
            ' WriteEntry writes to the Application log under this source; if the source is not yet
            ' registered, EventLog registers it first, which needs administrative rights. Only
            ' InstallException is caught, so other exception types leave the handler unchanged.
            Dim myLog As EventLog = New EventLog
            myLog.Source = "Coin Vault"
            myLog.WriteEntry("Executing Committing Event", EventLogEntryType.Information)
            myLog = Nothing
        Catch objException As InstallException
            Throw New InstallException(objException.Message)
        End Try

    End Sub

    Private Sub MyInstaller_Committed(ByVal sender As Object, ByVal e As InstallEventArgs)
        ' Just add your Code here which should run after the Install was committed
        Console.WriteLine("")
        Console.WriteLine("Committed Event occured.")
        Console.WriteLine("")

        ' There is no Try block here, so an event-log failure leaves this handler directly.
        Dim myLog As EventLog = New EventLog
        myLog.Source = "Coin Vault"
        myLog.WriteEntry("Executing Committed Event", EventLogEntryType.Information)
        myLog = Nothing
    End Sub

    ''' <summary>
    ''' The empty override replaces the base behavior, so the BeforeInstall event is not raised when
    ''' the base Install calls OnBeforeInstall.
    ''' </summary>
    Protected Overrides Sub OnBeforeInstall(ByVal savedState As System.Collections.IDictionary)
    End Sub

    Public Overrides Sub Install(ByVal savedState As System.Collections.IDictionary)
        ' The base Install calls OnBeforeInstall, installs any child installers and then calls
        ' OnAfterInstall, so the database is already created and seeded by the time the steps
        ' below run.
        MyBase.Install(savedState)

        Try
            Dim myLog As EventLog = New EventLog
            myLog.Source = "Coin Vault"
            myLog.WriteEntry("Executing Install Method", EventLogEntryType.Information)
            myLog = Nothing

            ' A context built with the parameterless constructor has no log file path, so this
            ' message goes to the console and not to the running installation's log file.
            myInstallContext = New InstallContext()
            myInstallContext.LogMessage("in install method")
            myInstallContext = Nothing

            ' Register Coin Vault 
            Dim objRegister As New cRegister
            ' An empty list is passed to StartTrialPeriod. The trial starts only when
            ' HasThisAppBeenRegistered returns False, so reinstalling over an existing
            ' registration leaves it as it is.
            Dim arr As New ArrayList
            If Not objRegister.HasThisAppBeenRegistered() Then
                objRegister.StartTrialPeriod("collector", arr)
            End If
            objRegister = Nothing

        Catch objException As InstallException
            Throw New InstallException(objException.Message)
        End Try


    End Sub

    Public Overrides Sub Commit(ByVal savedState As System.Collections.IDictionary)
        ' The base Commit raises Committing, commits child installers and raises Committed, so
        ' both handler entries are logged before the Commit Method entry below.
        MyBase.Commit(savedState)
        Try
            Dim myLog As EventLog = New EventLog
            myLog.Source = "Coin Vault"
            myLog.WriteEntry("Executing Commit Method", EventLogEntryType.Information)
            myLog = Nothing
        Catch objException As InstallException
            Throw New InstallException(objException.Message)
        End Try

    End Sub

    Public Overrides Sub Rollback(ByVal savedState As System.Collections.IDictionary)
        ' Apart from the base rollback, only one event-log entry is written here.
        MyBase.Rollback(savedState)
        Dim myLog As EventLog = New EventLog
        myLog.Source = "Coin Vault"
        myLog.WriteEntry("Executing Rollback Method", EventLogEntryType.Information)
        myLog = Nothing
    End Sub

    ' The Main method will not get executed if you use this class with the InstallUtil.
    ' It is more for debugging purposes if you want to run/debug this class directly

    Public Shared Sub Main()
        ' Prints usage and writes one event-log entry; no installation work is done.
        Console.WriteLine("Usage : installutil.exe Installer.exe ")
        Dim myLog As EventLog = New EventLog
        myLog.Source = "Coin Vault"
        myLog.WriteEntry("Running Installer", EventLogEntryType.Information)
        myLog = Nothing

    End Sub

    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
        ' The base Uninstall raises BeforeUninstall, uninstalls child installers and then calls
        ' OnAfterUninstall, so that method's log entry is written before the database is dropped
        ' below.
        MyBase.Uninstall(savedState)

        Try

            ' GET THE DB CONNECT INFO
            Dim oSQLAccess As New cSQLAccess
            ' SetDBConnectionString fills the DBName and ConnectionString that the drop uses; the
            ' connection fields of this class are filled only by OnAfterInstall.
            oSQLAccess.SetDBConnectionString()
            ' The name is bracket-quoted with each ] doubled, so a name a]b becomes [a]]b].
            ' ExecuteSQL switches to master first because a database cannot be dropped by a
            ' session that is using it. A failure here is shown in a message box and the uninstall
            ' continues.
            ExecuteSQL("master", "drop database [" & Replace(oSQLAccess.DBName, "]", "]]") & "]", oSQLAccess.ConnectionString)
            oSQLAccess = Nothing

        Catch objException As Exception
            ' A server that cannot be reached fails with a SqlException, not an InstallException.
            MsgBox("An error was encountered as CoinVault was trying to remove the CoinVault database. The Uninstall will continue. [" & objException.Message & "]")
        End Try

        ' Runs whether or not the drop succeeded. An error from DeleteIsolatedStorage arrives as
        ' InstallException and stops the uninstall before ClearCoinVaultFromRegistry runs.
        DeleteIsolatedStorage()

        ClearCoinVaultFromRegistry()

    End Sub

    Protected Overrides Sub OnAfterInstall(ByVal savedState As IDictionary)
        ' runs after everything else: child first, then parent.
        Dim myLog As EventLog
        Try
            Dim strComputerName, strUsername, strPassword As String
            strComputerName = ""
            strUsername = ""
            strPassword = ""
            ' Context.Parameters holds the name=value pairs passed on the installutil command line
            ' or in custom action data; a key that was not passed yields Nothing.
            strComputerName = Context.Parameters.Item("computername")
            strUsername = Context.Parameters.Item("username")
            ' An empty user name falls back to sa, the built-in SQL Server administrator login.
            If strUsername.Length = 0 Then
                strUsername = "sa"
            End If
            strPassword = Context.Parameters.Item("password")
            ' The values are joined as given, so none may contain a semicolon. With computername
            ' SRV, an empty username and password pw, this gives
            ' DATABASE=CoinVault;SERVER=SRV;UID=sa;PWD=pw; and the master string is the same
            ' without the DATABASE part.
            m_strConnectStringCoinVault = "DATABASE=" & m_strDBName & ";SERVER=" & strComputerName & ";UID=" & strUsername & ";PWD=" & strPassword & ";"
            m_strConnectStringMaster = "SERVER=" & strComputerName & ";UID=" & strUsername & ";PWD=" & strPassword & ";"
            ' The settings are handed over before the database is built, so they are stored even
            ' if CreateDBandTables then fails.
            CreateDBSettingsInRegistry(strComputerName, m_strDBName, strUsername, strPassword)
            ' Needs both connection-string fields set above. Its failures arrive as
            ' InstallException and are rethrown with the same message, which fails the
            ' installation.
            CreateDBandTables()
        Catch objException As System.Configuration.Install.InstallException
            Throw New InstallException(objException.Message)
        Finally
            myLog = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Called from the base Uninstall, so it runs before the database drop in Uninstall.
    ''' </summary>
    Protected Overrides Sub OnAfterUninstall(ByVal savedState As IDictionary)
        ' runs after everything else: child first, then parent.
        Try
            Dim myLog As EventLog = New EventLog
            myLog.Source = "Coin Vault"
            myLog.WriteEntry("Executing OnAfterUninstall Method", EventLogEntryType.Information)
            myLog = Nothing
        Catch objException As InstallException
            Throw New InstallException(objException.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the file has content; an empty file leaves strFileData as an empty
    ''' string and returns False. The file is opened read-only with read sharing, and any error is
    ''' rethrown.
    ''' </summary>
    Private Function ReadFile(ByVal strFullPath As String, ByRef strFileData As String) As Boolean
        Dim fs As System.IO.FileStream
        Dim m_Stream As System.IO.StreamReader
        Dim bResult As Boolean = False

        Try
            fs = New System.IO.FileStream(strFullPath, System.IO.FileMode.Open, _
                System.IO.FileAccess.Read, System.IO.FileShare.Read)
            m_Stream = New System.IO.StreamReader(fs)
            m_Stream.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
            m_Stream.BaseStream.Position = 0

            strFileData = m_Stream.ReadToEnd()

            m_Stream.Close()
            m_Stream = Nothing

            fs.Close()
            fs = Nothing

            If strFileData.Length > 0 Then
                bResult = True
            End If
        Catch ex As Exception
            Throw ex
        Finally
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' FileMode.Create replaces an existing file or creates a new one, and FileShare.None blocks
    ''' other openers until it is closed. Any error is rethrown, so whenever the function returns,
    ''' it returns True.
    ''' </summary>
    Private Function WriteFile(ByVal strFullPath As String, ByVal strFileData As String) As Boolean
        Dim fs As System.IO.FileStream
        Dim bResult As Boolean = False

        Try
            fs = New System.IO.FileStream(strFullPath, System.IO.FileMode.Create, _
                System.IO.FileAccess.Write, System.IO.FileShare.None)
            Dim m_Stream As System.IO.StreamWriter
            m_Stream = New System.IO.StreamWriter(fs)
            m_Stream.Write(strFileData)
            m_Stream.Flush()
            m_Stream.Close()
            m_Stream = Nothing

            fs.Close()
            fs = Nothing
            bResult = True
        Catch ex As Exception
            Throw ex
        Finally
        End Try

        Return bResult
    End Function

    Public Function WriteIsolatedStorage(ByVal strData As String)
        ' The store is scoped to the current user and this assembly, so CoinVault.txt is seen only
        ' by this assembly running as the same user.
        Dim store As IsolatedStorageFile = IsolatedStorageFile.GetStore(IsolatedStorageScope.User Or IsolatedStorageScope.Assembly, Nothing, Nothing)

        ' FileMode.CreateNew throws if CoinVault.txt already exists, so a second write fails until
        ' DeleteIsolatedStorage has removed the file.
        Dim writer As New StreamWriter(New IsolatedStorageFileStream("CoinVault.txt", FileMode.CreateNew, store))
        writer.WriteLine(strData)
        writer.Close()
        store.Close()
        store = Nothing
    End Function

    Public Function DeleteIsolatedStorage()
        Dim store As IsolatedStorageFile
        Try
            ' Opens the same user-and-assembly store as WriteIsolatedStorage, so it finds the file
            ' that method wrote for the same user.
            store = IsolatedStorageFile.GetStore(IsolatedStorageScope.User Or IsolatedStorageScope.Assembly, Nothing, Nothing)
            ' DeleteFile throws when the file is absent, so a file that was never written is left
            ' alone.
            If store.GetFileNames("CoinVault.txt").Length > 0 Then store.DeleteFile("CoinVault.txt")
            store = Nothing

        Catch ex As Exception
            ' Wrapping the error as InstallException makes any store failure abort the uninstall
            ' in progress.
            Throw New InstallException(ex.Message)
        End Try
    End Function

    Private Function GetSQL(ByVal strName As String) As String
        Dim strResult As String
        Dim strResourceName As String
        Try
            Dim objAssem As Assembly = Assembly.GetExecutingAssembly()
            ' The name is the assembly's simple name plus a dot plus the file name, so an assembly
            ' named Setup looks for Setup.CreateCoinVaultDB.sql; the script must be embedded under
            ' exactly that name.
            strResourceName = objAssem.GetName().Name() & "." & strName
            ' Resource names are case sensitive.
            Dim objStream As Stream = objAssem.GetManifestResourceStream(strResourceName)
            ' When no resource matches, GetManifestResourceStream returns Nothing and the
            ' StreamReader constructor throws; the catch below turns that into an InstallException
            ' naming the resource that was looked for.
            Dim objStreamReader As New StreamReader(objStream)
            strResult = objStreamReader.ReadToEnd()
        Catch ex As Exception
            Dim strError As String
            strError = "Error retrieving Coin Vault database script [" & _
                strResourceName & "]: [" & _
                ex.Message & "]"
            Throw New InstallException(strError)
        Finally
        End Try

        Return strResult
    End Function

    Private Function ExecuteSQL(ByVal strDBName As String, _
        ByVal strSQLText As String, _
        ByVal strConnectString As String)
        ' Each call opens a new connection and runs the whole text as one batch.
        Dim objSQLConnection As SqlConnection = Nothing
        Dim objSQLCommand As SqlCommand

        objSQLConnection = New SqlConnection(strConnectString)
        objSQLCommand = New SqlCommand(strSQLText, objSQLConnection)

        objSQLCommand.Connection.Open()
        ' Switching after opening lets the master string, which names no database, run statements
        ' in master, while the CoinVault string runs the table script in the new database.
        objSQLCommand.Connection.ChangeDatabase(strDBName)

        Try
            ' The text goes to the server as a single batch, so the script must not contain GO
            ' separators, which SqlCommand does not process.
            objSQLCommand.ExecuteNonQuery()
        Catch ex As Exception
            Dim strError As String
            strError = "Error creating Coin Vault database: [" & _
                ex.Message & "]"
            ' Only a failing statement is wrapped here, with the Finally closing the connection;
            ' errors from Open or ChangeDatabase leave the function unchanged.
            Throw New InstallException(strError)
        Finally
            objSQLCommand.Connection.Close()
            objSQLCommand = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Steps run in a fixed order: drop any old database, create it empty, run the embedded script
    ''' in it, then seed lookups, categories and the first user; each step needs the one before.
    ''' Failures are wrapped again, so a failing statement yields nested text such as Error creating
    ''' Coin Vault database: [Error creating Coin Vault database: [...]].
    ''' </summary>
    Protected Sub CreateDBandTables()
        Try
            ' DROP THE DATABASE
            Dim strSQLText As String
            strSQLText = "IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N':1') DROP DATABASE [:1]"
            ' Both :1 placeholders are replaced, giving ... WHERE name = N'CoinVault') DROP
            ' DATABASE [CoinVault]. Dropping first means a reinstall starts from an empty database
            ' and earlier data is gone.
            strSQLText = Replace(strSQLText, ":1", m_strDBName)
            ' The drop and the create both run from master; the table script then runs through the
            ' CoinVault string once the database exists.
            ExecuteSQL("master", strSQLText, m_strConnectStringMaster)

            ' CREATE THE DATABSE
            ExecuteSQL("master", "CREATE DATABASE " & m_strDBName, m_strConnectStringMaster)

            ' CREATE THE TABLES
            ExecuteSQL(m_strDBName, GetSQL(m_strDBCreateFile), m_strConnectStringCoinVault)

            ' Seeding connects with the CoinVault string, so it writes into the database just
            ' created, whose tables the script must already have made.
            PopulateLookupTable()
            PopulateCategoryTable()
            InsertIntoUsersTable()

        Catch ex As Exception
            Dim strError As String
            strError = "Error creating Coin Vault database: [" & _
                ex.Message & "]"
            Throw New InstallException(strError)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Each call adds one row: a code naming the list, display text, a value kept as a string, a
    ''' sort order and notes. In every row the sort order is the value minus one; for example, Fine
    ''' has value 4 and sort order 3. Rows are inserted without checking for existing ones, which
    ''' relies on the freshly created table.
    ''' </summary>
    Private Sub PopulateLookupTable()
        ' Category Types 
        InsertIntoLookupTable("CATEGORYTYPE", "Coins", "1", 0, "")

        'CoinCondition
        InsertIntoLookupTable("COINCONDITION", "Fair", "1", 0, "")
        InsertIntoLookupTable("COINCONDITION", "Good", "2", 1, "")
        InsertIntoLookupTable("COINCONDITION", "Very Good", "3", 2, "")
        InsertIntoLookupTable("COINCONDITION", "Fine", "4", 3, "")
        InsertIntoLookupTable("COINCONDITION", "Very Fine", "5", 4, "")
        InsertIntoLookupTable("COINCONDITION", "Extremely Fine", "6", 5, "")
        InsertIntoLookupTable("COINCONDITION", "Uncirculated", "7", 6, "")
        InsertIntoLookupTable("COINCONDITION", "Proof", "8", 7, "")
        InsertIntoLookupTable("COINCONDITION", "Unknown", "9", 8, "")
        InsertIntoLookupTable("COINCONDITION", "About Uncirculated (AU)", "10", 9, "")
        InsertIntoLookupTable("COINCONDITION", "Mint State - MS64", "11", 10, "")

        'QtyType
        InsertIntoLookupTable("QTYTYPE", "Coin", "1", 0, "")
        InsertIntoLookupTable("QTYTYPE", "100-Coin Bag", "2", 1, "")
        InsertIntoLookupTable("QTYTYPE", "25-Coin Roll", "3", 2, "")
        InsertIntoLookupTable("QTYTYPE", "5-Coin Plastic Case ", "4", 3, "")
        InsertIntoLookupTable("QTYTYPE", "5-Coin Set in Cellophane", "5", 4, "")
        InsertIntoLookupTable("QTYTYPE", "2 5-Coin Plastic Cases", "6", 5, "")
        InsertIntoLookupTable("QTYTYPE", "2 5-Coin Sets in Cellophane", "7", 6, "")
        InsertIntoLookupTable("QTYTYPE", "1-Coin Plastic Case", "8", 7, "")

        'Based On
        InsertIntoLookupTable("BASEDON", "Guess", "1", 0, "")
        InsertIntoLookupTable("BASEDON", "Don't Know", "2", 1, "")
        InsertIntoLookupTable("BASEDON", "Purchase", "3", 2, "")

        'Location
        InsertIntoLookupTable("LOCATION", "Not Specified", "1", 0, "")
        InsertIntoLookupTable("LOCATION", "Whitman Lincoln Cents 1909-1940", "2", 1, "")
        InsertIntoLookupTable("LOCATION", "Whitman Jefferson Nickels 1938 - 1964", "3", 2, "")
        InsertIntoLookupTable("LOCATION", "Whitman Washington Quarters 1932 - 1964", "4", 3, "")
        InsertIntoLookupTable("LOCATION", "Whitman Mercury Dimes 1916 - 1945", "5", 4, "")
        InsertIntoLookupTable("LOCATION", "Whitman Franklin Halves 1948 - 1963", "6", 5, "")
        InsertIntoLookupTable("LOCATION", "Whitman Liberty Head Halves 1907 - 1915", "7", 6, "")
        InsertIntoLookupTable("LOCATION", "Whitman JFK Halves 1964 - ", "8", 7, "notes 1")
        InsertIntoLookupTable("LOCATION", "Whitman Liberty Walking Halves 1941 - 1947", "9", 8, "")
        InsertIntoLookupTable("LOCATION", "Whitman Peace Dollars 1921 - 1935", "10", 9, "")
        InsertIntoLookupTable("LOCATION", "Whitman US Silver Eagles 1986 - ", "11", 10, "")
        InsertIntoLookupTable("LOCATION", "Whitman Roosevelt Dimes 1946 - ", "12", 11, "")
        InsertIntoLookupTable("LOCATION", "Whitman Liberty Standing Quarters 1916 - 1930", "13", 12, "")
        InsertIntoLookupTable("LOCATION", "Whitman Washington Quarters 1965 -", "14", 13, "")
        InsertIntoLookupTable("LOCATION", "Whitman Washington Quarters 1991 -", "15", 14, "")
        InsertIntoLookupTable("LOCATION", "Whitman Lincoln Cents 1941 - 19xx", "17", 16, "")
        InsertIntoLookupTable("LOCATION", "Whitman Eisenhower Dollars 1971 - 1978", "18", 17, "")
        InsertIntoLookupTable("LOCATION", "Whitman Jefferson Nickels 1965 -", "19", 18, "")
        InsertIntoLookupTable("LOCATION", "Whitman Anthony Dollars 1979 - 1981", "20", 19, "")
        InsertIntoLookupTable("LOCATION", "Whitman Sacagawea Dollars 2000 -", "21", 20, "")
        InsertIntoLookupTable("LOCATION", "Whitman Liberty Head Quarters 1892 - 1916", "22", 21, "")
        InsertIntoLookupTable("LOCATION", "Whitman Liberty Walking Half Dollars 1916-1947", "23", 22, "")
        InsertIntoLookupTable("LOCATION", "Whitman Roosevelt Dimes 19xx - 200x", "37", 36, "")
        InsertIntoLookupTable("LOCATION", "Whitman Lincoln Cents 19xx- 200x", "38", 37, "")
        InsertIntoLookupTable("LOCATION", "Whitman Morgan Dollars 1878 - 1886", "39", 38, "")
        InsertIntoLookupTable("LOCATION", "Whitman Morgan Dollars 1887 - 1896", "40", 39, "")
        InsertIntoLookupTable("LOCATION", "Whitman Morgan Dollars 1897 - 1921", "41", 40, "")

        ' These two rows are inserted last but carry sort orders 15 and 23, so ordering by
        ' SortOrder places them between 14 and 16 and between 22 and 36.
        InsertIntoLookupTable("LOCATION", "Dansco Kennedy Half Dollars 1964 - 2007", "16", 15, "")
        InsertIntoLookupTable("LOCATION", "Dansco Washing. Quarters Statehood 1999-2008", "24", 23, "")

        'Pricing
        InsertIntoLookupTable("PRICING", "Per Unit", "1", 0, "")

        'Vendor
        InsertIntoLookupTable("VENDOR", "US Mint", "1", 0, "")
        InsertIntoLookupTable("VENDOR", "Coin Dealer", "2", 1, "")

    End Sub

    ''' <summary>
    ''' Opens its own connection through cSQLAccess for each row and closes it after the insert; an
    ''' insert error propagates to CreateDBandTables, which wraps it.
    ''' </summary>
    Private Function InsertIntoLookupTable( _
        ByVal strLookupCode As String, _
        ByVal strLookupName As String, _
        ByVal strLookupValue As String, _
        ByVal iSortOrder As Integer, _
        ByVal strNotes As String)
        Dim objSQLConnection As SqlConnection
        Dim objSQLCommand As SqlCommand
        Dim objParam As SqlParameter
        Dim strSQLText As String
        Dim objAccess As cSQLAccess = Nothing

        strSQLText = "insert into dbo.Lookup (LookupCode,LookupName,LookupValue,SortOrder,Notes)" & _
        " values (@LookupCode,@LookupName,@LookupValue,@SortOrder,@Notes)"

        ' GET THE DB CONNECT INFO
        objAccess = New cSQLAccess(m_strConnectStringCoinVault)
        objSQLConnection = objAccess.ConnectAndOpen()
        objSQLCommand = New SqlCommand(strSQLText, objSQLConnection)

        ' ADD PARAMETERS
        objParam = New SqlParameter("@LookupCode", SqlDbType.VarChar, 50)
        objSQLCommand.Parameters.Add(objParam)
        objSQLCommand.Parameters("@LookupCode").Value = strLookupCode

        objParam = New SqlParameter("@LookupName", SqlDbType.VarChar, 50)
        objSQLCommand.Parameters.Add(objParam)
        objSQLCommand.Parameters("@LookupName").Value = strLookupName

        objParam = New SqlParameter("@LookupValue", SqlDbType.VarChar, 10)
        objSQLCommand.Parameters.Add(objParam)
        objSQLCommand.Parameters("@LookupValue").Value = strLookupValue

        objParam = New SqlParameter("@SortOrder", SqlDbType.Int, 4)
        objSQLCommand.Parameters.Add(objParam)
        objSQLCommand.Parameters("@SortOrder").Value = iSortOrder

        objParam = New SqlParameter("@Notes", SqlDbType.VarChar, 200)
        objSQLCommand.Parameters.Add(objParam)
        objSQLCommand.Parameters("@Notes").Value = strNotes

        ' RUN THE SQL
        objSQLCommand.CommandText = strSQLText
        objSQLCommand.Connection = objSQLConnection
        objSQLCommand.ExecuteNonQuery()

        objSQLConnection.Close()
        objParam = Nothing
    End Function

    Private Sub PopulateCategoryTable()
        ' Ids are given explicitly and a parent id of 0 marks a top-level category. Every parent
        ' is inserted before its children; for example, Dimes (4) comes before Mercury (12). Ids
        ' 3, 29 and 33 are not used.
        InsertIntoCategoryTable(1, 0, "Quarters", "Quarters")
        InsertIntoCategoryTable(2, 1, "Quarters - Liberty (1892 - 1916)", "Liberty (1892 - 1916)")
        InsertIntoCategoryTable(4, 0, "Dimes", "Dimes")
        InsertIntoCategoryTable(5, 0, "Nickels", "nickels")
        InsertIntoCategoryTable(6, 0, "Half-Dollars", "Half-Dollars")
        InsertIntoCategoryTable(7, 0, "Proof Sets", "proof sets")
        InsertIntoCategoryTable(8, 1, "Quarters - Liberty Standing (1916 - 1930)", "Liberty Standing (1916 - 1930)")
        InsertIntoCategoryTable(9, 1, "Quarters - Washington (1932 - date)", "Washington (1932 - date)")
        InsertIntoCategoryTable(10, 1, "Quarters - Statehood", "Statehood")
        InsertIntoCategoryTable(11, 4, "Dimes - Liberty (1892 - 1916)", "Liberty (1892 - 1916)")
        InsertIntoCategoryTable(12, 4, "Dimes - Mercury (1916 - 1945)", "Mercury (1916 - 1945)")
        InsertIntoCategoryTable(13, 4, "Dimes - Roosevelt (1946 - date)", "Roosevelt (1946 - date)")
        InsertIntoCategoryTable(14, 5, "Nickels - Liberty (1883 - 1912)", "Liberty (1883 - 1912)")
        InsertIntoCategoryTable(15, 5, "Nickels - Buffalo (1913 - 1938)", "Buffalo (1913 - 1938)")
        InsertIntoCategoryTable(16, 5, "Nickels - Jefferson (1938 - date)", "Jefferson (1938 - date)")
        InsertIntoCategoryTable(17, 6, "Halves - Barber (1892 - 1915)", "Barber (1892 - 1915)")
        InsertIntoCategoryTable(18, 6, "Halves - Liberty Walking (1916 - 1947)", "Liberty Walking (1916 - 1947)")
        InsertIntoCategoryTable(19, 6, "Halves - Franklin (1948 - date)", "Franklin (1948 - date)")
        InsertIntoCategoryTable(20, 0, "Dollars (Coin)", "Dollars (Coin)")
        InsertIntoCategoryTable(21, 20, "Dollar - Morgan (1878 - 1921)", "Morgan (1878 - 1921)")
        InsertIntoCategoryTable(22, 20, "Dollar - Peace (1921 - 1935)", "Peace (1921 - 1935)")
        InsertIntoCategoryTable(23, 20, "Dollar - Anthony", "Anthony")
        InsertIntoCategoryTable(24, 20, "Dollar - Sacagawea", "Sacagawea")
        InsertIntoCategoryTable(25, 0, "Cents", "Cents")
        InsertIntoCategoryTable(26, 25, "Cents - Large (1793 - 1857)", "Large (1793 - 1857)")
        InsertIntoCategoryTable(27, 25, "Cents - Indian (1856 - 1909)", "Indian (1856 - 1909)")
        InsertIntoCategoryTable(28, 25, "Cents - Lincoln (1909 - 1958)", "Lincoln (1909 - 1958)")
        InsertIntoCategoryTable(30, 20, "Dollars - Silver Eagles (1986 - date)", "Dollars - Silver Eagles (1986 - date)")
        InsertIntoCategoryTable(31, 6, "Halves - Liberty Head (1907 - 1915)", "Halves - Liberty Head (1907 - 1915)")
        InsertIntoCategoryTable(32, 6, "Halves - JFK (1964 - date)", "Halves - JFK (1964 - date)")
        InsertIntoCategoryTable(34, 25, "Cents - Lincoln Memorial (1959 - date)", "Cents - Lincoln Memorial (1959 - date)")
        InsertIntoCategoryTable(35, 20, "Dollars - Eisenhower (1971 - 1978)", "Dollars - Eisenhower (1971 - 1978)")
        InsertIntoCategoryTable(36, 7, "Proof Set - Silver", "Proof Set - Silver")
        InsertIntoCategoryTable(37, 7, "Proof Set - US Mint Proof Set", "Proof Set - Proof Set")
        InsertIntoCategoryTable(38, 0, "Uncirculated Sets", "Uncirculated Sets")
        InsertIntoCategoryTable(39, 7, "Proof Set - 50 State Quarters Proof Set", "Proof Set - 50 State Quarters Proof Set")

    End Sub

    Private Function InsertIntoCategoryTable(ByVal iCategoryID As Integer, _
            ByVal iParentID As Integer, _
            ByVal strCategoryName As String, _
            ByVal strCategoryDesc As String)
        Dim objSQLConnection As SqlConnection
        Dim objSQLCommand As SqlCommand
        Dim objParam As SqlParameter
        Dim strSQLText As String
        Dim objAccess As cSQLAccess = Nothing

        ' IDENTITY_INSERT is switched on and off within the same batch so the explicit categoryid
        ' is accepted. SQL Server moves the identity counter past the largest explicit value, so
        ' rows added later without an id continue after 39. groupID and TypeID are 1 in every row.
        strSQLText = "SET IDENTITY_INSERT category ON;" & _
                "insert into dbo.category (categoryid,groupID,TypeID,parentid,CategoryName,CategoryDesc,DateCreated)" & _
                " values (@categoryid,1,1,@parentid,@CategoryName,@CategoryDesc,@DateCreated);SET IDENTITY_INSERT category OFF"

        ' GET THE DB CONNECT INFO
        objAccess = New cSQLAccess(m_strConnectStringCoinVault)
        objSQLConnection = objAccess.ConnectAndOpen()
        objSQLCommand = New SqlCommand(strSQLText, objSQLConnection)

        ' ADD PARAMETERS
        objParam = New SqlParameter("@categoryid", SqlDbType.Int, 4)
        objSQLCommand.Parameters.Add(objParam)
        objSQLCommand.Parameters("@categoryid").Value = iCategoryID

        objParam = New SqlParameter("@parentid", SqlDbType.Int, 4)
        objSQLCommand.Parameters.Add(objParam)
        objSQLCommand.Parameters("@parentid").Value = iParentID

        objParam = New SqlParameter("@CategoryName", SqlDbType.VarChar, 100)
        objSQLCommand.Parameters.Add(objParam)
        objSQLCommand.Parameters("@CategoryName").Value = strCategoryName

        objParam = New SqlParameter("@CategoryDesc", SqlDbType.VarChar, 300)
        objSQLCommand.Parameters.Add(objParam)
        objSQLCommand.Parameters("@CategoryDesc").Value = strCategoryDesc

        objParam = New SqlParameter("@DateCreated", SqlDbType.DateTime, 8)
        objSQLCommand.Parameters.Add(objParam)
        ' Now gives the local time of each call, so rows carry slightly different timestamps.
        objSQLCommand.Parameters("@DateCreated").Value = Now

        ' RUN THE SQL
        objSQLCommand.CommandText = strSQLText
        objSQLCommand.Connection = objSQLConnection
        objSQLCommand.ExecuteNonQuery()

        objSQLConnection.Close()
        objParam = Nothing

    End Function

    ''' <summary>
    ''' Adds one enabled administrator row with fixed literal values; only DateCreated is passed as
    ''' a parameter.
    ''' </summary>
    Private Function InsertIntoUsersTable()
        Dim objSQLConnection As SqlConnection
        Dim objSQLCommand As SqlCommand
        Dim strSQLText As String
        Dim objAccess As cSQLAccess = Nothing

        strSQLText = "	insert into dbo.Users (LoginName,Password,FirstName,LastName,Enabled,DateCreated) " & _
        " values ('admin','coinvault','CoinVault','Administrator',1,@DateCreated)"

        ' GET THE DB CONNECT INFO
        objAccess = New cSQLAccess(m_strConnectStringCoinVault)
        objSQLConnection = objAccess.ConnectAndOpen()
        objSQLCommand = New SqlCommand(strSQLText, objSQLConnection)
        ' Parameters.Add returns the added parameter, so its Value can be set on the same line.
        objSQLCommand.Parameters.Add(New SqlParameter("@DateCreated", SqlDbType.DateTime, 8)).Value = Now

        ' RUN THE SQL
        objSQLCommand.CommandText = strSQLText
        objSQLCommand.Connection = objSQLConnection
        objSQLCommand.ExecuteNonQuery()

        objSQLConnection.Close()
    End Function

End Class
