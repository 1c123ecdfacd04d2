''' <summary>
''' A Windows form that collects name, email and registration number, and requires each field to be
''' filled in. It then passes the name and number to cRegister.RegisterThisApp and shows either a
''' success message or the collected errors. Main starts this form as the application's entry point.
''' </summary>
Public Class frmRegister
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Windows Forms requires a single-threaded apartment for the UI thread.
    ''' </summary>
    <System.STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmRegister())
    End Sub

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private Sub frmRegister_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblIntroMsg.Text = "Enter the registration info provided to you."
    End Sub

#Region "Button Cllicks"
    ''' <summary>
    ''' The checks run in order, so only the first empty field is reported. The email is required
    ''' here but is not passed on to registration.
    ''' </summary>
    Private Sub butSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butSubmit.Click
        'Is the data valid?

        'Save data to isolated storage

        If txtName.Text.Length = 0 Then
            MsgBox("Your First and Last Name must be entered.", m_objMsgBoxStyleAppError, "Coin Vault")
        ElseIf txtEmail.Text.Length = 0 Then
            MsgBox("Your email must be entered.", m_objMsgBoxStyleAppError, "Coin Vault")
        ElseIf txtRegNum.Text.Length = 0 Then
            MsgBox("Your Registration Number must be entered.", m_objMsgBoxStyleAppError, "Coin Vault")
        Else
            ' Collects the error messages that RegisterThisApp adds when registration fails.
            Dim i As New System.Collections.ArrayList
            Dim Register As New cRegister
            If Register.RegisterThisApp(txtName.Text, txtRegNum.Text, i) = True Then
                ' Set before Close so a caller using ShowDialog receives OK.
                Me.DialogResult = DialogResult.OK
                MsgBox("You have been registered successfully!", m_objMsgBoxStyleSuccess, "Coin Vault")
                Me.Close()
            Else
                MsgBox(ConvertErrorArrayToString(i), m_objMsgBoxStyleAppError, "Coin Vault")
            End If
        End If
    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

End Class
