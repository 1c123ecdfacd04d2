Option Explicit On

''' <summary>
''' The sign-in dialog. OK returns DialogResult.OK only for a login that cUser accepts; the last
''' successful login is remembered in the registry and filled in next time.
''' </summary>
Public Class frmLogin
    Inherits cBaseDialog

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strLogin As String = ""
        Dim strPassword As String = ""
        Dim strUserID As String = ""

        If ReadLoginFromRegistry(strLogin, strPassword, strUserID) Then
            txtLoginName.Text = strLogin
        End If
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Dim arrErrors As New ArrayList
        Dim objUser As New cUser
        Dim strUserID As String = ""

        If objUser.ValidateClientLogin(txtLoginName.Text, txtPassword.Text, strUserID, arrErrors) Then
            CreateLoginInRegistry(txtLoginName.Text, txtPassword.Text, strUserID)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            If arrErrors.Count = 0 Then
                arrErrors.Add("The login name or password is not valid.")
            End If
            MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleEntryError, "Coin Vault")
        End If
        objUser = Nothing
    End Sub

End Class
