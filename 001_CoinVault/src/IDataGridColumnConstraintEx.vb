Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Column styles that let outside code, such as DataGridPrintDocument, paint one cell.
''' </summary>
Public Interface IDataGridColumnConstraintEx
    Sub CellPaint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)
End Interface
