Partial Class frmImageEdit
    Inherits cBaseDialog

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents butBrowse As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
        Me.lblFile = New System.Windows.Forms.Label
        Me.lblTitle = New System.Windows.Forms.Label
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.txtTitle = New System.Windows.Forms.TextBox
        Me.butBrowse = New System.Windows.Forms.Button
        Me.butOK = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblFile
        '
        Me.lblFile.Location = New System.Drawing.Point(16, 20)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(72, 16)
        Me.lblFile.Text = "Image File:"
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(16, 52)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(72, 16)
        Me.lblTitle.Text = "Title:"
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(96, 16)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(240, 20)
        Me.txtFile.TabIndex = 0
        '
        'butBrowse
        '
        Me.butBrowse.Location = New System.Drawing.Point(344, 15)
        Me.butBrowse.Name = "butBrowse"
        Me.butBrowse.TabIndex = 1
        Me.butBrowse.Text = "Browse..."
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(96, 48)
        Me.txtTitle.MaxLength = 100
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(240, 20)
        Me.txtTitle.TabIndex = 2
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(264, 88)
        Me.butOK.Name = "butOK"
        Me.butOK.TabIndex = 3
        Me.butOK.Text = "OK"
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(344, 88)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.TabIndex = 4
        Me.butCancel.Text = "Cancel"
        '
        'frmImageEdit
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(432, 126)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.butCancel, Me.butOK, Me.butBrowse, Me.txtTitle, Me.txtFile, Me.lblTitle, Me.lblFile})
        Me.Name = "frmImageEdit"
        Me.Text = "Coin Image"
        Me.ResumeLayout(False)

    End Sub

End Class
