Option Explicit On

''' <summary>
''' One saved link: its name and address.
''' </summary>
Public Class frmLinkEdit
    Inherits cBaseEditForm

    Friend txtLinkName, txtLinkURL As TextBox

    Public Sub New()
        MyBase.New()
        Me.Text = "Link"
        txtLinkName = AddField("Name:", 50)
        txtLinkURL = AddField("Address:", 100)
    End Sub

    ''' <summary>
    ''' Fills both boxes from the stored link whose ID is ItemID. If GetLink fails, the method
    ''' returns False before touching the boxes, and the reasons stay in arrErrors.
    ''' </summary>
    Protected Overrides Function LoadItem(ByVal arrErrors As ArrayList) As Boolean
        Dim objLink As New cLink
        Dim objDS As DataSet
        objLink.LinkID = ItemID
        If Not objLink.GetLink(objDS, arrErrors) Then Return False
        txtLinkName.Text = objLink.LinkName
        txtLinkURL.Text = objLink.LinkURL
        Return True
    End Function

    ''' <summary>
    ''' Builds a fresh cLink from the boxes and passes FormMode and ItemID too, so the same call
    ''' serves a new link and a changed one. Its result is returned unchanged.
    ''' </summary>
    Protected Overrides Function SaveItem(ByVal arrErrors As ArrayList) As Boolean
        Dim objLink As New cLink
        objLink.LinkID = ItemID
        objLink.LinkName = txtLinkName.Text
        objLink.LinkURL = txtLinkURL.Text
        Return objLink.LinkUpdate(FormMode, ItemID, arrErrors)
    End Function

    ''' <summary>
    ''' Deletes by ItemID alone; what is typed in the boxes plays no part.
    ''' </summary>
    Protected Overrides Function DeleteItem(ByVal arrErrors As ArrayList) As Boolean
        Return New cLink().LinkDelete(ItemID, arrErrors)
    End Function

End Class
