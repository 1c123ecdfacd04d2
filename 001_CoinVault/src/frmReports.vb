''' <summary>
''' Dialog that shows the global column flags as checkboxes and, on OK, writes them back, saves them
''' and refreshes the coin list.
''' </summary>
Public Class frmReports

 Public Sub New()
  MyBase.New()

  'This call is required by the Windows Form Designer.
  InitializeComponent()
 End Sub

 ''' <summary>
 ''' Each g_bCol flag is copied here, written back in butSubmit_Click and saved in
 ''' CreateReportColumnsInRegistry, so a new column needs a line in all three places.
 ''' </summary>
 Private Sub frmReports_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
  ' Set the column values
  chkYear.Checked = g_bColYear
  chkOtherDesignation.Checked = g_bColOtherDesignation
  chkQuantity.Checked = g_bColQuantity
  chkType.Checked = g_bColType
  chkCategory.Checked = g_bColCategory
  chkCondition.Checked = g_bColCondition
  chkConditionBasis.Checked = g_bColConditionBasis
  chkLocation.Checked = g_bColLocation
  chkWanted.Checked = g_bColWanted
  chkPurchasePrice.Checked = g_bColPurchasePrice
  chkPurchaseUnits.Checked = g_bColPurchaseUnits
  chkPurchaseDate.Checked = g_bColPurchaseDate
  chkPurchasedFrom.Checked = g_bColPurchasedFrom
  chkPurchasePO.Checked = g_bColPurchasePO
  chkForSale.Checked = g_bColForSale
  chkCurrentValue.Checked = g_bColCurrentValue
  chkCurrentValueUnits.Checked = g_bColCurrentValueUnits
  chkCurrentValueDate.Checked = g_bColCurrentValueDate
  chkID.Checked = g_bColID
  chkDescription.Checked = g_bColDescription
 End Sub

 ''' <summary>
 ''' The globals must be set before saving, because CreateReportColumnsInRegistry writes the
 ''' globals, not the checkboxes. Its result is not checked, so a failed save still refreshes the
 ''' list and closes the form.
 ''' </summary>
 Private Sub butSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSubmit.Click
  ' Set the column values
  g_bColYear = chkYear.Checked
  g_bColOtherDesignation = chkOtherDesignation.Checked
  g_bColQuantity = chkQuantity.Checked
  g_bColType = chkType.Checked
  g_bColCategory = chkCategory.Checked
  g_bColCondition = chkCondition.Checked
  g_bColConditionBasis = chkConditionBasis.Checked
  g_bColLocation = chkLocation.Checked
  g_bColWanted = chkWanted.Checked
  g_bColPurchasePrice = chkPurchasePrice.Checked
  g_bColPurchaseUnits = chkPurchaseUnits.Checked
  g_bColPurchaseDate = chkPurchaseDate.Checked
  g_bColPurchasedFrom = chkPurchasedFrom.Checked
  g_bColPurchasePO = chkPurchasePO.Checked
  g_bColForSale = chkForSale.Checked
  g_bColCurrentValue = chkCurrentValue.Checked
  g_bColCurrentValueUnits = chkCurrentValueUnits.Checked
  g_bColCurrentValueDate = chkCurrentValueDate.Checked
  g_bColID = chkID.Checked
  g_bColDescription = chkDescription.Checked

  ' Now save these to the registry for future sessions.
  CreateReportColumnsInRegistry()

  ' Now refresh the coin list screen
  g_bReloadGrid = True
  ' g_bReloadGrid is set first so it is already True when RefreshScreen runs.
  g_frmCoinList.RefreshScreen()

  Me.Close()
 End Sub

 ''' <summary>
 ''' Closing here leaves the globals and the registry untouched.
 ''' </summary>
 Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
  Me.Close()
 End Sub

 ''' <summary>
 ''' Writes under HKCU\SOFTWARE\PribeLix\CoinVault\GridSettings, creating any missing key, one value
 ''' named after each checkbox. Booleans are stored as strings, for example "True" or "False".
 ''' Returns False after showing a message box.
 ''' </summary>
 Public Function CreateReportColumnsInRegistry() As Boolean
  ' This function will place the current options into the User registry.
  Dim objPribeLix As Microsoft.Win32.RegistryKey
  Dim objCoinVault As Microsoft.Win32.RegistryKey
  Dim objRegSW As Microsoft.Win32.RegistryKey
  Dim objRegKey As Microsoft.Win32.RegistryKey
  Dim objException As Exception

  ' Used for error handling
  CreateReportColumnsInRegistry = True

  Try
   ' Get the current key info.
   objRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
   objPribeLix = objRegKey.OpenSubKey("PribeLix", True)
   ' Add if it doesn't exist
   If IsNothing(objPribeLix) Then
    objPribeLix = objRegKey.CreateSubKey("PribeLix")
   End If

   ' Now get the Coin Vault settings
   objCoinVault = objPribeLix.OpenSubKey("CoinVault", True)
   ' Add if it doesn't exist
   If IsNothing(objCoinVault) Then
    objCoinVault = objPribeLix.CreateSubKey("CoinVault")
   End If

   ' Now get the Report settings
   objRegSW = objCoinVault.OpenSubKey("GridSettings", True)
   ' Add if it doesn't exist
   If IsNothing(objRegSW) Then
    objRegSW = objCoinVault.CreateSubKey("GridSettings")
   End If

   ' Now add all the settings
   objRegSW.SetValue("chkYear", g_bColYear)
   objRegSW.SetValue("chkOtherDesignation", g_bColOtherDesignation)
   objRegSW.SetValue("chkQuantity", g_bColQuantity)
   objRegSW.SetValue("chkType", g_bColType)
   objRegSW.SetValue("chkCategory", g_bColCategory)
   objRegSW.SetValue("chkCondition", g_bColCondition)
   objRegSW.SetValue("chkConditionBasis", g_bColConditionBasis)
   objRegSW.SetValue("chkLocation", g_bColLocation)
   objRegSW.SetValue("chkWanted", g_bColWanted)
   objRegSW.SetValue("chkPurchasePrice", g_bColPurchasePrice)
   objRegSW.SetValue("chkPurchaseUnits", g_bColPurchaseUnits)
   objRegSW.SetValue("chkPurchaseDate", g_bColPurchaseDate)
   objRegSW.SetValue("chkPurchasedFrom", g_bColPurchasedFrom)
   objRegSW.SetValue("chkPurchasePO", g_bColPurchasePO)
   objRegSW.SetValue("chkForSale", g_bColForSale)
   objRegSW.SetValue("chkCurrentValue", g_bColCurrentValue)
   objRegSW.SetValue("chkCurrentValueUnits", g_bColCurrentValueUnits)
   objRegSW.SetValue("chkCurrentValueDate", g_bColCurrentValueDate)
   objRegSW.SetValue("chkID", g_bColID)
   objRegSW.SetValue("chkDescription", g_bColDescription)

  Catch objException
   ' Show error message.
   CreateReportColumnsInRegistry = False
   ' Values written before the failure stay in the registry.
   Dim strError As String = "Error Creating Login In Registry. " & Chr(13) & Chr(10)
   strError &= "Error message < " & objException.Message() & " > " & Chr(13) & Chr(10)
   strError &= "Error source < " & objException.Source() & " > " & Chr(13) & Chr(10)
   MsgBox(strError, m_objMsgBoxStyleAppError, "Coin Vault")
  Finally
   If Not IsNothing(objRegSW) Then objRegSW.Close()
   If Not IsNothing(objCoinVault) Then objCoinVault.Close()
   If Not IsNothing(objPribeLix) Then objPribeLix.Close()
   If Not IsNothing(objRegKey) Then objRegKey.Close()
   objRegSW = Nothing
   objCoinVault = Nothing
   objPribeLix = Nothing
   objRegKey = Nothing
  End Try
 End Function

End Class
