Partial Class frmCategoryEdit
    Inherits CoinVault.cBaseform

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
    Private WithEvents cbParent As System.Windows.Forms.ComboBox
    Private WithEvents lblParent As System.Windows.Forms.Label
    Private WithEvents butDelete As System.Windows.Forms.Button
    Private WithEvents butCancel As System.Windows.Forms.Button
    Private WithEvents butSubmit As System.Windows.Forms.Button
    Private WithEvents txtDesc As System.Windows.Forms.TextBox
    Private WithEvents txtName As System.Windows.Forms.TextBox
    Private WithEvents lblDesc As System.Windows.Forms.Label
    Private WithEvents lblName As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cbParent = New System.Windows.Forms.ComboBox
        Me.lblParent = New System.Windows.Forms.Label
        Me.butDelete = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.butSubmit = New System.Windows.Forms.Button
        Me.txtDesc = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblDesc = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cbParent
        '
        Me.cbParent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbParent.Location = New System.Drawing.Point(136, 64)
        Me.cbParent.Name = "cbParent"
        Me.cbParent.Size = New System.Drawing.Size(224, 21)
        Me.cbParent.TabIndex = 1
        '
        'lblParent
        '
        Me.lblParent.Location = New System.Drawing.Point(16, 64)
        Me.lblParent.Name = "lblParent"
        Me.lblParent.Size = New System.Drawing.Size(96, 23)
        Me.lblParent.TabIndex = 23
        Me.lblParent.Text = "Category Parent:"
        Me.lblParent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'butDelete
        '
        Me.butDelete.Location = New System.Drawing.Point(40, 192)
        Me.butDelete.Name = "butDelete"
        Me.butDelete.TabIndex = 5
        Me.butDelete.Text = "Delete"
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(128, 192)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.TabIndex = 4
        Me.butCancel.Text = "Cancel"
        '
        'butSubmit
        '
        Me.butSubmit.Location = New System.Drawing.Point(224, 192)
        Me.butSubmit.Name = "butSubmit"
        Me.butSubmit.Size = New System.Drawing.Size(136, 23)
        Me.butSubmit.TabIndex = 3
        Me.butSubmit.Text = "Submit"
        '
        'txtDesc
        '
        Me.txtDesc.Location = New System.Drawing.Point(136, 120)
        Me.txtDesc.Multiline = True
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(224, 56)
        Me.txtDesc.TabIndex = 2
        Me.txtDesc.Text = ""
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(136, 16)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(224, 20)
        Me.txtName.TabIndex = 0
        Me.txtName.Text = ""
        '
        'lblDesc
        '
        Me.lblDesc.Location = New System.Drawing.Point(48, 120)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(64, 32)
        Me.lblDesc.TabIndex = 17
        Me.lblDesc.Text = "Category Description:"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(24, 16)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(88, 16)
        Me.lblName.TabIndex = 16
        Me.lblName.Text = "Category Name:"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmCategoryEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(384, 233)
        Me.Controls.Add(Me.cbParent)
        Me.Controls.Add(Me.lblParent)
        Me.Controls.Add(Me.butDelete)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butSubmit)
        Me.Controls.Add(Me.txtDesc)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.lblName)
        Me.Name = "frmCategoryEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Category Edit"
        Me.ResumeLayout(False)

    End Sub

End Class
