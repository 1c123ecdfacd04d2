' Boolean grid column that paints cells holding True on a background brush of its own colour, and
' every other cell on the brush the grid passes in. CellPaint exposes that painting through
' IDataGridColumnConstraintEx. The brush is created once in the constructor and released when the
' column is disposed.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Exception

Public Class DataGridBoolColumnEx
    Inherits DataGridBoolColumn
    Implements IDataGridColumnConstraintEx

#Region "Properties"
    Private col As Color
    Private b As SolidBrush
#End Region

#Region "Ctor/Dtor"
    Public Sub New()
        Me.New(Color.Violet)
    End Sub
    ''' <summary>
    ''' Nulls are disallowed, and the brush made from c lives as long as the column, so Paint never
    ''' has to allocate one.
    ''' </summary>
    Public Sub New(ByVal c As Color)
        MyBase.New()
        AllowNull = False
        col = c
        b = New SolidBrush(col)
    End Sub

    ''' <summary>
    ''' Overrides the component's disposal, so the brush is disposed whichever reference the
    ''' column is disposed through.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then b.Dispose()
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region "Methods"
    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)
        If rowNum < 0 Then
            ' dann isses der header
            MsgBox("hdr")
        End If
        ' Equals(True) holds only for a boxed True, so False and DBNull values both fall through
        ' to backBrush.
        If Me.GetColumnValueAtRow(source, rowNum).Equals(True) Then
            ' we're active, paint this cell differently
            MyBase.Paint(g, bounds, source, rowNum, b, foreBrush, alignToRight)
        Else
            ' not active, so paint like normal
            MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
        End If
    End Sub

    Public Sub CellPaint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean) Implements IDataGridColumnConstraintEx.CellPaint
        ' Goes through the overridden Paint, so callers get the same highlighting of True cells.
        Me.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
    End Sub
#End Region
End Class
