Imports CoinVault

''' <summary>
''' Installing builds the database, its lookups, categories and admin user, keeps the settings in
''' the registry and starts the trial; uninstalling removes all of them.
''' </summary>
Public Class InstallTests

    <Fact>
    Public Sub InstallFillsTheDatabaseAndUninstallRemovesIt()
        Dim arrErrors As New ArrayList
        Dim objDT As DataTable
        Dim objDS As DataSet
        Dim strServer, strDB, strUser, strPwd As String
        Dim strUserID As String = ""

        InstalledDatabase.Install()
        ' GetLookupValues fills objDT with the rows of the named lookup; eleven rows in
        ' COINCONDITION is what a fresh install seeds, and the same count is checked again in the
        ' condition list window.
        Assert.True(New cLookup().GetLookupValues("COINCONDITION", 1, objDT, objDS, "", arrErrors))
        Assert.Equal(11, objDT.Rows.Count)
        Assert.True(New cCategory().GetCategories(1, -1, 1, objDT, objDS, "Categories", arrErrors, -1))
        Assert.Equal(36, objDT.Rows.Count)
        ' The admin login already signs in right after installing, with no user created by the
        ' test.
        Assert.True(New cUser().ValidateClientLogin("admin", "coinvault", strUserID, arrErrors))
        Assert.True(ReadDBSettingsFromRegistry(strServer, strDB, strUser, strPwd))
        Assert.Equal({InstalledDatabase.Server, "CoinVault"}, {strServer, strDB})
        Assert.Equal(30, New cRegister().NumDaysLeftInTrial())
        Assert.Empty(arrErrors)

        ' Installing again starts from an empty database.
        Dim objLink As New cLink
        objLink.LinkName = "Mint"
        objLink.LinkURL = "http://127.0.0.1/mint"
        Assert.True(objLink.LinkUpdate(FormAction.Add, -1, arrErrors))
        ' A second Install starts over, so GetLinks returning False here shows the link saved just
        ' above did not survive the reinstall.
        InstalledDatabase.Install()
        Assert.False(New cLink().GetLinks(1, objDT, objDS, "Links", arrErrors))

        InstalledDatabase.Uninstall()
        Assert.False(ReadDBSettingsFromRegistry(strServer, strDB, strUser, strPwd))
        Assert.Equal(0, New cRegister().NumDaysLeftInTrial())
        ' With the database dropped, the lookup query fails, the call returns False, and an error
        ' naming CoinVault is added to arrErrors.
        Assert.False(New cLookup().GetLookupValues("COINCONDITION", 1, objDT, objDS, "", arrErrors))
        Assert.Contains("CoinVault", ConvertErrorArrayToString(arrErrors))

        ' Leaves the database installed, so the tests that run afterwards find it filled.
        InstalledDatabase.Install()
    End Sub

    <Fact>
    Public Sub UninstallWithTheServerOutOfReachStillRemovesTheSettings()
        Dim strServer, strDB, strUser, strPwd As String
        InstalledDatabase.EnsureInstalled()
        ' Port 1 on this machine: nothing listens there.
        CreateDBSettingsInRegistry("127.0.0.1,1", "CoinVault", "sa", "")
        Try
            ' The watcher clicks OK on the message box Uninstall shows when the server cannot be
            ' reached and keeps its text; Single also proves that only one box appeared.
            Using watcher As New MessageBoxWatcher()
                InstalledDatabase.Uninstall()
                Assert.Contains("The Uninstall will continue", watcher.Messages.Single())
            End Using
            Assert.False(ReadDBSettingsFromRegistry(strServer, strDB, strUser, strPwd))
            Assert.Equal(0, New cRegister().NumDaysLeftInTrial())
        Finally
            ' NewInstaller takes the server from COINVAULT_SQL_SERVER rather than from the
            ' registry, so this Install reaches the real server and writes the settings again over
            ' the unreachable ones.
            InstalledDatabase.Install()
        End Try
    End Sub

End Class
