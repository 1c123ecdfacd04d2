''' <summary>
''' Lets the user add or edit one coin record. Load fills the controls from a stored coin in Edit
''' mode, or from the preset initial ids in Add mode. The three save buttons stay disabled until an
''' input handler or a picture change marks the data as changed. m_bLoadMode is held True while code
''' fills or clears controls, so EnableButtons ignores the change events that this causes; each save
''' path sets it and must clear it afterwards. ContentUpdate copies the controls, image modes and
''' arrAttachments entries into a new cCoin and saves it; Submit then closes the form, Apply
''' switches it to Edit, and Save and New clears it for another Add. Pictures are chosen one slot at
''' a time through frmImageEdit, and Next and Prev reload the form with a neighbouring coin id from
''' the coin list form.
''' </summary>
Public Class frmCoinEdit
    Inherits CoinVault.cBaseform

#Region " Windows Form Designer generated code "

	Public Sub New()
		MyBase.New(False)

		'This call is required by the Windows Form Designer.
		InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' -1 marks that no stored coin is loaded yet. Save and New sets it back to -1, and Next and
    ''' Prev replace it with an id from the coin list form.
    ''' </summary>
    Private m_iCoinID As Integer = -1
    ''' <summary>
    ''' Add adds a new coin and Edit edits the coin in m_iCoinID. The save message and the
    ''' DisplayContents branches test these two values.
    ''' </summary>
    Private m_iFormAction As Integer = FormAction.Add
    ''' <summary>
    ''' True when slot 1 shows a picture, whether DisplayContents loaded it or the image dialog set
    ''' it. It decides whether the dialog opens in Add or Edit mode for that slot. Slots 2 and 3
    ''' follow the same rule.
    ''' </summary>
    Private m_bImage1Editable As Boolean = False
    Private m_bImage2Editable As Boolean = False
    Private m_bImage3Editable As Boolean = False
    ''' <summary>
    ''' DoNothing means no change to that slot. The only other value set in this form is the image
    ''' dialog's FormMode.
    ''' </summary>
    Private m_iImage1FormMode As Integer = FormAction.DoNothing
    Private m_iImage2FormMode As Integer = FormAction.DoNothing
    Private m_iImage3FormMode As Integer = FormAction.DoNothing
    ''' <summary>
    ''' The Initial ids preselect the combo boxes when no stored coin supplies them: in Add mode, or
    ''' in Edit mode when GetCoin fails. The properties below set them, and they must be set before
    ''' Load runs.
    ''' </summary>
    Private m_iCategoryIDInitial As Integer = 0
    Private m_iConditionIDInitial As Integer = 0
    Private m_iConditionBasisIDInitial As Integer = 0
    Private m_iQtyTypeIDInitial As Integer = 0
    Private m_iLocationIDInitial As Integer = 0
    Private m_iPurchUnitIDInitial As Integer = 0
    Private m_iCurrentUnitIDInitial As Integer = 0
    ''' <summary>
    ''' The vendor preset has no property in this class, so nothing shown here changes it from 0.
    ''' </summary>
    Private m_iPurchVendorIDInitial As Integer = 0
    ''' <summary>
    ''' True while code fills or clears controls, so EnableButtons ignores the change events that
    ''' result. Load and ContentUpdate both set it. ContentUpdate leaves it set, and each button
    ''' handler that calls ContentUpdate clears it afterwards.
    ''' </summary>
    Private m_bLoadMode As Boolean = False
    ''' <summary>
    ''' EnableButtons and a confirmed picture change set it. DisplayContents and a successful save
    ''' clear it. Next and Prev ask the user before discarding changes while it is True.
    ''' </summary>
    Private m_bDataChanged As Boolean = False
    ''' <summary>
    ''' Holds three entries, at indexes 0 to 2 for slots 1 to 3, and Friend makes it reachable from
    ''' other code in the assembly. A slot's entry must be filled whenever its mode is not DoNothing
    ''' or the image dialog returns OK, because both ContentUpdate and ShowImageEditDialog read it.
    ''' </summary>
    Friend arrAttachments(2) As cAttachments

#Region "Properties"
    ''' <summary>
    ''' DisplayContents reads this on every Load, so it must be set before the form is shown. Add
    ''' mode also applies SetTempData.
    ''' </summary>
    Public Property FormMode() As Integer
        Get
            Return m_iFormAction
        End Get

        Set(ByVal Value As Integer)
            m_iFormAction = Value
        End Set
    End Property

	''' <summary>
	''' Serves as the coin loaded in Edit mode, the coin the image dialog works on, and the id
	''' passed to save and delete.
	''' </summary>
	Public Property CoinID() As Integer
		Get
			Return m_iCoinID
		End Get

		Set(ByVal Value As Integer)
			m_iCoinID = Value
		End Set
	End Property

	''' <summary>
	''' Like the other Initial properties, this only seeds a combo box selection; a coin loaded in
	''' Edit mode overrides it.
	''' </summary>
	Public Property CategoryIDInitial() As Integer
		Get
			Return m_iCategoryIDInitial
		End Get

		Set(ByVal Value As Integer)
			m_iCategoryIDInitial = Value
		End Set
	End Property

    Public Property ConditionIDInitial() As Integer
        Get
            Return m_iConditionIDInitial
        End Get

        Set(ByVal Value As Integer)
            m_iConditionIDInitial = Value
        End Set
    End Property

    Public Property QtyTypeIDInitial() As Integer
        Get
            Return m_iQtyTypeIDInitial
        End Get

        Set(ByVal Value As Integer)
            m_iQtyTypeIDInitial = Value
        End Set
    End Property

	Public Property ConditionBasisIDInitial() As Integer
		Get
			Return m_iConditionBasisIDInitial
		End Get

		Set(ByVal Value As Integer)
			m_iConditionBasisIDInitial = Value
		End Set
	End Property

    Public Property LocationIDInitial() As Integer
        Get
            Return m_iLocationIDInitial
        End Get

        Set(ByVal Value As Integer)
            m_iLocationIDInitial = Value
        End Set
    End Property

    ''' <summary>
    ''' Backs m_iPurchUnitIDInitial despite the plural name; CurrentUnitsInitial likewise backs
    ''' m_iCurrentUnitIDInitial.
    ''' </summary>
    Public Property PurchUnitsInitial() As Integer
        Get
            Return m_iPurchUnitIDInitial
        End Get

        Set(ByVal Value As Integer)
            m_iPurchUnitIDInitial = Value
        End Set
    End Property

    Public Property CurrentUnitsInitial() As Integer
        Get
            Return m_iCurrentUnitIDInitial
        End Get

        Set(ByVal Value As Integer)
            m_iCurrentUnitIDInitial = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Next and Prev also call this handler directly to reload the form, so every step here must be
    ''' able to run again on a form that is already open.
    ''' </summary>
    Private Sub frmCoinEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Publishes a global reference to this open form for other code.
        g_frmCoinEdit = Me 'Set reference to form
        ' Keeping load mode on through DisplayContents stops the many control changes it makes
        ' from enabling the save buttons or setting m_bDataChanged.
        m_bLoadMode = True 'set for entire load
        lblEditMessage.Text = "Required fields are in blue"
        DisplayContents()
        ' The buttons are switched off explicitly after the fill, so a reload through Next or Prev
        ' also starts with them off.
        btnSubmit.Enabled = False
        butApply.Enabled = False
        butSaveAndNew.Enabled = False
        m_bLoadMode = False 'unset
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills every control for the current FormMode. In Edit mode it loads the coin's values, dates
    ''' and three pictures, and the coin's ids replace the presets. Each combo box is then bound to
    ''' its option list with the chosen id preselected. Any exception shows a message and leaves the
    ''' controls filled only as far as the code had reached.
    ''' </summary>
    Private Sub DisplayContents()
        Try
            'set category id to view initially
            Dim iCategoryID As Integer = m_iCategoryIDInitial
            Dim iConditionID As Integer = m_iConditionIDInitial
            Dim iQtyTypeID As Integer = m_iQtyTypeIDInitial
            Dim iConditionBasisID As Integer = m_iConditionBasisIDInitial
            Dim iLocationID As Integer = m_iLocationIDInitial
            Dim iPurchUnitID As Integer = m_iPurchUnitIDInitial
            Dim iCurrentUnitID As Integer = m_iCurrentUnitIDInitial
            ' These locals start from the presets and are overwritten only when GetCoin succeeds,
            ' so a failed load falls back to the presets.
            Dim iPurchVendorID As Integer = m_iPurchVendorIDInitial

            ' Delete stays off unless a stored coin is actually loaded below.
            butDelete.Enabled = False
            m_bDataChanged = False
            ' The image modes return to DoNothing so a reload does not send images chosen for the
            ' previous coin.
            m_iImage1FormMode = FormAction.DoNothing
            m_iImage2FormMode = FormAction.DoNothing
            m_iImage3FormMode = FormAction.DoNothing
            ' With ShowCheckBox on, a picker's Checked state stands for whether a date is set;
            ' ContentUpdate saves an empty string for an unchecked picker.
            cbPDate.ShowCheckBox = True
            cbCDate.ShowCheckBox = True

            If m_iFormAction = FormAction.Edit Then
                Dim arrErrors As New ArrayList
                Dim objCoin As New cCoin
                Dim bitmapImage As Bitmap = Nothing

                If objCoin.GetCoin(m_iCoinID, arrErrors) = True Then
                    'Set ids
                    iCategoryID = objCoin.CategoryID

                    iConditionID = objCoin.ConditionID
                    iQtyTypeID = objCoin.QuantityType
                    iConditionBasisID = objCoin.ConditionBasisID
                    iLocationID = objCoin.LocationID
                    iPurchUnitID = objCoin.PurchUnitID
                    iCurrentUnitID = objCoin.CurrentUnitID
                    iPurchVendorID = objCoin.PurchVendorID

                    txtYear.Text = objCoin.CoinYear
                    txtMint.Text = objCoin.CoinMint
                    txtCoinOther.Text = objCoin.CoinOther
                    txtQty.Text = objCoin.Quantity
                    ' Both prices are shown with a leading "$ ", and ContentUpdate passes the box
                    ' text back as it stands.
                    txtPurchasePrice.Text = "$ " & objCoin.PurchasePrice
                    txtCurrentValue.Text = "$ " & objCoin.CurrentValue

                    txtDesc.Text = objCoin.Description
                    chkbxForSale.Checked = objCoin.ForSale
                    chkbxWanted.Checked = objCoin.Wanted
                    txtID.Text = objCoin.ID
                    txtPPO.Text = objCoin.PurchPO

                    ' An empty stored date leaves the picker unchecked. A non-empty one goes
                    ' through CDate, which throws on text it cannot parse, and that exception
                    ' lands in the Catch below.
                    If objCoin.PurchDate.Length > 0 Then
                        cbPDate.Value = CDate(objCoin.PurchDate)
                        cbPDate.Checked = True
                    Else
                        cbPDate.Checked = False
                    End If
                    If objCoin.CurrentDate.Length > 0 Then
                        cbCDate.Value = CDate(objCoin.CurrentDate)
                        cbCDate.Checked = True
                    Else
                        cbCDate.Checked = False
                    End If
                    butDelete.Enabled = True
                Else
                    ' Errors are shown only when GetCoin reported some; the form then stays on the
                    ' presets with Delete disabled.
                    If arrErrors.Count > 0 Then MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleEntryError, "Coin Vault")
                End If

                ' Each of the three slots is handled the same way. When a picture is found, the
                ' slot gets the box, its caption and an Edit button, and is marked editable;
                ' otherwise it is cleared and set up for Add.
                If objCoin.GetCoinImage(m_iCoinID, 1, bitmapImage, arrErrors) = True Then
                    PictureBox1.Image = bitmapImage
                    PictureBox1.Show()
                    lblImageTitle1.Text = objCoin.ImageDesc1
                    butImage1.Text = "Edit Image"
                    m_bImage1Editable = True
                Else
                    PictureBox1.Image = Nothing
                    lblImageTitle1.Text = ""
                    butImage1.Text = "Add Image"
                    m_bImage1Editable = False
                    If arrErrors.Count > 0 Then MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleEntryError, "Coin Vault")
                End If
                bitmapImage = Nothing

                If objCoin.GetCoinImage(m_iCoinID, 2, bitmapImage, arrErrors) = True Then
                    PictureBox2.Image = bitmapImage
                    PictureBox2.Show()
                    lblImageTitle2.Text = objCoin.ImageDesc2
                    butImage2.Text = "Edit Image"
                    m_bImage2Editable = True
                Else
                    PictureBox2.Image = Nothing
                    lblImageTitle2.Text = ""
                    butImage2.Text = "Add Image"
                    m_bImage2Editable = False
                    If arrErrors.Count > 0 Then MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleEntryError, "Coin Vault")
                End If
                bitmapImage = Nothing

                If objCoin.GetCoinImage(m_iCoinID, 3, bitmapImage, arrErrors) = True Then
                    PictureBox3.Image = bitmapImage
                    PictureBox3.Show()
                    lblImageTitle3.Text = objCoin.ImageDesc3
                    butImage3.Text = "Edit Image"
                    m_bImage3Editable = True
                Else
                    PictureBox3.Image = Nothing
                    lblImageTitle3.Text = ""
                    butImage3.Text = "Add Image"
                    m_bImage3Editable = False
                    If arrErrors.Count > 0 Then MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleEntryError, "Coin Vault")
                End If
                bitmapImage = Nothing
                objCoin = Nothing
            Else
                chkbxForSale.Checked = False
                chkbxWanted.Checked = False
                cbPDate.Checked = False
                cbCDate.Checked = False
            End If

            ' Each call gets iIndex along with the id to preselect, and SelectedIndex is read from
            ' iIndex right after that call, before the next call reuses it.
            Dim iIndex As Integer = 0

            'Category
            Dim objCat As New cCategory
            ' The categories are limited to the current group and to the coin category type.
            cbCategory.DataSource = objCat.OptionGetCategories(g_iGroupID, CATEGORY_TYPE_ID_COINS, CATEGORY_SORT_NAME, iIndex, iCategoryID, False, True)
            cbCategory.DisplayMember = "ItemName"
            cbCategory.ValueMember = "ItemID"
            cbCategory.SelectedIndex = iIndex
            objCat = Nothing

            'coin condition
            Dim objLookup As New cLookup
            ' One cLookup object serves every lookup list; the calls differ only in the lookup
            ' code and the id to preselect.
            cbCondition.DataSource = objLookup.OptionGetLookupValues(LOOKUP_CODE_CONDITION, 2, iIndex, iConditionID)
            cbCondition.DisplayMember = "ItemName"
            cbCondition.ValueMember = "ItemID"
            cbCondition.SelectedIndex = iIndex

            cbQtyType.DataSource = objLookup.OptionGetLookupValues(LOOKUP_CODE_QTYTYPE, 2, iIndex, iQtyTypeID)
            cbQtyType.DisplayMember = "ItemName"
            cbQtyType.ValueMember = "ItemID"
            cbQtyType.SelectedIndex = iIndex


            cbBasedOn.DataSource = objLookup.OptionGetLookupValues(LOOKUP_CODE_BASEDON, 2, iIndex, iConditionBasisID)
            cbBasedOn.DisplayMember = "ItemName"
            cbBasedOn.ValueMember = "ItemID"
            cbBasedOn.SelectedIndex = iIndex

            'location
            cbLocation.DataSource = objLookup.OptionGetLookupValues(LOOKUP_CODE_LOCATION, 2, iIndex, iLocationID)
            cbLocation.DisplayMember = "ItemName"
            cbLocation.ValueMember = "ItemID"
            cbLocation.SelectedIndex = iIndex

            ' Purchase units and current units are read from the same pricing list, each with its
            ' own preselected id.
            cbPUnits.DataSource = objLookup.OptionGetLookupValues(LOOKUP_CODE_PRICING, 2, iIndex, iPurchUnitID)
            cbPUnits.DisplayMember = "ItemName"
            cbPUnits.ValueMember = "ItemID"
            cbPUnits.SelectedIndex = iIndex

            cbCUnits.DataSource = objLookup.OptionGetLookupValues(LOOKUP_CODE_PRICING, 2, iIndex, iCurrentUnitID)
            cbCUnits.DisplayMember = "ItemName"
            cbCUnits.ValueMember = "ItemID"
            cbCUnits.SelectedIndex = iIndex

            Dim objVendor As New cVendor
            cbPFrom.DataSource = objVendor.OptionGetVendors(2, iIndex, iPurchVendorID)
            cbPFrom.DisplayMember = "ItemName"
            cbPFrom.ValueMember = "ItemID"
            cbPFrom.SelectedIndex = iIndex
            objVendor = Nothing


            objLookup = Nothing

            txtYear.Focus()

            ' Add-mode defaults are applied only after the combo boxes are bound.
            If m_iFormAction = FormAction.Add Then SetTempData()

        Catch excError As Exception
            MsgBox(excError.Message, m_objMsgBoxStyleEntryError, "Coin Vault")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Sets the Add-mode defaults: a quantity of 0 with Wanted checked. Setting the text to "0"
    ''' also fires txtQty_TextChanged, which checks Wanted as well.
    ''' </summary>
    Private Sub SetTempData()
        txtQty.Text = "0"
        chkbxWanted.Checked = True
    End Sub

    ''' <summary>
    ''' Builds a new cCoin from the controls and saves it with CoinUpdate for the current FormMode.
    ''' It returns True only on success; on failure or exception the return value stays unset, and
    ''' the callers read that as False. It sets m_bLoadMode but never clears it, so every caller
    ''' clears it afterwards.
    ''' </summary>
    Private Function ContentUpdate()
        Try
            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            m_bLoadMode = True 'set for entire update process
            Dim strMessage As String = "" 'local
            Dim arrErrors As New ArrayList
            Dim objCoin As New cCoin

            ' CInt of a SelectedValue gives 0 when no item is selected, because the language
            ' converts Nothing to 0.
            objCoin.CategoryID = CInt(cbCategory.SelectedValue)
            objCoin.CoinYear = txtYear.Text
            objCoin.CoinMint = txtMint.Text
            objCoin.CoinOther = txtCoinOther.Text
            objCoin.Quantity = txtQty.Text
            objCoin.QuantityType = CInt(cbQtyType.SelectedValue)
            objCoin.PurchasePrice = txtPurchasePrice.Text
            objCoin.CurrentValue = txtCurrentValue.Text
            objCoin.LocationID = CInt(cbLocation.SelectedValue)
            objCoin.ConditionID = CInt(cbCondition.SelectedValue)
            objCoin.ConditionBasisID = CInt(cbBasedOn.SelectedValue)
            objCoin.Description = txtDesc.Text
            ' TypeID is fixed at 1 for every coin saved from this form.
            objCoin.TypeID = 1
            objCoin.Wanted = chkbxWanted.Checked
            objCoin.ForSale = chkbxForSale.Checked
            objCoin.ID = txtID.Text

            objCoin.PurchUnitID = CInt(cbPUnits.SelectedValue)
            objCoin.CurrentUnitID = CInt(cbCUnits.SelectedValue)
            objCoin.PurchPO = txtPPO.Text

            ' An unchecked picker stores an empty string, the same marker DisplayContents tests
            ' when it decides to leave a picker unchecked.
            If cbPDate.Checked = True Then
                objCoin.PurchDate = CStr(cbPDate.Value)
            Else
                objCoin.PurchDate = ""
            End If
            If cbCDate.Checked = True Then
                objCoin.CurrentDate = CStr(cbCDate.Value)
            Else
                objCoin.CurrentDate = ""
            End If
            objCoin.PurchVendorID = CInt(cbPFrom.SelectedValue)

            ' DoNothing means the slot was not touched. Any other value came from the image dialog,
            ' and arrAttachments for that slot must then hold an entry.
            objCoin.Image1FormMode = m_iImage1FormMode
            objCoin.Image2FormMode = m_iImage2FormMode
            objCoin.Image3FormMode = m_iImage3FormMode

            ' Example: if a picture was chosen for slot 2 only, Image2FormMode holds the dialog's
            ' mode and arrAttachments(1) supplies the file and caption, while slots 1 and 3 send
            ' DoNothing and leave their file and caption unset.
            If m_iImage1FormMode <> FormAction.DoNothing Then 'go get image if any action happened
                objCoin.ImageFile1 = arrAttachments(0).FileName
                objCoin.ImageDesc1 = arrAttachments(0).Description
            End If
            If m_iImage2FormMode <> FormAction.DoNothing Then 'go get image if any action happened
                objCoin.ImageFile2 = arrAttachments(1).FileName
                objCoin.ImageDesc2 = arrAttachments(1).Description
            End If
            If m_iImage3FormMode <> FormAction.DoNothing Then 'go get image if any action happened
                objCoin.ImageFile3 = arrAttachments(2).FileName
                objCoin.ImageDesc3 = arrAttachments(2).Description
            End If

            ' CoinUpdate receives the mode, group, account and coin id, collects its errors in
            ' arrErrors, and on failure they are shown together in one message.
            If objCoin.CoinUpdate(m_iFormAction, g_iGroupID, g_iAccountID, m_iCoinID, arrErrors) = False Then
                MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleEntryError, "Coin Vault")
            Else
                If m_iFormAction = FormAction.Edit Then
                    strMessage = "Entry updated"
                Else
                    strMessage = "Entry added"
                End If
                ' Only a successful save clears m_bDataChanged, so Next and Prev still warn after
                ' a refused save.
                m_bDataChanged = False
                MsgBox(strMessage, m_objMsgBoxStyleSuccess, "Coin Vault")
                ContentUpdate = True
            End If

            ' When the coin list form is open, it is told to start at its bottom row and to
            ' refresh. This runs after every attempt that does not throw, whether the save
            ' succeeded or not.
            If IsNothing(g_frmCoinList) = False Then
                g_frmCoinList.GridRowInitial = InitialGridRow.Bottom
                g_frmCoinList.RefreshScreen()
            End If
            objCoin = Nothing
            arrErrors = Nothing
        Catch excError As Exception
            MsgBox(excError.Message, m_objMsgBoxStyleEntryError, "Coin Vault")
        Finally
            ' The cursor is restored on every path, but m_bLoadMode is not; clearing it is left to
            ' the caller.
            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Closes the form only when ContentUpdate reports success; load mode is cleared either way.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Dim bSaved As Boolean = ContentUpdate()
        m_bLoadMode = False 'unset
        ' A refused save leaves the form open with its input.
        If bSaved Then Me.Close()
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Deletes the stored coin once the user confirms. The form closes only when the delete
    ''' succeeds, and the coin list form is refreshed either way.
    ''' </summary>
    Private Sub butDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDelete.Click
        If MsgBox("Are you sure?", m_objMsgBoxStyleQues, "Coin Vault") = MsgBoxResult.Ok Then
            Try
                Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                Dim arrErrors As New ArrayList
                Dim objCoin As New cCoin

                If objCoin.CoinDelete(m_iCoinID, arrErrors) = True Then
                    MsgBox("Coin deleted", m_objMsgBoxStyleSuccess, "Coin Vault")
                    Me.Close()
                End If
                objCoin = Nothing

                'alert coin list form
                If IsNothing(g_frmCoinList) = False Then
                    g_frmCoinList.RefreshScreen()
                End If
            Catch excError As Exception
                MsgBox(excError.Message, m_objMsgBoxStyleEntryError, "Coin Vault")
            Finally
                Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Saves, then turns the form into a blank Add form for the next coin. The text fields are
    ''' cleared while m_bLoadMode is still True from ContentUpdate, so their TextChanged events do
    ''' not re-enable the buttons. Combo boxes, dates and pictures keep their current values.
    ''' </summary>
    Private Sub butSaveAndNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSaveAndNew.Click
        ' A refused save leaves the form with its input.
        If Not ContentUpdate() Then
            m_bLoadMode = False 'unset
            Exit Sub
        End If
        m_iFormAction = FormAction.Add
        txtDesc.Text = ""
        txtYear.Text = ""
        txtMint.Text = ""
        txtCoinOther.Text = ""
        txtQty.Text = ""
        txtPurchasePrice.Text = ""
        txtCurrentValue.Text = ""
        m_iCoinID = -1
        btnSubmit.Enabled = False
        butApply.Enabled = False
        butSaveAndNew.Enabled = False
        butDelete.Enabled = False
        txtYear.Focus()
        chkbxForSale.Checked = False
        chkbxWanted.Checked = False
        ' SetTempData sets the quantity back to 0 and checks Wanted again after the lines above
        ' unchecked it.
        SetTempData()
        m_bLoadMode = False 'unset
    End Sub

    ''' <summary>
    ''' After a successful save, the form stays open in Edit mode and the image modes return to
    ''' DoNothing, so a second Apply does not send the same pictures again. The save buttons are
    ''' disabled whatever the outcome.
    ''' </summary>
    Private Sub butApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butApply.Click
        ' Once saved, the next save updates the coin in m_iCoinID, whose pictures are stored.
        If ContentUpdate() Then
            m_iFormAction = FormAction.Edit
            m_iImage1FormMode = FormAction.DoNothing
            m_iImage2FormMode = FormAction.DoNothing
            m_iImage3FormMode = FormAction.DoNothing
        End If
        btnSubmit.Enabled = False
        butApply.Enabled = False
        butSaveAndNew.Enabled = False
        m_bLoadMode = False 'unset
    End Sub

    ''' <summary>
    ''' Focus returns to the year box on every repaint of the form.
    ''' </summary>
    Private Sub frmCoinEdit_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        txtYear.Focus()
    End Sub

    ''' <summary>
    ''' Opens frmImageEdit for one slot (1 to 3): in Edit mode when the slot already has a picture,
    ''' and in Add mode otherwise. On OK, the slot's arrAttachments entry at index iSlot - 1
    ''' supplies the file and caption. The picture box gets a copy of that file, and its previous
    ''' image is disposed. Example: slot 3 with a loaded picture opens in Edit mode and reads
    ''' arrAttachments(2). Any result other than OK changes nothing.
    ''' </summary>
    Private Sub ShowImageEditDialog(ByVal iSlot As Integer)
        Dim objImageEdit As New frmImageEdit
        objImageEdit.CoinID = m_iCoinID
        objImageEdit.Slot = iSlot
        objImageEdit.FormMode = FormAction.Add

        Select Case iSlot
            Case 1
                If m_bImage1Editable = True Then
                    objImageEdit.FormMode = FormAction.Edit
                End If
            Case 2
                If m_bImage2Editable = True Then
                    objImageEdit.FormMode = FormAction.Edit
                End If
            Case 3
                If m_bImage3Editable = True Then
                    objImageEdit.FormMode = FormAction.Edit
                End If
        End Select

        'show the form
        If objImageEdit.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim strFile As String = arrAttachments(iSlot - 1).FileName
            ' A Bitmap built from a path keeps that file open for as long as the image is alive, so
            ' the slot gets a copy.
            Dim bitmapImage1 As Bitmap
            Using bitmapFile As New Bitmap(strFile)
                bitmapImage1 = New Bitmap(bitmapFile)
            End Using

            Select Case iSlot
                Case 1
                    If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
                    PictureBox1.Image = bitmapImage1
                    lblImageTitle1.Text = arrAttachments(iSlot - 1).Description
                    butImage1.Text = "Edit Image"
                    m_bImage1Editable = True
                    ' The slot's mode is taken from the dialog's FormMode after the dialog closes,
                    ' and ContentUpdate later sends it with the file and caption.
                    m_iImage1FormMode = objImageEdit.FormMode
                    PictureBox1.Show()
                Case 2
                    If PictureBox2.Image IsNot Nothing Then PictureBox2.Image.Dispose()
                    PictureBox2.Image = bitmapImage1
                    lblImageTitle2.Text = arrAttachments(iSlot - 1).Description
                    butImage2.Text = "Edit Image"
                    m_bImage2Editable = True
                    m_iImage2FormMode = objImageEdit.FormMode
                    PictureBox2.Show()
                Case 3
                    If PictureBox3.Image IsNot Nothing Then PictureBox3.Image.Dispose()
                    PictureBox3.Image = bitmapImage1
                    lblImageTitle3.Text = arrAttachments(iSlot - 1).Description
                    butImage3.Text = "Edit Image"
                    m_bImage3Editable = True
                    m_iImage3FormMode = objImageEdit.FormMode
                    PictureBox3.Show()
            End Select
            bitmapImage1 = Nothing
            ' A picture change does not go through EnableButtons, so the buttons are enabled and
            ' the change is noted here directly.
            m_bDataChanged = True
            btnSubmit.Enabled = True
            butApply.Enabled = True
            butSaveAndNew.Enabled = True
        End If
        objImageEdit = Nothing
    End Sub

    ''' <summary>
    ''' Each image button opens the dialog for its own slot number.
    ''' </summary>
    Private Sub butImage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butImage1.Click
        ShowImageEditDialog(1)
    End Sub

    Private Sub butImage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butImage2.Click
        ShowImageEditDialog(2)
    End Sub

    Private Sub butImage3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butImage3.Click
        ShowImageEditDialog(3)
    End Sub

    ''' <summary>
    ''' Every input change handler calls this. Outside load mode it enables the three save buttons
    ''' and marks the data changed; while m_bLoadMode is True it does nothing. Example: typing in
    ''' the year box after Load enables Submit, Apply and Save and New, but the same text set by
    ''' DisplayContents does not.
    ''' </summary>
    Private Sub EnableButtons()
        If m_bLoadMode = False Then
            btnSubmit.Enabled = True
            butApply.Enabled = True
            butSaveAndNew.Enabled = True
            m_bDataChanged = True
        End If
    End Sub

    Private Sub txtYear_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtYear.TextChanged
        EnableButtons()
    End Sub

    Private Sub txtMint_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMint.TextChanged
        EnableButtons()
    End Sub

    Private Sub txtCoinOther_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCoinOther.TextChanged
        EnableButtons()
    End Sub

    ''' <summary>
    ''' Besides enabling the buttons, a quantity of exactly "0" checks Wanted, and this check runs
    ''' even in load mode. Any other value leaves Wanted as it is.
    ''' </summary>
    Private Sub txtQty_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQty.TextChanged
        EnableButtons()
        If txtQty.Text = "0" Then
            chkbxWanted.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' The combo boxes use SelectionChangeCommitted, which fires only for a choice the user makes,
    ''' not when code sets SelectedIndex.
    ''' </summary>
    Private Sub cbQtyType_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbQtyType.SelectionChangeCommitted
        EnableButtons()
    End Sub

    Private Sub cbCategory_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCategory.SelectionChangeCommitted
        EnableButtons()
    End Sub

    Private Sub cbCondition_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCondition.SelectionChangeCommitted
        EnableButtons()
    End Sub

    Private Sub cbBasedOn_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbBasedOn.SelectionChangeCommitted
        EnableButtons()
    End Sub

    Private Sub cbLocation_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLocation.SelectionChangeCommitted
        EnableButtons()
    End Sub

    Private Sub txtPurchasePrice_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPurchasePrice.TextChanged
        EnableButtons()
    End Sub

    Private Sub txtCurrentValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCurrentValue.TextChanged
        EnableButtons()
    End Sub

    Private Sub txtDesc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDesc.TextChanged
        EnableButtons()
    End Sub

    Private Sub chkbxForSale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbxForSale.CheckedChanged
        EnableButtons()
    End Sub

    Private Sub chkbxWanted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbxWanted.CheckedChanged
        EnableButtons()
    End Sub

    Private Sub txtID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtID.TextChanged
        EnableButtons()
    End Sub

    ''' <summary>
    ''' The date pickers report through ValueChanged, which also fires when code sets Value, so load
    ''' mode is what keeps DisplayContents from marking changes.
    ''' </summary>
    Private Sub cbPDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPDate.ValueChanged
        EnableButtons()
    End Sub

    Private Sub cbCUnits_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCUnits.SelectionChangeCommitted
        EnableButtons()
    End Sub

    Private Sub cbPUnits_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPUnits.SelectionChangeCommitted
        EnableButtons()
    End Sub

    Private Sub cbPFrom_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPFrom.SelectionChangeCommitted
        EnableButtons()
    End Sub

    Private Sub cbCDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCDate.ValueChanged
        EnableButtons()
    End Sub

    Private Sub txtPPO_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPPO.TextChanged
        EnableButtons()
    End Sub

    ''' <summary>
    ''' Moves to the next coin given by the coin list form, asking first when there are unsaved
    ''' changes. The form is reloaded in Edit mode by calling the Load handler again. g_frmCoinList
    ''' is used directly here, so the coin list form must be set.
    ''' </summary>
    Private Sub butNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butNext.Click
        If m_bDataChanged = True Then
            Dim iResponse As MsgBoxResult = MsgBox("Your change(s) have NOT been saved. Do you still wish to exit this page without saving your change(s)?", MsgBoxStyle.YesNo)
            If iResponse = MsgBoxResult.No Then Exit Sub
        End If
        m_iCoinID = g_frmCoinList.GetNextCoinID
        m_iFormAction = FormAction.Edit
        frmCoinEdit_Load(sender, e)
    End Sub

    ''' <summary>
    ''' Works the same way as Next, using the previous coin id.
    ''' </summary>
    Private Sub butPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPrev.Click
        If m_bDataChanged = True Then
            Dim iResponse As MsgBoxResult = MsgBox("Your change(s) have NOT been saved. Do you still wish to exit this page without saving your change(s)?", MsgBoxStyle.YesNo)
            If iResponse = MsgBoxResult.No Then Exit Sub
        End If
        m_iCoinID = g_frmCoinList.GetPrevCoinID
        m_iFormAction = FormAction.Edit
        frmCoinEdit_Load(sender, e)
    End Sub

#Region "Class_Definitions"
    ''' <summary>
    ''' Holds the file path and caption for one image slot, read when a slot's mode is no longer
    ''' DoNothing.
    ''' </summary>
    Public Class cAttachments
        Private m_strFileName As String = ""
        Private m_strDesc As String = ""

        ''' <summary>
        ''' Sets the file path and caption together; the properties let either be changed later.
        ''' </summary>
        Public Sub New(ByVal strFilename As String, ByVal strDesc As String)
            m_strFileName = strFilename
            m_strDesc = strDesc
        End Sub

        Public Property FileName() As String
            Get
                Return m_strFileName
            End Get
            Set(ByVal Value As String)
                m_strFileName = Value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return m_strDesc
            End Get
            Set(ByVal Value As String)
                m_strDesc = Value
            End Set
        End Property
    End Class
#End Region
End Class
