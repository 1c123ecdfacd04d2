Option Explicit On

''' <summary>
''' Actions > Search: the criteria that cCoin.SearchCoin reads, the coins it finds and its
''' "Search for: ..." text. A double-click on a result opens the coin.
''' </summary>
Public Class frmCoinSearch
    Inherits cBaseform

    ''' <summary>
    ''' These are plain Friend fields without WithEvents, since none of them has a handler; the
    ''' constructor fills each of them through AddCriterion.
    ''' </summary>
    Friend txtYear, txtMint, txtCoinOther, txtQty, txtPurchPrice, txtCurrentValue, txtDescription, txtID, txtPurchPO, txtPurchDate, txtCurrentDate As TextBox
    Friend cbCategory, cbCondition, cbBasedOn, cbLocation, cbQtyCompare, cbQtyType, cbPUnits, cbCUnits, cbPFrom As ComboBox
    Friend chkWanted, chkForSale As CheckBox
    Friend WithEvents butSearch As Button
    Friend WithEvents gridResults As DataGrid
    Friend lblSearchFor As Label

    ''' <summary>
    ''' This names the table that SearchCoin fills, and it is the name both grid bindings use.
    ''' </summary>
    Private m_strMappingName As String = "Coins"
    ''' <summary>
    ''' This is the layout cursor for AddCriterion: each call places a label and its control at
    ''' (m_iLeft, m_iTop), then moves down 26 pixels.
    ''' </summary>
    Private m_iTop As Integer = 8
    Private m_iLeft As Integer = 8

    Public Sub New()
        MyBase.New(False)
        Me.Text = "Coin Search"
        Me.ClientSize = New System.Drawing.Size(760, 560)
        txtYear = AddCriterion("Year:", New TextBox)
        txtMint = AddCriterion("Mint:", New TextBox)
        txtCoinOther = AddCriterion("Other Designation:", New TextBox)
        cbCategory = AddCriterion("Category:", New ComboBox)
        cbCondition = AddCriterion("Condition:", New ComboBox)
        cbBasedOn = AddCriterion("Condition Basis:", New ComboBox)
        cbLocation = AddCriterion("Location:", New ComboBox)
        cbQtyCompare = AddCriterion("Quantity Compare:", New ComboBox)
        txtQty = AddCriterion("Quantity:", New TextBox)
        cbQtyType = AddCriterion("Quantity Type:", New ComboBox)
        ' The second column of criteria starts at x = 384, back at the top; the left column has
        ' ended at 8 + 10 × 26 = 268.
        m_iLeft = 384 : m_iTop = 8
        txtPurchPrice = AddCriterion("Purchase Price:", New TextBox)
        cbPUnits = AddCriterion("Purchase Units:", New ComboBox)
        txtPurchDate = AddCriterion("Purchase Date:", New TextBox)
        cbPFrom = AddCriterion("Purchased From:", New ComboBox)
        txtPurchPO = AddCriterion("Purchase PO:", New TextBox)
        txtCurrentValue = AddCriterion("Current Value:", New TextBox)
        cbCUnits = AddCriterion("Current Units:", New ComboBox)
        txtCurrentDate = AddCriterion("Current Value Date:", New TextBox)
        txtID = AddCriterion("Catalog ID:", New TextBox)
        txtDescription = AddCriterion("Description:", New TextBox)
        chkWanted = AddCriterion("Wanted:", New CheckBox)
        chkForSale = AddCriterion("For Sale:", New CheckBox)
        cbQtyCompare.DropDownStyle = ComboBoxStyle.DropDownList
        cbQtyCompare.Items.AddRange(New Object() {"=", ">", "<"})
        ' Only "=", ">" and "<" can be chosen, "=" is the default, and the search reads the choice
        ' as text.
        cbQtyCompare.SelectedIndex = 0

        butSearch = New Button
        butSearch.Text = "Search"
        ' After the twelve right-hand criteria, m_iTop is 8 + 12 × 26 = 320, so the button and the
        ' "Search for" label sit at y = 320.
        butSearch.Location = New System.Drawing.Point(664, m_iTop)
        lblSearchFor = New Label
        lblSearchFor.Location = New System.Drawing.Point(8, m_iTop)
        lblSearchFor.Size = New System.Drawing.Size(640, 32)
        gridResults = New DataGrid
        gridResults.CaptionVisible = False
        gridResults.ReadOnly = True
        gridResults.Location = New System.Drawing.Point(8, m_iTop + 36)
        ' The grid starts at 320 + 36 = 356 and is 552 − 320 − 36 = 196 pixels high; its anchors
        ' let it grow with the window.
        gridResults.Size = New System.Drawing.Size(744, 552 - m_iTop - 36)
        gridResults.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.Controls.AddRange(New Control() {butSearch, lblSearchFor, gridResults})
    End Sub

    ''' <summary>
    ''' The control comes back as Object, so assigning it to the typed fields relies on implicit
    ''' conversion.
    ''' </summary>
    Private Function AddCriterion(ByVal strLabel As String, ByVal objControl As Control) As Object
        Dim lblCriterion As New Label
        lblCriterion.Text = strLabel
        lblCriterion.TextAlign = ContentAlignment.MiddleRight
        lblCriterion.Location = New System.Drawing.Point(m_iLeft, m_iTop)
        lblCriterion.Size = New System.Drawing.Size(120, 20)
        objControl.Location = New System.Drawing.Point(m_iLeft + 128, m_iTop)
        ' Every criterion control, check boxes included, gets the same 220 × 20 box.
        objControl.Size = New System.Drawing.Size(220, 20)
        Me.Controls.AddRange(New Control() {lblCriterion, objControl})
        m_iTop += 26
        Return objControl
    End Function

#Region "Methods"
    Private Sub frmCoinSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' iIndex is passed to each Option call and then becomes that list's SelectedIndex in
        ' BindList.
        Dim iIndex As Integer = 0
        Dim objLookup As New cLookup

        BindList(cbCategory, New cCategory().OptionGetCategories(g_iGroupID, CATEGORY_TYPE_ID_COINS, CATEGORY_SORT_NAME, iIndex, 0, False, True), iIndex)
        BindList(cbCondition, objLookup.OptionGetLookupValues(LOOKUP_CODE_CONDITION, 2, iIndex, 0), iIndex)
        BindList(cbQtyType, objLookup.OptionGetLookupValues(LOOKUP_CODE_QTYTYPE, 2, iIndex, 0), iIndex)
        BindList(cbBasedOn, objLookup.OptionGetLookupValues(LOOKUP_CODE_BASEDON, 2, iIndex, 0), iIndex)
        BindList(cbLocation, objLookup.OptionGetLookupValues(LOOKUP_CODE_LOCATION, 2, iIndex, 0), iIndex)
        BindList(cbPUnits, objLookup.OptionGetLookupValues(LOOKUP_CODE_PRICING, 2, iIndex, 0), iIndex)
        ' The purchase and current units lists each get their own call for the same lookup code.
        BindList(cbCUnits, objLookup.OptionGetLookupValues(LOOKUP_CODE_PRICING, 2, iIndex, 0), iIndex)
        BindList(cbPFrom, New cVendor().OptionGetVendors(2, iIndex, 0), iIndex)
        ' The results grid is bound by name before the first search.
        BindReadOnlyGrid(gridResults, m_strMappingName)
    End Sub

    Private Sub BindList(ByVal cbList As ComboBox, ByVal objItems As ICollection, ByVal iIndex As Integer)
        cbList.DropDownStyle = ComboBoxStyle.DropDownList
        cbList.DataSource = objItems
        cbList.DisplayMember = "ItemName"
        cbList.ValueMember = "ItemID"
        ' The index is set after DataSource, because the list has no items to select before it is
        ' bound.
        cbList.SelectedIndex = iIndex
    End Sub

    Private Sub butSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSearch.Click
        Dim arrErrors As New ArrayList
        Dim objCoin As New cCoin
        Dim objDT As DataTable
        Dim objDS As DataSet
        ' vSearchFor starts as an empty text and is passed to SearchCoin; the label shows whatever
        ' it holds afterwards, even when the search fails.
        Dim vSearchFor As Object = ""

        With objCoin
            .CoinYear = txtYear.Text
            .CoinMint = txtMint.Text
            .CoinOther = txtCoinOther.Text
            ' SelectedValue is the ItemID of the chosen entry, through ValueMember.
            .CategoryID = CInt(cbCategory.SelectedValue)
            .ConditionID = CInt(cbCondition.SelectedValue)
            .ConditionBasisID = CInt(cbBasedOn.SelectedValue)
            .LocationID = CInt(cbLocation.SelectedValue)
            .Quantity = txtQty.Text
            .QuantityCompare = cbQtyCompare.Text
            .QuantityType = CInt(cbQtyType.SelectedValue)
            .PurchUnitID = CInt(cbPUnits.SelectedValue)
            .CurrentUnitID = CInt(cbCUnits.SelectedValue)
            .PurchVendorID = CInt(cbPFrom.SelectedValue)
            .PurchasePrice = txtPurchPrice.Text
            .CurrentValue = txtCurrentValue.Text
            .Description = txtDescription.Text
            .ID = txtID.Text
            .PurchPO = txtPurchPO.Text
            .PurchDate = txtPurchDate.Text
            .CurrentDate = txtCurrentDate.Text
            .Wanted = chkWanted.Checked
            .ForSale = chkForSale.Checked
        End With

        ' The previous results are cleared first, so a failed search leaves the grid empty.
        If Not IsNothing(gridResults.DataSource) Then
            CType(gridResults.DataSource, DataSet).Tables(0).Clear()
        End If
        ' A False result with no errors leaves the emptied table in place, so no matches shows as
        ' an empty grid.
        If objCoin.SearchCoin(g_iGroupID, g_iAccountID, cCoin.CoinSortIDs.ByCoinID, objDT, objDS, m_strMappingName, vSearchFor, arrErrors) Then
            BindReadOnlyGrid(gridResults, objDS, m_strMappingName)
        ElseIf arrErrors.Count > 0 Then
            MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleEntryError, "Coin Vault")
        End If
        lblSearchFor.Text = CStr(vSearchFor)
    End Sub

    Private Sub gridResults_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridResults.DoubleClick
        If IsNothing(gridResults.DataSource) OrElse gridResults.CurrentRowIndex < 0 Then Exit Sub
        ' Rows are read through DefaultView, so CurrentRowIndex matches the order the grid shows.
        Dim objView As DataView = CType(gridResults.DataSource, DataSet).Tables(m_strMappingName).DefaultView
        If objView.Count = 0 Then Exit Sub

        Dim objchildEditform As New frmCoinEdit
        objchildEditform.CoinID = CInt(objView(gridResults.CurrentRowIndex)("CoinID"))
        objchildEditform.FormMode = FormAction.Edit
        ' The coin opens as an MDI child of g_frmSplit, and the search window stays open behind
        ' it.
        objchildEditform.MdiParent = g_frmSplit
        objchildEditform.Show()
    End Sub
#End Region

End Class
