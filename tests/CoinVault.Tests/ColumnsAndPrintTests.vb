Imports CoinVault

''' <summary>
''' Edit > Reports hides coin list columns, remembered in the registry for the next sign-in, and
''' Actions > Print previews the coin list.
''' </summary>
Public Class ColumnsAndPrintTests

    Private Shared Sub ChooseColumn(ByVal frmMain As frmSplit, ByVal strCheckBox As String, ByVal bShow As Boolean)
        Using watcher As New MessageBoxWatcher()
            watcher.Answer(Of frmReports)(Sub(f)
                                               Find(Of CheckBox)(f, strCheckBox).Checked = bShow
                                               Click(f, "butSubmit")
                                           End Sub)
            frmMain.MenuEditReports_Click(Nothing, EventArgs.Empty)
        End Using
    End Sub

    Private Shared Function ListColumns() As String()
        Return g_frmCoinList.gridList.TableStyles(0).GridColumnStyles.Cast(Of DataGridColumnStyle)().Select(Function(c) c.MappingName).ToArray()
    End Function

    <Fact>
    Public Sub AnUntickedColumnLeavesTheListAtOnceAndAfterSigningInAgain()
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Try
            ChooseColumn(frmMain, "chkYear", False)
            Assert.DoesNotContain("YearMint", ListColumns())
            Assert.Contains("Description", ListColumns())

            frmMain.MenuSignOut_Click(Nothing, EventArgs.Empty)
            g_bColYear = True
            m_bUserValidated = True
            frmMain.RefreshMenu()
            frmMain.UserValidatedProcessing()
            frmMain.treeCategories.SelectedNode = frmMain.treeCategories.Nodes(0)
            Assert.DoesNotContain("YearMint", ListColumns())

            ChooseColumn(frmMain, "chkYear", True)
            Assert.Contains("YearMint", ListColumns())
        Finally
            CloseMainWindow(frmMain)
        End Try
    End Sub

    <Fact>
    Public Sub PrintPreviewShowsTheListedCoins()
        Dim objCoin As New cCoin
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Dim iPages As Integer = 0
        Dim iRows As Integer = -1
        Try
            frmMain.treeCategories.SelectedNode = frmMain.treeCategories.Nodes(0)
            Using watcher As New MessageBoxWatcher()
                watcher.Answer(Of PrintPreviewDialog)(Sub(f)
                                                           Dim objDoc As DataGridPrintDocument = CType(f.Document, DataGridPrintDocument)
                                                           iRows = objDoc.DataTable.Rows.Count
                                                           AddHandler objDoc.PrintPage, Sub(s, e) iPages += 1
                                                           f.PrintPreviewControl.InvalidatePreview()
                                                           WaitFor(Function() iPages > 0)
                                                           f.Close()
                                                       End Sub)
                frmMain.MenuActionsPrint_Click(Nothing, EventArgs.Empty)
            End Using
            Assert.Equal(ListedCoins().Length, iRows)
            Assert.True(iPages > 0)
        Finally
            CloseMainWindow(frmMain)
        End Try
    End Sub

End Class
