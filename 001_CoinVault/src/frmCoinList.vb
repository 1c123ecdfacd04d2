Option Explicit On

''' <summary>
''' The coin list: an MDI child of the main window showing the coins of the category chosen in
''' its tree. Its columns follow the g_bCol flags that Edit > Reports sets.
''' </summary>
Public Class frmCoinList
    Inherits cBaseform

    ''' <summary>
    ''' One name ties the table that GetCoins fills, the table style, both grid bindings and the
    ''' CurrencyManager that PrintGrid looks up; all of them must agree.
    ''' </summary>
    Private m_strMappingName As String = "Coins"
    Private m_iCategoryID As Integer = CATEGORY_ALL_ID
    ''' <summary>
    ''' This is a one-shot setting: DisplayResults honours it for the next reload only, then sets it
    ''' back to Top.
    ''' </summary>
    Private m_iGridRowInitial As Integer = InitialGridRow.Top
    ''' <summary>
    ''' A single DataSet lives for the life of the form; Load creates it, GetCoins refills it,
    ''' ClearGrid empties it, and MoveToRow, PrintGrid and GoToDetailsPage read from it.
    ''' </summary>
    Private m_objDS As DataSet

    Public Sub New()
        MyBase.New(False)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The category whose coins are listed; CATEGORY_ALL_ID lists every coin.
    ''' </summary>
    Public Property CategoryID() As Integer
        Get
            Return m_iCategoryID
        End Get
        Set(ByVal Value As Integer)
            m_iCategoryID = Value
        End Set
    End Property

    ''' <summary>
    ''' Which row is current after the next reload, an InitialGridRow value.
    ''' </summary>
    Public Property GridRowInitial() As Integer
        Get
            Return m_iGridRowInitial
        End Get
        Set(ByVal Value As Integer)
            m_iGridRowInitial = Value
        End Set
    End Property

#Region "Methods"
    Private Sub frmCoinList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Save a copy of this form in a global variable 
        ' so that we can access it from other forms.
        g_frmCoinList = Me

        SetupGrid()
        ' Bound to an empty table until sign-in, since Mono's DataGrid needs a data source when
        ' it loses the focus.
        m_objDS = New DataSet
        ' Adding a table by name creates an empty "Coins" table; ClearGrid clears Tables(0), so
        ' this must stay the first table.
        m_objDS.Tables.Add(m_strMappingName)
        BindReadOnlyGrid(gridList, m_objDS, m_strMappingName)
        ' Add, Details and the grid's context menu are on only for a validated user; the Enable
        ' and Disable methods are public, so sign-in and sign-out can switch them later.
        If m_bUserValidated Then
            EnableButtons()
            EnableContextMenu()
        Else
            DisableButtons()
            DisableContextMenu()
        End If
    End Sub

    ''' <summary>
    ''' The list stays docked beside the tree: when a maximized window closes, Mono maximizes the
    ''' next child, and a docked form that is maximized loses its layout.
    ''' </summary>
    Private Sub frmCoinList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If WindowState = FormWindowState.Maximized Then WindowState = FormWindowState.Normal
    End Sub

    Private Sub DisplayResults()
        Dim arrErrors As New ArrayList
        Dim objCoin As New cCoin
        Dim objDT As DataTable

        ClearGrid()
        ' On success the grid is rebound to m_objDS, and the current row is either the first row
        ' or, for Bottom, the last, e.g. with 12 rows CurrentRowIndex becomes 11.
        If objCoin.GetCoins(g_iGroupID, g_iAccountID, cCoin.CoinSortIDs.ByCoinID, objDT, m_objDS, m_strMappingName, arrErrors, m_iCategoryID) Then
            BindReadOnlyGrid(gridList, m_objDS, m_strMappingName)
            If m_iGridRowInitial = InitialGridRow.Bottom Then
                gridList.CurrentRowIndex = objDT.Rows.Count - 1
            Else
                gridList.CurrentRowIndex = 0
            End If
        ElseIf arrErrors.Count > 0 Then
            MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleEntryError, "Coin Vault")
        ElseIf Not IsNothing(m_objDS) Then
            BindReadOnlyGrid(gridList, m_objDS, m_strMappingName)
        End If
        ' Resetting here makes a Bottom request last for exactly one reload.
        m_iGridRowInitial = InitialGridRow.Top
    End Sub

    ''' <summary>
    ''' One column a ticked g_bCol flag, after the hidden CoinID column that Details reads.
    ''' </summary>
    Private Sub SetupGrid()
        ' A new style is built on each call, so columns switched in Edit > Reports appear or
        ' vanish on the next rebuild.
        Dim objTableStyle As New DataGridTableStyle
        objTableStyle.MappingName = m_strMappingName
        objTableStyle.BackColor = Color.Ivory
        objTableStyle.HeaderFont = gridList.HeaderFont

        ' CoinID is added whatever the flags say; its width of 0 keeps it hidden.
        AddTextColumn(objTableStyle, True, "ID", "CoinID", 0)
        AddTextColumn(objTableStyle, g_bColYear, "Year", "YearMint", GRID_WIDTH_AMOUNT_COL)
        AddTextColumn(objTableStyle, g_bColOtherDesignation, "Other Designation", "CoinOther", GRID_WIDTH_AMOUNT_COL)
        AddTextColumn(objTableStyle, g_bColQuantity, "Quantity", "Quantity", GRID_WIDTH_AMOUNT_COL)
        AddTextColumn(objTableStyle, g_bColType, "Type", "QtyTypeName", GRID_WIDTH_CATEGORY_COL)
        AddTextColumn(objTableStyle, g_bColCategory, "Category", "categoryname", GRID_WIDTH_CATEGORY_COL)
        AddTextColumn(objTableStyle, g_bColCondition, "Condition", "ConditionName", GRID_WIDTH_CATEGORY_COL)
        AddTextColumn(objTableStyle, g_bColConditionBasis, "Condition Basis", "ConditionBasisName", GRID_WIDTH_AMOUNT_COL)
        AddTextColumn(objTableStyle, g_bColLocation, "Location", "LocationName", GRID_WIDTH_CATEGORY_COL)
        AddBoolColumn(objTableStyle, g_bColWanted, "Wanted", "Wanted")
        AddTextColumn(objTableStyle, g_bColPurchasePrice, "Purchase Price", "PurchasePrice", GRID_WIDTH_AMOUNT_COL)
        AddTextColumn(objTableStyle, g_bColPurchaseUnits, "Purchase Units", "PurchUnitName", GRID_WIDTH_AMOUNT_COL)
        AddTextColumn(objTableStyle, g_bColPurchaseDate, "Purchase Date", "PurchDate", GRID_WIDTH_DATE_COL)
        AddTextColumn(objTableStyle, g_bColPurchasedFrom, "Purchased From", "PurchVendorName", GRID_WIDTH_CATEGORY_COL)
        AddTextColumn(objTableStyle, g_bColPurchasePO, "Purchase PO", "PurchPO", GRID_WIDTH_AMOUNT_COL)
        AddBoolColumn(objTableStyle, g_bColForSale, "For Sale", "ForSale")
        AddTextColumn(objTableStyle, g_bColCurrentValue, "Current Value", "CurrentValue", GRID_WIDTH_AMOUNT_COL)
        AddTextColumn(objTableStyle, g_bColCurrentValueUnits, "Current Value Units", "CurrentUnitName", GRID_WIDTH_AMOUNT_COL)
        AddTextColumn(objTableStyle, g_bColCurrentValueDate, "Current Value Date", "CurrentDate", GRID_WIDTH_DATE_COL)
        AddTextColumn(objTableStyle, g_bColID, "Catalog ID", "CatalogID", GRID_WIDTH_AMOUNT_COL)
        AddTextColumn(objTableStyle, g_bColDescription, "Description", "Description", GRID_WIDTH_DESC_COL)

        ' Clearing first makes the rebuilt style replace the old one, since both use the same
        ' mapping name.
        gridList.TableStyles.Clear()
        gridList.TableStyles.Add(objTableStyle)
    End Sub

    Private Sub AddTextColumn(ByVal objTableStyle As DataGridTableStyle, ByVal bShow As Boolean, ByVal strHeader As String, ByVal strMapping As String, ByVal iWidth As Integer)
        ' A column whose flag is off is not added at all, rather than added with a width of 0.
        If Not bShow Then Exit Sub
        Dim objTextCol As New DataGridTextBoxColumnEx
        objTextCol.TextBox.Enabled = False
        objTextCol.Alignment = HorizontalAlignment.Left
        objTextCol.HeaderText = strHeader
        objTextCol.MappingName = strMapping
        objTextCol.Width = iWidth
        objTableStyle.GridColumnStyles.Add(objTextCol)
    End Sub

    Private Sub AddBoolColumn(ByVal objTableStyle As DataGridTableStyle, ByVal bShow As Boolean, ByVal strHeader As String, ByVal strMapping As String)
        If Not bShow Then Exit Sub
        Dim objBoolCol As New DataGridBoolColumnEx
        objBoolCol.HeaderText = strHeader
        objBoolCol.MappingName = strMapping
        ' Check-box columns have a fixed width of twice GRID_WIDTH_ID_COL, whatever their header
        ' says.
        objBoolCol.Width = GRID_WIDTH_ID_COL * 2
        objTableStyle.GridColumnStyles.Add(objBoolCol)
    End Sub

    Public Sub ClearGrid()
        If Not IsNothing(m_objDS) Then
            ' Tables(0) is the "Coins" table created in Load; its rows are removed, but the table
            ' and its binding stay.
            m_objDS.Tables(0).Clear()
        End If
    End Sub

    ''' <summary>
    ''' Reloads the rows; after Edit > Reports (g_bReloadGrid) the columns are built again first.
    ''' </summary>
    Public Sub RefreshScreen()
        ' The flag is cleared once the columns are rebuilt, so later refreshes reload only the
        ' rows.
        If g_bReloadGrid Then
            SetupGrid()
            g_bReloadGrid = False
        End If
        DisplayResults()
    End Sub

    Public Sub EnableButtons()
        butAdd.Enabled = True
        butDetails.Enabled = True
    End Sub

    Public Sub DisableButtons()
        butAdd.Enabled = False
        butDetails.Enabled = False
    End Sub

    Public Sub EnableContextMenu()
        gridList.ContextMenu = GridContextMenu
    End Sub

    Public Sub DisableContextMenu()
        gridList.ContextMenu = Nothing
    End Sub

    Public Sub PrintGrid()
        If IsNothing(m_objDS) Then Exit Sub
        ' The table and the form's CurrencyManager for "Coins" are passed, so the print follows
        ' the rows and position the grid shows.
        gridList.Print(Nothing, m_objDS.Tables(m_strMappingName), CType(BindingContext(m_objDS, m_strMappingName), CurrencyManager))
    End Sub

    ''' <summary>
    ''' Moves the current row one down (GetNextCoinID) or up (GetPrevCoinID), staying on the
    ''' last or first row, and returns its CoinID.
    ''' </summary>
    Public Function GetNextCoinID() As Integer
        ' If row 4 is current, row 5 is asked for; MoveToRow keeps the result inside the table.
        Return MoveToRow(gridList.CurrentRowIndex + 1)
    End Function

    Public Function GetPrevCoinID() As Integer
        Return MoveToRow(gridList.CurrentRowIndex - 1)
    End Function

    Private Function MoveToRow(ByVal iRow As Integer) As Integer
        Dim iCount As Integer = m_objDS.Tables(m_strMappingName).Rows.Count
        ' The index is clamped to the table: with 10 rows, 10 becomes 9 and -1 becomes 0. This
        ' needs at least one row.
        gridList.CurrentRowIndex = Math.Max(0, Math.Min(iRow, iCount - 1))
        ' The CoinID is read through DefaultView, so the index follows the order the grid shows.
        Return CInt(m_objDS.Tables(m_strMappingName).DefaultView(gridList.CurrentRowIndex)("CoinID"))
    End Function

    Private Sub GoToDetailsPage()
        ' Nothing opens while the form has no DataSet, no current row or an empty table.
        If IsNothing(m_objDS) OrElse gridList.CurrentRowIndex < 0 OrElse m_objDS.Tables(m_strMappingName).Rows.Count = 0 Then Exit Sub

        Dim objchildEditform As New frmCoinEdit
        objchildEditform.CoinID = CInt(m_objDS.Tables(m_strMappingName).DefaultView(gridList.CurrentRowIndex)("CoinID"))
        objchildEditform.FormMode = FormAction.Edit
        ' The coin opens as another MDI child of g_frmSplit, beside the list rather than over it
        ' as a dialog.
        objchildEditform.MdiParent = g_frmSplit
        objchildEditform.Show()
    End Sub
#End Region

#Region "Button Handlers"
    Private Sub butAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAdd.Click
        Dim objchildEditform As New frmCoinEdit
        objchildEditform.FormMode = FormAction.Add
        ' A negative category ID becomes 0 as the new coin's starting category, e.g. -1 becomes 0;
        ' a real category passes through unchanged.
        objchildEditform.CategoryIDInitial = Math.Max(m_iCategoryID, 0)
        objchildEditform.ConditionIDInitial = g_iConditionIDInitial
        objchildEditform.ConditionBasisIDInitial = g_iConditionBasisIDInitial
        objchildEditform.QtyTypeIDInitial = g_iQtyTypeIDInitial
        objchildEditform.MdiParent = g_frmSplit
        objchildEditform.Show()
    End Sub

    Private Sub butDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDetails.Click
        GoToDetailsPage()
    End Sub
#End Region

#Region "Grid Handlers"
    Private Sub gridList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridList.DoubleClick
        ' Unlike the Details button, a double-click can reach the grid while Details is off, so it
        ' checks that button first and opens nothing before sign-in.
        If butDetails.Enabled Then GoToDetailsPage()
    End Sub

    Public Overrides Sub ctxtMenuGridRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Refresh goes through RefreshScreen, so a column rebuild that Edit > Reports left pending
        ' is done too.
        RefreshScreen()
    End Sub

    Public Overrides Sub ctxtMenuGridDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GoToDetailsPage()
    End Sub

    Public Overrides Sub ctxtMenuGridPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PrintGrid()
    End Sub
#End Region

End Class
