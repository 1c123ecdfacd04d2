Imports frmRegister = CoinVaultRegister.frmRegister
Imports cRegister = CoinVaultRegister.cRegister

''' <summary>
''' CoinVaultRegister's window and the trial record behind it. No number that passes the
''' registration check is ever entered here.
''' </summary>
Public Class RegisterTests

    ''' <summary>
    ''' Controls.Find with True searches child controls at every depth; index 0 throws when no
    ''' control has that name.
    ''' </summary>
    Private Shared Function Field(ByVal frm As Form, ByVal strName As String) As Control
        Return frm.Controls.Find(strName, True)(0)
    End Function

    ''' <summary>
    ''' Opens a fresh register window, fills its three fields, clicks Submit and returns the texts
    ''' of the message boxes answered during the click. frm is ByRef so the caller can inspect the
    ''' window and close it.
    ''' </summary>
    Private Shared Function Submit(ByVal strName As String, ByVal strEmail As String, ByVal strRegNum As String, ByRef frm As frmRegister) As List(Of String)
        frm = New frmRegister()
        frm.Show()
        Field(frm, "txtName").Text = strName
        Field(frm, "txtEmail").Text = strEmail
        Field(frm, "txtRegNum").Text = strRegNum
        Using watcher As New MessageBoxWatcher()
            CType(Field(frm, "butSubmit"), Button).PerformClick()
            ' Disposing the watcher only stops its timer, so the returned list keeps the messages
            ' it gathered.
            Return watcher.Messages
        End Using
    End Function

    <Fact>
    Public Sub SubmitReportsTheFirstEmptyField()
        Dim frm As frmRegister
        ' The fields are checked in the order name, email, number, and only the first empty one is
        ' reported. In the second call the number "1" is therefore never examined.
        Assert.Equal({"Your First and Last Name must be entered."}, Submit("", "", "", frm))
        frm.Close()
        Assert.Equal({"Your email must be entered."}, Submit("Ann Lee", "", "1", frm))
        frm.Close()
        Assert.Equal({"Your Registration Number must be entered."}, Submit("Ann Lee", "ann@example.org", "", frm))
        frm.Close()
    End Sub

    <Fact>
    Public Sub SubmitWithAFailingNumberKeepsTheWindowOpen()
        Dim frm As frmRegister
        Dim messages As List(Of String) = Submit("Ann Lee", "ann@example.org", "1234", frm)
        Assert.Equal("Registration number is not valid.", messages.Single().Trim())
        Assert.True(frm.Visible)
        Assert.NotEqual(DialogResult.OK, frm.DialogResult)
        frm.Close()
    End Sub

    <Fact>
    Public Sub CancelClosesTheWindow()
        Dim frm As New frmRegister()
        frm.Show()
        CType(Field(frm, "butCancel"), Button).PerformClick()
        Assert.Equal(DialogResult.Cancel, frm.DialogResult)
        ' Cancel both sets DialogResult to Cancel and disposes the window.
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub TrialStartsOnceWithThirtyDaysUntilItsFileIsDeleted()
        Dim objRegister As New cRegister()
        Dim errors As New ArrayList()
        ' Deleting the isolated storage first lets the trial start from nothing, whatever earlier
        ' tests left behind.
        objRegister.DeleteIsolatedStorage()
        Try
            Assert.True(objRegister.StartTrialPeriod("Ann Lee", errors))
            Assert.Equal(30, objRegister.NumDaysLeftInTrial())
            ' A second start on storage that already holds a trial is refused and adds exactly one
            ' error.
            Assert.False(objRegister.StartTrialPeriod("Ann Lee", errors))
            Assert.Single(errors)
        Finally
            objRegister.DeleteIsolatedStorage()
        End Try
        ' Once the file is deleted again, no trial days remain.
        Assert.Equal(0, objRegister.NumDaysLeftInTrial())
    End Sub

End Class
