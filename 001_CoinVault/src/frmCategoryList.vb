Option Explicit On 

''' <summary>
''' Read-only list of the group's categories, from which categories are opened for editing or
''' created.
''' </summary>
Public Class frmCategoryList
    Inherits cBaseform


    ' Constants
    ' Size of each column on the grid
    Public Const GRID_WIDTH_ID_COL As Integer = 25
    ''' <summary>
    ''' Widths are in pixels. The four visible columns add up to 800, the grid's width in the
    ''' designer.
    ''' </summary>
    Public Const GRID_WIDTH_NAME_COL As Integer = 200
    Public Const GRID_WIDTH_PARENT_NAME_COL As Integer = 150
    Public Const GRID_WIDTH_TYPE_NAME_COL As Integer = 150
    Public Const GRID_WIDTH_DESC_COL As Integer = 300

    ''' <summary>
    ''' This is shared by the table style, the query and the data binding, so all three stay in
    ''' step.
    ''' </summary>
    Private m_strMappingName As String = "Categories"

    ' ******************************************************************************
    ' constructor
    '
    ' Parameters:
    '
    ' Modification history:
    '
    ' 
    ' Date      By      Reason
    ' 11/03/05          Created
    ' ******************************************************************************
    Public Sub New()
        MyBase.New(False)
        InitializeComponent()
    End Sub

   
#Region "Methods"
    ' ******************************************************************************
    ' Performs initialization whenever the form is loaded.  
    ' This could include setting the font information for all controls, 
    ' displaying the selected item from the parent window, etc.
    '
    ' Parameters:
    '
    ' Modification history:
    '
    ' Date      By      Reason
    '
    ' ******************************************************************************
    Private Sub frmCategoryList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Save a copy of this form in a global variable 
        ' so that we can access it from other forms.
        g_frmCategoryList = Me

        ' Setup the data grid
        SetupGrid()

        ' Bind the grid to an empty table until the categories are loaded
        BindReadOnlyGrid(gridList, m_strMappingName)

      
        ' Run the search and display the results
        DisplayResults()

    End Sub

    ' ******************************************************************************
    '
    ' Parameters: Return:
    '
    ' Modification history:
    '
    ' 
    ' Date      By      Reason
    '
    ' ******************************************************************************
    Private Function DisplayResults()

        ' The old rows are cleared first, so a failed query leaves an empty grid and never stale
        ' rows.
        ClearGrid()


        Dim arrErrors As New ArrayList
        Dim objCategory As New cCategory


        Dim objDS As DataSet
        Dim objDT As DataTable

        ' On success the categories are bound from objDS under m_strMappingName. On failure the
        ' grid stays bound to the table that ClearGrid just emptied, so the list shows no rows.
        If objCategory.GetCategories(g_iGroupID, _
                                      -1, _
                                      CATEGORY_SORT_CATEGORY_ID, _
                                      objDT, _
                                      objDS, _
                                      m_strMappingName, _
                                      arrErrors, _
                                      -1) Then

            BindReadOnlyGrid(gridList, objDS, m_strMappingName)
        Else
            ' A failure that reports no errors shows no message, and the user just sees an empty
            ' grid.
            If arrErrors.Count > 0 Then
                MsgBox(ConvertErrorArrayToString(arrErrors), _
                         m_objMsgBoxStyleEntryError, _
                         "Coin Vault")
            End If

        End If

    End Function

    ' ******************************************************************************
    ' Internal procedure to set up the grid
    '
    ' Parameters: Return:
    '
    ' Modification history:
    '
    ' 
    ' Date      By      Reason
    ' 06/23/05          Created
    ' ******************************************************************************
    Private Function SetupGrid()

        ' SetupGrid runs once, from Load. Later refreshes only rebind data to this style.
        Dim objTableStyle As New DataGridTableStyle
        Dim objTextCol As DataGridTextBoxColumn

        ' This must match the table name that DisplayResults passes to GetCategories and
        ' SetDataBinding (m_strMappingName). If they differ, the style is not applied and the grid
        ' shows the raw table columns.
        objTableStyle.MappingName = m_strMappingName
        objTableStyle.BackColor = Color.Ivory

        '
        'Define each of the columns for the grid
        '
        'Category ID
        objTextCol = New DataGridTextBoxColumn
        ' Ensure that the text box is read-only
        objTextCol.TextBox.Enabled = False
        objTextCol.Alignment = HorizontalAlignment.Left
        objTextCol.HeaderText = "ID"
        objTextCol.MappingName = "CategoryID"
        ' The ID column is hidden by a zero width but must stay the first column added, because
        ' GoToDetailsPage reads the category ID from column 0 of the current row.
        objTextCol.Width = 0
        objTableStyle.GridColumnStyles.Add(objTextCol)
        objTextCol = Nothing

        'Category Name
        objTextCol = New DataGridTextBoxColumn
        ' Ensure that the text box is read-only
        objTextCol.TextBox.Enabled = False
        objTextCol.Alignment = HorizontalAlignment.Left
        objTextCol.HeaderText = "Category Name"
        objTextCol.MappingName = "CategoryName"
        objTextCol.Width = GRID_WIDTH_NAME_COL
        objTableStyle.GridColumnStyles.Add(objTextCol)
        objTextCol = Nothing

        'Parent Category Name
        objTextCol = New DataGridTextBoxColumn
        ' Ensure that the text box is read-only
        objTextCol.TextBox.Enabled = False
        objTextCol.Alignment = HorizontalAlignment.Left
        objTextCol.HeaderText = "Category Parent"
        objTextCol.MappingName = "ParentName"
        objTextCol.Width = GRID_WIDTH_PARENT_NAME_COL
        objTableStyle.GridColumnStyles.Add(objTextCol)
        objTextCol = Nothing

        'Category Type Name
        objTextCol = New DataGridTextBoxColumn
        ' Ensure that the text box is read-only
        objTextCol.TextBox.Enabled = False
        objTextCol.Alignment = HorizontalAlignment.Left
        objTextCol.HeaderText = "Category Type"
        objTextCol.MappingName = "CategoryTypeName"
        objTextCol.Width = GRID_WIDTH_TYPE_NAME_COL
        objTableStyle.GridColumnStyles.Add(objTextCol)
        objTextCol = Nothing

        'Category Description
        objTextCol = New DataGridTextBoxColumn
        ' Enable the text box so that it can scroll, but keep it read-only
        objTextCol.TextBox.Enabled = True
        ' Multiline and WordWrap are set so long descriptions wrap and the vertical scroll bar has
        ' something to scroll. ReadOnly still blocks edits.
        objTextCol.TextBox.WordWrap = True
        objTextCol.TextBox.MaxLength = 100
        objTextCol.TextBox.Multiline = True
        objTextCol.TextBox.ScrollBars = ScrollBars.Vertical
        objTextCol.TextBox.ReadOnly = True
        objTextCol.Alignment = HorizontalAlignment.Left
        objTextCol.HeaderText = "Description"
        objTextCol.MappingName = "CategoryDesc"
        objTextCol.Width = GRID_WIDTH_DESC_COL
        objTableStyle.GridColumnStyles.Add(objTextCol)
        objTextCol = Nothing

        'Add the table style.
        gridList.TableStyles.Add(objTableStyle)

    End Function

    ' ******************************************************************************
    ' Clears out the grid based around the name
    '
    ' Parameters: Return:
    '
    ' Modification history:
    '
    ' 
    ' Date      By      Reason
    ' 06/23/05          Created
    ' ******************************************************************************
    Private Function ClearGrid()

        ' Only clear the grid if it contains data
        If Not IsNothing(gridList.DataSource) Then
            ' This assumes the grid is bound to a DataSet and clears its first table, so stale
            ' rows disappear before the next query rebinds the grid.
            Dim dt As DataTable = CType(gridList.DataSource, DataSet).Tables(0)
            dt.Clear()
            dt = Nothing
        End If

    End Function

    ' ******************************************************************************
    '
    ' Parameters: Return:
    '
    ' Modification history:
    '
    ' 
    ' Date      By      Reason
    '
    ' ******************************************************************************
    Public Sub RefreshScreen()

        ' This is public so the list can be reloaded from other forms through g_frmCategoryList.
        DisplayResults()

    End Sub

    ' ******************************************************************************
    ' Duplicate code from gridList DoubleClick 
    '
    ' Parameters: Return:
    '
    ' Modification history:
    '
    ' Date      By      Reason
    ' 06/23/05          Created
    ' ******************************************************************************
    Private Function GoToDetailsPage()
        Dim intRow As Integer
        Dim dgCell As DataGridCell

        intRow = gridList.CurrentRowIndex

        ' CurrentRowIndex is -1 when there is no current row, for example when the list is empty,
        ' and then nothing opens.
        ' Mono's grid gives 0 for an empty list, so the rows are counted too.
        If intRow <> -1 AndAlso CType(gridList.DataSource, DataSet).Tables(0).Rows.Count > 0 Then
            dgCell = New DataGridCell
            dgCell.ColumnNumber = 0
            dgCell.RowNumber = intRow

            Dim strID As String = CStr(gridList(dgCell))

            Dim objchildEditform As New frmCategoryEdit
            ' CStr followed by CInt turns the cell text back into the ID, for example "12" becomes
            ' 12.
            objchildEditform.CategoryID = CInt(strID)
            ' Edit mode with CategoryID set opens an existing category. butAdd_Click uses Add mode
            ' for a new one.
            objchildEditform.FormMode = FormAction.Edit

            ' Show opens the edit form without blocking, so this list stays usable and several
            ' edit forms can be open at once. The list does not reload by itself; RefreshScreen
            ' does that.
            objchildEditform.Show()
        End If

    End Function
#End Region

#Region "Button Handlers"
    ' ******************************************************************************
    ' Close the form
    '
    ' Parameters:
    '
    ' Modification history:
    '
    ' Date      By      Reason
    '
    ' ******************************************************************************
    Private Sub butOK_Click(ByVal sender As System.Object, _
                     ByVal e As System.EventArgs) Handles butOK.Click

        ' OK and Cancel both just close the form, because nothing on this screen is edited.
        Close()

    End Sub

    ' ******************************************************************************
    ' Tidy up the form
    '
    ' Parameters:
    '
    ' Modification history:
    '
    ' Date      By      Reason
    '
    ' ******************************************************************************
    Private Sub butCancel_Click(ByVal sender As System.Object, _
                     ByVal e As System.EventArgs) Handles butCancel.Click

        Close()
    End Sub

    ' ******************************************************************************
    ' Bring up the category details page
    '
    ' Parameters:
    '
    ' Modification history:
    '
    ' Date      By      Reason
    ' 06/23/05          Created
    ' ******************************************************************************
    Private Sub butDetails_Click(ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles butDetails.Click

        GoToDetailsPage()

    End Sub
    ' ******************************************************************************
    ' display the category details entry form
    ' in add mode
    '
    ' Parameters:
    '
    ' Modification history:
    '
    ' Date      By      Reason
    ' 06/23/05          Created
    ' ******************************************************************************
    Private Sub butAdd_Click(ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles butAdd.Click

        Dim objchildEditform As New frmCategoryEdit
        ' Add mode opens the edit form for a new category, with no CategoryID set.
        objchildEditform.FormMode = FormAction.Add

        objchildEditform.Show()
        
    End Sub
#End Region

#Region "Grid Handlers"
    ' ******************************************************************************
    '
    ' Parameters:
    '
    ' Modification history:
    '
    ' 
    ' Date      By      Reason
    '
    ' ******************************************************************************
    Private Sub gridList_Click(ByVal sender As Object, _
                ByVal e As System.EventArgs) Handles gridList.Click

   
    End Sub

    ' ******************************************************************************
    ' Get the details of the selected item by bringing
    ' on-screen the details edit page
    '
    ' Parameters:
    '
    ' Modification history:
    '
    ' 
    ' Date      By      Reason
    ' 06/23/05          Created
    ' ******************************************************************************
    Private Sub gridList_DoubleClick(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) Handles gridList.DoubleClick

        ' Double-clicking a row opens it the same way as the Details button.
        GoToDetailsPage()

    End Sub

#End Region

End Class
