Imports System.Drawing
Imports CoinVault

''' <summary>
''' The coin jobs through the coin list and frmCoinEdit as a user works them: add, images,
''' reopen, edit, Next and Previous, delete, validation, the column chooser and print preview.
''' </summary>
Public Class CoinTests

    ''' <summary>
    ''' Takes the last frmCoinEdit in Application.OpenForms as the one the click opened. Last throws
    ''' if the click opened none, so a missing form fails the test at this point.
    ''' </summary>
    Private Shared Function OpenCoin(ByVal strButton As String) As frmCoinEdit
        Click(g_frmCoinList, strButton)
        Return Application.OpenForms.OfType(Of frmCoinEdit)().Last()
    End Function

    ''' <summary>
    ''' Searches only the children of the tree's first root node, with an exact text match. First
    ''' throws when no category has that name.
    ''' </summary>
    Private Shared Sub ChooseCategory(ByVal frmMain As frmSplit, ByVal strName As String)
        frmMain.treeCategories.SelectedNode = frmMain.treeCategories.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = strName)
    End Sub

    ''' <summary>
    ''' The row index is the position of the year-mint text in ListedCoins, so this relies on the
    ''' grid rows being in that same order.
    ''' </summary>
    Private Shared Sub SelectRow(ByVal strYearMint As String)
        g_frmCoinList.gridList.CurrentRowIndex = Array.IndexOf(ListedCoins(), strYearMint)
    End Sub

    <Fact>
    Public Sub CoinsAreAddedWithAnImageReopenedSteppedThroughAndDeleted()
        ' The picture is 40 by 30 pixels, and the width of 40 is checked after reopening to show
        ' that this file's image was read back.
        Dim strImage As String = IO.Path.Combine(IO.Path.GetTempPath(), "obverse.png")
        Using bmp As New Bitmap(40, 30)
            bmp.SetPixel(5, 5, Color.Red)
            bmp.Save(strImage, Imaging.ImageFormat.Png)
        End Using
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Try
            ChooseCategory(frmMain, "Dimes")
            Using watcher As New MessageBoxWatcher()
                ' The handler given for frmImageEdit fills in the temp PNG and the title "Obverse"
                ' and presses OK. Each butImage1 click below therefore adds this picture without
                ' user input.
                watcher.Answer(Of frmImageEdit)(Sub(f)
                                                     f.txtFile.Text = strImage
                                                     f.txtTitle.Text = "Obverse"
                                                     f.butOK.PerformClick()
                                                 End Sub)
                Dim frmCoin As frmCoinEdit = OpenCoin("butAdd")
                Find(Of TextBox)(frmCoin, "txtYear").Text = "1921"
                Find(Of TextBox)(frmCoin, "txtMint").Text = "D"
                Find(Of ComboBox)(frmCoin, "cbLocation").SelectedIndex = 1
                Click(frmCoin, "btnSubmit")

                ' Apply, a change, then Save: one coin, updated, with its picture stored once.
                Dim iImages As Integer = CInt(New cSQLAccess().RunSql("select count(*) as N from dbo.CoinImage", "T").Tables(0).Rows(0)("N"))
                frmCoin = OpenCoin("butAdd")
                Find(Of TextBox)(frmCoin, "txtYear").Text = "1946"
                Find(Of TextBox)(frmCoin, "txtMint").Text = "D"
                Find(Of ComboBox)(frmCoin, "cbLocation").SelectedIndex = 2
                Find(Of TabControl)(frmCoin, "TabImages").SelectedTab = Find(Of TabPage)(frmCoin, "tabImage1")
                Click(frmCoin, "butImage1")
                Assert.NotNull(frmCoin.PictureBox1.Image)
                ' Apply saves the new coin and leaves the form open, so the following Save must
                ' update that coin rather than add a second one.
                Click(frmCoin, "butApply")
                Find(Of TextBox)(frmCoin, "txtMint").Text = "S"
                Click(frmCoin, "btnSubmit")
                ' Only two coins are listed, so Apply followed by Save made one coin, carrying the
                ' mint given last.
                Assert.Equal({"1921-D", "1946-S"}, ListedCoins())
                ' Exactly one new CoinImage row shows that the Save after Apply did not store the
                ' picture a second time.
                Assert.Equal(iImages + 1, CInt(New cSQLAccess().RunSql("select count(*) as N from dbo.CoinImage", "T").Tables(0).Rows(0)("N")))
                ' The first row lies below the header that DataGridEx paints.
                Assert.True(g_frmCoinList.gridList.GetCellBounds(0, 1).Top >= g_frmCoinList.gridList.HeaderFont.Height)

                ' Reopened, the image is read back from CoinImage; the mint is changed.
                SelectRow("1946-S")
                frmCoin = OpenCoin("butDetails")
                ' A width of 40 matches the bitmap written at the start of the test.
                Assert.Equal(40, frmCoin.PictureBox1.Image.Width)
                Assert.Equal("Obverse", Find(Of Label)(frmCoin, "lblImageTitle1").Text)
                Find(Of TextBox)(frmCoin, "txtMint").Text = "P"
                Click(frmCoin, "btnSubmit")
                Assert.Equal({"1921-D", "1946-P"}, ListedCoins())

                ' A picture added and not saved is an unsaved change that stepping asks about, and
                ' it is not saved with the coin stepped to.
                SelectRow("1921-D")
                frmCoin = OpenCoin("butDetails")
                Find(Of TabControl)(frmCoin, "TabImages").SelectedTab = Find(Of TabPage)(frmCoin, "tabImage1")
                Click(frmCoin, "butImage1")
                ' The unsaved picture makes the step ask the unsaved-changes question, the fifth
                ' expected message. The year then reads 1946, so the step still went ahead.
                Click(frmCoin, "butNext")
                Assert.Equal("1946", Find(Of TextBox)(frmCoin, "txtYear").Text)
                Find(Of TextBox)(frmCoin, "txtMint").Text = "S"
                Click(frmCoin, "btnSubmit")
                ' The count is unchanged, so the picture added on 1921-D and left unsaved was not
                ' written with 1946's save.
                Assert.Equal(iImages + 1, CInt(New cSQLAccess().RunSql("select count(*) as N from dbo.CoinImage", "T").Tables(0).Rows(0)("N")))

                ' Stepping from the coin with a picture to one without empties the slot.
                SelectRow("1946-S")
                frmCoin = OpenCoin("butDetails")
                Click(frmCoin, "butPrev")
                Assert.Equal("1921", Find(Of TextBox)(frmCoin, "txtYear").Text)
                ' 1921-D never had a saved picture, so stepping to it must clear both the picture
                ' and its title left from 1946-S.
                Assert.Null(frmCoin.PictureBox1.Image)
                Assert.Equal("", Find(Of Label)(frmCoin, "lblImageTitle1").Text)
                ' Delete first asks "Are you sure?" and then reports "Coin deleted", which leaves
                ' only 1946-S.
                Click(frmCoin, "butDelete")
                Assert.Equal({"1946-S"}, ListedCoins())

                ' In order, the messages come from: the first add, Apply, Save, the mint change to
                ' P, the question on stepping, the save of 1946-S, and the two messages of the
                ' delete. They are trimmed before the comparison.
                Assert.Equal({"Entry added", "Entry added", "Entry updated", "Entry updated", "Your change(s) have NOT been saved. Do you still wish to exit this page without saving your change(s)?", "Entry updated", "Are you sure?", "Coin deleted"}, watcher.Messages.Select(Function(s) s.Trim()))
            End Using
        Finally
            ' Runs even when an assertion fails, so the next test does not find this main window
            ' still open.
            CloseMainWindow(frmMain)
        End Try
    End Sub

    <Fact>
    Public Sub ACoinWithAYearThatIsNotANumberOrWithoutConditionIsRefused()
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Try
            Using watcher As New MessageBoxWatcher()
                Dim frmCoin As frmCoinEdit = OpenCoin("butAdd")
                Find(Of TextBox)(frmCoin, "txtYear").Text = "19x1"
                ' Index 0 counts as no condition chosen, as the expected condition message shows.
                Find(Of ComboBox)(frmCoin, "cbCondition").SelectedIndex = 0
                Click(frmCoin, "btnSubmit")
                ' Single requires that both errors arrive in one message box; it throws if there
                ' are more.
                Dim strMessage As String = watcher.Messages.Single()
                Assert.Contains("Invalid Coin Year entered", strMessage)
                Assert.Contains("A Condition must be selected", strMessage)
                Assert.Contains("A Condition must be selected", strMessage)
                ' A refused save leaves the form open with its input.
                Assert.False(frmCoin.IsDisposed)
                Assert.Equal("19x1", Find(Of TextBox)(frmCoin, "txtYear").Text)
                ' So does a refused Save and New.
                Click(frmCoin, "butSaveAndNew")
                ' A second message, and only one, shows that Save and New was refused once.
                Assert.Equal(2, watcher.Messages.Count)
                Assert.Equal("19x1", Find(Of TextBox)(frmCoin, "txtYear").Text)
                frmCoin.Close()
            End Using
        Finally
            CloseMainWindow(frmMain)
        End Try
    End Sub

    <Fact>
    Public Sub YearsAndAmountsAreCheckedByTheirValue()
        InstalledDatabase.EnsureInstalled()
        Dim arrErrors As New ArrayList
        ' The year is all digits but is larger than a 32-bit integer (above 2,147,483,647). The
        ' exact comparison below requires the year error to be the only one.
        Dim objCoin As cCoin = NewCoin("99999999999", "S", 39)
        Assert.False(objCoin.CoinUpdate(FormAction.Add, g_iGroupID, g_iAccountID, -1, arrErrors))
        Assert.Equal("Invalid Coin Year entered", ConvertErrorArrayToString(arrErrors).Trim())

        ' One amount written with one decimal digit or with two is the same amount.
        objCoin.CoinYear = "1964"
        ' Both strings are the same amount, so each must be accepted. The errors are cleared first
        ' so that a failure shows only that pass's messages.
        For Each strPrice As String In {"$ 100000.5", "$ 100000.50"}
            arrErrors.Clear()
            objCoin.PurchasePrice = strPrice
            Assert.True(objCoin.CoinUpdate(FormAction.Add, g_iGroupID, g_iAccountID, -1, arrErrors), ConvertErrorArrayToString(arrErrors))
        Next

        ' Amounts counted in cents: one decimal digit is padded, and empty is no amount.
        Dim vOut As Object = Nothing
        Dim iErrCode As Integer
        ' 12.5 is taken as 12.50, which is 1250 cents, and that is returned as a string.
        Assert.True(New cUtils().RequestMoneyAsCents("12.5", vOut, "", 1, 7, False, iErrCode))
        Assert.Equal("1250", vOut)
        ' Empty input returns False, puts the given default "none" into vOut and sets error code
        ' 3, as the next line checks.
        Assert.False(New cUtils().RequestMoneyAsCents("", vOut, "none", 1, 7, False, iErrCode))
        Assert.Equal({"none", "3"}, {CStr(vOut), CStr(iErrCode)})
    End Sub

    <Fact>
    Public Sub AClickInTheEmptyListOfACategoryWithoutCoinsLeavesAddCoinWorking()
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Try
            ' A category clicked in the tree, which takes the focus, then a click in the grid.
            frmMain.treeCategories.Select()
            ChooseCategory(frmMain, "Uncirculated Sets")
            Assert.Empty(ListedCoins())
            g_frmCoinList.gridList.Select()
            ' OpenCoin throws if Add opens no form, so reaching Close means Add still works.
            OpenCoin("butAdd").Close()
        Finally
            CloseMainWindow(frmMain)
        End Try
    End Sub

    <Fact>
    Public Sub TheCoinListKeepsItsDockAndAddCoinAfterAMaximizedCoinFormCloses()
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Try
            ' The main window's MDI client area is the region the coin list's Add button must stay
            ' inside.
            Dim objArea As MdiClient = frmMain.Controls.OfType(Of MdiClient)().First()
            Dim frmCoin As frmCoinEdit = OpenCoin("butAdd")
            ' As the form's maximize button does.
            frmCoin.WindowState = FormWindowState.Maximized
            Click(frmCoin, "butCancel")
            ' The cancel is awaited until the form is disposed, so the checks that follow see the
            ' state after the close.
            WaitFor(Function() frmCoin.IsDisposed)
            Assert.Equal(FormWindowState.Normal, g_frmCoinList.WindowState)
            Dim butAdd As Button = g_frmCoinList.butAdd
            ' Both rectangles are compared in screen coordinates. The button must lie wholly
            ' inside the MDI area, not be pushed out by a changed dock.
            Assert.True(objArea.RectangleToScreen(objArea.ClientRectangle).Contains(butAdd.RectangleToScreen(butAdd.ClientRectangle)), "Add Coin lies outside the area")
            OpenCoin("butAdd").Close()
        Finally
            CloseMainWindow(frmMain)
        End Try
    End Sub

End Class
