Option Explicit On

''' <summary>
''' One vendor: company, address, phone, fax, web site, account number, comments and two
''' contacts.
''' </summary>
Public Class frmVendorEdit
    Inherits cBaseEditForm

    ''' <summary>
    ''' Each box matches the cVendor property of the same name, and LoadItem and SaveItem copy them
    ''' one to one. Adding a field therefore needs a box here, an AddField call in New and a line in
    ''' both methods.
    ''' </summary>
    Friend txtCompanyName, txtAddr1, txtAddr2, txtCity, txtState, txtCountry, txtPhone, txtFax, txtURL, txtAcctNum, txtComments As TextBox
    Friend txtContact1Name, txtContact1Title, txtContact1Phone, txtContact1Cell, txtContact1Email As TextBox
    Friend txtContact2Name, txtContact2Title, txtContact2Phone, txtContact2Cell, txtContact2Email As TextBox

    ''' <summary>
    ''' The labels Phone, Title, Cell and Email repeat, so on the form only the Contact 1 and
    ''' Contact 2 labels mark where each contact's five fields begin.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Text = "Vendor"
        txtCompanyName = AddField("Company:", 60)
        txtAddr1 = AddField("Address 1:", 60)
        txtAddr2 = AddField("Address 2:", 60)
        txtCity = AddField("City:", 60)
        txtState = AddField("State:", 20)
        txtCountry = AddField("Country:", 20)
        txtPhone = AddField("Phone:", 20)
        txtFax = AddField("Fax:", 20)
        txtURL = AddField("Web Site:", 60)
        txtAcctNum = AddField("Account Number:", 20)
        txtComments = AddField("Comments:", 1000, 3)
        txtContact1Name = AddField("Contact 1:", 60)
        txtContact1Title = AddField("Title:", 30)
        txtContact1Phone = AddField("Phone:", 20)
        txtContact1Cell = AddField("Cell:", 20)
        txtContact1Email = AddField("Email:", 60)
        txtContact2Name = AddField("Contact 2:", 60)
        txtContact2Title = AddField("Title:", 30)
        txtContact2Phone = AddField("Phone:", 20)
        txtContact2Cell = AddField("Cell:", 20)
        txtContact2Email = AddField("Email:", 60)
    End Sub

    ''' <summary>
    ''' Loads the vendor with ID ItemID and copies all 21 properties into their boxes. A failed
    ''' GetVendor returns False before any box is touched.
    ''' </summary>
    Protected Overrides Function LoadItem(ByVal arrErrors As ArrayList) As Boolean
        Dim objVendor As New cVendor
        Dim objDS As DataSet
        objVendor.VendorID = ItemID
        If Not objVendor.GetVendor(objDS, arrErrors) Then Return False
        ' Inside the With block, each .Property on the right is read from the vendor just loaded.
        With objVendor
            txtCompanyName.Text = .CompanyName
            txtAddr1.Text = .Addr1
            txtAddr2.Text = .Addr2
            txtCity.Text = .City
            txtState.Text = .State
            txtCountry.Text = .Country
            txtPhone.Text = .Phone
            txtFax.Text = .Fax
            txtURL.Text = .URL
            txtAcctNum.Text = .AcctNum
            txtComments.Text = .Comments
            txtContact1Name.Text = .Contact1Name
            txtContact1Title.Text = .Contact1Title
            txtContact1Phone.Text = .Contact1Phone
            txtContact1Cell.Text = .Contact1Cell
            txtContact1Email.Text = .Contact1Email
            txtContact2Name.Text = .Contact2Name
            txtContact2Title.Text = .Contact2Title
            txtContact2Phone.Text = .Contact2Phone
            txtContact2Cell.Text = .Contact2Cell
            txtContact2Email.Text = .Contact2Email
        End With
        Return True
    End Function

    ''' <summary>
    ''' Builds a fresh cVendor rather than keeping the one from LoadItem, so every property comes
    ''' from the boxes. A box left blank is passed on as an empty string.
    ''' </summary>
    Protected Overrides Function SaveItem(ByVal arrErrors As ArrayList) As Boolean
        Dim objVendor As New cVendor
        With objVendor
            ' The ID is set on the object here, and ItemID is also passed to VendorUpdate
            ' separately below.
            .VendorID = ItemID
            .CompanyName = txtCompanyName.Text
            .Addr1 = txtAddr1.Text
            .Addr2 = txtAddr2.Text
            .City = txtCity.Text
            .State = txtState.Text
            .Country = txtCountry.Text
            .Phone = txtPhone.Text
            .Fax = txtFax.Text
            .URL = txtURL.Text
            .AcctNum = txtAcctNum.Text
            .Comments = txtComments.Text
            .Contact1Name = txtContact1Name.Text
            .Contact1Title = txtContact1Title.Text
            .Contact1Phone = txtContact1Phone.Text
            .Contact1Cell = txtContact1Cell.Text
            .Contact1Email = txtContact1Email.Text
            .Contact2Name = txtContact2Name.Text
            .Contact2Title = txtContact2Title.Text
            .Contact2Phone = txtContact2Phone.Text
            .Contact2Cell = txtContact2Cell.Text
            .Contact2Email = txtContact2Email.Text
        End With
        ' FormMode and ItemID travel with the object, so this one call serves both a new vendor
        ' and a changed one. Its True or False, with any reasons in arrErrors, is returned
        ' unchanged.
        Return objVendor.VendorUpdate(FormMode, ItemID, arrErrors)
    End Function

    ''' <summary>
    ''' Only ItemID is needed; nothing in the boxes affects the delete.
    ''' </summary>
    Protected Overrides Function DeleteItem(ByVal arrErrors As ArrayList) As Boolean
        Return New cVendor().VendorDelete(ItemID, arrErrors)
    End Function

End Class
