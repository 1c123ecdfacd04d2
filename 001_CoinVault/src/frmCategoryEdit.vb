' Adds or edits a coin category in a dialog. Before the form is shown, the caller sets FormMode
' and, when editing, CategoryID. Load then fills the name, description and parent list through a
' cCategory object. Submit passes the fields and mode to CategoryUpdate, and Delete calls
' CategoryDelete after a confirmation. Both then ask the category list form held in modCommon, if
' there is one, to refresh.
Option Explicit On
Public Class frmCategoryEdit
    Inherits CoinVault.cBaseform

    Public Sub New()
        MyBase.New(False)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ' our category ID
    Private m_iCategoryID As Integer = -1
    ' are we in edit or add mode
    Private m_iFormAction As Integer = FormAction.Add

    ''' <summary>
    ''' Load reads this, so it must be set to a FormAction value before the form is shown.
    ''' </summary>
    Public Property FormMode() As Integer
        Get
            Return m_iFormAction
        End Get
        Set(ByVal Value As Integer)
            m_iFormAction = Value
        End Set
    End Property

    ''' <summary>
    ''' Load reads this only in Edit mode, so it must be set before the form is shown. In add mode
    ''' it keeps its default of -1, and Submit passes that value to CategoryUpdate.
    ''' </summary>
    Public Property CategoryID() As Integer
        Get
            Return m_iCategoryID
        End Get
        Set(ByVal Value As Integer)
            m_iCategoryID = Value
        End Set
    End Property

    Private Sub frmCategoryEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lngReturn As Integer
        Dim objCategory As cCategory
        Dim lngParentID As Integer
        Dim intSelectedIndex As Integer

        ' Delete stays disabled unless an existing category loads successfully below, so add mode
        ' and failed loads cannot delete anything.
        butDelete.Enabled = False

        ' start off with a defaut
        lngParentID = 0

        ' One cCategory object serves both the optional load and the parent list below.
        objCategory = New cCategory

        If (m_iFormAction = FormAction.Edit) Then
            Dim objErrParams As Object
            Dim strError As String = ""
            Dim objErr As ArrayList

            objErr = New ArrayList

            ' If this fails, the errors collected in objErr are shown and the text fields stay
            ' empty, but the parent list is still built.
            If (objCategory.GetCategory(m_iCategoryID, objErr)) Then
                m_iCategoryID = objCategory.CategoryID
                txtName.Text = objCategory.CategoryName
                txtDesc.Text = objCategory.CategoryDesc

                ' This replaces the default of 0 only after a successful load.
                lngParentID = objCategory.ParentID

                butDelete.Enabled = True
            Else
                ' something didn't work
                MsgBox(modCommon.ConvertErrorArrayToString(objErr), modCommon.m_objMsgBoxStyleEntryError, "Coin Vault")
            End If
        End If

        intSelectedIndex = 0

        ' The list holds coin categories for the current group. The parent ID and intSelectedIndex
        ' are passed in together, and intSelectedIndex is then used as the combo's selection.
        cbParent.DataSource() = objCategory.OptionGetCategories(modCommon.g_iGroupID, CATEGORY_TYPE_ID_COINS, CATEGORY_SORT_CATEGORY_ID, intSelectedIndex, lngParentID, True, False)
        cbParent.DisplayMember() = "ItemName"
        cbParent.ValueMember() = "ItemID"
        cbParent.SelectedIndex = intSelectedIndex

        ' Filling the text boxes and setting the combo's source and index raise their change
        ' events, which enable submit. The disable that follows must therefore stay after them.
        objCategory = Nothing

        ' submit is disabled by default
        butSubmit.Enabled = False

    End Sub

    Private Sub butSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSubmit.Click
        Dim strReturn As String = ""
        Dim objErrors As ArrayList
        Dim objCategory As cCategory

        objErrors = New ArrayList
        objCategory = New cCategory

        ' assign variables
        objCategory.CategoryName = txtName.Text
        objCategory.CategoryDesc = txtDesc.Text
        ' Casts the combo's selected value to the parent ID; an empty selection becomes 0.
        objCategory.ParentID = CInt(cbParent.SelectedValue)
        objCategory.CategoryTypeID = CATEGORY_TYPE_ID_COINS

        ' call function
        If (objCategory.CategoryUpdate(m_iFormAction, modCommon.g_iGroupID, m_iCategoryID, objErrors) = False) Then
            ' error
            MsgBox(modCommon.ConvertErrorArrayToString(objErrors), modCommon.m_objMsgBoxStyleEntryError, "Coin Vault")
        Else
            ' Mode only changes the wording of the success message.
            If (m_iFormAction = FormAction.Edit) Then
                strReturn = "Entry updated"
            Else
                strReturn = "Entry added"
            End If

            MsgBox(strReturn, modCommon.m_objMsgBoxStyleSuccess, "Coin Vault")

            ' The form closes after success in both modes; in add mode the fields are cleared
            ' first.
            If (m_iFormAction = FormAction.Add) Then
                ' reset the form
                txtName.Text = ""
                txtDesc.Text = ""

                Me.Close()
            Else
                Me.Close()
            End If
        End If

        ' if we know the form is open, refresh it
        If (IsNothing(modCommon.g_frmCategoryList) = False) Then
            ' This refresh runs after a failed update as well as a successful one.
            modCommon.g_frmCategoryList.RefreshScreen()
        End If

        objCategory = Nothing
        objErrors = Nothing

    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click

        Me.Close()

    End Sub

    Private Sub butDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDelete.Click
        Dim objErrors As ArrayList
        Dim objCategory As cCategory

        ' Nothing is deleted unless the user answers OK.
        If (MsgBox("Are you sure?", modCommon.m_objMsgBoxStyleQues, "Coin Vault") = MsgBoxResult.Ok) Then

            objErrors = New ArrayList
            objCategory = New cCategory

            ' Deletes by the ID loaded in Load, which is why the button stays disabled when no
            ' category was loaded.
            If (objCategory.CategoryDelete(m_iCategoryID, objErrors)) Then
                MsgBox("Category deleted", modCommon.m_objMsgBoxStyleSuccess, "Coin Vault")

                Me.Close()
            Else
                MsgBox(modCommon.ConvertErrorArrayToString(objErrors), modCommon.m_objMsgBoxStyleEntryError, "Coin Vault")
            End If

            objCategory = Nothing

            ' if we know the form is open, refresh it
            If (IsNothing(modCommon.g_frmCategoryList) = False) Then
                ' The list is refreshed after a failed delete too.
                modCommon.g_frmCategoryList.RefreshScreen()
            End If
        End If

    End Sub

    ''' <summary>
    ''' This handler and the two below enable submit after any edit, undoing the disable at the end
    ''' of Load.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        butSubmit.Enabled = True

    End Sub

    Private Sub txtDesc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDesc.TextChanged
        butSubmit.Enabled = True

    End Sub

    Private Sub cbParent_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbParent.SelectedIndexChanged
        butSubmit.Enabled = True

    End Sub
End Class
