Imports CoinVault

''' <summary>
''' The start behind the trial check, the main window's sign-in and sign-out, and the category
''' jobs of Edit > Categories.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test here starts with the database
    ''' installed; the install itself happens only once per run.
    ''' </summary>
    Public Sub New()
        InstalledDatabase.EnsureInstalled()
    End Sub

    <Fact>
    Public Sub AnExpiredTrialShowsTheRegisterDialogAndCancelEndsTheProgram()
        Dim objRegister As New cRegister
        Dim bRegisterShown As Boolean = False
        objRegister.DeleteIsolatedStorage()
        ' Writes a trial record dated 31 days back, one day past the 30-day trial, so Main finds
        ' the trial expired.
        objRegister.WriteIsolatedStorage("collector", EncryptData("TRIAL", "CHANGEME"), Now.Date.AddDays(-31))
        ' Cleared first, so a Null after Main shows that no main window was created.
        g_frmSplit = Nothing
        Try
            Using watcher As New MessageBoxWatcher()
                watcher.Answer(Of frmRegister)(Sub(f)
                                                    bRegisterShown = True
                                                    f.butCancel.PerformClick()
                                                End Sub)
                ' The watcher answers the register dialog while Main is still running, and
                ' cancelling it ends Main.
                frmSplit.Main()
            End Using
            Assert.True(bRegisterShown)
            Assert.Null(g_frmSplit)
        Finally
            ' Puts back a trial with days left for the tests that follow.
            RestartTrial()
        End Try
    End Sub

    <Fact>
    Public Sub ATrialWithDaysLeftOpensTheMainWindow()
        Dim bMainShown As Boolean = False
        RestartTrial()
        ' m_bDoLogin is turned off for this Main and turned back on in Finally, because the other
        ' tests expect it on.
        m_bDoLogin = False
        Try
            Using watcher As New MessageBoxWatcher()
                ' The watcher closes the main window once it is shown, and that close lets Main
                ' return.
                watcher.Answer(Of frmSplit)(Sub(f)
                                                 bMainShown = True
                                                 f.Close()
                                             End Sub)
                frmSplit.Main()
            End Using
        Finally
            m_bDoLogin = True
        End Try
        Assert.True(bMainShown)
    End Sub

    <Fact>
    Public Sub SignInRefusesAWrongPasswordThenFillsTheTreeAndSignOutClearsIt()
        Dim frm As New frmSplit
        Using watcher As New MessageBoxWatcher()
            ' The watcher fills in the login form. A wrong password comes first, and the watcher
            ' clicks away its refusal message; the right password follows.
            watcher.Answer(Of frmLogin)(Sub(f)
                                             f.txtLoginName.Text = "admin"
                                             f.txtPassword.Text = "wrong"
                                             f.butOK.PerformClick()
                                             f.txtPassword.Text = "coinvault"
                                             f.butOK.PerformClick()
                                         End Sub)
            frm.Show()
            ' The login runs inside the watcher's queued action, after the tick, so the test waits
            ' for m_bUserValidated rather than checking at once.
            WaitFor(Function() m_bUserValidated)
            Assert.Equal({"The login name or password is not valid."}, watcher.Messages.Select(Function(s) s.Trim()))
        End Using
        Try
            Dim objRoot As TreeNode = frm.treeCategories.Nodes(0)
            ' Eight top-level categories, with Quarters holding four children, come from the
            ' categories an install seeds.
            Assert.Equal(8, objRoot.Nodes.Count)
            Assert.Contains(objRoot.Nodes.Cast(Of TreeNode)(), Function(n) n.Text = "Quarters" AndAlso n.Nodes.Count = 4)
            Assert.False(ShownMenuItem(frm, "File", "Sign In ...").Enabled)
            Assert.True(ShownMenuItem(frm, "File", "Sign Out").Enabled)
            Assert.True(g_frmCoinList.butAdd.Enabled)

            ShownMenuItem(frm, "File", "Sign Out").PerformClick()
            Assert.Empty(frm.treeCategories.Nodes)
            Assert.True(ShownMenuItem(frm, "File", "Sign In ...").Enabled)
            Assert.False(ShownMenuItem(frm, "Edit", Nothing).Enabled)
            Assert.False(ShownMenuItem(frm, "Actions", Nothing).Enabled)
            Assert.False(g_frmCoinList.butAdd.Enabled)
            ' The grid's binding manager for its data source and member counts the rows the grid
            ' shows, so zero means the coin list was emptied.
            Assert.Equal(0, g_frmCoinList.gridList.BindingContext(g_frmCoinList.gridList.DataSource, g_frmCoinList.gridList.DataMember).Count)
        Finally
            ' Reset, so a later sign-in test waits for its own login and not for this one.
            m_bUserValidated = False
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CategoriesAreAddedRenamedAndDeletedAndShowInTheTree()
        Dim arrErrors As New ArrayList
        Dim objDT As DataTable
        Dim objDS As DataSet
        Dim frmMain As New frmSplit
        ' The main window is shown with sign-in off, and the flag is restored right after Show, so
        ' the window opens without a login form.
        m_bDoLogin = False
        frmMain.Show()
        m_bDoLogin = True
        Try
            Using watcher As New MessageBoxWatcher()
                Dim frmEdit As New frmCategoryEdit
                frmEdit.FormMode = FormAction.Add
                frmEdit.Show()
                Find(Of TextBox)(frmEdit, "txtDesc").Text = "Trade tokens"
                ' There is no name yet, so this first submit is refused with the category-name
                ' length message.
                Click(frmEdit, "butSubmit")
                Find(Of TextBox)(frmEdit, "txtName").Text = "Tokens"
                Click(frmEdit, "butSubmit")

                ' The tree is refilled when the category list closes.
                watcher.Answer(Of frmCategoryList)(Sub(f) f.Close())
                ' The category list opens here, and the watcher closes it; that close refills the
                ' tree that the next line checks.
                frmMain.MenuEditCategories_Click(Nothing, EventArgs.Empty)
                Assert.Contains(frmMain.treeCategories.Nodes(0).Nodes.Cast(Of TreeNode)(), Function(n) n.Text = "Tokens")

                Call New cCategory().GetCategories(1, -1, 1, objDT, objDS, "Categories", arrErrors, -1)
                ' The edit form is opened by CategoryID, so the new category's ID is looked up by
                ' name in the full list.
                Dim iID As Integer = objDT.Select("CategoryName = 'Tokens'")(0)("CategoryID")
                frmEdit = New frmCategoryEdit
                frmEdit.FormMode = FormAction.Edit
                frmEdit.CategoryID = iID
                frmEdit.Show()
                Assert.Equal("Trade tokens", Find(Of TextBox)(frmEdit, "txtDesc").Text)
                Find(Of TextBox)(frmEdit, "txtName").Text = "Tokens and Medals"
                Click(frmEdit, "butSubmit")
                ' RefreshMenu rebuilds the tree from the database, so it shows the renamed
                ' category.
                frmMain.RefreshMenu()
                Assert.Contains(frmMain.treeCategories.Nodes(0).Nodes.Cast(Of TreeNode)(), Function(n) n.Text = "Tokens and Medals")

                frmEdit = New frmCategoryEdit
                frmEdit.FormMode = FormAction.Edit
                frmEdit.CategoryID = iID
                frmEdit.Show()
                Click(frmEdit, "butDelete")
                frmMain.RefreshMenu()
                Assert.DoesNotContain(frmMain.treeCategories.Nodes(0).Nodes.Cast(Of TreeNode)(), Function(n) n.Text.StartsWith("Tokens"))

                ' The delete confirmation is answered with its first button, and a category delete
                ' reports Category deleted rather than Entry deleted.
                Assert.Equal({"Category Name must be between 1 and 100 characters", "Entry added", "Entry updated", "Are you sure?", "Category deleted"}, watcher.Messages.Select(Function(s) s.Trim()))
            End Using
        Finally
            frmMain.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AnEmptyCategoryListTakesAClickAndItsDetailsOpenNothing()
        Dim bDetailsOpened As Boolean = True
        Dim objError As Exception = Nothing
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Try
            ' Every category is removed, which is why Finally installs the database again.
            Call New cSQLAccess().RunSql("delete from Category")
            Using watcher As New MessageBoxWatcher()
                ' The action runs after the watcher's tick, outside the test's own call stack. So
                ' any exception is kept in objError and asserted once the menu call returns, and
                ' the list is closed in every case.
                watcher.Answer(Of frmCategoryList)(Sub(f)
                                                       Try
                                                           ' A click in the grid, then on Details.
                                                           f.gridList.Select()
                                                           f.butDetails.Select()
                                                           f.butDetails.PerformClick()
                                                           ' bDetailsOpened starts True, so it only becomes
                                                           ' False once Details has been clicked and no edit
                                                           ' form opened.
                                                           bDetailsOpened = Application.OpenForms.OfType(Of frmCategoryEdit)().Any()
                                                       Catch ex As Exception
                                                           objError = ex
                                                       Finally
                                                           f.Close()
                                                       End Try
                                                   End Sub)
                frmMain.MenuEditCategories_Click(Nothing, EventArgs.Empty)
            End Using
            ' The exception text becomes the assertion message, so a failure inside the queued
            ' action shows its stack.
            Assert.True(objError Is Nothing, CStr(If(objError Is Nothing, "", objError.ToString())))
            Assert.False(bDetailsOpened)
        Finally
            CloseMainWindow(frmMain)
            InstalledDatabase.Install()
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsTheTrialAndOpensTheProductSite()
        InstalledDatabase.EnsureInstalled()
        Dim strBrowserLog As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "browser.log")
        IO.File.Delete(strBrowserLog)
        RestartTrial()
        Dim frm As New frmAbout
        frm.Show()
        Try
            Assert.Equal("TRIAL", Find(Of Label)(frm, "lblRegisterNum").Text)
            Assert.Equal("CoinVault", Find(Of Label)(frm, "lblProdName").Text)
            ' The version label must show the version of the assembly that holds frmAbout.
            Assert.Equal(GetType(frmAbout).Assembly.GetName().Version.ToString(), Find(Of Label)(frm, "lblProdVer").Text)
            ' Mono draws no text in a label shorter than its text.
            For Each lbl As Label In frm.Controls.OfType(Of Label)()
                ' PreferredHeight is the height the label needs for its text, so a shorter label
                ' would show nothing.
                Assert.True(lbl.Height >= lbl.PreferredHeight, lbl.Name & " is too short for its text")
            Next
            ' A click on the link's text, as the mouse gives it.
            Dim lnk As LinkLabel = Find(Of LinkLabel)(frm, "lnkProdSite")
            ' A left press at x 10 and half the label's height, a point inside the link text near
            ' its left edge.
            Dim objClick As New MouseEventArgs(MouseButtons.Left, 1, 10, lnk.Height \ 2, 0)
            For Each strEvent As String In {"OnMouseDown", "OnMouseUp"}
                ' OnMouseDown and OnMouseUp are protected, so they are called through reflection,
                ' down before up, as a real click delivers them.
                lnk.GetType().GetMethod(strEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lnk, {objClick})
            Next
            WaitFor(Function() IO.File.Exists(strBrowserLog))
            ' The URL the browser was given must be the program's g_strWebSite.
            Assert.Equal(g_strWebSite, IO.File.ReadAllText(strBrowserLog).Trim())
        Finally
            frm.Close()
        End Try
    End Sub

End Class
