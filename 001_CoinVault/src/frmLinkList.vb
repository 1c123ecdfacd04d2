Option Explicit On

''' <summary>
''' The saved links, opened from Edit > Links.
''' </summary>
Public Class frmLinkList
    Inherits cBaseListForm

    Private m_iFormMode As Integer = FormListMode.List

    Public Property FormMode() As Integer
        Get
            Return m_iFormMode
        End Get
        Set(ByVal Value As Integer)
            m_iFormMode = Value
        End Set
    End Property

    Protected Overrides Sub SetupGrid()
        ' Publishes this instance in g_frmLinkList each time the grid is set up, so other forms
        ' reach the open list through that global.
        g_frmLinkList = Me
        Me.Text = "Links"
        ' The same mapping name is handed to GetLinks in LoadList.
        m_strMappingName = "Links"
        ' The ID column is given width 0, and Name gets twice GRID_WIDTH_CATEGORY_COL.
        AddColumn("ID", "LinkID", 0)
        AddColumn("Name", "LinkName", GRID_WIDTH_CATEGORY_COL * 2)
        AddColumn("Address", "LinkURL", GRID_WIDTH_DESC_COL)
    End Sub

    Protected Overrides Function LoadList(ByRef objDS As DataSet, ByVal arrErrors As ArrayList) As Boolean
        Dim objDT As DataTable
        ' objDT is only passed through; the rows reach the base form through the ByRef objDS.
        Return New cLink().GetLinks(1, objDT, objDS, m_strMappingName, arrErrors)
    End Function

    Protected Overrides Function CreateEditForm() As cBaseEditForm
        ' A new frmLinkEdit on each call, so no field values carry over from one edit to the next.
        Return New frmLinkEdit
    End Function

End Class
