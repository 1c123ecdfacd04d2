Option Explicit On

''' <summary>
''' The MDI main window: the category tree beside the coin list, and the menu that cBaseform
''' builds. Main starts the program behind the trial and registration check.
''' </summary>
Public Class frmSplit
    Inherits cBaseform

    Private m_strMappingName As String = "Categories"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Unregistered with no trial days left: the register dialog opens first and only OK goes on
    ''' to the main window.
    ''' </summary>
    <System.STAThread()> _
    Public Shared Sub Main()
        Dim objRegister As New cRegister
        If Not objRegister.HasThisAppBeenRegistered() AndAlso objRegister.NumDaysLeftInTrial() <= 0 Then
            If New frmRegister().ShowDialog() <> DialogResult.OK Then Exit Sub
        End If
        Application.Run(New frmSplit())
    End Sub

#Region "Methods"
    Private Sub frmSplit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Save a copy of this form in a global variable 
        ' so that we can access it from other forms.
        g_frmSplit = Me

        Dim objCoinList As New frmCoinList
        objCoinList.MdiParent = Me
        objCoinList.Show()
        ' Docked rather than maximized: for a maximized child Mono shows a copy of this menu
        ' that sign-in and sign-out never update.
        objCoinList.Dock = DockStyle.Fill
    End Sub

    Private Sub frmSplit_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If m_bDoLogin Then
            MenuSignIn_Click(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Refills the category tree: every category under its parent, all under a root node that
    ''' lists every coin.
    ''' </summary>
    Public Sub RefreshMenu()
        Dim arrErrors As New ArrayList
        Dim objCategory As New cCategory
        Dim objDS As DataSet
        Dim objDT As DataTable
        Dim objNodes As New Hashtable

        ClearMenu()
        Dim objRoot As New MyTreeNode("All Coins")
        objRoot.CategoryID = CATEGORY_ALL_ID
        objNodes(CATEGORY_ROOT_ID) = objRoot
        treeCategories.Nodes.Add(objRoot)

        If objCategory.GetCategories(g_iGroupID, -1, CATEGORY_SORT_CATEGORY_ID, objDT, objDS, m_strMappingName, arrErrors, -1) Then
            For Each objRow As DataRow In objDT.Rows
                Dim objNode As New MyTreeNode(objRow("CategoryName"))
                objNode.CategoryID = CInt(objRow("CategoryID"))
                objNodes(objNode.CategoryID) = objNode
            Next
            For Each objRow As DataRow In objDT.Rows
                Dim objParent As MyTreeNode = objNodes(CInt(objRow("ParentID")))
                If IsNothing(objParent) Then objParent = objRoot
                objParent.Nodes.Add(objNodes(CInt(objRow("CategoryID"))))
            Next
        ElseIf arrErrors.Count > 0 Then
            MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleEntryError, "Coin Vault")
        End If
        objRoot.Expand()
    End Sub

    Public Sub ClearMenu()
        treeCategories.Nodes.Clear()
    End Sub
#End Region

#Region "Tree Handlers"
    Private Sub treeCategories_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeCategories.AfterSelect
        treeCategories.CategoryID = CType(e.Node, MyTreeNode).CategoryID
        If Not IsNothing(g_frmCoinList) Then
            ' The columns are built again too, so the choice read from the registry at sign-in
            ' shows.
            g_bReloadGrid = True
            g_frmCoinList.CategoryID = treeCategories.CategoryID
            g_frmCoinList.RefreshScreen()
        End If
    End Sub
#End Region

End Class
