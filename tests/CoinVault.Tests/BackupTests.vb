Imports CoinVault

''' <summary>
''' cSupport's backup and restore jobs on the SQL Server stand-in's Agent procedures.
''' </summary>
Public Class BackupTests

    Private Shared Function CoinCount() As Integer
        Dim objDT As DataTable
        Dim objDS As DataSet
        Call New cCoin().GetCoins(g_iGroupID, g_iAccountID, 1, objDT, objDS, "Coins", New ArrayList)
        Return objDT.Rows.Count
    End Function

    <Fact>
    Public Sub ARestoreBringsBackTheCoinsOfTheLatestBackup()
        InstalledDatabase.EnsureInstalled()
        SaveCoin("1921", "S", 22)
        ' A folder of an ordinary length, 55 characters.
        Dim strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "coinvault-backups", "nightly backups of the collection")
        IO.Directory.CreateDirectory(strFolder)
        IO.File.Delete(IO.Path.Combine(strFolder, "CoinVault.dat_bak"))
        Dim arrErrors As New ArrayList
        Dim objSupport As New cSupport
        Using watcher As New MessageBoxWatcher()
            objSupport.BackupFilePath = strFolder
            Assert.True(objSupport.CreateDBBackupJob(arrErrors))
            Assert.True(objSupport.StartDBBackupJob())
            Assert.True(IO.File.Exists(IO.Path.Combine(strFolder, "CoinVault.dat_bak")))

            ' A second backup is the one that a restore brings back.
            SaveCoin("1922", "S", 22)
            Dim iBefore As Integer = CoinCount()
            Assert.True(objSupport.StartDBBackupJob())
            SaveCoin("1923", "D", 22)
            Assert.Equal(iBefore + 1, CoinCount())

            objSupport.RestoreFilePath = strFolder
            Assert.True(objSupport.CreateDBRestoreJob(arrErrors))
            Assert.True(objSupport.StartDBRestoreJob())
            Assert.Equal(iBefore, CoinCount())
            Assert.Empty(watcher.Messages)
            Assert.Empty(arrErrors)

            ' A job that is defined already is not defined again, and the caller hears of it.
            Assert.False(objSupport.CreateDBBackupJob(arrErrors))
            Assert.Contains("already exists", watcher.Messages.Single())
            Assert.Equal({"The backup job could not be defined."}, arrErrors.Cast(Of String))
        End Using
    End Sub

End Class
