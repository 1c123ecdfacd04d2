Imports CoinVault

''' <summary>
''' Actions > Search as a user fills it in, over coins saved through cCoin.
''' </summary>
Public Class SearchTests

    Private Shared Function Search(ByVal frm As frmCoinSearch, ByVal watcher As MessageBoxWatcher) As String()
        frm.butSearch.PerformClick()
        If watcher.Messages.Count > 0 Then Return New String() {}
        Return CType(frm.gridResults.DataSource, DataSet).Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("YearMint"))).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub SearchFindsByYearMintAndCategoryAndExplainsBadCriteria()
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Try
            SaveCoin("1883", "P", 14)
            SaveCoin("1883", "S", 14)
            SaveCoin("1913", "D", 15)
            Dim frm As New frmCoinSearch
            frm.MdiParent = frmMain
            frm.Show()
            ' A click in the results before any search, then one in the year box.
            frm.gridResults.Select()
            frm.txtYear.Select()
            Using watcher As New MessageBoxWatcher()
                frm.txtYear.Text = "1883"
                Assert.Equal({"1883-P", "1883-S"}, Search(frm, watcher))
                Assert.Equal("Search for: Coin Year = 1883, All Categories", frm.lblSearchFor.Text)

                frm.txtYear.Text = ""
                frm.txtMint.Text = "D"
                Assert.Equal({"1913-D"}, Search(frm, watcher))

                frm.txtMint.Text = ""
                frm.cbCategory.SelectedIndex = frm.cbCategory.FindStringExact("Nickels - Liberty (1883 - 1912)")
                Assert.Equal({"1883-P", "1883-S"}, Search(frm, watcher))

                frm.cbCategory.SelectedIndex = 0
                frm.txtYear.Text = "1600"
                Search(frm, watcher)
                ' A click in the results that the refused search emptied.
                frm.gridResults.Select()
                frm.txtYear.Text = ""
                frm.txtMint.Text = "X"
                Search(frm, watcher)
                Assert.Equal({"Invalid Coin Year entered", "Coin Mint must be either P or S or D"}, watcher.Messages.Select(Function(s) s.Trim()))
                Assert.Equal("No search criteria specified", frm.lblSearchFor.Text)
            End Using

            ' A list of one category and one type holds that category's coins alone.
            Dim objDT As DataTable
            Dim objDS As DataSet
            Assert.True(New cCoin().GetCoins(g_iGroupID, g_iAccountID, 1, objDT, objDS, "Coins", New ArrayList, 14, 1))
            Assert.Equal({"1883-P", "1883-S"}, objDT.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("YearMint"))).OrderBy(Function(s) s))
        Finally
            CloseMainWindow(frmMain)
        End Try
    End Sub

End Class
