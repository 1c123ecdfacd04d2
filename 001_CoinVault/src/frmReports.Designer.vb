Partial Class frmReports
  Inherits System.Windows.Forms.Form

 'Form overrides dispose to clean up the component list.
 Protected Overrides Sub Dispose(ByVal disposing As Boolean)
  If disposing AndAlso components IsNot Nothing Then
   components.Dispose()
  End If
  MyBase.Dispose(disposing)
 End Sub

 Private WithEvents chkYear As System.Windows.Forms.CheckBox
 Private WithEvents chkOtherDesignation As System.Windows.Forms.CheckBox
 Private WithEvents chkQuantity As System.Windows.Forms.CheckBox
 Private WithEvents chkType As System.Windows.Forms.CheckBox
 Private WithEvents chkCategory As System.Windows.Forms.CheckBox
 Private WithEvents chkCondition As System.Windows.Forms.CheckBox
 Private WithEvents chkConditionBasis As System.Windows.Forms.CheckBox
 Private WithEvents chkLocation As System.Windows.Forms.CheckBox
 Private WithEvents chkWanted As System.Windows.Forms.CheckBox
 Private WithEvents chkPurchasePrice As System.Windows.Forms.CheckBox
 Private WithEvents chkPurchaseUnits As System.Windows.Forms.CheckBox
 Private WithEvents chkPurchaseDate As System.Windows.Forms.CheckBox
 Private WithEvents chkPurchasedFrom As System.Windows.Forms.CheckBox
 Private WithEvents chkPurchasePO As System.Windows.Forms.CheckBox
 Private WithEvents chkForSale As System.Windows.Forms.CheckBox
 Private WithEvents chkCurrentValue As System.Windows.Forms.CheckBox
 Private WithEvents chkCurrentValueUnits As System.Windows.Forms.CheckBox
 Private WithEvents chkCurrentValueDate As System.Windows.Forms.CheckBox
 Private WithEvents butSubmit As System.Windows.Forms.Button
 Private WithEvents butCancel As System.Windows.Forms.Button
 Friend WithEvents lblMessage As System.Windows.Forms.Label
 Private WithEvents chkID As System.Windows.Forms.CheckBox
 Private WithEvents chkDescription As System.Windows.Forms.CheckBox

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
   Me.chkYear = New System.Windows.Forms.CheckBox()
   Me.chkOtherDesignation = New System.Windows.Forms.CheckBox()
   Me.chkQuantity = New System.Windows.Forms.CheckBox()
   Me.chkType = New System.Windows.Forms.CheckBox()
   Me.chkCategory = New System.Windows.Forms.CheckBox()
   Me.chkCondition = New System.Windows.Forms.CheckBox()
   Me.chkConditionBasis = New System.Windows.Forms.CheckBox()
   Me.chkLocation = New System.Windows.Forms.CheckBox()
   Me.chkWanted = New System.Windows.Forms.CheckBox()
   Me.chkForSale = New System.Windows.Forms.CheckBox()
   Me.chkPurchasePrice = New System.Windows.Forms.CheckBox()
   Me.chkPurchaseUnits = New System.Windows.Forms.CheckBox()
   Me.chkPurchaseDate = New System.Windows.Forms.CheckBox()
   Me.chkPurchasedFrom = New System.Windows.Forms.CheckBox()
   Me.chkPurchasePO = New System.Windows.Forms.CheckBox()
   Me.chkCurrentValue = New System.Windows.Forms.CheckBox()
   Me.chkCurrentValueUnits = New System.Windows.Forms.CheckBox()
   Me.chkCurrentValueDate = New System.Windows.Forms.CheckBox()
   Me.chkID = New System.Windows.Forms.CheckBox()
   Me.butSubmit = New System.Windows.Forms.Button()
   Me.butCancel = New System.Windows.Forms.Button()
   Me.lblMessage = New System.Windows.Forms.Label()
   Me.chkDescription = New System.Windows.Forms.CheckBox()
   Me.SuspendLayout()
   '
   'chkYear
   '
   Me.chkYear.Location = New System.Drawing.Point(24, 48)
   Me.chkYear.Name = "chkYear"
   Me.chkYear.Size = New System.Drawing.Size(88, 24)
   Me.chkYear.TabIndex = 1
   Me.chkYear.Text = "Year"
   '
   'chkOtherDesignation
   '
   Me.chkOtherDesignation.Location = New System.Drawing.Point(24, 80)
   Me.chkOtherDesignation.Name = "chkOtherDesignation"
   Me.chkOtherDesignation.Size = New System.Drawing.Size(120, 24)
   Me.chkOtherDesignation.TabIndex = 2
   Me.chkOtherDesignation.Text = "Other Designation"
   '
   'chkQuantity
   '
   Me.chkQuantity.Location = New System.Drawing.Point(24, 112)
   Me.chkQuantity.Name = "chkQuantity"
   Me.chkQuantity.Size = New System.Drawing.Size(88, 24)
   Me.chkQuantity.TabIndex = 3
   Me.chkQuantity.Text = "Quantity"
   '
   'chkType
   '
   Me.chkType.Location = New System.Drawing.Point(24, 144)
   Me.chkType.Name = "chkType"
   Me.chkType.Size = New System.Drawing.Size(88, 24)
   Me.chkType.TabIndex = 4
   Me.chkType.Text = "Type"
   '
   'chkCategory
   '
   Me.chkCategory.Location = New System.Drawing.Point(24, 176)
   Me.chkCategory.Name = "chkCategory"
   Me.chkCategory.Size = New System.Drawing.Size(88, 24)
   Me.chkCategory.TabIndex = 5
   Me.chkCategory.Text = "Category"
   '
   'chkCondition
   '
   Me.chkCondition.Location = New System.Drawing.Point(24, 208)
   Me.chkCondition.Name = "chkCondition"
   Me.chkCondition.Size = New System.Drawing.Size(88, 24)
   Me.chkCondition.TabIndex = 6
   Me.chkCondition.Text = "Condition"
   '
   'chkConditionBasis
   '
   Me.chkConditionBasis.Location = New System.Drawing.Point(24, 240)
   Me.chkConditionBasis.Name = "chkConditionBasis"
   Me.chkConditionBasis.TabIndex = 7
   Me.chkConditionBasis.Text = "Condition Basis"
   '
   'chkLocation
   '
   Me.chkLocation.Location = New System.Drawing.Point(184, 48)
   Me.chkLocation.Name = "chkLocation"
   Me.chkLocation.Size = New System.Drawing.Size(88, 24)
   Me.chkLocation.TabIndex = 8
   Me.chkLocation.Text = "Location"
   '
   'chkWanted
   '
   Me.chkWanted.Location = New System.Drawing.Point(184, 80)
   Me.chkWanted.Name = "chkWanted"
   Me.chkWanted.Size = New System.Drawing.Size(88, 24)
   Me.chkWanted.TabIndex = 9
   Me.chkWanted.Text = "Wanted"
   '
   'chkForSale
   '
   Me.chkForSale.Location = New System.Drawing.Point(184, 112)
   Me.chkForSale.Name = "chkForSale"
   Me.chkForSale.Size = New System.Drawing.Size(88, 24)
   Me.chkForSale.TabIndex = 10
   Me.chkForSale.Text = "For Sale"
   '
   'chkPurchasePrice
   '
   Me.chkPurchasePrice.Location = New System.Drawing.Point(184, 144)
   Me.chkPurchasePrice.Name = "chkPurchasePrice"
   Me.chkPurchasePrice.Size = New System.Drawing.Size(112, 24)
   Me.chkPurchasePrice.TabIndex = 11
   Me.chkPurchasePrice.Text = "Purchase Price"
   '
   'chkPurchaseUnits
   '
   Me.chkPurchaseUnits.Location = New System.Drawing.Point(184, 176)
   Me.chkPurchaseUnits.Name = "chkPurchaseUnits"
   Me.chkPurchaseUnits.Size = New System.Drawing.Size(112, 24)
   Me.chkPurchaseUnits.TabIndex = 12
   Me.chkPurchaseUnits.Text = "Purchase Units"
   '
   'chkPurchaseDate
   '
   Me.chkPurchaseDate.Location = New System.Drawing.Point(184, 208)
   Me.chkPurchaseDate.Name = "chkPurchaseDate"
   Me.chkPurchaseDate.Size = New System.Drawing.Size(112, 24)
   Me.chkPurchaseDate.TabIndex = 13
   Me.chkPurchaseDate.Text = "Purchase Date"
   '
   'chkPurchasedFrom
   '
   Me.chkPurchasedFrom.Location = New System.Drawing.Point(184, 240)
   Me.chkPurchasedFrom.Name = "chkPurchasedFrom"
   Me.chkPurchasedFrom.Size = New System.Drawing.Size(112, 24)
   Me.chkPurchasedFrom.TabIndex = 14
   Me.chkPurchasedFrom.Text = "Purchase From"
   '
   'chkPurchasePO
   '
   Me.chkPurchasePO.Location = New System.Drawing.Point(336, 48)
   Me.chkPurchasePO.Name = "chkPurchasePO"
   Me.chkPurchasePO.Size = New System.Drawing.Size(136, 24)
   Me.chkPurchasePO.TabIndex = 15
   Me.chkPurchasePO.Text = "Purchase PO"
   '
   'chkCurrentValue
   '
   Me.chkCurrentValue.Location = New System.Drawing.Point(336, 80)
   Me.chkCurrentValue.Name = "chkCurrentValue"
   Me.chkCurrentValue.Size = New System.Drawing.Size(112, 24)
   Me.chkCurrentValue.TabIndex = 16
   Me.chkCurrentValue.Text = "Current Value"
   '
   'chkCurrentValueUnits
   '
   Me.chkCurrentValueUnits.Location = New System.Drawing.Point(336, 112)
   Me.chkCurrentValueUnits.Name = "chkCurrentValueUnits"
   Me.chkCurrentValueUnits.Size = New System.Drawing.Size(136, 24)
   Me.chkCurrentValueUnits.TabIndex = 17
   Me.chkCurrentValueUnits.Text = "Current Value Units"
   '
   'chkCurrentValueDate
   '
   Me.chkCurrentValueDate.Location = New System.Drawing.Point(336, 144)
   Me.chkCurrentValueDate.Name = "chkCurrentValueDate"
   Me.chkCurrentValueDate.Size = New System.Drawing.Size(136, 24)
   Me.chkCurrentValueDate.TabIndex = 18
   Me.chkCurrentValueDate.Text = "Current Value Date"
   '
   'chkID
   '
   Me.chkID.Location = New System.Drawing.Point(336, 176)
   Me.chkID.Name = "chkID"
   Me.chkID.Size = New System.Drawing.Size(136, 24)
   Me.chkID.TabIndex = 19
   Me.chkID.Text = "ID"
   '
   'butSubmit
   '
   Me.butSubmit.Location = New System.Drawing.Point(304, 272)
   Me.butSubmit.Name = "butSubmit"
   Me.butSubmit.Size = New System.Drawing.Size(104, 23)
   Me.butSubmit.TabIndex = 30
   Me.butSubmit.Text = "OK"
   '
   'butCancel
   '
   Me.butCancel.Location = New System.Drawing.Point(136, 272)
   Me.butCancel.Name = "butCancel"
   Me.butCancel.Size = New System.Drawing.Size(88, 23)
   Me.butCancel.TabIndex = 31
   Me.butCancel.Text = "Cancel"
   '
   'lblMessage
   '
   Me.lblMessage.Location = New System.Drawing.Point(24, 8)
   Me.lblMessage.Name = "lblMessage"
   Me.lblMessage.Size = New System.Drawing.Size(496, 23)
   Me.lblMessage.TabIndex = 32
   Me.lblMessage.Text = "Use this screen to select the columns you want shown on the Coin List screen."
   '
   'chkDescription
   '
   Me.chkDescription.Location = New System.Drawing.Point(336, 208)
   Me.chkDescription.Name = "chkDescription"
   Me.chkDescription.Size = New System.Drawing.Size(136, 24)
   Me.chkDescription.TabIndex = 20
   Me.chkDescription.Text = "Description"
   '
   'frmReports
   '
   Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
   Me.ClientSize = New System.Drawing.Size(536, 309)
   Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkDescription, Me.lblMessage, Me.butCancel, Me.butSubmit, Me.chkID, Me.chkCurrentValueDate, Me.chkCurrentValueUnits, Me.chkCurrentValue, Me.chkPurchasePO, Me.chkPurchasedFrom, Me.chkPurchaseDate, Me.chkPurchaseUnits, Me.chkPurchasePrice, Me.chkForSale, Me.chkWanted, Me.chkLocation, Me.chkConditionBasis, Me.chkCondition, Me.chkCategory, Me.chkType, Me.chkQuantity, Me.chkOtherDesignation, Me.chkYear})
   Me.Name = "frmReports"
   Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
   Me.Text = "Choose List Columns"
   Me.ResumeLayout(False)

  End Sub

End Class
