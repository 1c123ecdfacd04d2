' Registration dialog that requires a name, email and registration number, then passes the name
' and registration number to cRegister.RegisterThisApp. On success it reports OK to the caller and
' closes; on failure it shows the collected errors and stays open. Cancel reports Cancel and
' closes.
Partial Public Class frmRegister

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub frmRegister_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' -- Set the intro message:
        lblIntroMsg.Text = "Enter the registration info provided to you."
    End Sub

    Private Sub butSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSubmit.Click
        ' -- Check to make sure something was input:
        If txtName.Text.Length = 0 Then
            MsgBox("Your First and Last Name must be entered.", m_objMsgBoxStyleAppError, "Coin Vault")
            Exit Sub
        ElseIf txtEmail.Text.Length = 0 Then
            MsgBox("Your email must be entered.", m_objMsgBoxStyleAppError, "Coin Vault")
            Exit Sub
        ElseIf txtRegNum.Text.Length = 0 Then
            MsgBox("Your Registration Number must be entered.", m_objMsgBoxStyleAppError, "Coin Vault")
            Exit Sub
        End If

        Dim arrErrors As ArrayList = New ArrayList
        Dim objRegister As cRegister = New cRegister
        ' On failure RegisterThisApp fills arrErrors, which ConvertErrorArrayToString merges into
        ' one message. The form stays open so the user can retry.
        If objRegister.RegisterThisApp(txtName.Text, txtRegNum.Text, arrErrors) Then
            ' -- Successfully registered:
            Me.DialogResult = Windows.Forms.DialogResult.OK
            MsgBox("You have been registered successfully!", m_objMsgBoxStyleSuccess, "Coin Vault")
            Me.Close()
        Else
            MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleAppError, "Coin Vault")
        End If

    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        ' Lets the code that opened the dialog tell a dismissal apart from a successful
        ' registration.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
