' Provides the shared add, edit and delete dialog for one entry. It lays out the fields itself and
' stacks each new row under the last. It leaves loading, saving and deleting to the overridable
' LoadItem, SaveItem and DeleteItem, which each fill arrErrors when they return False. The caller
' sets FormMode, ItemID and ListForm before the form loads, because the Load handler reads the
' mode to decide whether to load the entry. Any field edit enables Submit. A successful save or
' delete closes the form and asks the list form to refresh.
Option Explicit On

''' <summary>
''' The edit windows for one entry of a list (lookup, vendor, user, link), in the shape of
''' frmCategoryEdit: labelled fields one under another, Submit (on after a change), Delete (only
''' for an existing entry) and Cancel. A child form adds its fields in its constructor and loads,
''' saves and deletes through its data class in LoadItem, SaveItem and DeleteItem; the list that
''' opened it reloads after a save or a delete.
''' </summary>
Public Class cBaseEditForm
    Inherits cBaseform

    Friend WithEvents butSubmit As System.Windows.Forms.Button
    Friend WithEvents butDelete As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button

    ''' <summary>
    ''' Stays -1 until a caller sets ItemID, and FormMode starts as Add, so an unset form behaves as
    ''' a new entry.
    ''' </summary>
    Private m_iItemID As Integer = -1
    Private m_iFormAction As Integer = FormAction.Add
    ''' <summary>
    ''' Holds the y position of the next field row; PlaceField moves it down after each field and
    ''' sizes the form and buttons from it.
    ''' </summary>
    Private m_iTop As Integer = 16
    ''' <summary>
    ''' Can be Nothing, in which case RefreshList does nothing.
    ''' </summary>
    Private m_objListForm As cBaseListForm

    Public Sub New()
        MyBase.New(False)
        Me.butSubmit = New System.Windows.Forms.Button
        Me.butDelete = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.butSubmit.Text = "Submit"
        Me.butDelete.Text = "Delete"
        Me.butCancel.Text = "Cancel"
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.butSubmit, Me.butDelete, Me.butCancel})
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New System.Drawing.Size(432, 100)
    End Sub

    Public Property FormMode() As Integer
        Get
            Return m_iFormAction
        End Get
        Set(ByVal Value As Integer)
            m_iFormAction = Value
        End Set
    End Property

    ''' <summary>
    ''' The ID of the entry shown in Edit mode.
    ''' </summary>
    Public Property ItemID() As Integer
        Get
            Return m_iItemID
        End Get
        Set(ByVal Value As Integer)
            m_iItemID = Value
        End Set
    End Property

    Public Property ListForm() As cBaseListForm
        Get
            Return m_objListForm
        End Get
        Set(ByVal Value As cBaseListForm)
            m_objListForm = Value
        End Set
    End Property

#Region "Methods to be over-ridden in child forms"
    ''' <summary>
    ''' A Function with no Return gives False, so a child that leaves one of these methods unchanged
    ''' always makes Load, Submit or Delete report an error.
    ''' </summary>
    Protected Overridable Function LoadItem(ByVal arrErrors As ArrayList) As Boolean
    End Function

    Protected Overridable Function SaveItem(ByVal arrErrors As ArrayList) As Boolean
    End Function

    Protected Overridable Function DeleteItem(ByVal arrErrors As ArrayList) As Boolean
    End Function
#End Region

#Region "Fields"
    Protected Function AddField(ByVal strLabel As String, ByVal iMaxLength As Integer, Optional ByVal iLines As Integer = 1) As TextBox
        Dim txtField As New TextBox
        txtField.MaxLength = iMaxLength
        txtField.Multiline = iLines > 1
        txtField.Size = New System.Drawing.Size(280, 20 * iLines)
        AddHandler txtField.TextChanged, AddressOf Field_Changed
        PlaceField(strLabel, txtField)
        Return txtField
    End Function

    Protected Function AddCheck(ByVal strLabel As String) As CheckBox
        Dim chkField As New CheckBox
        chkField.Size = New System.Drawing.Size(280, 20)
        AddHandler chkField.CheckedChanged, AddressOf Field_Changed
        PlaceField(strLabel, chkField)
        Return chkField
    End Function

    ''' <summary>
    ''' For a first field 20 high, m_iTop goes from 16 to 44, the client area becomes 432 by 92, and
    ''' the three buttons sit at y 56, 12 pixels under the last row.
    ''' </summary>
    Private Sub PlaceField(ByVal strLabel As String, ByVal objField As Control)
        Dim lblField As New Label
        lblField.Text = strLabel
        lblField.TextAlign = ContentAlignment.MiddleRight
        lblField.Location = New System.Drawing.Point(8, m_iTop)
        lblField.Size = New System.Drawing.Size(120, 20)
        objField.Location = New System.Drawing.Point(136, m_iTop)
        ' Controls.Count grows by two for each row added, so tab order follows the order in which
        ' fields were added.
        objField.TabIndex = Me.Controls.Count
        Me.Controls.AddRange(New System.Windows.Forms.Control() {lblField, objField})
        m_iTop += objField.Height + 8
        Me.ClientSize = New System.Drawing.Size(432, m_iTop + 48)
        Me.butSubmit.Location = New System.Drawing.Point(176, m_iTop + 12)
        Me.butDelete.Location = New System.Drawing.Point(256, m_iTop + 12)
        Me.butCancel.Location = New System.Drawing.Point(336, m_iTop + 12)
    End Sub

    Private Sub Field_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        butSubmit.Enabled = True
    End Sub
#End Region

#Region "Form and Button Handlers"
    Private Sub cBaseEditForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim arrErrors As New ArrayList

        ' Delete is turned on only when an Edit-mode load succeeds; in Add mode it stays off.
        butDelete.Enabled = False
        If m_iFormAction = FormAction.Edit Then
            If LoadItem(arrErrors) Then
                butDelete.Enabled = True
            Else
                MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleEntryError, "Coin Vault")
            End If
        End If
        ' Filling the fields raises the change handlers, so Submit is disabled after them.
        butSubmit.Enabled = False
    End Sub

    Private Sub butSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSubmit.Click
        Dim arrErrors As New ArrayList

        ' On failure the form stays open with the user's input, so it can be corrected and
        ' submitted again.
        If SaveItem(arrErrors) = False Then
            MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleEntryError, "Coin Vault")
        Else
            If m_iFormAction = FormAction.Edit Then
                MsgBox("Entry updated", m_objMsgBoxStyleSuccess, "Coin Vault")
            Else
                MsgBox("Entry added", m_objMsgBoxStyleSuccess, "Coin Vault")
            End If
            ' The list form is a separate window, so it can still be refreshed after this form
            ' closes.
            Me.Close()
            RefreshList()
        End If
    End Sub

    Private Sub butDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDelete.Click
        Dim arrErrors As New ArrayList

        ' Only an Ok answer goes on; any other answer leaves the entry untouched.
        If MsgBox("Are you sure?", m_objMsgBoxStyleQues, "Coin Vault") = MsgBoxResult.Ok Then
            ' When the delete fails, the form stays open, but the list is still refreshed below.
            If DeleteItem(arrErrors) Then
                MsgBox("Entry deleted", m_objMsgBoxStyleSuccess, "Coin Vault")
                Me.Close()
            Else
                MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleEntryError, "Coin Vault")
            End If
            RefreshList()
        End If
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub RefreshList()
        ' Skips the refresh when no list form was given or it has already been closed, because
        ' refreshing a disposed form would fail.
        If Not IsNothing(m_objListForm) AndAlso Not m_objListForm.IsDisposed Then
            m_objListForm.RefreshScreen()
        End If
    End Sub
#End Region

End Class
