Partial Class frmCoinEdit
	Inherits CoinVault.cBaseform

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private WithEvents butDelete As System.Windows.Forms.Button
    Private WithEvents butCancel As System.Windows.Forms.Button
    Private WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Private WithEvents lblImageTitle1 As System.Windows.Forms.Label
    Private WithEvents TabImages As System.Windows.Forms.TabControl
    Private WithEvents tabData As System.Windows.Forms.TabPage
    Friend WithEvents lblMint As System.Windows.Forms.Label
    Private WithEvents butImage1 As System.Windows.Forms.Button
    Private WithEvents tabImage1 As System.Windows.Forms.TabPage
    Private WithEvents tabImage2 As System.Windows.Forms.TabPage
    Private WithEvents tabImage3 As System.Windows.Forms.TabPage
    Friend WithEvents lblImageTitle2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblImageTitle3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Private WithEvents butImage2 As System.Windows.Forms.Button
    Private WithEvents butImage3 As System.Windows.Forms.Button
    Private WithEvents lblBasedOn As System.Windows.Forms.Label
    Private WithEvents cbBasedOn As System.Windows.Forms.ComboBox
    Private WithEvents lblID As System.Windows.Forms.Label
    Private WithEvents txtID As System.Windows.Forms.TextBox
    Private WithEvents chkbxForSale As System.Windows.Forms.CheckBox
    Private WithEvents chkbxWanted As System.Windows.Forms.CheckBox
    Private WithEvents lblCoinOther As System.Windows.Forms.Label
    Private WithEvents txtCoinOther As System.Windows.Forms.TextBox
    Private WithEvents cbQtyType As System.Windows.Forms.ComboBox
    Private WithEvents txtMint As System.Windows.Forms.TextBox
    Private WithEvents txtQty As System.Windows.Forms.TextBox
    Private WithEvents lblQty As System.Windows.Forms.Label
    Private WithEvents lblLocation As System.Windows.Forms.Label
    Private WithEvents txtCurrentValue As System.Windows.Forms.TextBox
    Private WithEvents lblCurrentValue As System.Windows.Forms.Label
    Private WithEvents txtYear As System.Windows.Forms.TextBox
    Private WithEvents lblYear As System.Windows.Forms.Label
    Private WithEvents cbCondition As System.Windows.Forms.ComboBox
    Private WithEvents lblCondition As System.Windows.Forms.Label
    Private WithEvents txtDesc As System.Windows.Forms.TextBox
    Private WithEvents lblDesc As System.Windows.Forms.Label
    Private WithEvents txtPurchasePrice As System.Windows.Forms.TextBox
    Private WithEvents lblPurchasePrice As System.Windows.Forms.Label
    Private WithEvents cbCategory As System.Windows.Forms.ComboBox
    Private WithEvents lblCategory As System.Windows.Forms.Label
    Friend WithEvents butSaveAndNew As System.Windows.Forms.Button
    Friend WithEvents butApply As System.Windows.Forms.Button
    Friend WithEvents butPrev As System.Windows.Forms.Button
    Friend WithEvents butNext As System.Windows.Forms.Button
    Private WithEvents cbLocation As System.Windows.Forms.ComboBox
    Friend WithEvents lblCDate As System.Windows.Forms.Label
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents lblCUnits As System.Windows.Forms.Label
    Private WithEvents lblPUnits As System.Windows.Forms.Label
    Private WithEvents cbCUnits As System.Windows.Forms.ComboBox
    Private WithEvents cbPUnits As System.Windows.Forms.ComboBox
    Private WithEvents lblPDate As System.Windows.Forms.Label
    Private WithEvents cbPDate As System.Windows.Forms.DateTimePicker
    Private WithEvents cbCDate As System.Windows.Forms.DateTimePicker
    Private WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents lblPFrom As System.Windows.Forms.Label
    Private WithEvents cbPFrom As System.Windows.Forms.ComboBox
    Private WithEvents lblPPO As System.Windows.Forms.Label
    Private WithEvents txtPPO As System.Windows.Forms.TextBox
    Private WithEvents lblEditMessage As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.butDelete = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.btnSubmit = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.butImage1 = New System.Windows.Forms.Button()
        Me.lblImageTitle1 = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TabImages = New System.Windows.Forms.TabControl()
        Me.tabData = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbCUnits = New System.Windows.Forms.ComboBox()
        Me.cbCDate = New System.Windows.Forms.DateTimePicker()
        Me.lblCDate = New System.Windows.Forms.Label()
        Me.lblCUnits = New System.Windows.Forms.Label()
        Me.lblCurrentValue = New System.Windows.Forms.Label()
        Me.txtCurrentValue = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtPPO = New System.Windows.Forms.TextBox()
        Me.lblPPO = New System.Windows.Forms.Label()
        Me.cbPFrom = New System.Windows.Forms.ComboBox()
        Me.lblPFrom = New System.Windows.Forms.Label()
        Me.cbPUnits = New System.Windows.Forms.ComboBox()
        Me.cbPDate = New System.Windows.Forms.DateTimePicker()
        Me.lblPDate = New System.Windows.Forms.Label()
        Me.lblPUnits = New System.Windows.Forms.Label()
        Me.txtPurchasePrice = New System.Windows.Forms.TextBox()
        Me.lblPurchasePrice = New System.Windows.Forms.Label()
        Me.cbLocation = New System.Windows.Forms.ComboBox()
        Me.txtCoinOther = New System.Windows.Forms.TextBox()
        Me.chkbxWanted = New System.Windows.Forms.CheckBox()
        Me.chkbxForSale = New System.Windows.Forms.CheckBox()
        Me.txtID = New System.Windows.Forms.TextBox()
        Me.lblID = New System.Windows.Forms.Label()
        Me.cbBasedOn = New System.Windows.Forms.ComboBox()
        Me.lblBasedOn = New System.Windows.Forms.Label()
        Me.cbQtyType = New System.Windows.Forms.ComboBox()
        Me.txtMint = New System.Windows.Forms.TextBox()
        Me.txtQty = New System.Windows.Forms.TextBox()
        Me.lblQty = New System.Windows.Forms.Label()
        Me.lblLocation = New System.Windows.Forms.Label()
        Me.lblMint = New System.Windows.Forms.Label()
        Me.txtYear = New System.Windows.Forms.TextBox()
        Me.lblYear = New System.Windows.Forms.Label()
        Me.cbCondition = New System.Windows.Forms.ComboBox()
        Me.lblCondition = New System.Windows.Forms.Label()
        Me.txtDesc = New System.Windows.Forms.TextBox()
        Me.lblDesc = New System.Windows.Forms.Label()
        Me.cbCategory = New System.Windows.Forms.ComboBox()
        Me.lblCategory = New System.Windows.Forms.Label()
        Me.lblCoinOther = New System.Windows.Forms.Label()
        Me.lblEditMessage = New System.Windows.Forms.Label()
        Me.tabImage2 = New System.Windows.Forms.TabPage()
        Me.butImage2 = New System.Windows.Forms.Button()
        Me.lblImageTitle2 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.tabImage1 = New System.Windows.Forms.TabPage()
        Me.tabImage3 = New System.Windows.Forms.TabPage()
        Me.butImage3 = New System.Windows.Forms.Button()
        Me.lblImageTitle3 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.butSaveAndNew = New System.Windows.Forms.Button()
        Me.butApply = New System.Windows.Forms.Button()
        Me.butPrev = New System.Windows.Forms.Button()
        Me.butNext = New System.Windows.Forms.Button()
        Me.TabImages.SuspendLayout()
        Me.tabData.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tabImage2.SuspendLayout()
        Me.tabImage1.SuspendLayout()
        Me.tabImage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'butDelete
        '
        Me.butDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butDelete.Location = New System.Drawing.Point(144, 528)
        Me.butDelete.Name = "butDelete"
        Me.butDelete.TabIndex = 25
        Me.butDelete.Text = "Delete"
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.Location = New System.Drawing.Point(232, 528)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.TabIndex = 24
        Me.butCancel.Text = "Cancel"
        '
        'btnSubmit
        '
        Me.btnSubmit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSubmit.Location = New System.Drawing.Point(320, 528)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(88, 23)
        Me.btnSubmit.TabIndex = 23
        Me.btnSubmit.Text = "Save"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Location = New System.Drawing.Point(16, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(592, 352)
        Me.PictureBox1.TabIndex = 33
        Me.PictureBox1.TabStop = False
        '
        'butImage1
        '
        Me.butImage1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butImage1.Location = New System.Drawing.Point(304, 416)
        Me.butImage1.Name = "butImage1"
        Me.butImage1.Size = New System.Drawing.Size(128, 23)
        Me.butImage1.TabIndex = 35
        Me.butImage1.Text = "Add Image"
        '
        'lblImageTitle1
        '
        Me.lblImageTitle1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblImageTitle1.Location = New System.Drawing.Point(296, 384)
        Me.lblImageTitle1.Name = "lblImageTitle1"
        Me.lblImageTitle1.Size = New System.Drawing.Size(144, 16)
        Me.lblImageTitle1.TabIndex = 35
        Me.lblImageTitle1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'TabImages
        '
        Me.TabImages.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabImages.Controls.AddRange(New System.Windows.Forms.Control() {Me.tabData, Me.tabImage2, Me.tabImage1, Me.tabImage3})
        Me.TabImages.Location = New System.Drawing.Point(0, 8)
        Me.TabImages.Name = "TabImages"
        Me.TabImages.SelectedIndex = 0
        Me.TabImages.Size = New System.Drawing.Size(632, 480)
        Me.TabImages.TabIndex = 15
        '
        'tabData
        '
        Me.tabData.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox2, Me.GroupBox1, Me.cbLocation, Me.txtCoinOther, Me.chkbxWanted, Me.chkbxForSale, Me.txtID, Me.lblID, Me.cbBasedOn, Me.lblBasedOn, Me.cbQtyType, Me.txtMint, Me.txtQty, Me.lblQty, Me.lblLocation, Me.lblMint, Me.txtYear, Me.lblYear, Me.cbCondition, Me.lblCondition, Me.txtDesc, Me.lblDesc, Me.cbCategory, Me.lblCategory, Me.lblCoinOther, Me.lblEditMessage})
        Me.tabData.Location = New System.Drawing.Point(4, 22)
        Me.tabData.Name = "tabData"
        Me.tabData.Size = New System.Drawing.Size(624, 454)
        Me.tabData.TabIndex = 14
        Me.tabData.Text = "Data"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.cbCUnits, Me.cbCDate, Me.lblCDate, Me.lblCUnits, Me.lblCurrentValue, Me.txtCurrentValue})
        Me.GroupBox2.Location = New System.Drawing.Point(16, 328)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(600, 56)
        Me.GroupBox2.TabIndex = 63
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Current"
        '
        'cbCUnits
        '
        Me.cbCUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCUnits.Location = New System.Drawing.Point(184, 24)
        Me.cbCUnits.Name = "cbCUnits"
        Me.cbCUnits.Size = New System.Drawing.Size(144, 21)
        Me.cbCUnits.TabIndex = 18
        '
        'cbCDate
        '
        Me.cbCDate.Location = New System.Drawing.Point(392, 24)
        Me.cbCDate.Name = "cbCDate"
        Me.cbCDate.TabIndex = 19
        '
        'lblCDate
        '
        Me.lblCDate.Location = New System.Drawing.Point(352, 26)
        Me.lblCDate.Name = "lblCDate"
        Me.lblCDate.Size = New System.Drawing.Size(32, 16)
        Me.lblCDate.TabIndex = 59
        Me.lblCDate.Text = "Date:"
        Me.lblCDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCUnits
        '
        Me.lblCUnits.Location = New System.Drawing.Point(144, 24)
        Me.lblCUnits.Name = "lblCUnits"
        Me.lblCUnits.Size = New System.Drawing.Size(40, 16)
        Me.lblCUnits.TabIndex = 55
        Me.lblCUnits.Text = "Units:"
        Me.lblCUnits.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCurrentValue
        '
        Me.lblCurrentValue.Location = New System.Drawing.Point(16, 24)
        Me.lblCurrentValue.Name = "lblCurrentValue"
        Me.lblCurrentValue.Size = New System.Drawing.Size(40, 16)
        Me.lblCurrentValue.TabIndex = 49
        Me.lblCurrentValue.Text = "Value:"
        Me.lblCurrentValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCurrentValue
        '
        Me.txtCurrentValue.Location = New System.Drawing.Point(72, 24)
        Me.txtCurrentValue.Name = "txtCurrentValue"
        Me.txtCurrentValue.Size = New System.Drawing.Size(64, 20)
        Me.txtCurrentValue.TabIndex = 17
        Me.txtCurrentValue.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtPPO, Me.lblPPO, Me.cbPFrom, Me.lblPFrom, Me.cbPUnits, Me.cbPDate, Me.lblPDate, Me.lblPUnits, Me.txtPurchasePrice, Me.lblPurchasePrice})
        Me.GroupBox1.Location = New System.Drawing.Point(16, 224)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(600, 88)
        Me.GroupBox1.TabIndex = 62
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Purchase"
        '
        'txtPPO
        '
        Me.txtPPO.Location = New System.Drawing.Point(456, 54)
        Me.txtPPO.Name = "txtPPO"
        Me.txtPPO.Size = New System.Drawing.Size(112, 20)
        Me.txtPPO.TabIndex = 16
        Me.txtPPO.Text = ""
        '
        'lblPPO
        '
        Me.lblPPO.Location = New System.Drawing.Point(360, 56)
        Me.lblPPO.Name = "lblPPO"
        Me.lblPPO.Size = New System.Drawing.Size(88, 16)
        Me.lblPPO.TabIndex = 64
        Me.lblPPO.Text = "Order/Invoice #:"
        Me.lblPPO.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbPFrom
        '
        Me.cbPFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPFrom.Location = New System.Drawing.Point(72, 54)
        Me.cbPFrom.Name = "cbPFrom"
        Me.cbPFrom.Size = New System.Drawing.Size(272, 21)
        Me.cbPFrom.TabIndex = 63
        '
        'lblPFrom
        '
        Me.lblPFrom.Location = New System.Drawing.Point(16, 56)
        Me.lblPFrom.Name = "lblPFrom"
        Me.lblPFrom.Size = New System.Drawing.Size(40, 16)
        Me.lblPFrom.TabIndex = 62
        Me.lblPFrom.Text = "From:"
        Me.lblPFrom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbPUnits
        '
        Me.cbPUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPUnits.Location = New System.Drawing.Point(184, 24)
        Me.cbPUnits.Name = "cbPUnits"
        Me.cbPUnits.Size = New System.Drawing.Size(160, 21)
        Me.cbPUnits.TabIndex = 13
        '
        'cbPDate
        '
        Me.cbPDate.Location = New System.Drawing.Point(392, 24)
        Me.cbPDate.Name = "cbPDate"
        Me.cbPDate.TabIndex = 14
        '
        'lblPDate
        '
        Me.lblPDate.Location = New System.Drawing.Point(352, 24)
        Me.lblPDate.Name = "lblPDate"
        Me.lblPDate.Size = New System.Drawing.Size(32, 16)
        Me.lblPDate.TabIndex = 60
        Me.lblPDate.Text = "Date:"
        Me.lblPDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPUnits
        '
        Me.lblPUnits.Location = New System.Drawing.Point(144, 24)
        Me.lblPUnits.Name = "lblPUnits"
        Me.lblPUnits.Size = New System.Drawing.Size(40, 16)
        Me.lblPUnits.TabIndex = 56
        Me.lblPUnits.Text = "Units:"
        Me.lblPUnits.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPurchasePrice
        '
        Me.txtPurchasePrice.Location = New System.Drawing.Point(72, 24)
        Me.txtPurchasePrice.Name = "txtPurchasePrice"
        Me.txtPurchasePrice.Size = New System.Drawing.Size(64, 20)
        Me.txtPurchasePrice.TabIndex = 12
        Me.txtPurchasePrice.Text = ""
        '
        'lblPurchasePrice
        '
        Me.lblPurchasePrice.Location = New System.Drawing.Point(16, 24)
        Me.lblPurchasePrice.Name = "lblPurchasePrice"
        Me.lblPurchasePrice.Size = New System.Drawing.Size(40, 16)
        Me.lblPurchasePrice.TabIndex = 44
        Me.lblPurchasePrice.Text = "Price:"
        Me.lblPurchasePrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbLocation
        '
        Me.cbLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLocation.Location = New System.Drawing.Point(120, 160)
        Me.cbLocation.Name = "cbLocation"
        Me.cbLocation.Size = New System.Drawing.Size(432, 21)
        Me.cbLocation.TabIndex = 9
        '
        'txtCoinOther
        '
        Me.txtCoinOther.Location = New System.Drawing.Point(352, 32)
        Me.txtCoinOther.Name = "txtCoinOther"
        Me.txtCoinOther.Size = New System.Drawing.Size(160, 20)
        Me.txtCoinOther.TabIndex = 2
        Me.txtCoinOther.Text = ""
        '
        'chkbxWanted
        '
        Me.chkbxWanted.Location = New System.Drawing.Point(152, 200)
        Me.chkbxWanted.Name = "chkbxWanted"
        Me.chkbxWanted.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkbxWanted.Size = New System.Drawing.Size(72, 16)
        Me.chkbxWanted.TabIndex = 11
        Me.chkbxWanted.Text = "Wanted"
        Me.chkbxWanted.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkbxForSale
        '
        Me.chkbxForSale.Location = New System.Drawing.Point(32, 200)
        Me.chkbxForSale.Name = "chkbxForSale"
        Me.chkbxForSale.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkbxForSale.Size = New System.Drawing.Size(80, 16)
        Me.chkbxForSale.TabIndex = 10
        Me.chkbxForSale.Text = "For Sale"
        Me.chkbxForSale.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtID
        '
        Me.txtID.Location = New System.Drawing.Point(448, 128)
        Me.txtID.Name = "txtID"
        Me.txtID.TabIndex = 8
        Me.txtID.Text = ""
        '
        'lblID
        '
        Me.lblID.Location = New System.Drawing.Point(400, 128)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(24, 16)
        Me.lblID.TabIndex = 53
        Me.lblID.Text = "ID:"
        Me.lblID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbBasedOn
        '
        Me.cbBasedOn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBasedOn.Location = New System.Drawing.Point(392, 96)
        Me.cbBasedOn.Name = "cbBasedOn"
        Me.cbBasedOn.Size = New System.Drawing.Size(160, 21)
        Me.cbBasedOn.TabIndex = 5
        '
        'lblBasedOn
        '
        Me.lblBasedOn.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblBasedOn.Location = New System.Drawing.Point(320, 96)
        Me.lblBasedOn.Name = "lblBasedOn"
        Me.lblBasedOn.Size = New System.Drawing.Size(64, 16)
        Me.lblBasedOn.TabIndex = 52
        Me.lblBasedOn.Text = "Based On:"
        Me.lblBasedOn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbQtyType
        '
        Me.cbQtyType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbQtyType.Location = New System.Drawing.Point(168, 128)
        Me.cbQtyType.Name = "cbQtyType"
        Me.cbQtyType.Size = New System.Drawing.Size(224, 21)
        Me.cbQtyType.TabIndex = 7
        '
        'txtMint
        '
        Me.txtMint.Location = New System.Drawing.Point(200, 32)
        Me.txtMint.MaxLength = 2
        Me.txtMint.Name = "txtMint"
        Me.txtMint.Size = New System.Drawing.Size(24, 20)
        Me.txtMint.TabIndex = 1
        Me.txtMint.Text = ""
        '
        'txtQty
        '
        Me.txtQty.Location = New System.Drawing.Point(120, 128)
        Me.txtQty.MaxLength = 5
        Me.txtQty.Name = "txtQty"
        Me.txtQty.Size = New System.Drawing.Size(32, 20)
        Me.txtQty.TabIndex = 6
        Me.txtQty.Text = ""
        '
        'lblQty
        '
        Me.lblQty.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblQty.Location = New System.Drawing.Point(24, 128)
        Me.lblQty.Name = "lblQty"
        Me.lblQty.Size = New System.Drawing.Size(80, 16)
        Me.lblQty.TabIndex = 51
        Me.lblQty.Text = "Quantity:"
        Me.lblQty.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLocation
        '
        Me.lblLocation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblLocation.Location = New System.Drawing.Point(32, 160)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(72, 16)
        Me.lblLocation.TabIndex = 50
        Me.lblLocation.Text = "Location:"
        Me.lblLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMint
        '
        Me.lblMint.Location = New System.Drawing.Point(184, 24)
        Me.lblMint.Name = "lblMint"
        Me.lblMint.Size = New System.Drawing.Size(8, 16)
        Me.lblMint.TabIndex = 48
        Me.lblMint.Text = "-"
        Me.lblMint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtYear
        '
        Me.txtYear.Location = New System.Drawing.Point(120, 32)
        Me.txtYear.MaxLength = 4
        Me.txtYear.Name = "txtYear"
        Me.txtYear.Size = New System.Drawing.Size(56, 20)
        Me.txtYear.TabIndex = 0
        Me.txtYear.Text = ""
        '
        'lblYear
        '
        Me.lblYear.ForeColor = System.Drawing.Color.Blue
        Me.lblYear.Location = New System.Drawing.Point(48, 32)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(56, 16)
        Me.lblYear.TabIndex = 47
        Me.lblYear.Text = "Year:"
        Me.lblYear.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbCondition
        '
        Me.cbCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCondition.Location = New System.Drawing.Point(120, 96)
        Me.cbCondition.Name = "cbCondition"
        Me.cbCondition.Size = New System.Drawing.Size(176, 21)
        Me.cbCondition.TabIndex = 4
        '
        'lblCondition
        '
        Me.lblCondition.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCondition.Location = New System.Drawing.Point(24, 96)
        Me.lblCondition.Name = "lblCondition"
        Me.lblCondition.Size = New System.Drawing.Size(80, 16)
        Me.lblCondition.TabIndex = 46
        Me.lblCondition.Text = "Condition:"
        Me.lblCondition.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDesc
        '
        Me.txtDesc.Location = New System.Drawing.Point(112, 392)
        Me.txtDesc.Multiline = True
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(352, 56)
        Me.txtDesc.TabIndex = 20
        Me.txtDesc.Text = ""
        '
        'lblDesc
        '
        Me.lblDesc.Location = New System.Drawing.Point(32, 392)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(64, 16)
        Me.lblDesc.TabIndex = 45
        Me.lblDesc.Text = "Notes:"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbCategory
        '
        Me.cbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCategory.Location = New System.Drawing.Point(120, 64)
        Me.cbCategory.Name = "cbCategory"
        Me.cbCategory.Size = New System.Drawing.Size(432, 21)
        Me.cbCategory.TabIndex = 3
        '
        'lblCategory
        '
        Me.lblCategory.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCategory.Location = New System.Drawing.Point(48, 64)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(56, 16)
        Me.lblCategory.TabIndex = 43
        Me.lblCategory.Text = "Category:"
        Me.lblCategory.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCoinOther
        '
        Me.lblCoinOther.Location = New System.Drawing.Point(240, 32)
        Me.lblCoinOther.Name = "lblCoinOther"
        Me.lblCoinOther.Size = New System.Drawing.Size(100, 16)
        Me.lblCoinOther.TabIndex = 17
        Me.lblCoinOther.Text = "Other Designation:"
        Me.lblCoinOther.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEditMessage
        '
        Me.lblEditMessage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblEditMessage.Location = New System.Drawing.Point(40, 8)
        Me.lblEditMessage.Name = "lblEditMessage"
        Me.lblEditMessage.Size = New System.Drawing.Size(536, 16)
        Me.lblEditMessage.TabIndex = 22
        '
        'tabImage2
        '
        Me.tabImage2.Controls.AddRange(New System.Windows.Forms.Control() {Me.butImage2, Me.lblImageTitle2, Me.PictureBox2})
        Me.tabImage2.Location = New System.Drawing.Point(4, 22)
        Me.tabImage2.Name = "tabImage2"
        Me.tabImage2.Size = New System.Drawing.Size(624, 454)
        Me.tabImage2.TabIndex = 2
        Me.tabImage2.Text = "Image 2"
        '
        'butImage2
        '
        Me.butImage2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butImage2.Location = New System.Drawing.Point(312, 416)
        Me.butImage2.Name = "butImage2"
        Me.butImage2.Size = New System.Drawing.Size(128, 23)
        Me.butImage2.TabIndex = 40
        Me.butImage2.Text = "Add Image"
        '
        'lblImageTitle2
        '
        Me.lblImageTitle2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblImageTitle2.Location = New System.Drawing.Point(320, 384)
        Me.lblImageTitle2.Name = "lblImageTitle2"
        Me.lblImageTitle2.Size = New System.Drawing.Size(144, 16)
        Me.lblImageTitle2.TabIndex = 39
        Me.lblImageTitle2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.Location = New System.Drawing.Point(16, 16)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(600, 352)
        Me.PictureBox2.TabIndex = 38
        Me.PictureBox2.TabStop = False
        '
        'tabImage1
        '
        Me.tabImage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.PictureBox1, Me.lblImageTitle1, Me.butImage1})
        Me.tabImage1.Location = New System.Drawing.Point(4, 22)
        Me.tabImage1.Name = "tabImage1"
        Me.tabImage1.Size = New System.Drawing.Size(624, 454)
        Me.tabImage1.TabIndex = 1
        Me.tabImage1.Text = "Image 1"
        '
        'tabImage3
        '
        Me.tabImage3.Controls.AddRange(New System.Windows.Forms.Control() {Me.butImage3, Me.lblImageTitle3, Me.PictureBox3})
        Me.tabImage3.Location = New System.Drawing.Point(4, 22)
        Me.tabImage3.Name = "tabImage3"
        Me.tabImage3.Size = New System.Drawing.Size(624, 454)
        Me.tabImage3.TabIndex = 3
        Me.tabImage3.Text = "Image 3"
        '
        'butImage3
        '
        Me.butImage3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butImage3.Location = New System.Drawing.Point(312, 416)
        Me.butImage3.Name = "butImage3"
        Me.butImage3.Size = New System.Drawing.Size(128, 23)
        Me.butImage3.TabIndex = 42
        Me.butImage3.Text = "Add Image"
        '
        'lblImageTitle3
        '
        Me.lblImageTitle3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblImageTitle3.Location = New System.Drawing.Point(320, 384)
        Me.lblImageTitle3.Name = "lblImageTitle3"
        Me.lblImageTitle3.Size = New System.Drawing.Size(144, 16)
        Me.lblImageTitle3.TabIndex = 41
        Me.lblImageTitle3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox3
        '
        Me.PictureBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox3.Location = New System.Drawing.Point(16, 16)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(592, 352)
        Me.PictureBox3.TabIndex = 40
        Me.PictureBox3.TabStop = False
        '
        'butSaveAndNew
        '
        Me.butSaveAndNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butSaveAndNew.Location = New System.Drawing.Point(424, 528)
        Me.butSaveAndNew.Name = "butSaveAndNew"
        Me.butSaveAndNew.Size = New System.Drawing.Size(96, 23)
        Me.butSaveAndNew.TabIndex = 22
        Me.butSaveAndNew.Text = "Save and  New"
        '
        'butApply
        '
        Me.butApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butApply.Location = New System.Drawing.Point(536, 528)
        Me.butApply.Name = "butApply"
        Me.butApply.Size = New System.Drawing.Size(80, 23)
        Me.butApply.TabIndex = 21
        Me.butApply.Text = "Apply"
        '
        'butPrev
        '
        Me.butPrev.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butPrev.Location = New System.Drawing.Point(528, 488)
        Me.butPrev.Name = "butPrev"
        Me.butPrev.Size = New System.Drawing.Size(32, 23)
        Me.butPrev.TabIndex = 27
        Me.butPrev.Text = "<"
        '
        'butNext
        '
        Me.butNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butNext.Location = New System.Drawing.Point(576, 488)
        Me.butNext.Name = "butNext"
        Me.butNext.Size = New System.Drawing.Size(32, 23)
        Me.butNext.TabIndex = 26
        Me.butNext.Text = ">"
        '
        'frmCoinEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 561)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.butPrev, Me.butSaveAndNew, Me.TabImages, Me.butDelete, Me.butCancel, Me.btnSubmit, Me.butApply, Me.butNext})
        Me.Name = "frmCoinEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Coin Edit"
        Me.TabImages.ResumeLayout(False)
        Me.tabData.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.tabImage2.ResumeLayout(False)
        Me.tabImage1.ResumeLayout(False)
        Me.tabImage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
