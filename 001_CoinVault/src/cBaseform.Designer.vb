Partial Class cBaseform
Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
	Friend WithEvents MenuFile As System.Windows.Forms.MenuItem
	Friend WithEvents MenuSignIn As System.Windows.Forms.MenuItem
	Friend WithEvents MenuSignOut As System.Windows.Forms.MenuItem
	Friend WithEvents MenuSep1 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuExitApp As System.Windows.Forms.MenuItem
	Friend WithEvents MenuEdit As System.Windows.Forms.MenuItem
	Friend WithEvents MenuEditCategories As System.Windows.Forms.MenuItem
	Friend WithEvents MenuEditConditions As System.Windows.Forms.MenuItem
	Friend WithEvents MenuEditQtyTypes As System.Windows.Forms.MenuItem
	Friend WithEvents MenuEditBasedOn As System.Windows.Forms.MenuItem
	Friend WithEvents MenuEditLocation As System.Windows.Forms.MenuItem
	Friend WithEvents MenuEditPricing As System.Windows.Forms.MenuItem
	Friend WithEvents MenuEditVendors As System.Windows.Forms.MenuItem
	Friend WithEvents MenuEditUsers As System.Windows.Forms.MenuItem
	Friend WithEvents MenuEditLinks As System.Windows.Forms.MenuItem
	Friend WithEvents MenuEditReports As System.Windows.Forms.MenuItem
	Friend WithEvents MenuActions As System.Windows.Forms.MenuItem
	Friend WithEvents MenuActionsSearch As System.Windows.Forms.MenuItem
	Friend WithEvents MenuActionsPrint As System.Windows.Forms.MenuItem
	Friend WithEvents MenuActionsLinks As System.Windows.Forms.MenuItem
	Friend WithEvents MenuHelp As System.Windows.Forms.MenuItem
	Friend WithEvents MenuAbout As System.Windows.Forms.MenuItem
	Friend WithEvents ctxtMenuGridRefresh As System.Windows.Forms.MenuItem
	Friend WithEvents ctxtMenuGridDetails As System.Windows.Forms.MenuItem
	Friend WithEvents ctxtMenuGridPrint As System.Windows.Forms.MenuItem

	' Grid Context Menu Declaration
	Friend GridContextMenu As ContextMenu

#End Region

End Class
