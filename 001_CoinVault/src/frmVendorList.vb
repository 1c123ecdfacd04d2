Option Explicit On

''' <summary>
''' The vendors, opened from Edit > Vendors.
''' </summary>
Public Class frmVendorList
    Inherits cBaseListForm

    Protected Overrides Sub SetupGrid()
        ' Publishes this instance in g_frmVendorList for other forms to reach.
        g_frmVendorList = Me
        m_strMappingName = "Vendors"
        AddColumn("ID", "VendorID", 0)
        ' Widths are sums of the shared constants. Company and Web Site are each a category column
        ' plus an amount column wide, and Phone is an amount column plus an ID column.
        AddColumn("Company", "CompanyName", GRID_WIDTH_CATEGORY_COL + GRID_WIDTH_AMOUNT_COL)
        AddColumn("Phone", "Phone", GRID_WIDTH_AMOUNT_COL + GRID_WIDTH_ID_COL)
        AddColumn("Web Site", "URL", GRID_WIDTH_CATEGORY_COL + GRID_WIDTH_AMOUNT_COL)
        AddColumn("Contact 1", "Contact1Name", GRID_WIDTH_CATEGORY_COL)
        AddColumn("Contact 2", "Contact2Name", GRID_WIDTH_CATEGORY_COL)
    End Sub

    Protected Overrides Function LoadList(ByRef objDS As DataSet, ByVal arrErrors As ArrayList) As Boolean
        Dim objDT As DataTable
        ' Asks GetVendors for the ByVendorID sort; objDT is only passed through, and the rows
        ' reach the grid by the ByRef objDS.
        Return New cVendor().GetVendors(cVendor.VendorSortIDs.ByVendorID, objDT, objDS, m_strMappingName, arrErrors)
    End Function

    Protected Overrides Function CreateEditForm() As cBaseEditForm
        ' A fresh frmVendorEdit per call, so its 21 boxes start empty each time.
        Return New frmVendorEdit
    End Function

End Class
