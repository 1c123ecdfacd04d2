Option Explicit On

''' <summary>
''' Actions > Links: the saved links and the vendors' web sites in one list. Choosing one opens
''' its address in the user's browser.
''' </summary>
Public Class frmLinks
    Inherits cBaseDialog

    Friend WithEvents lstLinks As ListBox
    Friend WithEvents butOpen As Button
    Friend WithEvents butClose As Button

    ''' <summary>
    ''' Builds the controls in code: a 416×252 list fills most of the 432×300 client area, with Open
    ''' and Close side by side along the bottom at y 268.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Text = "Links"
        Me.ClientSize = New System.Drawing.Size(432, 300)
        Me.StartPosition = FormStartPosition.CenterScreen
        lstLinks = New ListBox
        lstLinks.Location = New System.Drawing.Point(8, 8)
        lstLinks.Size = New System.Drawing.Size(416, 252)
        butOpen = New Button
        butOpen.Text = "Open"
        butOpen.Location = New System.Drawing.Point(268, 268)
        butClose = New Button
        butClose.Text = "Close"
        butClose.Location = New System.Drawing.Point(348, 268)
        Me.Controls.AddRange(New Control() {lstLinks, butOpen, butClose})
    End Sub

    ''' <summary>
    ''' Merges two sources into one local table, saved links first and then vendor web sites, so one
    ''' list box can show every entry.
    ''' </summary>
    Private Sub frmLinks_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim arrErrors As New ArrayList
        Dim objDT As DataTable
        Dim objDS As DataSet
        ' The merged table has its own column names, Name and URL, because the sources name theirs
        ' differently (LinkName/LinkURL against CompanyName/URL).
        Dim objLinks As New DataTable
        objLinks.Columns.Add("Name", GetType(String))
        objLinks.Columns.Add("URL", GetType(String))

        ' objDT is reused for both queries, and each loop reads it only after its own call
        ' succeeded. If one call fails, its rows are skipped but the other source still loads.
        If New cLink().GetLinks(1, objDT, objDS, "Links", arrErrors) Then
            For Each objRow As DataRow In objDT.Rows
                objLinks.Rows.Add(objRow("LinkName"), objRow("LinkURL"))
            Next
        End If
        If New cVendor().GetVendorLinks(1, objDT, objDS, "VendorLinks", arrErrors) Then
            For Each objRow As DataRow In objDT.Rows
                objLinks.Rows.Add(objRow("CompanyName"), objRow("URL"))
            Next
        End If
        ' Errors from both calls collect in the one arrErrors and are shown together. The list
        ' still opens with whatever did load.
        If arrErrors.Count > 0 Then
            MsgBox(ConvertErrorArrayToString(arrErrors), m_objMsgBoxStyleEntryError, "Coin Vault")
        End If
        ' With ValueMember set to URL, SelectedValue yields the chosen row's address while the
        ' list shows its name.
        lstLinks.DataSource = objLinks
        lstLinks.DisplayMember = "Name"
        lstLinks.ValueMember = "URL"
    End Sub

    ''' <summary>
    ''' Serves both the Open button and a double-click on the list. With nothing selected
    ''' (SelectedIndex -1, as in an empty list), nothing opens.
    ''' </summary>
    Private Sub butOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOpen.Click, lstLinks.DoubleClick
        If lstLinks.SelectedIndex >= 0 Then
            ' The URL string goes to LaunchIE exactly as stored; no check of its form is made
            ' here.
            LaunchIE(CStr(lstLinks.SelectedValue))
        End If
    End Sub

    Private Sub butClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butClose.Click
        Me.Close()
    End Sub

End Class
