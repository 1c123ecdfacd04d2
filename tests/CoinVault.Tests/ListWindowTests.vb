Imports CoinVault

''' <summary>
''' The Edit menu's list windows (lookups, vendors, users, links) and their edit forms, worked as
''' a user would: add, change, delete, a refused save, and where the entries show elsewhere.
''' </summary>
Public Class ListWindowTests

    ''' <summary>
    ''' Reads the named column of every row in the first table of the DataSet bound to the list
    ''' form's grid, in row order, converting each cell with CStr; a grid bound to anything but a
    ''' DataSet makes the cast throw.
    ''' </summary>
    Private Shared Function ListedValues(ByVal frm As cBaseListForm, ByVal strColumn As String) As String()
        Return CType(frm.gridList.DataSource, DataSet).Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(strColumn))).ToArray()
    End Function

    ''' <summary>
    ''' Opens an edit form the way a user would. Nothing clicks Add; a value selects the grid row
    ''' whose column holds that value and clicks Details. The newest open form of type T is then
    ''' returned, so the click must already have opened it.
    ''' </summary>
    Private Shared Function OpenEdit(Of T As cBaseEditForm)(ByVal frm As cBaseListForm, ByVal strColumn As String, ByVal strValue As String) As T
        If strValue Is Nothing Then
            frm.butAdd.PerformClick()
        Else
            ' Array.IndexOf gives -1 when the value is not listed, so callers pass only values
            ' they know are in the grid.
            frm.gridList.CurrentRowIndex = Array.IndexOf(ListedValues(frm, strColumn), strValue)
            frm.butDetails.PerformClick()
        End If
        ' Last picks the form the click just opened, even while an earlier form of the same type
        ' is still open; it throws if no such form is open.
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    <Fact>
    Public Sub ConditionsAreListedAddedRenamedAndDeletedAndShowInTheCoinForm()
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Try
            frmMain.MenuEditConditions_Click(Nothing, EventArgs.Empty)
            Dim frm As frmLookupList = Application.OpenForms.OfType(Of frmLookupList)().Last()
            Assert.Equal("Conditions", frm.Text)
            ' Eleven is the number of conditions an install seeds, the same count InstallTests
            ' checks through cLookup.
            Assert.Equal(11, ListedValues(frm, "LookupName").Length)
            Using watcher As New MessageBoxWatcher()
                Dim frmEdit As frmLookupEdit = OpenEdit(Of frmLookupEdit)(frm, "LookupName", Nothing)
                ' Saving with notes but no name is refused with the name-length message that opens
                ' the expected list. The same form then takes the name and is submitted a second
                ' time.
                frmEdit.txtNotes.Text = "no name"
                frmEdit.butSubmit.PerformClick()
                frmEdit.txtName.Text = "Cleaned"
                frmEdit.butSubmit.PerformClick()
                Assert.Equal("Cleaned", ListedValues(frm, "LookupName").Last())
                ' With eleven seeded entries, the first added entry is given LookupValue 12.
                Assert.Equal("12", ListedValues(frm, "LookupValue").Last())

                ' A coin form opened now fills its condition combo box from the lookup, so the new
                ' entry shows there by its ItemName.
                Dim objCoinEdit As New frmCoinEdit
                objCoinEdit.Show()
                Assert.Contains("Cleaned", Find(Of ComboBox)(objCoinEdit, "cbCondition").Items.Cast(Of DataRowView).Select(Function(r) CStr(r("ItemName"))))
                objCoinEdit.Close()

                frmEdit = OpenEdit(Of frmLookupEdit)(frm, "LookupName", "Cleaned")
                frmEdit.txtName.Text = "Cleaned Surface"
                frmEdit.butSubmit.PerformClick()
                ' An entry added after an earlier one is deleted takes a value of its own.
                frmEdit = OpenEdit(Of frmLookupEdit)(frm, "LookupName", Nothing)
                frmEdit.txtName.Text = "Toned"
                frmEdit.butSubmit.PerformClick()
                frmEdit = OpenEdit(Of frmLookupEdit)(frm, "LookupName", "Cleaned Surface")
                frmEdit.butDelete.PerformClick()
                frmEdit = OpenEdit(Of frmLookupEdit)(frm, "LookupName", Nothing)
                frmEdit.txtName.Text = "Holed"
                frmEdit.butSubmit.PerformClick()
                ' Trace: Cleaned Surface held 12 and Toned took 13. Cleaned Surface was then
                ' deleted, and Holed takes 14 instead of reusing 12, so the values after the
                ' eleven seeded rows are 13 and 14.
                Assert.Equal({"13", "14"}, ListedValues(frm, "LookupValue").Skip(11))
                For Each strName As String In {"Toned", "Holed"}
                    frmEdit = OpenEdit(Of frmLookupEdit)(frm, "LookupName", strName)
                    ' Deleting both added entries brings the list back to the eleven seeded ones,
                    ' so later tests see the lookup as installed.
                    frmEdit.butDelete.PerformClick()
                Next
                Assert.Equal(11, ListedValues(frm, "LookupName").Length)
                ' Each delete first asks for confirmation, and the watcher answers it with the
                ' box's first button. That is why every deletion logs Are you sure? before Entry
                ' deleted. Trim drops the padding around the message texts.
                Assert.Equal({"Lookup Name must be between 1 and 50 characters", "Entry added", "Entry updated", "Entry added", "Are you sure?", "Entry deleted", "Entry added", "Are you sure?", "Entry deleted", "Are you sure?", "Entry deleted"}, watcher.Messages.Select(Function(s) s.Trim()))
            End Using
            ' The other lookup menus open the same list form, each over a lookup that an install
            ' already fills with entries.
            For Each objItem As MenuItem In {frmMain.MenuEditQtyTypes, frmMain.MenuEditBasedOn, frmMain.MenuEditLocation, frmMain.MenuEditPricing}
                objItem.PerformClick()
                Assert.NotEmpty(ListedValues(Application.OpenForms.OfType(Of frmLookupList)().Last(), "LookupName"))
            Next
        Finally
            ' Closes the main window even when an assertion fails, so the next test can open its
            ' own.
            CloseMainWindow(frmMain)
        End Try
    End Sub

    <Fact>
    Public Sub VendorsAreAddedEditedAndDeletedAndShowInTheCoinFormAndLinks()
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Try
            frmMain.MenuEditVendors_Click(Nothing, EventArgs.Empty)
            Dim frm As frmVendorList = Application.OpenForms.OfType(Of frmVendorList)().Last()
            Using watcher As New MessageBoxWatcher()
                Dim frmEdit As frmVendorEdit = OpenEdit(Of frmVendorEdit)(frm, "CompanyName", Nothing)
                frmEdit.txtPhone.Text = "555-0100"
                ' A vendor with a phone number but no company name is refused with the
                ' company-name length message.
                frmEdit.butSubmit.PerformClick()
                frmEdit.txtCompanyName.Text = "Liberty Coins"
                frmEdit.txtURL.Text = "http://127.0.0.1/liberty"
                frmEdit.butSubmit.PerformClick()
                frmEdit = OpenEdit(Of frmVendorEdit)(frm, "CompanyName", Nothing)
                frmEdit.txtCompanyName.Text = "Bay Mint Shop"
                frmEdit.butSubmit.PerformClick()

                ' Details loads the saved vendor, and the phone number it shows was typed before
                ' the refused save. So the refused save did not lose the field.
                frmEdit = OpenEdit(Of frmVendorEdit)(frm, "CompanyName", "Liberty Coins")
                Assert.Equal("555-0100", frmEdit.txtPhone.Text)
                frmEdit.txtContact1Name.Text = "Ann Lee"
                frmEdit.butSubmit.PerformClick()
                ' The grid is reloaded after the update, so the new contact name shows in its
                ' Contact1Name column.
                Assert.Contains("Ann Lee", ListedValues(frm, "Contact1Name"))

                frmEdit = OpenEdit(Of frmVendorEdit)(frm, "CompanyName", "Bay Mint Shop")
                frmEdit.butDelete.PerformClick()
                Assert.Equal({"Liberty Coins"}, ListedValues(frm, "CompanyName"))
                Assert.Equal({"Company Name must be between 1 and 60 characters", "Entry added", "Entry added", "Entry updated", "Are you sure?", "Entry deleted"}, watcher.Messages.Select(Function(s) s.Trim()))
            End Using

            Dim iIndex As Integer
            ' OptionGetVendors returns the rows a vendor combo box lists, with the company shown
            ' in the ItemName column.
            Assert.Contains("Liberty Coins", New cVendor().OptionGetVendors(2, iIndex, 0).Cast(Of DataRowView).Select(Function(r) CStr(r("ItemName"))))

            ' A search by part of the company name.
            Dim objDT As DataTable
            Dim objDS As DataSet
            Dim vSearchFor As Object = Nothing
            Dim arrErrors As New ArrayList
            Dim objVendor As New cVendor
            ' Only CompanyName is set on the search object, and a part of the name is enough to
            ' find the whole one.
            objVendor.CompanyName = "Liberty"
            ' The error list is joined into the assertion message, so a failed search shows why it
            ' failed.
            Assert.True(objVendor.SearchVendor(1, 1, 1, objDT, objDS, "", vSearchFor, arrErrors), ConvertErrorArrayToString(arrErrors))
            Assert.Equal({"Liberty Coins"}, objDT.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("CompanyName"))))
        Finally
            CloseMainWindow(frmMain)
        End Try
    End Sub

    <Fact>
    Public Sub UsersAreManagedAndOnlyEnabledUsersSignIn()
        Dim arrErrors As New ArrayList
        Dim strUserID As String = ""
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Try
            frmMain.MenuEditUsers_Click(Nothing, EventArgs.Empty)
            Dim frm As frmUserList = Application.OpenForms.OfType(Of frmUserList)().Last()
            Assert.Contains("admin", ListedValues(frm, "LoginName"))
            ' The grid shows the columns that SetupGrid adds, the ID hidden: no password.
            Dim objStyle As DataGridTableStyle = frm.gridList.TableStyles(frm.gridList.DataMember)
            ' SetupGrid adds these column styles in this order, and the table has no style for a
            ' password.
            Assert.Equal({"UserID", "FirstName", "LastName", "LoginName", "Enabled"}, objStyle.GridColumnStyles.Cast(Of DataGridColumnStyle).Select(Function(c) c.MappingName))
            ' A width of zero keeps UserID among the grid's columns without showing it.
            Assert.Equal(0, objStyle.GridColumnStyles("UserID").Width)
            Using watcher As New MessageBoxWatcher()
                Dim frmEdit As frmUserEdit = OpenEdit(Of frmUserEdit)(frm, "LoginName", Nothing)
                frmEdit.txtFirstName.Text = "Ann"
                frmEdit.txtLastName.Text = "Lee"
                frmEdit.txtPassword.Text = "penny"
                ' No login name has been typed yet, so this save is refused with the login-name
                ' length message.
                frmEdit.butSubmit.PerformClick()
                frmEdit.txtLoginName.Text = "ann"
                frmEdit.butSubmit.PerformClick()
                ' The password typed when the user was created signs the new user in.
                Assert.True(New cUser().ValidateClientLogin("ann", "penny", strUserID, arrErrors))
                ' Only the Users table signs a user in.
                Assert.False(New cUser().ValidateClientLogin("Administrator", "CoinVault", strUserID, arrErrors))

                ' A search by login name among the enabled users.
                Dim objDT As DataTable
                Dim objDS As DataSet
                Dim vSearchFor As Object = Nothing
                Dim objSearch As New cUser
                ' "an" is part of "ann" but not of "admin", so a search over enabled users returns
                ' only the new user.
                objSearch.LoginName = "an"
                objSearch.Enabled = True
                Assert.True(objSearch.SearchUser(1, 1, 1, objDT, objDS, "", vSearchFor, arrErrors), ConvertErrorArrayToString(arrErrors))
                Assert.Equal({"ann"}, objDT.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("LoginName"))))

                frmEdit = OpenEdit(Of frmUserEdit)(frm, "LoginName", "ann")
                ' Clearing Enabled and saving is enough to stop the same name and password from
                ' signing in.
                frmEdit.chkEnabled.Checked = False
                frmEdit.butSubmit.PerformClick()
                Assert.False(New cUser().ValidateClientLogin("ann", "penny", strUserID, arrErrors))

                frmEdit = OpenEdit(Of frmUserEdit)(frm, "LoginName", "ann")
                frmEdit.butDelete.PerformClick()
                ' After the delete the grid no longer lists the login, and the admin user is left
                ' as it was.
                Assert.DoesNotContain("ann", ListedValues(frm, "LoginName"))
                Assert.Equal({"Login name must be between 1 and 20 characters", "Entry added", "Entry updated", "Are you sure?", "Entry deleted"}, watcher.Messages.Select(Function(s) s.Trim()))
            End Using
        Finally
            CloseMainWindow(frmMain)
        End Try
    End Sub

    <Fact>
    Public Sub AClickInAnEmptyListWindowLeavesAddWorking()
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Try
            ' Empties the Links table before the window opens, so its grid starts with no rows at
            ' all.
            Call New cSQLAccess().RunSql("delete from Links")
            frmMain.MenuEditLinks_Click(Nothing, EventArgs.Empty)
            Dim frm As frmLinkList = Application.OpenForms.OfType(Of frmLinkList)().Last()
            Assert.Empty(ListedValues(frm, "LinkName"))
            ' A click in the grid gives it the focus.
            frm.gridList.Select()
            ' Add must still open an edit form after the empty grid has taken the focus. OpenEdit
            ' would throw from Last if no form opened, and the form is closed without saving.
            OpenEdit(Of frmLinkEdit)(frm, "LinkName", Nothing).Close()
        Finally
            CloseMainWindow(frmMain)
        End Try
    End Sub

    <Fact>
    Public Sub LinksAreManagedAndTheLinksWindowOpensThemAndVendorSites()
        ' The test reads browser.log under HOME as the record of the last URL the program asked a
        ' browser to open.
        Dim strBrowserLog As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "browser.log")
        Dim frmMain As frmSplit = OpenMainWindowSignedIn()
        Try
            Dim objVendor As New cVendor
            objVendor.CompanyName = "Eagle Exchange"
            objVendor.URL = "http://127.0.0.1/eagle"
            ' A vendor with a URL is added straight through cVendor, so the links window can be
            ' checked for vendor sites next to saved links.
            objVendor.VendorUpdate(FormAction.Add, -1, New ArrayList)

            frmMain.MenuEditLinks_Click(Nothing, EventArgs.Empty)
            Dim frm As frmLinkList = Application.OpenForms.OfType(Of frmLinkList)().Last()
            Using watcher As New MessageBoxWatcher()
                Dim frmEdit As frmLinkEdit = OpenEdit(Of frmLinkEdit)(frm, "LinkName", Nothing)
                frmEdit.txtLinkURL.Text = "http://127.0.0.1/mint"
                frmEdit.butSubmit.PerformClick()
                ' The first submit had only a URL and was refused, and the link name typed now
                ' lets the same form save.
                frmEdit.txtLinkName.Text = "Mint"
                frmEdit.butSubmit.PerformClick()
                frmEdit = OpenEdit(Of frmLinkEdit)(frm, "LinkName", Nothing)
                frmEdit.txtLinkName.Text = "Auctions"
                frmEdit.txtLinkURL.Text = "http://127.0.0.1/auctions"
                frmEdit.butSubmit.PerformClick()
                frmEdit = OpenEdit(Of frmLinkEdit)(frm, "LinkName", "Mint")
                frmEdit.txtLinkName.Text = "US Mint"
                frmEdit.butSubmit.PerformClick()
                frmEdit = OpenEdit(Of frmLinkEdit)(frm, "LinkName", "Auctions")
                frmEdit.butDelete.PerformClick()
                Assert.Equal({"US Mint"}, ListedValues(frm, "LinkName"))
                Assert.Equal({"Link Name must be between 1 and 50 characters", "Entry added", "Entry added", "Entry updated", "Are you sure?", "Entry deleted"}, watcher.Messages.Select(Function(s) s.Trim()))
            End Using

            ' The links window under Actions lists saved links and vendors together, each row
            ' named by its Name column.
            frmMain.MenuActionsLinks_Click(Nothing, EventArgs.Empty)
            Dim frmLinks As frmLinks = Application.OpenForms.OfType(Of frmLinks)().Last()
            Dim arrNames As String() = frmLinks.lstLinks.Items.Cast(Of DataRowView).Select(Function(r) CStr(r("Name"))).ToArray()
            Assert.Contains("US Mint", arrNames)
            Assert.Contains("Eagle Exchange", arrNames)
            ' The old log is deleted first, so the file waited for below can only have come from
            ' this click.
            IO.File.Delete(strBrowserLog)
            frmLinks.lstLinks.SelectedIndex = Array.IndexOf(arrNames, "Eagle Exchange")
            frmLinks.butOpen.PerformClick()
            ' The log can appear only after the click returns, so the test waits for the file
            ' before reading it.
            WaitFor(Function() IO.File.Exists(strBrowserLog))
            Assert.Equal("http://127.0.0.1/eagle", IO.File.ReadAllText(strBrowserLog).Trim())
            frmLinks.Close()
        Finally
            ' Closes the main window even when an assertion above has failed.
            CloseMainWindow(frmMain)
        End Try
    End Sub

End Class
