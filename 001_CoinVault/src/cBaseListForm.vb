Option Explicit On

''' <summary>
''' The list windows of the Edit menu (lookups, vendors, users, links), in the shape of
''' frmCategoryList: a read-only grid whose first, hidden column holds the row's ID, and Add,
''' Details, OK and Cancel. A child form sets the mapping name, adds its columns in SetupGrid,
''' loads its rows in LoadList and names its edit form in CreateEditForm.
''' </summary>
Public Class cBaseListForm
    Inherits cBaseform

    ''' <summary>
    ''' The grid, the four buttons and the form's size and anchors are built once in
    ''' InitializeComponent; every list window gets the same layout and only the columns and rows
    ''' differ.
    ''' </summary>
    Friend WithEvents gridList As System.Windows.Forms.DataGrid
    Friend WithEvents butAdd As System.Windows.Forms.Button
    Friend WithEvents butDetails As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button

    ''' <summary>
    ''' A child must set this before Load runs, because Load copies it into the table style's
    ''' MappingName and passes it to both grid bindings; a DataGrid applies a table style only to a
    ''' table of the same name.
    ''' </summary>
    Protected m_strMappingName As String = ""
    ''' <summary>
    ''' The only table style of the window: AddColumn fills it while SetupGrid runs, and Load adds
    ''' it to the grid once.
    ''' </summary>
    Private m_objTableStyle As New DataGridTableStyle

    Public Sub New()
        MyBase.New(False)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The window's title.
    ''' </summary>
    Public Property WindowTitle() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
        Me.gridList = New System.Windows.Forms.DataGrid
        Me.butDetails = New System.Windows.Forms.Button
        Me.butAdd = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.butOK = New System.Windows.Forms.Button
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gridList
        '
        Me.gridList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridList.CaptionVisible = False
        Me.gridList.DataMember = ""
        Me.gridList.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridList.Location = New System.Drawing.Point(16, 8)
        Me.gridList.Name = "gridList"
        Me.gridList.ParentRowsVisible = False
        Me.gridList.ReadOnly = True
        Me.gridList.Size = New System.Drawing.Size(600, 336)
        Me.gridList.TabIndex = 15
        '
        'butDetails
        '
        Me.butDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butDetails.Location = New System.Drawing.Point(352, 360)
        Me.butDetails.Name = "butDetails"
        Me.butDetails.Size = New System.Drawing.Size(80, 23)
        Me.butDetails.TabIndex = 14
        Me.butDetails.Text = "Details"
        '
        'butAdd
        '
        Me.butAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butAdd.Location = New System.Drawing.Point(264, 360)
        Me.butAdd.Name = "butAdd"
        Me.butAdd.Size = New System.Drawing.Size(80, 23)
        Me.butAdd.TabIndex = 13
        Me.butAdd.Text = "Add"
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.Location = New System.Drawing.Point(448, 360)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.TabIndex = 12
        Me.butCancel.Text = "Cancel"
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(536, 360)
        Me.butOK.Name = "butOK"
        Me.butOK.TabIndex = 11
        Me.butOK.Text = "OK"
        '
        'cBaseListForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 397)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.butDetails, Me.butAdd, Me.butCancel, Me.butOK, Me.gridList})
        Me.Name = "cBaseListForm"
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#Region "Methods to be over-ridden in child forms"
    Protected Overridable Sub SetupGrid()
    End Sub

    Protected Overridable Function LoadList(ByRef objDS As DataSet, ByVal arrErrors As ArrayList) As Boolean
    End Function

    Protected Overridable Function CreateEditForm() As cBaseEditForm
    End Function
#End Region

#Region "Methods"
    Private Sub cBaseListForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_objTableStyle.BackColor = Color.Ivory
        ' The child's columns go into m_objTableStyle before the style is named and added to the
        ' grid, so the first column it adds is the grid's column 0.
        SetupGrid()
        m_objTableStyle.MappingName = m_strMappingName
        gridList.TableStyles.Add(m_objTableStyle)
        BindReadOnlyGrid(gridList, m_strMappingName)
        DisplayResults()
    End Sub

    ''' <summary>
    ''' Adds a read-only column; a width of 0 hides it.
    ''' </summary>
    Protected Sub AddColumn(ByVal strHeader As String, ByVal strMapping As String, ByVal iWidth As Integer)
        Dim objTextCol As New DataGridTextBoxColumn
        objTextCol.TextBox.Enabled = False
        objTextCol.Alignment = HorizontalAlignment.Left
        objTextCol.HeaderText = strHeader
        objTextCol.MappingName = strMapping
        ' The hidden ID column is read back by GoToDetailsPage as cell (row, 0), so a child's
        ' SetupGrid must add that column first.
        objTextCol.Width = iWidth
        m_objTableStyle.GridColumnStyles.Add(objTextCol)
    End Sub

    Private Sub DisplayResults()
        Dim arrErrors As New ArrayList
        Dim objDS As DataSet

        ' Emptying the old table first means a failed reload leaves an empty grid rather than
        ' stale rows.
        ClearGrid()
        ' An empty list comes back as False with an empty table, which is shown as it is.
        If LoadList(objDS, arrErrors) OrElse arrErrors.Count = 0 Then
            BindReadOnlyGrid(gridList, objDS, m_strMappingName)
        Else
            MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleEntryError, "Coin Vault")
        End If
    End Sub

    Private Sub ClearGrid()
        If Not IsNothing(gridList.DataSource) Then
            ' This assumes the grid is bound to a DataSet whose first table holds the rows.
            CType(gridList.DataSource, DataSet).Tables(0).Clear()
        End If
    End Sub

    ''' <summary>
    ''' This is the hook that cBaseEditForm.RefreshList calls after a save or a delete.
    ''' </summary>
    Public Sub RefreshScreen()
        DisplayResults()
    End Sub

    Private Sub ShowEditForm(ByVal iFormMode As Integer, ByVal iItemID As Integer)
        ' Each child must override CreateEditForm, since the base version has no body and returns
        ' Nothing.
        Dim objchildEditform As cBaseEditForm = CreateEditForm()
        objchildEditform.ListForm = Me
        objchildEditform.FormMode = iFormMode
        objchildEditform.ItemID = iItemID
        ' Show is modeless, so the list stays usable; the edit form reaches back through ListForm
        ' to reload it.
        objchildEditform.Show()
    End Sub

    Private Sub GoToDetailsPage()
        Dim intRow As Integer = gridList.CurrentRowIndex
        ' CurrentRowIndex is -1 when there is no current row; the empty-table check keeps Details
        ' from reading a cell that does not exist.
        If intRow <> -1 AndAlso Not IsNothing(gridList.DataSource) AndAlso CType(gridList.DataSource, DataSet).Tables(0).Rows.Count > 0 Then
            ' Column 0 is the hidden ID column, so its cell value becomes the ItemID of the edit
            ' form.
            ShowEditForm(FormAction.Edit, CInt(gridList(New DataGridCell(intRow, 0))))
        End If
    End Sub
#End Region

#Region "Button and Grid Handlers"
    ''' <summary>
    ''' OK and Cancel do the same thing; neither saves anything.
    ''' </summary>
    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click, butCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' A double-click anywhere on the grid opens the current row, just as Details does.
    ''' </summary>
    Private Sub butDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDetails.Click, gridList.DoubleClick
        GoToDetailsPage()
    End Sub

    Private Sub butAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAdd.Click
        ' -1 matches cBaseEditForm's default ItemID, which Add mode never reads.
        ShowEditForm(FormAction.Add, -1)
    End Sub
#End Region

End Class
