Imports CoinVault

''' <summary>
''' Edit > Reports hides coin list columns, remembered in the registry for the next sign-in, and
''' Actions > Print prints the coin list.
''' </summary>
Public Class ColumnsAndPrintTests

    ''' <summary>
    ''' The handler fills frmReports and submits it when the menu handler opens it. Calling the menu
    ''' handler directly stands in for the menu click.
    ''' </summary>
    Private Shared Sub ChooseColumn(ByVal frmMain As frmSplit, ByVal strCheckBox As String, ByVal bShow As Boolean)
        Using watcher As New MessageBoxWatcher()
            watcher.Answer(Of frmReports)(Sub(f)
                                               Find(Of CheckBox)(f, strCheckBox).Checked = bShow
                                               Click(f, "butSubmit")
                                           End Sub)
            frmMain.MenuEditReports_Click(Nothing, EventArgs.Empty)
        End Using
    End Sub

    ''' <summary>
    ''' Gives the mapping names of the first table style's column styles, which are the columns the
    ''' coin list shows.
    ''' </summary>
    Private Shared Function ListColumns() As String()
        Return g_frmCoinList.gridList.TableStyles(0).GridColumnStyles.Cast(Of DataGridColumnStyle)().Select(Function(c) c.MappingName).ToArray()
    End Function

    <Fact>
    Public Sub AnUntickedColumnLeavesTheListAtOnceAndAfterSigningInAgain()
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Try
            ChooseColumn(frmMain, "chkYear", False)
            ' Description is still listed, so only the year column left the list.
            Assert.DoesNotContain("YearMint", ListColumns())
            Assert.Contains("Description", ListColumns())

            frmMain.MenuSignOut_Click(Nothing, EventArgs.Empty)
            ' The flag is set back to True, so a year column still hidden after the new sign-in
            ' must come from the saved setting and not from the flag left over in memory.
            g_bColYear = True
            ' Marks the user as validated and calls the after-validation steps directly, in place
            ' of the sign-in dialog.
            m_bUserValidated = True
            frmMain.RefreshMenu()
            frmMain.UserValidatedProcessing()
            ' Selecting the root category refills the coin list, so its columns can be checked.
            frmMain.treeCategories.SelectedNode = frmMain.treeCategories.Nodes(0)
            Assert.DoesNotContain("YearMint", ListColumns())

            ChooseColumn(frmMain, "chkYear", True)
            Assert.Contains("YearMint", ListColumns())
        Finally
            CloseMainWindow(frmMain)
        End Try
    End Sub

    <Fact>
    Public Sub AColumnOfATableWithoutStyleIsSizedAndAPageWithRoomForNoRowStillEndsThePrint()
        Dim objTable As New DataTable("Coins")
        objTable.Columns.Add("YearMint")
        For Each strCoin As String In {"1909-S", "1921-D", "1946-P"}
            objTable.Rows.Add(strCoin)
        Next
        Using objGrid As New DataGridEx
            ' The table has no style yet, so this call must create the "Coins" style and its
            ' column as well as set the width.
            objGrid.SetColumnSize(objTable, "YearMint", 80)
            Assert.Equal(80, objGrid.TableStyles("Coins").GridColumnStyles("YearMint").Width)

            ' A page that holds the header and less than one row prints a row a page.
            objGrid.BindingContext = New BindingContext
            Dim objDocument As New DataGridPrintDocument(objGrid, Nothing, objTable, CType(objGrid.BindingContext(objTable), CurrencyManager), -1, Nothing)
            ' The preview controller renders the pages in memory, so no printer is needed.
            objDocument.PrintController = New System.Drawing.Printing.PreviewPrintController
            ' The height is the row height plus the 10 of top and 10 of bottom margin, which
            ' leaves a printable band one row high, part of it taken by the header.
            objDocument.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("Strip", 400, objGrid.TableStyles("Coins").PreferredRowHeight + 20)
            objDocument.DefaultPageSettings.Margins = New System.Drawing.Printing.Margins(10, 10, 10, 10)
            Dim iPages As Integer = 0
            AddHandler objDocument.PrintPage, Sub(s, e)
                                                  iPages += 1
                                                  ' Cancelling after 10 pages ends a print that never
                                                  ' advances, so the count check fails instead of the
                                                  ' test hanging.
                                                  If iPages > 10 Then e.Cancel = True
                                              End Sub
            objDocument.Print()
            ' Three rows give three pages, one row a page.
            Assert.Equal(3, iPages)
        End Using
    End Sub

    <Fact>
    Public Sub PrintSendsTheListedCoinsToThePrinter()
        ' CUPS's PDF printer writes into the PDF folder of the user's home in the password file.
        Dim strHome As String = IO.File.ReadAllLines("/etc/passwd").Select(Function(l) l.Split(":"c)).First(Function(p) p(0) = Environment.UserName)(5)
        Dim strFolder As String = IO.Path.Combine(strHome, "PDF")
        ' One second of slack lets a PDF with a timestamp at the very start still count as new.
        Dim dtStart As Date = Now.AddSeconds(-1)
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Try
            SaveCoin("1909", "S", 2)
            frmMain.treeCategories.SelectedNode = frmMain.treeCategories.Nodes(0)
            Using watcher As New MessageBoxWatcher()
                ' The print dialog is answered with OK, its accept button.
                watcher.Answer(GetType(CommonDialog).GetNestedType("DialogForm", Reflection.BindingFlags.NonPublic), Sub(f) CType(f.AcceptButton, Button).PerformClick())
                watcher.Answer(Of PrintPreviewDialog)(Sub(f) f.Close())
                ShownMenuItem(frmMain, "Actions", "Print").PerformClick()
            End Using
            Dim strPdf As String = Nothing
            Dim dtEnd As Date = Now.AddSeconds(60)
            ' Polls every half second, for up to 60 seconds, for a PDF written since dtStart.
            While strPdf Is Nothing AndAlso Now < dtEnd
                System.Threading.Thread.Sleep(500)
                If IO.Directory.Exists(strFolder) Then strPdf = IO.Directory.GetFiles(strFolder, "*.pdf").FirstOrDefault(Function(f) IO.File.GetLastWriteTime(f) >= dtStart)
            End While
            Assert.NotNull(strPdf)
            ' Gives the writer a second to finish the file before it is read.
            System.Threading.Thread.Sleep(1000)
            Dim objText As New Process()
            ' The output name "-" makes pdftotext write the text to standard output, which is read
            ' below.
            objText.StartInfo = New ProcessStartInfo("pdftotext", """" & strPdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
            objText.Start()
            Dim strText As String = objText.StandardOutput.ReadToEnd()
            objText.WaitForExit()
            ' The list must not be empty, or the loop below would check nothing.
            Assert.NotEmpty(ListedCoins())
            For Each strCoin As String In ListedCoins()
                Assert.Contains(strCoin, strText)
            Next
        Finally
            CloseMainWindow(frmMain)
        End Try
    End Sub

End Class
