Option Explicit On

Imports System.IO

''' <summary>
''' The dialog for one image slot of the coin form: an image file and its title. On OK the slot's
''' entry of g_frmCoinEdit.arrAttachments holds them; FormMode (Add new, Edit replaced) is left for
''' frmCoinEdit to read.
''' </summary>
Public Class frmImageEdit
    Inherits cBaseDialog

    Private m_iCoinID As Integer = -1
    ''' <summary>
    ''' Slot counts from 1: every index into g_frmCoinEdit.arrAttachments uses m_iSlot - 1, so the
    ''' default slot 1 reads and writes element 0.
    ''' </summary>
    Private m_iSlot As Integer = 1
    ''' <summary>
    ''' Starts as FormAction.Add, and nothing in this dialog assigns it afterwards, so only the
    ''' caller moves it to another mode.
    ''' </summary>
    Private m_iFormAction As Integer = FormAction.Add

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property CoinID() As Integer
        Get
            Return m_iCoinID
        End Get
        Set(ByVal Value As Integer)
            m_iCoinID = Value
        End Set
    End Property

    Public Property Slot() As Integer
        Get
            Return m_iSlot
        End Get
        Set(ByVal Value As Integer)
            m_iSlot = Value
        End Set
    End Property

    Public Property FormMode() As Integer
        Get
            Return m_iFormAction
        End Get
        Set(ByVal Value As Integer)
            m_iFormAction = Value
        End Set
    End Property

    ''' <summary>
    ''' Prefills both boxes from the slot's current entry, so reopening a slot shows its file and
    ''' title. An empty slot (Nothing) leaves both boxes blank.
    ''' </summary>
    Private Sub frmImageEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Coin Image " & m_iSlot
        If Not IsNothing(g_frmCoinEdit.arrAttachments(m_iSlot - 1)) Then
            txtFile.Text = g_frmCoinEdit.arrAttachments(m_iSlot - 1).FileName
            txtTitle.Text = g_frmCoinEdit.arrAttachments(m_iSlot - 1).Description
        End If
    End Sub

    Private Sub butBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowse.Click
        Dim objDialog As New OpenFileDialog
        objDialog.Filter = "Images|*.jpg;*.jpeg;*.gif;*.bmp;*.png|All files|*.*"
        ' Cancelling the file picker keeps whatever path was already in the box.
        If objDialog.ShowDialog() = DialogResult.OK Then
            txtFile.Text = objDialog.FileName
        End If
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        ' Only a path that exists when OK is pressed is accepted. An empty or mistyped path shows
        ' the error, keeps the dialog open and leaves the slot untouched. The title may be empty.
        If Not File.Exists(txtFile.Text) Then
            MsgBox("Choose an image file.", m_objMsgBoxStyleEntryError, "Coin Vault")
            Exit Sub
        End If
        ' A new cAttachments replaces the slot's entry each time, even when only the title
        ' changed.
        g_frmCoinEdit.arrAttachments(m_iSlot - 1) = New frmCoinEdit.cAttachments(txtFile.Text, txtTitle.Text)
        ' Setting DialogResult before Close makes the caller's ShowDialog return OK. Closing any
        ' other way leaves the slot as it was.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
