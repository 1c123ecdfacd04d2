Partial Class frmSave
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblImageTitle3 = New System.Windows.Forms.Label
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.lblImageTitle2 = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.lblImageTitle1 = New System.Windows.Forms.Label
        Me.butImage = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.cbQtyType = New System.Windows.Forms.ComboBox
        Me.txtMint = New System.Windows.Forms.TextBox
        Me.txtQty = New System.Windows.Forms.TextBox
        Me.lblQty = New System.Windows.Forms.Label
        Me.txtLocation = New System.Windows.Forms.TextBox
        Me.lblLocation = New System.Windows.Forms.Label
        Me.txtCurrentValue = New System.Windows.Forms.TextBox
        Me.lblCurrentValue = New System.Windows.Forms.Label
        Me.lblMint = New System.Windows.Forms.Label
        Me.txtYear = New System.Windows.Forms.TextBox
        Me.lblYear = New System.Windows.Forms.Label
        Me.cbCondition = New System.Windows.Forms.ComboBox
        Me.lblCondition = New System.Windows.Forms.Label
        Me.butDelete = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.btnSubmit = New System.Windows.Forms.Button
        Me.txtDesc = New System.Windows.Forms.TextBox
        Me.lblDesc = New System.Windows.Forms.Label
        Me.txtPurchasePrice = New System.Windows.Forms.TextBox
        Me.lblPurchasePrice = New System.Windows.Forms.Label
        Me.cbCategory = New System.Windows.Forms.ComboBox
        Me.lblCategory = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblImageTitle3
        '
        Me.lblImageTitle3.Location = New System.Drawing.Point(516, 363)
        Me.lblImageTitle3.Name = "lblImageTitle3"
        Me.lblImageTitle3.Size = New System.Drawing.Size(100, 16)
        Me.lblImageTitle3.TabIndex = 68
        Me.lblImageTitle3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(500, 291)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(136, 64)
        Me.PictureBox3.TabIndex = 67
        Me.PictureBox3.TabStop = False
        '
        'lblImageTitle2
        '
        Me.lblImageTitle2.Location = New System.Drawing.Point(516, 243)
        Me.lblImageTitle2.Name = "lblImageTitle2"
        Me.lblImageTitle2.Size = New System.Drawing.Size(100, 16)
        Me.lblImageTitle2.TabIndex = 66
        Me.lblImageTitle2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(500, 171)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(136, 64)
        Me.PictureBox2.TabIndex = 65
        Me.PictureBox2.TabStop = False
        '
        'lblImageTitle1
        '
        Me.lblImageTitle1.Location = New System.Drawing.Point(524, 123)
        Me.lblImageTitle1.Name = "lblImageTitle1"
        Me.lblImageTitle1.Size = New System.Drawing.Size(100, 16)
        Me.lblImageTitle1.TabIndex = 64
        Me.lblImageTitle1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'butImage
        '
        Me.butImage.Location = New System.Drawing.Point(500, 451)
        Me.butImage.Name = "butImage"
        Me.butImage.Size = New System.Drawing.Size(128, 23)
        Me.butImage.TabIndex = 63
        Me.butImage.Text = "Add Image"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(508, 51)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(136, 64)
        Me.PictureBox1.TabIndex = 62
        Me.PictureBox1.TabStop = False
        '
        'cbQtyType
        '
        Me.cbQtyType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbQtyType.Location = New System.Drawing.Point(292, 179)
        Me.cbQtyType.Name = "cbQtyType"
        Me.cbQtyType.Size = New System.Drawing.Size(121, 21)
        Me.cbQtyType.TabIndex = 45
        '
        'txtMint
        '
        Me.txtMint.Location = New System.Drawing.Point(308, 59)
        Me.txtMint.Name = "txtMint"
        Me.txtMint.Size = New System.Drawing.Size(24, 20)
        Me.txtMint.TabIndex = 41
        Me.txtMint.Text = ""
        '
        'txtQty
        '
        Me.txtQty.Location = New System.Drawing.Point(228, 179)
        Me.txtQty.Name = "txtQty"
        Me.txtQty.Size = New System.Drawing.Size(48, 20)
        Me.txtQty.TabIndex = 44
        Me.txtQty.Text = ""
        '
        'lblQty
        '
        Me.lblQty.Location = New System.Drawing.Point(132, 181)
        Me.lblQty.Name = "lblQty"
        Me.lblQty.Size = New System.Drawing.Size(80, 16)
        Me.lblQty.TabIndex = 61
        Me.lblQty.Text = "Quantity:"
        Me.lblQty.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLocation
        '
        Me.txtLocation.Location = New System.Drawing.Point(228, 227)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.TabIndex = 46
        Me.txtLocation.Text = ""
        '
        'lblLocation
        '
        Me.lblLocation.Location = New System.Drawing.Point(140, 229)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(72, 16)
        Me.lblLocation.TabIndex = 60
        Me.lblLocation.Text = "Location:"
        Me.lblLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCurrentValue
        '
        Me.txtCurrentValue.Location = New System.Drawing.Point(228, 299)
        Me.txtCurrentValue.Name = "txtCurrentValue"
        Me.txtCurrentValue.TabIndex = 48
        Me.txtCurrentValue.Text = ""
        '
        'lblCurrentValue
        '
        Me.lblCurrentValue.Location = New System.Drawing.Point(116, 301)
        Me.lblCurrentValue.Name = "lblCurrentValue"
        Me.lblCurrentValue.Size = New System.Drawing.Size(100, 16)
        Me.lblCurrentValue.TabIndex = 59
        Me.lblCurrentValue.Text = "Current Value:"
        Me.lblCurrentValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMint
        '
        Me.lblMint.Location = New System.Drawing.Point(292, 61)
        Me.lblMint.Name = "lblMint"
        Me.lblMint.Size = New System.Drawing.Size(8, 16)
        Me.lblMint.TabIndex = 58
        Me.lblMint.Text = "-"
        Me.lblMint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtYear
        '
        Me.txtYear.Location = New System.Drawing.Point(228, 59)
        Me.txtYear.Name = "txtYear"
        Me.txtYear.Size = New System.Drawing.Size(56, 20)
        Me.txtYear.TabIndex = 40
        Me.txtYear.Text = ""
        '
        'lblYear
        '
        Me.lblYear.Location = New System.Drawing.Point(156, 59)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(56, 16)
        Me.lblYear.TabIndex = 57
        Me.lblYear.Text = "Year:"
        Me.lblYear.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbCondition
        '
        Me.cbCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCondition.Location = New System.Drawing.Point(228, 139)
        Me.cbCondition.Name = "cbCondition"
        Me.cbCondition.Size = New System.Drawing.Size(121, 21)
        Me.cbCondition.TabIndex = 43
        '
        'lblCondition
        '
        Me.lblCondition.Location = New System.Drawing.Point(132, 141)
        Me.lblCondition.Name = "lblCondition"
        Me.lblCondition.Size = New System.Drawing.Size(80, 16)
        Me.lblCondition.TabIndex = 56
        Me.lblCondition.Text = "Condition:"
        Me.lblCondition.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'butDelete
        '
        Me.butDelete.Location = New System.Drawing.Point(156, 451)
        Me.butDelete.Name = "butDelete"
        Me.butDelete.TabIndex = 53
        Me.butDelete.Text = "Delete"
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(244, 451)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.TabIndex = 52
        Me.butCancel.Text = "Cancel"
        '
        'btnSubmit
        '
        Me.btnSubmit.Location = New System.Drawing.Point(340, 451)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(128, 23)
        Me.btnSubmit.TabIndex = 50
        Me.btnSubmit.Text = "Submit"
        '
        'txtDesc
        '
        Me.txtDesc.Location = New System.Drawing.Point(228, 339)
        Me.txtDesc.Multiline = True
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(224, 88)
        Me.txtDesc.TabIndex = 49
        Me.txtDesc.Text = ""
        '
        'lblDesc
        '
        Me.lblDesc.Location = New System.Drawing.Point(148, 339)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(64, 16)
        Me.lblDesc.TabIndex = 55
        Me.lblDesc.Text = "Description:"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPurchasePrice
        '
        Me.txtPurchasePrice.Location = New System.Drawing.Point(228, 267)
        Me.txtPurchasePrice.Name = "txtPurchasePrice"
        Me.txtPurchasePrice.TabIndex = 47
        Me.txtPurchasePrice.Text = ""
        '
        'lblPurchasePrice
        '
        Me.lblPurchasePrice.Location = New System.Drawing.Point(124, 269)
        Me.lblPurchasePrice.Name = "lblPurchasePrice"
        Me.lblPurchasePrice.Size = New System.Drawing.Size(88, 16)
        Me.lblPurchasePrice.TabIndex = 54
        Me.lblPurchasePrice.Text = "Purchase Price:"
        Me.lblPurchasePrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbCategory
        '
        Me.cbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCategory.Location = New System.Drawing.Point(228, 91)
        Me.cbCategory.Name = "cbCategory"
        Me.cbCategory.Size = New System.Drawing.Size(216, 21)
        Me.cbCategory.TabIndex = 42
        '
        'lblCategory
        '
        Me.lblCategory.Location = New System.Drawing.Point(156, 93)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(56, 16)
        Me.lblCategory.TabIndex = 51
        Me.lblCategory.Text = "Category:"
        Me.lblCategory.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmSave
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(760, 525)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblImageTitle3, Me.PictureBox3, Me.lblImageTitle2, Me.PictureBox2, Me.lblImageTitle1, Me.butImage, Me.PictureBox1, Me.cbQtyType, Me.txtMint, Me.txtQty, Me.lblQty, Me.txtLocation, Me.lblLocation, Me.txtCurrentValue, Me.lblCurrentValue, Me.lblMint, Me.txtYear, Me.lblYear, Me.cbCondition, Me.lblCondition, Me.butDelete, Me.butCancel, Me.btnSubmit, Me.txtDesc, Me.lblDesc, Me.txtPurchasePrice, Me.lblPurchasePrice, Me.cbCategory, Me.lblCategory})
        Me.Name = "frmSave"
        Me.Text = "frmSave"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblImageTitle3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents lblImageTitle2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblImageTitle1 As System.Windows.Forms.Label
    Friend WithEvents butImage As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cbQtyType As System.Windows.Forms.ComboBox
    Friend WithEvents txtMint As System.Windows.Forms.TextBox
    Friend WithEvents txtQty As System.Windows.Forms.TextBox
    Friend WithEvents lblQty As System.Windows.Forms.Label
    Friend WithEvents txtLocation As System.Windows.Forms.TextBox
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents txtCurrentValue As System.Windows.Forms.TextBox
    Friend WithEvents lblCurrentValue As System.Windows.Forms.Label
    Friend WithEvents lblMint As System.Windows.Forms.Label
    Friend WithEvents txtYear As System.Windows.Forms.TextBox
    Friend WithEvents lblYear As System.Windows.Forms.Label
    Friend WithEvents cbCondition As System.Windows.Forms.ComboBox
    Friend WithEvents lblCondition As System.Windows.Forms.Label
    Friend WithEvents butDelete As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents txtDesc As System.Windows.Forms.TextBox
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents txtPurchasePrice As System.Windows.Forms.TextBox
    Friend WithEvents lblPurchasePrice As System.Windows.Forms.Label
    Friend WithEvents cbCategory As System.Windows.Forms.ComboBox
    Friend WithEvents lblCategory As System.Windows.Forms.Label

End Class
