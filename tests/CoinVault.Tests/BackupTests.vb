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
    Public Sub ARestoreBringsBackTheCoinsOfTheBackup()
        InstalledDatabase.EnsureInstalled()
        SaveCoin("1921", "S", 22)
        Dim iBefore As Integer = CoinCount()
        Dim strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "cvbackup")
        IO.Directory.CreateDirectory(strFolder)
        IO.File.Delete(IO.Path.Combine(strFolder, "CoinVault.dat_bak"))
        Dim arrErrors As New ArrayList
        Dim objSupport As New cSupport
        Using watcher As New MessageBoxWatcher()
            objSupport.BackupFilePath = strFolder
            Assert.True(objSupport.CreateDBBackupJob(arrErrors))
            Assert.True(objSupport.StartDBBackupJob())
            Assert.True(IO.File.Exists(IO.Path.Combine(strFolder, "CoinVault.dat_bak")))

            SaveCoin("1922", "D", 22)
            Assert.Equal(iBefore + 1, CoinCount())

            objSupport.RestoreFilePath = strFolder
            Assert.True(objSupport.CreateDBRestoreJob(arrErrors))
            Assert.True(objSupport.StartDBRestoreJob())
            Assert.Equal(iBefore, CoinCount())
            Assert.Empty(watcher.Messages)
            Assert.Empty(arrErrors)
        End Using
    End Sub

End Class
