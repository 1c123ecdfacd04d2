Partial Public Class frmRegister
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblIntroMsg As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtRegNum As System.Windows.Forms.TextBox
    Friend WithEvents lblRegNum As System.Windows.Forms.Label
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butSubmit As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim configurationAppSettings As System.Configuration.AppSettingsReader = New System.Configuration.AppSettingsReader
        Me.lblName = New System.Windows.Forms.Label
        Me.lblEmail = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.lblIntroMsg = New System.Windows.Forms.Label
        Me.txtRegNum = New System.Windows.Forms.TextBox
        Me.lblRegNum = New System.Windows.Forms.Label
        Me.butCancel = New System.Windows.Forms.Button
        Me.butSubmit = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(32, 80)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(96, 16)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "First, Last Name:"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEmail
        '
        Me.lblEmail.Location = New System.Drawing.Point(48, 112)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(80, 16)
        Me.lblEmail.TabIndex = 1
        Me.lblEmail.Text = "Email:"
        Me.lblEmail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(136, 80)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(216, 20)
        Me.txtName.TabIndex = 0
        Me.txtName.Text = ""
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(136, 112)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(216, 20)
        Me.txtEmail.TabIndex = 1
        Me.txtEmail.Text = ""
        '
        'lblIntroMsg
        '
        Me.lblIntroMsg.Location = New System.Drawing.Point(24, 16)
        Me.lblIntroMsg.Name = "lblIntroMsg"
        Me.lblIntroMsg.Size = New System.Drawing.Size(344, 48)
        Me.lblIntroMsg.TabIndex = 4
        '
        'txtRegNum
        '
        Me.txtRegNum.Location = New System.Drawing.Point(136, 144)
        Me.txtRegNum.Name = "txtRegNum"
        Me.txtRegNum.Size = New System.Drawing.Size(216, 20)
        Me.txtRegNum.TabIndex = 2
        Me.txtRegNum.Text = ""
        '
        'lblRegNum
        '
        Me.lblRegNum.Location = New System.Drawing.Point(16, 144)
        Me.lblRegNum.Name = "lblRegNum"
        Me.lblRegNum.Size = New System.Drawing.Size(112, 16)
        Me.lblRegNum.TabIndex = 5
        Me.lblRegNum.Text = "Registration Number:"
        Me.lblRegNum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(64, 208)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(80, 23)
        Me.butCancel.TabIndex = 4
        Me.butCancel.Text = "Cancel"
        '
        'butSubmit
        '
        Me.butSubmit.Location = New System.Drawing.Point(160, 208)
        Me.butSubmit.Name = "butSubmit"
        Me.butSubmit.Size = New System.Drawing.Size(192, 23)
        Me.butSubmit.TabIndex = 3
        Me.butSubmit.Text = "Register"
        '
        'frmRegister
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CausesValidation = CType(configurationAppSettings.GetValue("frmRegister.CausesValidation", GetType(System.Boolean)), Boolean)
        Me.ClientSize = New System.Drawing.Size(400, 273)
        Me.Controls.Add(Me.butSubmit)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.txtRegNum)
        Me.Controls.Add(Me.lblRegNum)
        Me.Controls.Add(Me.lblIntroMsg)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.lblName)
        Me.Name = "frmRegister"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Register Coin Vault"
        Me.ResumeLayout(False)

    End Sub

End Class
