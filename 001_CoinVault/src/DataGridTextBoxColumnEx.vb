Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Extends the WinForms text-box grid column so callers can treat it as an
''' IDataGridColumnConstraintEx, with the shown code overriding no drawing or editing behaviour.
''' </summary>
Public Class DataGridTextBoxColumnEx
    Inherits DataGridTextBoxColumn
    Implements IDataGridColumnConstraintEx

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Lets outside code reach the protected Paint through IDataGridColumnConstraintEx.
    ''' </summary>
    Public Sub CellPaint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean) Implements IDataGridColumnConstraintEx.CellPaint
        ' Passes every argument through unchanged, so the cell looks exactly as the base text-box
        ' column would paint that row within the given bounds and brushes.
        Me.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
    End Sub
End Class
