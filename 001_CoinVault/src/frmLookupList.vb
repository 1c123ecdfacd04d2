Option Explicit On

''' <summary>
''' The entries of one lookup list (LookupCode), opened from the Edit menu.
''' </summary>
Public Class frmLookupList
    Inherits cBaseListForm

    ''' <summary>
    ''' Picks which lookup list LoadList reads, and is handed on to every edit form that
    ''' CreateEditForm makes.
    ''' </summary>
    Private m_strLookupCode As String = ""

    Public Property LookupCode() As String
        Get
            Return m_strLookupCode
        End Get
        Set(ByVal Value As String)
            m_strLookupCode = Value
        End Set
    End Property

    ''' <summary>
    ''' No window title is set here, so the form keeps the title it already has, and CreateEditForm
    ''' copies that title to each edit form.
    ''' </summary>
    Protected Overrides Sub SetupGrid()
        ' Publishes this instance in the global g_frmLookupList for other forms to reach.
        g_frmLookupList = Me
        m_strMappingName = "Lookup"
        AddColumn("ID", "LookupID", 0)
        AddColumn("Value", "LookupValue", GRID_WIDTH_ID_COL * 2)
        AddColumn("Name", "LookupName", GRID_WIDTH_CATEGORY_COL * 2)
        AddColumn("Sort Order", "SortOrder", GRID_WIDTH_AMOUNT_COL)
        AddColumn("Notes", "Notes", GRID_WIDTH_DESC_COL)
    End Sub

    Protected Overrides Function LoadList(ByRef objDS As DataSet, ByVal arrErrors As ArrayList) As Boolean
        Dim objDT As DataTable
        Return New cLookup().GetLookupValues(m_strLookupCode, 1, objDT, objDS, m_strMappingName, arrErrors)
    End Function

    Protected Overrides Function CreateEditForm() As cBaseEditForm
        ' The edit form receives this list's code, so a new entry saves into the same list, and
        ' this list's title, so both windows read alike.
        Dim objEdit As New frmLookupEdit
        objEdit.LookupCode = m_strLookupCode
        objEdit.Text = Me.Text
        Return objEdit
    End Function

End Class
