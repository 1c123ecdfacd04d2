''' <summary>
''' What the form tests do as a user would: find a control by name and let the message loop run
''' until something has happened.
''' </summary>
Public Module Ui

    Public Function Find(Of T As Control)(ByVal frm As Control, ByVal strName As String) As T
        Return CType(frm.Controls.Find(strName, True)(0), T)
    End Function

    Public Sub Click(ByVal frm As Control, ByVal strName As String)
        Find(Of Button)(frm, strName).PerformClick()
    End Sub

    ''' <summary>
    ''' Runs the message loop until the condition holds; fails after ten seconds.
    ''' </summary>
    Public Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim dtEnd As Date = Now.AddSeconds(10)
        While Not condition()
            If Now > dtEnd Then Throw New TimeoutException("The form did not get there in time.")
            Application.DoEvents()
            System.Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' The main window after a successful sign-in (the steps MenuSignIn_Click takes once the
    ''' dialog returns OK), on an installed database.
    ''' </summary>
    Public Function OpenMainWindowSignedIn() As CoinVault.frmSplit
        InstalledDatabase.EnsureInstalled()
        Dim frm As New CoinVault.frmSplit
        CoinVault.m_bDoLogin = False
        frm.Show()
        CoinVault.m_bDoLogin = True
        CoinVault.m_bUserValidated = True
        frm.RefreshMenu()
        frm.UserValidatedProcessing()
        Return frm
    End Function

    ''' <summary>
    ''' An item of the menu bar that the main window shows (Mono's ActiveMenu), by the texts of
    ''' its menu and, unless Nothing, of the item under it.
    ''' </summary>
    Public Function ShownMenuItem(ByVal frm As Form, ByVal strMenu As String, ByVal strItem As String) As MenuItem
        Dim objMenu As Menu = CType(GetType(Form).GetProperty("ActiveMenu", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm), Menu)
        Dim objItem As MenuItem = objMenu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = strMenu)
        If strItem Is Nothing Then Return objItem
        Return objItem.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = strItem)
    End Function

    Public Sub CloseMainWindow(ByVal frm As CoinVault.frmSplit)
        CoinVault.m_bUserValidated = False
        frm.Close()
    End Sub

    ''' <summary>
    ''' The rows the coin list shows, as YearMint values.
    ''' </summary>
    Public Function ListedCoins() As String()
        Dim objDS As DataSet = CType(CoinVault.g_frmCoinList.gridList.DataSource, DataSet)
        Return objDS.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("YearMint"))).ToArray()
    End Function

    ''' <summary>
    ''' A new 30-day trial. In one test process both programs share an isolated store, so a test
    ''' that needs the trial starts it.
    ''' </summary>
    Public Sub RestartTrial()
        Dim objRegister As New CoinVault.cRegister
        objRegister.DeleteIsolatedStorage()
        objRegister.StartTrialPeriod("collector", New ArrayList)
    End Sub

    ''' <summary>
    ''' Saves a coin through cCoin, as the coin form does.
    ''' </summary>
    Public Sub SaveCoin(ByVal strYear As String, ByVal strMint As String, ByVal iCategoryID As Integer)
        Dim arrErrors As New ArrayList
        Dim objCoin As CoinVault.cCoin = NewCoin(strYear, strMint, iCategoryID)
        Assert.True(objCoin.CoinUpdate(CoinVault.FormAction.Add, CoinVault.g_iGroupID, CoinVault.g_iAccountID, -1, arrErrors), CoinVault.ConvertErrorArrayToString(arrErrors))
    End Sub

    ''' <summary>
    ''' A coin with the fields that the coin form requires.
    ''' </summary>
    Public Function NewCoin(ByVal strYear As String, ByVal strMint As String, ByVal iCategoryID As Integer) As CoinVault.cCoin
        Dim objCoin As New CoinVault.cCoin
        objCoin.CoinYear = strYear
        objCoin.CoinMint = strMint
        objCoin.CategoryID = iCategoryID
        objCoin.ConditionID = 4
        objCoin.ConditionBasisID = 1
        objCoin.LocationID = 1
        objCoin.QuantityType = 1
        objCoin.Quantity = "1"
        objCoin.TypeID = 1
        Return objCoin
    End Function

End Module
