Option Explicit On

''' <summary>
''' The users who may sign in, opened from Edit > Users.
''' </summary>
Public Class frmUserList
    Inherits cBaseListForm

    Protected Overrides Sub SetupGrid()
        ' Publishes this instance in g_frmUserList for other forms to reach.
        g_frmUserList = Me
        m_strMappingName = "Users"
        ' ID gets width 0; the name columns use GRID_WIDTH_CATEGORY_COL and Enabled the narrower
        ' amount width.
        AddColumn("ID", "UserID", 0)
        AddColumn("First Name", "FirstName", GRID_WIDTH_CATEGORY_COL)
        AddColumn("Last Name", "LastName", GRID_WIDTH_CATEGORY_COL)
        AddColumn("Login Name", "LoginName", GRID_WIDTH_CATEGORY_COL)
        AddColumn("Enabled", "Enabled", GRID_WIDTH_AMOUNT_COL)
    End Sub

    Protected Overrides Function LoadList(ByRef objDS As DataSet, ByVal arrErrors As ArrayList) As Boolean
        Dim objDT As DataTable
        ' ByUserID is the sort choice handed to GetUsers; the rows reach the grid through the
        ' ByRef objDS.
        Return New cUser().GetUsers(cUser.UserSortIDs.ByUserID, objDT, objDS, m_strMappingName, arrErrors)
    End Function

    Protected Overrides Function CreateEditForm() As cBaseEditForm
        ' A fresh edit form per call, so nothing typed for one user carries over to the next.
        Return New frmUserEdit
    End Function

End Class
