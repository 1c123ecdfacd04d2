Option Explicit On

''' <summary>
''' One entry of a lookup list: its name and notes. cLookup gives a new entry its value and
''' sort order.
''' </summary>
Public Class frmLookupEdit
    Inherits cBaseEditForm

    Friend txtName As TextBox
    Friend txtNotes As TextBox
    ''' <summary>
    ''' Names the lookup list a saved entry belongs to. frmLookupList sets it in CreateEditForm; it
    ''' starts empty.
    ''' </summary>
    Private m_strLookupCode As String = ""

    Public Sub New()
        MyBase.New()
        txtName = AddField("Name:", 50)
        txtNotes = AddField("Notes:", 200, 3)
    End Sub

    Public Property LookupCode() As String
        Get
            Return m_strLookupCode
        End Get
        Set(ByVal Value As String)
            m_strLookupCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads by ItemID alone, so LookupCode is not needed to read an entry. A failed GetLookup
    ''' returns False with the boxes left as they were.
    ''' </summary>
    Protected Overrides Function LoadItem(ByVal arrErrors As ArrayList) As Boolean
        Dim objLookup As New cLookup
        If Not objLookup.GetLookup(ItemID, arrErrors) Then Return False
        txtName.Text = objLookup.LookupName
        txtNotes.Text = objLookup.Notes
        Return True
    End Function

    ''' <summary>
    ''' Only code, name and notes come from this form; value and sort order have no fields here. The
    ''' global g_iGroupID goes to LookupUpdate along with FormMode and ItemID.
    ''' </summary>
    Protected Overrides Function SaveItem(ByVal arrErrors As ArrayList) As Boolean
        Dim objLookup As New cLookup
        objLookup.LookupCode = m_strLookupCode
        objLookup.LookupName = txtName.Text
        objLookup.Notes = txtNotes.Text
        Return objLookup.LookupUpdate(FormMode, g_iGroupID, ItemID, arrErrors)
    End Function

    ''' <summary>
    ''' Deletes by ItemID only; the code and the boxes are not consulted.
    ''' </summary>
    Protected Overrides Function DeleteItem(ByVal arrErrors As ArrayList) As Boolean
        Return New cLookup().LookupDelete(ItemID, arrErrors)
    End Function

End Class
