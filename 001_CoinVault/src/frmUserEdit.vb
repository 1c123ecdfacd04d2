Option Explicit On

''' <summary>
''' One user: first and last name, login name, password and whether the user may sign in.
''' </summary>
Public Class frmUserEdit
    Inherits cBaseEditForm

    Friend txtFirstName, txtLastName, txtLoginName, txtPassword As TextBox
    Friend chkEnabled As CheckBox

    Public Sub New()
        MyBase.New()
        Me.Text = "User"
        txtFirstName = AddField("First Name:", 20)
        txtLastName = AddField("Last Name:", 30)
        txtLoginName = AddField("Login Name:", LOGIN_NAME_SIZE)
        txtPassword = AddField("Password:", PASSWORD_SIZE)
        ' Masks the password both while it is typed and after LoadItem fills it in.
        txtPassword.PasswordChar = "*"c
        chkEnabled = AddCheck("Enabled:")
        ' New users start enabled. LoadItem overwrites this with the stored value when an existing
        ' user is opened.
        chkEnabled.Checked = True
    End Sub

    ''' <summary>
    ''' Loads the user whose ID is ItemID, stored password included, into the boxes. A failed
    ''' GetUser returns False before any box is changed.
    ''' </summary>
    Protected Overrides Function LoadItem(ByVal arrErrors As ArrayList) As Boolean
        Dim objUser As New cUser
        Dim objDS As DataSet
        objUser.UserID = ItemID
        If Not objUser.GetUser(objDS, arrErrors) Then Return False
        txtFirstName.Text = objUser.FirstName
        txtLastName.Text = objUser.LastName
        txtLoginName.Text = objUser.LoginName
        txtPassword.Text = objUser.Password
        chkEnabled.Checked = objUser.Enabled
        Return True
    End Function

    ''' <summary>
    ''' Every box is sent, password included, so saving an existing user writes back whatever the
    ''' password box holds at that moment.
    ''' </summary>
    Protected Overrides Function SaveItem(ByVal arrErrors As ArrayList) As Boolean
        Dim objUser As New cUser
        objUser.UserID = ItemID
        objUser.FirstName = txtFirstName.Text
        objUser.LastName = txtLastName.Text
        objUser.LoginName = txtLoginName.Text
        objUser.Password = txtPassword.Text
        objUser.Enabled = chkEnabled.Checked
        Return objUser.UserUpdate(FormMode, ItemID, arrErrors)
    End Function

    ''' <summary>
    ''' Deletes by ItemID only; nothing typed in the boxes is used.
    ''' </summary>
    Protected Overrides Function DeleteItem(ByVal arrErrors As ArrayList) As Boolean
        Return New cUser().UserDelete(ItemID, arrErrors)
    End Function

End Class
