''' <summary>
''' Base form that builds a main menu bar and a grid context menu in code, and keeps a public
''' Boolean flag beside each item so its enabled state can be set before the menus exist and applied
''' again later. The constructors build the menus from the flags' initial values. Sign-in and
''' sign-out then change the flags and the matching items together, call the overridable hooks so
''' child forms can enable or disable their own controls, and drive the shared g_frmCoinList and
''' g_frmSplit forms. Edit and Actions menu clicks open list, lookup, search, link and report forms,
''' mostly as MDI children of g_frmSplit. After a successful sign-in, grid column settings are read
''' from the current user's registry into the g_bCol globals.
''' </summary>
Public Class cBaseform

#Region " Member Variables "

	' Display the menu
	Public g_bDisplayMenu As Boolean
	
	' Menu Item Status
	Public m_bMenuSignIn As Boolean = True
	''' <summary>
	''' Sign Out starts disabled and Sign In enabled, which matches the signed-out state before any
	''' login.
	''' </summary>
	Public m_bMenuSignOut As Boolean = False
	''' <summary>
	''' CreateMainMenu never reads m_bMenuEdit or m_bMenuActions. They reach the top-level Edit and
	''' Actions items only in the sign-in and sign-out code.
	''' </summary>
	Public m_bMenuEdit As Boolean = True
	Public m_bMenuEditCategories As Boolean = True
	Public m_bMenuEditConditions As Boolean = True
	Public m_bMenuEditQtyTypes As Boolean = True
	Public m_bMenuEditBasedOn As Boolean = True
	Public m_bMenuEditLocation As Boolean = True
	Public m_bMenuEditPricing As Boolean = True
	Public m_bMenuEditVendors As Boolean = True
	Public m_bMenuEditUsers As Boolean = True
	Public m_bMenuEditLinks As Boolean = True
	Public m_bMenuEditReports As Boolean = True
	Public m_bMenuActions As Boolean = True
	Public m_bMenuActionsSearch As Boolean = True
	Public m_bMenuActionsPrint As Boolean = True
	Public m_bMenuActionsLinks As Boolean = True
	''' <summary>
	''' These flags feed CreateGridContextMenu. Each flag is read only when its item is built or
	''' when sign-in or sign-out rewrites it. Changing a field alone does not update an item that
	''' already exists, so the code always sets the field and the item together.
	''' </summary>
	Public m_bCMenuGridRefresh As Boolean = True
	Public m_bCMenuGridDetails As Boolean = True
	Public m_bCMenuGridPrint As Boolean = True
	
#End Region

#Region " Constructor "
''' <summary>
''' Field initializers run before the constructor body, so both menus are built from the default
''' flag values declared above.
''' </summary>
Public Sub New()
	Call CreateMainMenu()
	Call CreateGridContextMenu()
End Sub

''' <summary>
''' With bDisplayMenu False, CreateMainMenu is not called and this class never assigns the form's
''' Menu. The grid context menu is built either way.
''' </summary>
Public Sub New(ByVal bDisplayMenu As Boolean)
	If True = bDisplayMenu Then Call CreateMainMenu()
	Call CreateGridContextMenu()
End Sub
#End Region

#Region " Menubar Setup "
''' <summary>
''' Creates every menu item first, then links them into the tree with AddRange, then sets each
''' item's Index, Text and, where a flag exists, Enabled from that flag. Any exception ends in a
''' message box and leaves the menu partly built. Because Me.Menu is assigned in the last step, it
''' then stays unset.
''' </summary>
Public Sub CreateMainMenu()
	Try
		' Set up the main menu
		Me.MainMenu = New System.Windows.Forms.MainMenu
        Me.MenuFile = New System.Windows.Forms.MenuItem
        Me.MenuSignIn = New System.Windows.Forms.MenuItem
        Me.MenuSignOut = New System.Windows.Forms.MenuItem
        Me.MenuSep1 = New System.Windows.Forms.MenuItem
        Me.MenuExitApp = New System.Windows.Forms.MenuItem
        Me.MenuEdit = New System.Windows.Forms.MenuItem
        Me.MenuEditCategories = New System.Windows.Forms.MenuItem
        Me.MenuEditConditions = New System.Windows.Forms.MenuItem
		Me.MenuEditQtyTypes = New System.Windows.Forms.MenuItem
		Me.MenuEditBasedOn = New System.Windows.Forms.MenuItem
        Me.MenuEditLocation = New System.Windows.Forms.MenuItem
		Me.MenuEditPricing = New System.Windows.Forms.MenuItem
		Me.MenuEditVendors = New System.Windows.Forms.MenuItem
        Me.MenuEditUsers = New System.Windows.Forms.MenuItem
        Me.MenuEditLinks = New System.Windows.Forms.MenuItem
        Me.MenuEditReports = New System.Windows.Forms.MenuItem
        Me.MenuActions = New System.Windows.Forms.MenuItem
        Me.MenuActionsSearch = New System.Windows.Forms.MenuItem
        Me.MenuActionsPrint = New System.Windows.Forms.MenuItem
        Me.MenuActionsLinks = New System.Windows.Forms.MenuItem
        Me.MenuHelp = New System.Windows.Forms.MenuItem
        Me.MenuAbout = New System.Windows.Forms.MenuItem
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile, Me.MenuEdit, Me.MenuActions, Me.MenuHelp})
        '
        'MenuFile
        '
        Me.MenuFile.Index = 0
        ' Each Index below equals the item's position in its parent's AddRange array. Setting a
        ' different Index moves the item within that parent.
        Me.MenuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuSignIn, Me.MenuSignOut, Me.MenuSep1, Me.MenuExitApp})
        Me.MenuFile.Text = "File"
        '
        'MenuSignIn
        '
        Me.MenuSignIn.Index = 0
        Me.MenuSignIn.Text = "Sign In ..."
        Me.MenuSignIn.Enabled = Me.m_bMenuSignIn
        '
        'MenuSignOut
        '
        Me.MenuSignOut.Index = 1
        Me.MenuSignOut.Text = "Sign Out"
        Me.MenuSignOut.Enabled = Me.m_bMenuSignOut
        '
        'MenuSep1
        '
        Me.MenuSep1.Index = 2
        ' A Text of a single hyphen makes Windows Forms draw this item as a separator line.
        Me.MenuSep1.Text = "-"
        '
        'MenuExitApp
        '
        Me.MenuExitApp.Index = 3
        ' Close, Help and About have no flag, so they keep the default enabled state in every
        ' sign-in state.
        Me.MenuExitApp.Text = "Close"
        '
        'MenuEdit
        '
        Me.MenuEdit.Index = 1
        Me.MenuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuEditCategories, Me.MenuEditConditions, Me.MenuEditQtyTypes, Me.MenuEditBasedOn, Me.MenuEditLocation, Me.MenuEditPricing, Me.MenuEditVendors, Me.MenuEditUsers, Me.MenuEditLinks, Me.MenuEditReports})
		Me.MenuEdit.Text = "Edit"
        '
        'MenuEditCategories
        '
        Me.MenuEditCategories.Index = 0
        Me.MenuEditCategories.Text = "Categories"
		Me.MenuEditCategories.Enabled = Me.m_bMenuEditCategories
        '
        'MenuEditConditions
        '
        Me.MenuEditConditions.Index = 1
        Me.MenuEditConditions.Text = "Conditions"
		Me.MenuEditConditions.Enabled = Me.m_bMenuEditConditions
        '
        'MenuEditQtyTypes
        '
        Me.MenuEditQtyTypes.Index = 2
        Me.MenuEditQtyTypes.Text = "Quantity Types"
		Me.MenuEditQtyTypes.Enabled = Me.m_bMenuEditQtyTypes
		'
		'MenuEditBasedOn
		'
		Me.MenuEditBasedOn.Index = 3
		Me.MenuEditBasedOn.Text = "Condition Basis"
		Me.MenuEditBasedOn.Enabled = Me.m_bMenuEditBasedOn
        '
        'MenuEditLocation
        '
        Me.MenuEditLocation.Index = 4
        Me.MenuEditLocation.Text = "Location"
		Me.MenuEditLocation.Enabled = Me.m_bMenuEditLocation
		'
		'MenuEditPricing
		'
		Me.MenuEditPricing.Index = 5
		Me.MenuEditPricing.Text = "Pricing"
		Me.MenuEditPricing.Enabled = Me.m_bMenuEditPricing
        '
        'MenuEditVendors
        '
        Me.MenuEditVendors.Index = 6
        Me.MenuEditVendors.Text = "Vendors"
		Me.MenuEditVendors.Enabled = Me.m_bMenuEditVendors
        '
        'MenuEditUsers
        '
        Me.MenuEditUsers.Index = 7
        Me.MenuEditUsers.Text = "Users"
		Me.MenuEditUsers.Enabled = Me.m_bMenuEditUsers
        '
        'MenuEditLinks
        '
        Me.MenuEditLinks.Index = 8
		Me.MenuEditLinks.Text = "Links"
		Me.MenuEditLinks.Enabled = Me.m_bMenuEditLinks
        '
        'MenuEditReports
        '
        Me.MenuEditReports.Index = 9
        Me.MenuEditReports.Text = "Reports"
		Me.MenuEditReports.Enabled = Me.m_bMenuEditReports
        '
        'MenuActions
        '
        Me.MenuActions.Index = 2
        Me.MenuActions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuActionsSearch, Me.MenuActionsPrint, Me.MenuActionsLinks})
        Me.MenuActions.Text = "Actions"
        '
        'MenuActionsSearch
        '
        Me.MenuActionsSearch.Index = 0
        Me.MenuActionsSearch.Text = "Search"
		Me.MenuActionsSearch.Enabled = Me.m_bMenuActionsSearch
        '
        'MenuActionsPrint
        '
        Me.MenuActionsPrint.Index = 1
		Me.MenuActionsPrint.Text = "Print"
		Me.MenuActionsPrint.Enabled = Me.m_bMenuActionsPrint
        '
        'MenuActionsLinks
        '
        Me.MenuActionsLinks.Index = 2
        Me.MenuActionsLinks.Text = "Links"
		Me.MenuActionsLinks.Enabled = Me.m_bMenuActionsLinks
        '
        'MenuHelp
        '
        Me.MenuHelp.Index = 3
        Me.MenuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuAbout})
        Me.MenuHelp.Text = "Help"
        '
		'MenuAbout
		'
		Me.MenuAbout.Index = 0
		Me.MenuAbout.Text = "About"

		' Set the menu for the form
		Me.Menu = Me.MainMenu
	Catch
		MsgBox("Error creating main menu")
	End Try
End Sub

''' <summary>
''' Builds the Refresh, Details and Print items with enabled states taken from the m_bCMenuGrid
''' flags, and adds them to GridContextMenu in that order. This class does not attach the menu to
''' any control.
''' </summary>
Private Sub CreateGridContextMenu()
	Try
		' Define the context menu and menu items
		Me.ctxtMenuGridRefresh = New MenuItem("Refresh")
		Me.ctxtMenuGridDetails = New MenuItem("Details")
		Me.ctxtMenuGridPrint = New MenuItem("Print")
		Me.ctxtMenuGridRefresh.Enabled = m_bCMenuGridRefresh
		Me.ctxtMenuGridDetails.Enabled = m_bCMenuGridDetails
		Me.ctxtMenuGridPrint.Enabled = m_bCMenuGridPrint	
		Me.GridContextMenu = New ContextMenu
		Me.GridContextMenu.MenuItems.Add(ctxtMenuGridRefresh)
		Me.GridContextMenu.MenuItems.Add(ctxtMenuGridDetails)
		Me.GridContextMenu.MenuItems.Add(ctxtMenuGridPrint)
	Catch
		MsgBox("Error creating grid context menu")
	End Try
End Sub
#End Region

#Region " Public methods to be over-ridden in child forms if required "
	
	''' <summary>
	''' These hooks have empty bodies, so the base class does nothing; derived forms override them.
	''' Sign-in and sign-out call EnableDisableAccountItems through virtual dispatch, so the
	''' override of the actual form runs.
	''' </summary>
	Public Overridable Sub EnableDisableEntryAndReportsMenuItems(ByVal bSetting As Boolean)
	End Sub

	Public Overridable Sub EnableDisableAccountItems(ByVal bSetting As Boolean)
	End Sub
	
	Public Overridable Sub EnableDisableMenuItems(ByVal bSetting as Boolean)
	End Sub
	
#End Region

#Region " Post-Login Processing "
''' <summary>
''' Puts the form into the signed-in state. The account hook runs first. Then Sign In is disabled,
''' and Sign Out, Actions, Edit and the three grid items are enabled, each flag written before its
''' item so the two stay equal. The coin list form gets its buttons and context menu enabled only
''' when it exists. Column settings load last, and their Boolean result is ignored, so a missing
''' registry key leaves the column globals unchanged.
''' </summary>
Public Sub UserValidatedProcessing()
	' Enable menu items
	Call EnableDisableAccountItems(True)

	' Enable selected menu items
	m_bMenuSignIn = False
	Me.MenuSignIn.Enabled = m_bMenuSignIn
	m_bMenuSignOut = True
	Me.MenuSignOut.Enabled = m_bMenuSignOut
	m_bMenuActions = True
	Me.MenuActions.Enabled = m_bMenuActions
	m_bMenuEdit = True
	Me.MenuEdit.Enabled = m_bMenuEdit

	' Enable selected context menu items
	m_bCMenuGridRefresh = True
	Me.ctxtMenuGridRefresh.Enabled = m_bCMenuGridRefresh
	m_bCMenuGridDetails = True
	Me.ctxtMenuGridDetails.Enabled = m_bCMenuGridDetails
	m_bCMenuGridPrint = True
	Me.ctxtMenuGridPrint.Enabled = m_bCMenuGridPrint
	
	If False = IsNothing(g_frmCoinList) Then
		g_frmCoinList.EnableButtons()
		g_frmCoinList.EnableContextMenu()
	End If

	' Load user-defined column settings
	Call ReadReportColumnsFromRegistry()
End Sub
#End Region

#Region " Menu item click events "

#Region " File "
	''' <summary>
	''' Shows the login form modally, and only a DialogResult of OK marks the user as validated.
	''' m_bUserValidated is set before g_frmSplit.RefreshMenu and UserValidatedProcessing run.
	''' Cancelling or closing the dialog leaves every menu state unchanged. The login form is
	''' disposed on both paths unless an exception occurs first, in which case the error box is
	''' shown instead.
	''' </summary>
	Friend Sub MenuSignIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSignIn.Click
		Try
			Dim objLogin As New frmLogin()
			With objLogin
				If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
					m_bUserValidated = True
					g_frmSplit.RefreshMenu()
					Call UserValidatedProcessing()
				End If
			End With
			objLogin.Dispose()
			objLogin = Nothing
		Catch
			MsgBox("Error handling the menu sign-in event", m_objMsgBoxStyleAppError)			
		End Try
    End Sub

    ''' <summary>
    ''' Reverses UserValidatedProcessing. It clears m_bUserValidated, calls the account hook with
    ''' False, re-enables Sign In, and disables Sign Out, Actions, Edit and the three grid items. It
    ''' then calls g_frmCoinList and g_frmSplit directly, outside any Try, so both forms must be set
    ''' whenever Sign Out is clicked.
    ''' </summary>
    Friend Sub MenuSignOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSignOut.Click
		m_bUserValidated = False
		Call EnableDisableAccountItems(False)

		' Disable main menu items
		m_bMenuSignIn = True
		Me.MenuSignIn.Enabled = m_bMenuSignIn
		m_bMenuSignOut = False
		Me.MenuSignOut.Enabled = m_bMenuSignOut
		m_bMenuActions = False
		Me.MenuActions.Enabled = m_bMenuActions
		m_bMenuEdit = False
		Me.MenuEdit.Enabled = m_bMenuEdit
		
		' Disable context menu items
		m_bCMenuGridRefresh = False
		Me.ctxtMenuGridRefresh.Enabled = m_bCMenuGridRefresh
		m_bCMenuGridDetails = False
		Me.ctxtMenuGridDetails.Enabled = m_bCMenuGridDetails
		m_bCMenuGridPrint = False
		Me.ctxtMenuGridPrint.Enabled = m_bCMenuGridPrint

		' Disable the toolbar
		g_frmCoinList.DisableButtons()
		g_frmCoinList.DisableContextMenu()

		' Clear the menu & the main grid
		g_frmSplit.ClearMenu()
		g_frmCoinList.ClearGrid()
	End Sub

	Friend Sub MenuExitApp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExitApp.Click
		' Application.Exit tells every open form's message loop to close, not just this form's.
		System.Windows.Forms.Application.Exit()
	End Sub
#End Region

#Region " Edit "
	''' <summary>
	''' Categories opens modally, unlike most Edit items. RefreshMenu therefore runs only after the
	''' dialog has closed, and only when g_frmSplit exists.
	''' </summary>
	Friend Sub MenuEditCategories_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditCategories.Click
		Dim frmCatList As New frmCategoryList
		frmCatList.Enabled = true
		frmCatList.ShowDialog()
		frmCatList.Dispose()
        If Not IsNothing(g_frmSplit) Then g_frmSplit.RefreshMenu()
    End Sub

	''' <summary>
	''' Conditions, Quantity Types, Condition Basis, Location and Pricing all reuse frmLookupList
	''' and differ only in LookupCode and WindowTitle. These are set before Show. Each click creates
	''' a new modeless MDI child of g_frmSplit, so repeated clicks open more windows.
	''' </summary>
	Friend Sub MenuEditConditions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditConditions.Click
		Dim frmCondList As New frmLookupList

		With frmCondList
			.Enabled = True
			.MdiParent = g_frmSplit
			.LookupCode = LOOKUP_CODE_CONDITION
			.WindowTitle = "Conditions"
			.Show()
			.Activate()
		End With
	End Sub

	Friend Sub MenuEditQtyTypes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditQtyTypes.Click
		Dim FormObj As New frmLookupList

		With FormObj
			.Enabled = True
			.MdiParent = g_frmSplit
			.LookupCode = LOOKUP_CODE_QTYTYPE
			.WindowTitle = "Quantity Types"
			.Show()
			.Activate()
		End With
    End Sub

	Friend Sub MenuEditBasedOn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditBasedOn.Click
		Dim FormObj As New frmLookupList

		With FormObj
			.Enabled = True
			.MdiParent = g_frmSplit
			.LookupCode = LOOKUP_CODE_BASEDON
			.WindowTitle = "Condition Basis"
			.Show()
			.Activate()
		End With
    End Sub

    Friend Sub MenuEditLocation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditLocation.Click
		Dim FormObj As New frmLookupList

		With FormObj
			.Enabled = True
			.MdiParent = g_frmSplit
			.LookupCode = LOOKUP_CODE_LOCATION
			.WindowTitle = "Location"
			.Show()
			.Activate()
		End With
    End Sub

	Friend Sub MenuEditPricing_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditPricing.Click
		Dim FormObj As New frmLookupList

		With FormObj
			.Enabled = True
			.MdiParent = g_frmSplit
			.LookupCode = LOOKUP_CODE_PRICING
			.WindowTitle = "Pricing"
			.Show()
			.Activate()
		End With
    End Sub

    ''' <summary>
    ''' Vendors and Users use their own list forms and set only WindowTitle, with no LookupCode.
    ''' </summary>
    Friend Sub MenuEditVendors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditVendors.Click
		Dim FormObj As New frmVendorList

		With FormObj
			.Enabled = True
			.MdiParent = g_frmSplit
			.WindowTitle = "Vendors"
			.Show()
			.Activate()
		End With
    End Sub

    Friend Sub MenuEditUsers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditUsers.Click
		Dim FormObj As New frmUserList

		With FormObj
			.Enabled = True
			.MdiParent = g_frmSplit
			.WindowTitle = "Users"
			.Show()
			.Activate()
		End With
    End Sub

    ''' <summary>
    ''' Links opens frmLinkList in FormListMode.List as an MDI child, and sets no WindowTitle here.
    ''' </summary>
    Friend Sub MenuEditLinks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditLinks.Click
		Dim FormObj As New frmLinkList

		With FormObj
			.Enabled = True
			.MdiParent = g_frmSplit
			.FormMode = FormListMode.List
			.Show()
			.Activate()
		End With
    End Sub

    ''' <summary>
    ''' Reports runs modally and is disposed as soon as it closes. No menu refresh follows, unlike
    ''' Categories.
    ''' </summary>
    Friend Sub MenuEditReports_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditReports.Click
		Dim objReports As New frmReports

		objReports.ShowDialog()
		objReports.Dispose()
		objReports = Nothing
    End Sub
#End Region

#Region" Actions "
	Friend Sub MenuActionsSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuActionsSearch.Click
		' Search, like the lookup lists, creates a new modeless MDI child of g_frmSplit on every
		' click.
		Dim frmSearch As New CoinVault.frmCoinSearch
		
		With frmSearch
			.Enabled = True
			.MdiParent = g_frmSplit
			.Show()
			.Activate()
		End With
    End Sub

    ''' <summary>
    ''' About runs modally and is disposed as soon as it closes.
    ''' </summary>
    Friend Sub MenuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAbout.Click
		Dim objAbout As New frmAbout

		objAbout.ShowDialog()
		objAbout.Dispose()
		objAbout = Nothing
    End Sub

	''' <summary>
	''' This handler is overridable, so a derived form can replace printing. The base version prints
	''' the grid of g_frmCoinList, which must exist.
	''' </summary>
	Public Overridable Sub MenuActionsPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuActionsPrint.Click
		g_frmCoinList.PrintGrid()
	End Sub

	''' <summary>
	''' frmLinks is shown modeless and not as an MDI child. Clearing the local reference afterwards
	''' does not close the form.
	''' </summary>
	Friend Sub MenuActionsLinks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuActionsLinks.Click
		Dim FormObj As New frmLinks

		FormObj.Show()
		FormObj = Nothing
    End Sub

#End Region
#End Region

#Region " Context menu click events "
	' Refresh
	Public Overridable Sub ctxtMenuGridRefresh_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuGridRefresh.Click
	End Sub
	
	' Details
	Public Overridable Sub ctxtMenuGridDetails_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuGridDetails.Click
	End Sub

	' Print
	Public Overridable Sub ctxtMenuGridPrint_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuGridPrint.Click
	End Sub

#End Region

#Region " Read User-defined Report Columns from the Registry"

	''' <summary>
	''' Returns True only when SOFTWARE\PribeLix\CoinVault\GridSettings exists under the current
	''' user. A missing key at any level returns False and changes no column global. An exception
	''' also returns False, and any globals already assigned keep their new values.
	''' </summary>
	Public Function ReadReportColumnsFromRegistry() As Boolean
		' bStatus stays False unless every level of the key path opens and every value is read.
		Dim bStatus As Boolean = False
		Try
			Dim objRegistryKey As Microsoft.Win32.RegistryKey
			Dim objRegistryCoinVaultKey As Microsoft.Win32.RegistryKey
			Dim objRegistryGridSettingsKey As Microsoft.Win32.RegistryKey

			Dim objRegistryApp As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
			' If SOFTWARE cannot be opened, OpenSubKey returns Nothing and the next line throws.
			' The catch then returns False.
			Dim objRegistrySoftware As Microsoft.Win32.RegistryKey = objRegistryApp.OpenSubKey("SOFTWARE", True)

			' Each nested OpenSubKey returns Nothing when its subkey is absent. The chain of
			' IsNothing checks stops at the first missing level, so no global is touched.
			objRegistryKey = objRegistrySoftware.OpenSubKey("PribeLix")
			If False = IsNothing(objRegistryKey) Then
				objRegistryCoinVaultKey = objRegistryKey.OpenSubKey("CoinVault")
				If False = IsNothing(objRegistryCoinVaultKey) Then
					objRegistryGridSettingsKey = objRegistryCoinVaultKey.OpenSubKey("GridSettings")
					If False = IsNothing(objRegistryGridSettingsKey) Then
						' GetValue returns Nothing for an absent value name, and the assignment
						' turns that into the global's default value. A stored value that cannot
						' be converted to the global's type throws, which leaves the earlier
						' globals in this list already assigned.
						g_bColYear = objRegistryGridSettingsKey.GetValue("chkYear")
						g_bColOtherDesignation = objRegistryGridSettingsKey.GetValue("chkOtherDesignation")
						g_bColQuantity = objRegistryGridSettingsKey.GetValue("chkQuantity")
						g_bColType = objRegistryGridSettingsKey.GetValue("chkType")
						g_bColCategory = objRegistryGridSettingsKey.GetValue("chkCategory")
						g_bColCondition = objRegistryGridSettingsKey.GetValue("chkCondition")
						g_bColConditionBasis = objRegistryGridSettingsKey.GetValue("chkConditionBasis")
						g_bColLocation = objRegistryGridSettingsKey.GetValue("chkLocation")
						g_bColWanted = objRegistryGridSettingsKey.GetValue("chkWanted")
						g_bColPurchasePrice = objRegistryGridSettingsKey.GetValue("chkPurchasePrice")
						g_bColPurchaseUnits = objRegistryGridSettingsKey.GetValue("chkPurchaseUnits")
						g_bColPurchaseDate = objRegistryGridSettingsKey.GetValue("chkPurchaseDate")
						g_bColPurchasedFrom = objRegistryGridSettingsKey.GetValue("chkPurchasedFrom")
						g_bColPurchasePO = objRegistryGridSettingsKey.GetValue("chkPurchasePO")
						g_bColForSale = objRegistryGridSettingsKey.GetValue("chkForSale")
						g_bColCurrentValue = objRegistryGridSettingsKey.GetValue("chkCurrentValue")
						g_bColCurrentValueUnits = objRegistryGridSettingsKey.GetValue("chkCurrentValueUnits")
						g_bColCurrentValueDate = objRegistryGridSettingsKey.GetValue("chkCurrentValueDate")
						g_bColID = objRegistryGridSettingsKey.GetValue("chkID")
						g_bColDescription = objRegistryGridSettingsKey.GetValue("chkDescription")

						bStatus = True
					End If
				End If
			End If
			' Keys are closed innermost first. Variables that were never assigned are still
			' Nothing and are skipped. An exception before this point skips every Close call.
			If False = IsNothing(objRegistryGridSettingsKey) Then objRegistryGridSettingsKey.Close()
			If False = IsNothing(objRegistryCoinVaultKey) Then objRegistryCoinVaultKey.Close()
			If False = IsNothing(objRegistryKey) Then objRegistryKey.Close()
			objRegistrySoftware.Close()
		Catch Ex As Exception
			bStatus = False
		End Try
	
		Return bStatus
	
	End Function

#End Region

End Class
