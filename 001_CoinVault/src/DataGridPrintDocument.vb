#Region " Imports "

Imports System.Drawing.Printing

#End Region

''' <summary>
''' Prints a DataGridEx table page by page, one band of columns across all rows before the next
''' band.
''' </summary>
Public Class DataGridPrintDocument
    Inherits PrintDocument

#Region " Private Members "

    Private printFont As System.Drawing.Font ' The Datagrid's font
    Private headerFont As System.Drawing.Font ' The Datagrid's HeaderFont
    Private dataGridToPrint As CoinVault.DataGridEx ' the DataGrid object
    Private objTable As DataTable
    Private objView As DataView
    Private privCM As System.Windows.Forms.CurrencyManager
    Private privNP As Integer
    Private privStrQuestion As String
    Private npp As Integer
    Private CurRow As Integer
    Private CurCol As Integer
    Private NextFirstCol As Integer
#End Region

#Region " Public Properties "
    Public ReadOnly Property DataTable() As DataTable
        Get
            Return objTable
        End Get
    End Property

    Public Property NumberOfPagesPreviewed() As Integer
        Get
            Return privNP
        End Get
        Set(ByVal Value As Integer)
            privNP = Value
        End Set
    End Property

    Public Property QuestionAfterNPreviewedPages() As String
        Get
            Return privStrQuestion
        End Get
        Set(ByVal Value As String)
            privStrQuestion = Value
        End Set
    End Property
#End Region

#Region " Public Constructors "

    'Pass in the DataGridEx, DataView, DataTable, CurrencyManager, Number of Pages and Question string
    Public Sub New(ByVal dataGridToPrint As CoinVault.DataGridEx, ByVal objView As DataView, _
                   ByVal objTable As DataTable, ByVal privCM As CurrencyManager, _
                   ByVal NP As Integer, ByVal Question As String)
        Me.dataGridToPrint = dataGridToPrint
        If objView Is Nothing Then
            ' Without a view the table's DefaultView is used, so objTable must not be Nothing.
            Me.objView = objTable.DefaultView
        Else
            Me.objView = objView
        End If
        Me.objTable = objTable
        Me.privCM = privCM
        privNP = NP
        privStrQuestion = Question
    End Sub

#End Region

#Region " Overrides "

    ' Here you add the starting values to print your Document
    ' set to default values
    Protected Overrides Sub OnBeginPrint(ByVal ev As PrintEventArgs)
        MyBase.OnBeginPrint(ev)

        ' Each print run starts again at the first row and first column.
        CurRow = 0
        CurCol = 0
        NextFirstCol = 0
        npp = 0
        headerFont = dataGridToPrint.HeaderFont
        ' Cell text is printed in Control.DefaultFont, not in the grid's own font.
        printFont = System.Windows.Forms.Control.DefaultFont

    End Sub

    ' the main printpage sub does all the printing
    Protected Overrides Sub OnPrintPage(ByVal ev As PrintPageEventArgs)
        ' call the base class method

        MyBase.OnPrintPage(ev)
        ' Mono's printer surface places text in points whatever the page unit, so a printed page
        ' is drawn in points scaled to the hundredths of an inch that its bounds are given in.
        If Not PrintController.IsPreview Then
            ev.Graphics.PageUnit = GraphicsUnit.Point
            ev.Graphics.Transform = New System.Drawing.Drawing2D.Matrix(0.72F, 0, 0, 0.72F, 0, 0)
        End If
        ' Reset on every page; it stays 0 only when this band reaches the last column, which is
        ' what ends the document below.
        NextFirstCol = 0
        npp = npp + 1

        Dim MyTabStyle As DataGridTableStyle
        Dim marginLeft As Single = ev.MarginBounds.Left
        Dim marginTop As Single = ev.MarginBounds.Top

        'find out if the gridtable style is defined:
        MyTabStyle = dataGridToPrint.TableStyles(objTable.TableName)

        ' if the gridtable style is nothing, create one
        If MyTabStyle Is Nothing Then
            ' The grid has no style for this table's name, so a style is built from the table.
            MyTabStyle = dataGridToPrint.CreateTableStyle(objTable)
        End If
        ' get the default row height of the table style
        Dim rowHeight As Integer = MyTabStyle.PreferredRowHeight
        Dim columnHeight As Integer

        ' determine the column height
        ' if no custom header heights are specified, the row height is the column height
        If Not dataGridToPrint.CustomColumnHeaders Then
            columnHeight = rowHeight
        Else
            ' Custom headers may be taller than a data row; rowsToDisplay subtracts this extra
            ' height.
            columnHeight = dataGridToPrint.CustomColumnHeaderHeight
        End If

        ' calculate the number of rows to display before starting a new page,
        ' leaving room for the column headers; each page takes at least one row, so a header
        ' taller than the page still lets the document end
        Dim rowsToDisplay As Integer = Math.Max(1, (ev.MarginBounds.Height - columnHeight) \ rowHeight)

        Dim rowNumber As Integer
        Dim currentTop As Integer
        Dim currentLeft As Integer

        Dim currentCellBounds As Rectangle
        Dim currentCellBoundsF As RectangleF

        Dim aCell As String
        Dim TableColumnName As String
        currentTop = CInt(marginTop)
        currentLeft = CInt(marginLeft)

        ' These pens and brushes are disposed at the end of this method.
        Dim mypen As New Pen(dataGridToPrint.GridLineColor)
        Dim myheaderpen As New Pen(dataGridToPrint.HeaderForeColor)
        Dim myheaderBrCol As New SolidBrush(dataGridToPrint.HeaderBackColor)
        Dim myheaderFoCol As New SolidBrush(dataGridToPrint.HeaderForeColor)
        Dim constraintInterface As IDataGridColumnConstraintEx

        ' draw the column headers
        Dim col As Integer

        For col = CurCol To MyTabStyle.GridColumnStyles.Count - 1
            ' can we fit this column on the page?
            If currentLeft + MyTabStyle.GridColumnStyles(col).Width >= ev.MarginBounds.Right And col <> CurCol Then
                ' Only the header loop records where the next column band starts.
                NextFirstCol = col
                Exit For
            End If

            ' Zero-width columns are not drawn and do not advance currentLeft.
            If Not MyTabStyle.GridColumnStyles(col).Width = 0 Then
                currentCellBounds = New Rectangle(currentLeft, currentTop, MyTabStyle.GridColumnStyles(col).Width, columnHeight)
                currentCellBoundsF = New RectangleF(currentLeft, currentTop, currentCellBounds.Width, currentCellBounds.Height)

                ' fill the background of the header with datagrid's HeaderBackColor
                ev.Graphics.FillRectangle(myheaderBrCol, currentCellBounds)

                ' draw the header with the DataGrid's HeaderFont & HeaderForeColor
                If Not dataGridToPrint.CustomColumnHeaders Then
                    ev.Graphics.DrawString(MyTabStyle.GridColumnStyles(col).HeaderText, headerFont, myheaderFoCol, currentCellBoundsF)

                Else
                    ' if the developer has specified a custom header font, draw it
                    dataGridToPrint.PaintHeaderCell(ev.Graphics, MyTabStyle.GridColumnStyles(col).HeaderText, dataGridToPrint.CustomColumnHeaderFont, myheaderFoCol, currentCellBounds, 0, 0)
                End If

                currentLeft += MyTabStyle.GridColumnStyles(col).Width
                currentCellBounds = Nothing
                currentCellBoundsF = Nothing

            End If
        Next

        ' add the size of the headers
        currentTop += columnHeight

        ' draw rows
        For rowNumber = CurRow To rowsToDisplay + CurRow - 1

            If rowNumber >= objView.Count() Then
                ' we reached the bottom of the table
                Exit For
            End If
            currentLeft = CInt(marginLeft)

            Dim MyRow As DataRow

            ' Row order follows the view's sort and filter, but values come from the underlying
            ' DataRow.
            MyRow = objView(rowNumber).Row

            For col = CurCol To MyTabStyle.GridColumnStyles.Count - 1

                ' can we fit this column on the page?
                If currentLeft + MyTabStyle.GridColumnStyles(col).Width >= ev.MarginBounds.Right And col <> CurCol Then
                    Exit For
                End If
                If Not MyTabStyle.GridColumnStyles(col).Width = 0 Then

                    currentCellBounds = New Rectangle(currentLeft, currentTop, MyTabStyle.GridColumnStyles(col).Width, rowHeight)
                    currentCellBoundsF = New RectangleF(currentLeft, currentTop, currentCellBounds.Width, currentCellBounds.Height)
                    ' if the column style implements IDataGridColumnConstraintEx,
                    ' have it draw the cell:

                    If TypeOf MyTabStyle.GridColumnStyles(col) Is IDataGridColumnConstraintEx Then
                        constraintInterface = CType(MyTabStyle.GridColumnStyles(col), IDataGridColumnConstraintEx)
                        ' rowNumber is an index into objView, passed along with privCM.
                        constraintInterface.CellPaint(ev.Graphics, currentCellBounds, privCM, rowNumber, Brushes.White, Brushes.Black, False)
                        ev.Graphics.DrawRectangle(mypen, currentCellBounds)
                    Else
                        ' the column style does not provide a way to draw it, so do it manually

                        ' draw the cell boundary
                        ev.Graphics.DrawRectangle(mypen, currentCellBounds)

                        TableColumnName = MyTabStyle.GridColumnStyles(col).MappingName

                        aCell = MyRow(TableColumnName).ToString()
                        ev.Graphics.DrawString(aCell, printFont, Brushes.Black, currentCellBoundsF)
                    End If

                    currentLeft += MyTabStyle.GridColumnStyles(col).Width
                    currentCellBounds = Nothing
                    currentCellBoundsF = Nothing
                End If
            Next

            currentTop += rowHeight

        Next

        ' The header outlines are drawn last, from the top margin again, so they sit on top of the
        ' header fill.
        currentTop = CInt(marginTop)
        currentLeft = CInt(marginLeft)

        ' draw the top of the header boxes:
        For col = CurCol To MyTabStyle.GridColumnStyles.Count - 1

            ' can we fit this column on the page?
            If currentLeft + MyTabStyle.GridColumnStyles(col).Width >= ev.MarginBounds.Right And col <> CurCol Then
                Exit For
            End If

            ' if the width is 0, draw nothing
            If Not MyTabStyle.GridColumnStyles(col).Width = 0 Then

                currentCellBounds = New Rectangle(currentLeft, currentTop, MyTabStyle.GridColumnStyles(col).Width, columnHeight)
                ' draw the cell boundary
                ev.Graphics.DrawRectangle(Pens.Black, currentCellBounds)
                currentLeft += MyTabStyle.GridColumnStyles(col).Width
                currentCellBounds = Nothing
            End If
        Next

        ' After the loop, rowNumber is one past the last printed row, or objView.Count if the view
        ' ran out, so the next page resumes there.
        CurRow = rowNumber

        ' npp counts back to 0 after every privNP pages; with privNP 3, pages 1, 2 and 3 leave npp
        ' at 1, 2 and 0.
        If npp >= privNP Then
            npp = npp - privNP
        End If

        ' Need to see if there are more rows not yet printed out.

        If CurRow < objView.Count Then
            ' Yes, there are more rows remaining.
            ev.HasMorePages = True
        Else
            ' There are no more rows.
            If NextFirstCol = 0 Then
                ev.HasMorePages = False

            Else
                ' All rows of this band are printed, so restart at the first row with the next
                ' band of columns.
                CurRow = 0
                CurCol = NextFirstCol
                ev.HasMorePages = True
            End If

        End If

        ' Dispose no longer used drawing brushes and pens
        mypen.Dispose()
        myheaderpen.Dispose()
        myheaderBrCol.Dispose()
        myheaderFoCol.Dispose()

    End Sub

#End Region

End Class
