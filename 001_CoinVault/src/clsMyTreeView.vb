' Extends the standard tree view and tree node with an integer CategoryID that starts at -1 until
' a caller sets it, so a tree and each of its nodes can carry a category number alongside their
' text.
Option Strict On
Option Explicit On

Imports System.Windows.Forms

Public Class MyTreeView
    Inherits TreeView
    Private m_iCategoryID As Integer = -1

    Public Property CategoryID() As Integer
        Get
            Return m_iCategoryID
        End Get
        Set(ByVal Value As Integer)
            m_iCategoryID = Value
        End Set
    End Property
End Class

Public Class MyTreeNode
    Inherits TreeNode
    Private m_iCategoryID As Integer = -1

    Public Property CategoryID() As Integer
        Get
            Return m_iCategoryID
        End Get
        Set(ByVal Value As Integer)
            m_iCategoryID = Value
        End Set
    End Property
    Public Sub New(ByVal NodeName As Object)
        ' NodeName arrives as Object and is converted to String at run time, so a value that
        ' cannot become text throws when the node is built.
        MyBase.New(CType(NodeName, String))
    End Sub
End Class
