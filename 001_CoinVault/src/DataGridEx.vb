Option Strict On
Option Explicit On 

Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Exception

Partial Public Class DataGridEx
    Inherits System.Windows.Forms.DataGrid
#Region "Events"
    ''' <summary>
    ''' Raised only by the parameterless HitCellTest, and only when the pointer is over a row
    ''' and column.
    ''' </summary>
    Public Event CellHitTest As CellDelegate
    ''' <summary>
    ''' Raised on every mouse-up with the current cell, which is not necessarily the cell under
    ''' the pointer.
    ''' </summary>
    Public Event CellSelected As CellDelegate
    ''' <summary>
    ''' Raised by the timer poll only when the cell under the pointer changes. Every raise
    ''' passes the same reused args object, so a handler that keeps it will see later values.
    ''' </summary>
    Public Event MouseOverNotification As CellDelegate
#End Region

#Region "Members"
    ''' <summary>
    ''' In Row mode a click or hit test selects the whole row. In Cell mode only the current
    ''' cell moves.
    ''' </summary>
    Private SelMode As GridSelection = GridSelection.Cell
    Private MouseNotif As Boolean = False
    Protected protCustomColumnsHeaders As Boolean         'True für eigene Kopfzeilengestalung (mit Umbruch)
    Protected protOldHeaderFont As Font                   'speicher für die alte Font der Kopfzeilen
    Protected protNRowsInCaption As Integer               'reservierte Zeilenzahl in der Kopfzeile
    ''' <summary>
    ''' Starts at -1,-1, so polling while the pointer is outside any cell raises nothing until a
    ''' cell is entered.
    ''' </summary>
    Private csea As New CellSelectedEventArgs(-1, -1)
    Protected protRowHeaderWidth As Integer               'maximaleBreite der ersten Spalte (bei DatastackViews = Nummern)
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Returns the row and column under the pointer even when they are negative. It selects the
    ''' row in Row mode but raises no event.
    ''' </summary>
    Public Sub HitCellTest(ByRef Row As Integer, ByRef Col As Integer)
        Dim hti As HitTestInfo
        hti = HitTest(PointToClient(MousePosition))
        Row = hti.Row
        Col = hti.Column
        ' A hit counts only when both indexes are non-negative.
        If ((hti.Row >= 0) And (hti.Column >= 0)) Then
            If SelMode = GridSelection.Row Then
                Me.Select(hti.Row)
            End If
        End If
    End Sub

    Public Sub HitCellTest()
        Dim hti As HitTestInfo
        hti = HitTest(PointToClient(MousePosition))
        If ((hti.Row >= 0) And (hti.Column >= 0)) Then
            If SelMode = GridSelection.Row Then
                Me.Select(hti.Row)
            End If
            RaiseEvent CellHitTest(Me, New CellSelectedEventArgs(hti.Row, hti.Column))
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Any exception here is swallowed, including one thrown by a CellSelected handler.
    ''' </summary>
    Private Sub DataGridEx_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Try
            If SelMode = GridSelection.Row And CurrentCell.RowNumber >= 0 Then
                Me.Select(CurrentCell.RowNumber)
            End If
            RaiseEvent CellSelected(Me, New CellSelectedEventArgs(CurrentCell.RowNumber, CurrentCell.ColumnNumber))
        Catch ex As Exception
        End Try
    End Sub
#Region "Properties"
    Public Property SelectionMode() As GridSelection
        Get
            Return SelMode
        End Get
        Set(ByVal Value As GridSelection)
            ' Switching to Row restores the row header width saved in the constructor or when
            ' custom headers were enabled, and shows the row headers. Switching away from Row
            ' leaves them unchanged.
            SelMode = Value
            If SelMode = GridSelection.Row Then
                RowHeaderWidth = protRowHeaderWidth
                RowHeadersVisible = True
            End If
        End Set
    End Property
#End Region

#Region "Design Time Methods"
    ''' <summary>
    ''' GetTblStyle creates and registers a table style when none exists, so even a failed
    ''' resize can leave a new style behind. An index out of range is swallowed.
    ''' </summary>
    Public Sub SetColumnSize(ByVal Table As DataTable, ByVal Column As Integer, ByVal ColumnSize As Integer)
        ' PURPOSE   : Sets a new width for the DataTable style column specified by the integer passed into the routine.
        ' PARAMETERS: Table -- Data Table object
        '             Column -- Index of the column
        '             ColumnSize -- Width to be set to the column
        ' CALLS     : GetTblStyle
        Dim tblStyle As DataGridTableStyle

        ' This call is outside the Try, so a missing table throws to the caller.
        tblStyle = GetTblStyle(Table)

        Try
            tblStyle.GridColumnStyles.Item(Column).Width = ColumnSize

        Catch ex As Exception
            ' Specified column does not exist
        End Try
    End Sub
    Public Sub SetColumnSize(ByVal Table As DataTable, ByVal ColumnName As String, ByVal ColumnSize As Integer)
        ' PURPOSE   : Sets a new width for the DataTable style column specified by the column name.
        ' PARAMETERS: Table -- Data Table object
        '             ColumnName -- Name of the column
        '             ColumnSize -- Width to be set to the column
        ' CALLS     : GetTblStyle

        Dim tblStyle As DataGridTableStyle

        tblStyle = GetTblStyle(Table)

        Try
            tblStyle.GridColumnStyles.Item(ColumnName).Width = ColumnSize

        Catch ex As Exception
            ' Specified column does not exist
        End Try

    End Sub
    Public Sub SetColumnName(ByVal Table As DataTable, ByVal Column As Integer, ByVal HeaderText As String)
        ' PURPOSE   : Sets a new name for the DataTable style column specified by the integer passed into the routine.
        ' PARAMETERS: Table -- Data Table object
        '             Column -- Index of the column
        '             HeaderText -- Column header
        ' CALLS     : GetTblStyle
        Dim tblStyle As DataGridTableStyle

        tblStyle = GetTblStyle(Table)

        Try
            tblStyle.GridColumnStyles.Item(Column).HeaderText = HeaderText

        Catch ex As Exception
            ' Specified column does not exist
        End Try
    End Sub

    Public Sub SetColumnName(ByVal Table As DataTable, ByVal ColumnName As String, ByVal HeaderText As String)
        ' PURPOSE   : Sets a new header text for the DataTable style column specified by the column name passed into the routine.
        ' PARAMETERS: Table -- Data Table object
        '             ColumnName -- Name of the column
        '             HeaderText -- Column header text
        ' CALLS     : GetTblStyle

        Dim tblStyle As DataGridTableStyle

        tblStyle = GetTblStyle(Table)

        Try
            tblStyle.GridColumnStyles.Item(ColumnName).HeaderText = HeaderText

        Catch ex As Exception
            ' Specified column does not exist
        End Try
    End Sub

    Public Function GetTblStyle(ByVal Table As DataTable) As DataGridTableStyle
        ' PURPOSE   : Retrieves a DataTable style object corresponding to the DataTable object passed in.  If the
        '             style does not exist then the DataTable style object is created in this function and added to
        '             the grid's table style collection.
        ' PARAMETERS: Table -- DataTable object
        ' CALLS     : CreateTableStyle
        Dim tblStyle As DataGridTableStyle

        ' The lookup is by table name. Nothing means no style maps this table yet, and two
        ' tables with the same name share one style.
        tblStyle = TableStyles.Item(Table.TableName)

        ' CreateTableStyle also adds the new style to TableStyles.
        If tblStyle Is Nothing Then
            tblStyle = CreateTableStyle(Table)
        End If

        GetTblStyle = tblStyle
    End Function

#End Region

#Region "Design Time Methods"
    ''' <summary>
    ''' Titles are sized first because the content pass only ever widens a column. Reversing the
    ''' order would let the title pass shrink columns that had been fitted to their contents.
    ''' </summary>
    Public Sub AdjustColumnWidths(ByVal Table As DataTable)
        AdjustColumnWidthToTitles(Table)
        ' Adjust each of the columns to size to the optimal value
        Dim intColumn As Integer
        For intColumn = 0 To Table.Columns.Count - 1
            AdjustColumnToOptimumSize(Table, intColumn)
        Next intColumn
    End Sub
    Public Sub AdjustColumnWidthToTitles(ByVal Table As DataTable)
        ' PURPOSE   : Resizes the widths of the columns according to the length of the titles.
        '             This is all done purely from a visual point of view.
        ' PARAMETERS: Table -- Data Table object
        ' CALLS     : GetTblStyle
        Dim col As DataGridColumnStyle
        ' Retrieve the table style
        Dim tblStyle As DataGridTableStyle = GetTblStyle(Table)
        Dim g As Graphics = Me.CreateGraphics()
        Dim myFont As Font = Me.HeaderFont
        ' In custom mode HeaderFont is the enlarged font that only reserves header height. The
        ' titles are drawn in the saved font, so that is the font to measure with.
        If CustomColumnHeaders Then myFont = protOldHeaderFont 'gib die "alte" Schriftart an

        ' Adjust the width of each column to the optimal value
        For Each col In tblStyle.GridColumnStyles
            ' Columns of width 0 are hidden and stay hidden.
            If col.Width <> 0 Then
                If CustomColumnHeaders Then
                    ' A wrapped title only needs room for its widest word, plus 10 px padding.
                    ' For example, words measuring 30 and 28 px give 40.
                    col.Width = GetHeaderWidth(g, col.HeaderText) + 10
                Else
                    ' Single-line title plus 10 px padding. For example, a title measuring
                    ' 52.4 px gives 62.
                    col.Width = CType(g.MeasureString(col.HeaderText, myFont).Width + 10, Integer)
                End If
            End If
        Next col
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Only String columns are measured, and the width is only ever increased. Any exception
    ''' ends the pass with no width change, for example a cell value that cannot be converted to
    ''' String.
    ''' </summary>
    Private Sub AdjustColumnToOptimumSize(ByVal Table As DataTable, ByVal ColumnNumber As Integer)
        ' Adjusts the width of the single column using the integer passed into the
        ' routine in order to decide which column to adjust, to the optimal value.
        Try
            Dim intRow As Integer
            Dim intColumn As Integer
            Dim intColumnWidth As Integer
            Dim objTable As DataTable
            Dim objGraphics As Graphics
            Dim objFont As Font
            Dim tblStyle As DataGridTableStyle
            intColumn = ColumnNumber

            ' An explicit table wins. Otherwise the DataSource is used if it is a DataTable or
            ' a DataView; any other source leaves the columns alone.
            If Table IsNot Nothing Then 'a table passed in is used first
                objTable = Table
            ElseIf TypeOf Me.DataSource Is DataTable Then  'else take the datasource
                objTable = CType(DataSource, DataTable)
            ElseIf TypeOf Me.DataSource Is DataView Then
                objTable = CType(DataSource, DataView).Table 'end in an exit sub if something different
            Else
                Exit Sub
            End If
            ' intColumn indexes the DataTable. The style column is found by column name, so
            ' the style's column order may differ.
            If objTable.Columns(intColumn).DataType Is GetType(String) Then
                ' Retrieve the table style
                For Each tblStyle In TableStyles
                    If tblStyle.MappingName = objTable.TableName Then
                        Exit For
                    End If
                Next tblStyle
                ' When no style matches, the For Each leaves tblStyle on the last style
                ' visited, so a mismatch is cleared here.
                If (Not tblStyle Is Nothing) AndAlso tblStyle.MappingName <> objTable.TableName Then tblStyle = Nothing
                ' CreateTableStyle also adds the new style to TableStyles.
                If tblStyle Is Nothing Then tblStyle = CreateTableStyle(objTable)
                ' Set up the variables to be used and calculate the width required by the header name
                intColumnWidth = tblStyle.GridColumnStyles(objTable.Columns(intColumn).ColumnName).Width
                objGraphics = CreateGraphics()
                objFont = Font
                ' Loop through each row, calculating the distance (width) required
                For intRow = 0 To objTable.Rows.Count - 1
                    ' Cells are measured in the grid's body Font. For example, a current width
                    ' of 80 and a widest text of 93.6 px give 94, then 104 after padding.
                    intColumnWidth = CInt(Math.Max(intColumnWidth, objGraphics.MeasureString(CType(objTable.Rows(intRow)(intColumn), String), objFont).Width))
                Next intRow
                objGraphics.Dispose()
                intColumnWidth = intColumnWidth + 10
                ' Does the column width have to be adjusted ??
                If intColumnWidth > tblStyle.GridColumnStyles(objTable.Columns(intColumn).ColumnName).Width Then
                    tblStyle.GridColumnStyles(objTable.Columns(intColumn).ColumnName).Width = intColumnWidth
                End If
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Boolean columns get DataGridBoolColumnEx and all others DataGridTextBoxColumnEx. Each
    ''' header starts as the column name. The style is added to TableStyles here before it is
    ''' returned.
    ''' </summary>
    Public Function CreateTableStyle(ByVal Table As DataTable) As DataGridTableStyle
        ' PURPOSE   : Creates a Table Style object for the given DataTable and adds it to the grid's table style collection.
        ' PARAMETERS: Table -- DataTable object
        Dim intColumn As Integer                    ' Index counter
        Dim TableStyle As DataGridTableStyle        ' Table style object

        TableStyle = New DataGridTableStyle
        TableStyle.MappingName = Table.TableName

        For intColumn = 0 To Table.Columns.Count - 1
            If Table.Columns(intColumn).DataType Is GetType(Boolean) Then
                Dim bc As New DataGridBoolColumnEx
                With bc
                    .MappingName = Table.Columns(intColumn).ColumnName
                    .HeaderText = Table.Columns(intColumn).ColumnName
                End With
                TableStyle.GridColumnStyles.Add(bc)
            Else
                Dim tc As New DataGridTextBoxColumnEx
                With tc
                    .MappingName = Table.Columns(intColumn).ColumnName
                    .HeaderText = Table.Columns(intColumn).ColumnName
                End With
                TableStyle.GridColumnStyles.Add(tc)
            End If
        Next intColumn
        Me.TableStyles.Add(TableStyle)
        Return TableStyle

    End Function
#End Region

#Region "Ctor"
    Public Sub New()
        ' This call is required by the windows form designer.
        InitializeComponent()
        ' The mouse-over poll runs once a second, but stays off until
        ' MouseOverNotificationEnabled turns it on.
        objTimer.Interval = 1000
        objTimer.Enabled = False
        ' This must be set before CustomColumnHeaders is enabled, because the enlarged header
        ' font is sized from it.
        protNRowsInCaption = 3 'Voreinstellung der Kopftext Zeilen -evtl anpassen - vorerst auf 3 Zeilen
        ' The plain row header width is saved before custom headers are switched on.
        protRowHeaderWidth = RowHeaderWidth
        CustomColumnHeaders = True
    End Sub
#End Region

#Region "Windows Events"
    Public Property MouseOverNotificationEnabled() As Boolean
        Get
            Return MouseNotif
        End Get
        Set(ByVal Value As Boolean)
            ' Forced off in design mode, so the designer never polls the mouse.
            If Me.DesignMode Then Value = False
            MouseNotif = Value
            objTimer.Enabled = Value
        End Set
    End Property
    ''' <summary>
    ''' The Forms timer ticks on the UI thread, so HitTest can be called here directly.
    ''' </summary>
    Private Sub objTimer_Elapsed(ByVal sender As Object, ByVal e As EventArgs) Handles objTimer.Tick
        Dim hti As HitTestInfo
        hti = HitTest(PointToClient(MousePosition))
        Dim r As Integer
        Dim c As Integer
        ' HitTestType.Cell excludes headers, so a pointer over a header reports -1,-1.
        If ((hti.Row >= 0) And (hti.Column >= 0) And (hti.Type = HitTestType.Cell)) Then
            r = hti.Row
            c = hti.Column
        Else
            r = -1 : c = -1
        End If
        ' Raises only on change. Leaving the cells reports -1,-1 once.
        If (csea.rp <> r) Or (csea.cp <> c) Then
            csea.rp = r
            csea.cp = c
            RaiseEvent MouseOverNotification(Me, csea)
        End If
    End Sub
    Private Sub DataGridEx_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Polling runs only while the grid is visible and notification is enabled.
        If MouseNotif Then objTimer.Enabled = Me.Visible
    End Sub
#End Region

#Region "Printing"
    ''' <summary>
    ''' Stays Nothing until PageSetup runs or a caller sets it. While it is Nothing, printing
    ''' uses the document's defaults.
    ''' </summary>
    Private storedPageSettings As Printing.PageSettings
    Public Property PageSettings() As Printing.PageSettings
        Get
            Return storedPageSettings
        End Get
        Set(ByVal value As Printing.PageSettings)
            storedPageSettings = value
        End Set
    End Property
    Public Sub PageSetup()
        Try
            Dim pgdlgCurRep As New PageSetupDialog
            ' The first call creates default settings. Later calls edit the same object, so
            ' changes carry over to printing.
            If storedPageSettings Is Nothing Then
                storedPageSettings = New Printing.PageSettings ' using all default settings
            End If
            pgdlgCurRep.PageSettings = storedPageSettings
            pgdlgCurRep.ShowDialog()
        Catch ex As System.Exception
            InformationMessage("An error occurred - " & ex.Message)
        End Try
    End Sub

    Public Sub Print(ByVal objView As DataView, ByVal objTable As DataTable, ByVal cm As CurrencyManager)
        ' Build the printing document
        Try
            Dim PrintDocument As New DataGridPrintDocument(Me, objView, objTable, cm, -1, Nothing)
            PrintDocument.QuestionAfterNPreviewedPages = "????? not sure what this should say"
            ' Stored settings replace the document defaults only when they exist.
            If storedPageSettings IsNot Nothing Then PrintDocument.DefaultPageSettings = storedPageSettings
            Dim PrintDialog As New PrintDialog

            ' Show the printing dialog and print if the user selects it.
            PrintDialog.Document = PrintDocument
            If PrintDialog.ShowDialog = DialogResult.OK Then
                PrintDocument.Print()
            End If
        Catch ex As System.Exception
            InformationMessage("An error occurred printing the DataGrid - " & ex.Message)
        End Try
    End Sub

    Public Sub PrintPreview(ByVal objView As DataView, ByVal objTable As DataTable, ByVal cm As CurrencyManager, ByVal NP As Integer, ByVal Question As String)
        ' Build the printing document
        Try
            Dim PrintDocument As New DataGridPrintDocument(Me, objView, objTable, cm, NP, Question)
            If storedPageSettings IsNot Nothing Then PrintDocument.DefaultPageSettings = storedPageSettings
            Dim ppv As New System.Windows.Forms.PrintPreviewDialog
            ' Show the preview dialog.
            ppv.Document = PrintDocument
            ppv.ShowDialog()
            ppv.Dispose()
        Catch ex As Exception
            InformationMessage("An error occurred - " & ex.Message)
        End Try
    End Sub
#End Region

#Region "Zeichnen von Custom Headers"
    ''' <summary>
    ''' number of rows a cell can use
    ''' </summary>
    ''' <remarks></remarks>
    Public Property RowsInCaption() As Integer
        Get
            Return protNRowsInCaption
        End Get
        Set(ByVal Value As Integer)
            ' Zero or negative values are ignored. The enlarged header font is computed only
            ' when custom headers are switched on, so a new value changes the reserved height
            ' only after switching off and on again.
            If Value > 0 Then protNRowsInCaption = Value
        End Set
    End Property

    ''' <summary>
    ''' Switch between standard DataGrid Appearance and smart paginating Headers
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CustomColumnHeaders() As Boolean
        Get
            Return protCustomColumnsHeaders
        End Get
        Set(ByVal Value As Boolean)
            If Value Then 'als true
                ' Re-enabling skips this block, so the saved font is never overwritten by the
                ' enlarged one.
                If protCustomColumnsHeaders = False Then 'und vorher nicht? - dann aktivieren
                    protOldHeaderFont = HeaderFont 'Old Font retten
                    Dim g As Graphics = Me.CreateGraphics
                    ' The header height grows to about RowsInCaption lines. For example, a
                    ' line height of 13 with 3 rows gives 3 * 13 - 8 = 31.
                    HeaderFont = New Font(FontFamily.GenericSerif, protNRowsInCaption * HeaderFont.GetHeight(g) - 8, FontStyle.Regular, GraphicsUnit.Point)
                    g.Dispose()
                    protRowHeaderWidth = RowHeaderWidth
                End If
                CaptionVisible = False
                ColumnHeadersVisible = True
            Else
                ' The enlarged font is owned here and disposed before the saved font is
                ' restored, which happens only when custom headers were on.
                If protCustomColumnsHeaders Then
                    HeaderFont.Dispose()
                    HeaderFont = protOldHeaderFont    'Sic die Font wird von der Grid nur referenziert somit muss man bei eigenen "Referenzierten"
                    protOldHeaderFont = Nothing  'Fonts auch ein Dispose machen, jedoch der referenzierte Font wird von der Elternklasse referenziert
                'nicht "disposed" und in einer Verzweigung endet er so müssen wir seine
                'Referenz kopieren, da wir sonst in der Parentklasse verwaiste referenzen
                'haben, oder verhältnisse die die Elternklasse nicht erwartet
                End If
                CaptionVisible = True
                ColumnHeadersVisible = True
            End If
            ' The flag is stored last because the branches above test its previous value.
            protCustomColumnsHeaders = Value
        End Set
    End Property


    ''' <summary>
    ''' intercept the painting of the DataGrid to draw our own Column Headers
    ''' </summary>
    ''' <param name="e">e provides the Graphics Surface </param>
    ''' <remarks>draws the Headers if our Own Control is Activated</remarks>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Try
            If protCustomColumnsHeaders Then    'Sind Spaltenüberschriften-Umbruch E/A
                ' In custom mode the base paint runs inside DrawHeader and the header is drawn
                ' over it.
                DrawHeader(e.Graphics, True, e.ClipRectangle, 0, 0)
            Else
                Console.WriteLine("DataGridEx OnPaint")
                MyBase.OnPaint(e)
            End If
        Catch ex As Exception
            'ignore
        Finally
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Method to use the DataGridEx headers in Custom paint Methods, when the headers
    ''' are drawn via the delegate interface)
    ''' </summary>
    ''' <param name="g">g provides the surface to draw on</param>
    ''' <param name="OffsetX">X position of the upper left corner of the header bounding rect</param>
    ''' <param name="OffsetY">Y position of the upper left corner of the header bounding rect</param>
    ''' <remarks>This Draws the DataGrid Column Headers, using the correct Layout
    ''' </remarks>
    Public Sub DrawHeader(ByVal g As Graphics, ByVal OffsetX As Integer, ByVal OffsetY As Integer)
        ' Skips the base paint. A Nothing rectangle is empty with Top 0, so the header is
        ' always drawn.
        DrawHeader(g, False, Nothing, OffsetX, OffsetY)
    End Sub

    Public ReadOnly Property CustomColumnHeaderHeight() As Integer
        Get
            ' In custom mode this is the reserved header height, not the text line height.
            Return HeaderFont.Height
        End Get
    End Property
    Public ReadOnly Property CustomColumnHeaderFont() As Font
        Get
            ' This is the font the header text is drawn in.
            If protCustomColumnsHeaders Then
                Return protOldHeaderFont
            Else
                Return HeaderFont
            End If
        End Get
    End Property

    Private Sub DrawHeader(ByVal g As Graphics, ByVal CallNativePaint As Boolean, ByVal ClipRect As Rectangle, ByVal OffsetX As Integer, ByVal OffsetY As Integer)
        If g Is Nothing Then g = Me.CreateGraphics 'surface setzen
        ' hh is the height of the header strip.
        Dim hh As Integer = HeaderFont.Height 'rowheight setzen
        If CallNativePaint Then
            Dim PEA As New PaintEventArgs(g, ClipRect) 'DataGrid Paint als HintergrundZeichnen
            MyBase.OnPaint(PEA)
        End If
        ' Nothing is drawn when the clip area starts below the header strip.
        If ClipRect.Top < hh Then 'reichen die zu zeichnenden teile in den header des Aufrufers
            Dim brushBack As New SolidBrush(HeaderBackColor) 'beide Brushes instanziieren
            Dim brushFore As New SolidBrush(HeaderForeColor)
            Dim Brushbackground As New SolidBrush(BackgroundColor)
            Dim rect, rectcell, rectfill As Rectangle 'bounding rectangeln deklarieren
            ' leftstop is the x position of the next column's left edge. It starts just past
            ' the row headers.
            Dim leftstop As Integer = RowHeaderWidth + 4 'variablen deklarieren
            ' This area is cleared at the end to remove anything drawn left of the first
            ' column.
            Dim rectleft As New Rectangle(0, 2, leftstop - 2, hh + 6)
            Dim vc As Integer = FirstVisibleColumn
            Dim dc As Integer = FirstVisibleColumn + VisibleColumnCount - 1
            Dim colleft As Integer
            Dim colwidth As Integer
            For col As Integer = vc To dc 'zeichnen der enthaltenen Spaltenköpfe
                Dim WidthSubst As Integer
                If col = FirstVisibleColumn AndAlso VisibleRowCount > 0 Then
                    ' The first visible column may be partly scrolled off, so its visible
                    ' width comes from the current row's cell bounds. For example, a right
                    ' edge of 120 with RowHeaderWidth 35 gives leftstop 39 and a width of 80.
                    rect = Me.GetCellBounds(CurrentCell.RowNumber, col) 'die Breite der Spalten anpassen
                    WidthSubst = rect.Right - leftstop - 1                       'Wenn die erste Spalte
                Else ' in voller Breite nicht Sichtbar ist  
                    ' Header widths and texts always come from the first table style.
                    WidthSubst = TableStyles(0).GridColumnStyles(col).Width
                End If
                colwidth = WidthSubst + 2
                Dim cx As Integer = 0
                If col = FirstVisibleColumn Then
                    ' The first column's header is shifted 4 px to the left.
                    cx = -4
                Else
                    cx = 0
                End If
                rectcell = New Rectangle(leftstop + 2 + cx, 3, colwidth - 3 - cx, hh + 3)
                If FirstVisibleColumn + VisibleColumnCount - 1 = col Then
                    ' The last column's frame is one pixel narrower.
                    rectfill = New Rectangle(leftstop + 1 + cx, 2, colwidth - cx - 1, hh + 6)
                Else
                    rectfill = New Rectangle(leftstop + 1 + cx, 2, colwidth - cx, hh + 6)
                End If

                g.FillRectangle(brushBack, rectcell) 'malen des Headerhintergrundes
                ControlPaint.DrawBorder3D(g, rectfill) 'malen des 3D Rahmens
                ' The offsets move only the text, not the background or the frame.
                PaintHeaderCell(g, TableStyles(0).GridColumnStyles(col).HeaderText, protOldHeaderFont, brushFore, rectcell, OffsetX, OffsetY)
                'Lücke nicht übermalen
                leftstop = leftstop + WidthSubst
                If FirstVisibleColumn + VisibleColumnCount - 1 = col Then 'Die rechte Linie für die letzte Spalte 1 Linie rechts entfernen

                    Dim hgbr As New Pen(BackColor)
                    ' Overdraws the last column's right frame line with BackColor.
                    g.DrawLine(hgbr, leftstop + 1, 2, leftstop + 1, hh + 6)
                    hgbr.Dispose()
                End If
            Next col
            Dim bhb As New Pen(BackgroundColor)
            g.DrawLine(bhb, leftstop + 2, 2, leftstop + 2, hh + 7)
            bhb.Dispose()
            brushBack.Dispose()
            brushFore.Dispose()
            'und zeichnung links "säubern"
            g.FillRectangle(Brushbackground, rectleft)
            Brushbackground.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The header must be redrawn for the new first visible column, so the whole control is
    ''' invalidated.
    ''' </summary>
    Private Sub DataGridEx_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Scroll
        'Notbehelf bei Custom Columns Header Size muss refreshed werden, da kein Event dazu aufgehängt werden kann
        If protCustomColumnsHeaders Then Me.Invalidate()
    End Sub

#End Region

#Region "String Painter"

    ''' <summary>
    ''' Wraps words into at most RowsInCaption lines. An overflow on the last line replaces it
    ''' with "..." and drops the remaining words. Each line is centered, or trimmed from the end
    ''' and left-aligned if it is too wide.
    ''' </summary>
    Public Sub PaintHeaderCell(ByVal g As Graphics, ByVal Sentence As String, ByVal F As Font, ByVal br As Brush, ByVal Bounds As Rectangle, ByVal offsetx As Integer, ByVal offsety As Integer)
        ' simple Statusmethode Setzt längstens bis zu maxanzahl Headerzeilen. ersetzt mit ... wenn es nötig wäre mehr zu setzen.
        Dim lz(protNRowsInCaption - 1) As String
        Dim FittingLine As String
        Dim i As Integer
        ' Consecutive blanks give empty tokens.
        Dim Ar() As String = Sentence.Split(New Char() {" "c}) 'Tokenisierung am Blank
        Dim ln As Integer
        Dim LineLength As Integer
        Dim Start As Integer
        Dim CurrentLine As String
        Dim TextWidth As Integer
        Dim SizeF As SizeF
        ln = 0
        CurrentLine = ""
        FittingLine = CurrentLine
        For i = 0 To protNRowsInCaption - 1
            lz(i) = ""
        Next
        For i = 0 To Ar.Length - 1
            If CurrentLine <> "" Then
                CurrentLine += " " + Ar(i)

            Else
                CurrentLine = Ar(i)
                FittingLine = CurrentLine
            End If
            SizeF = g.MeasureString(CurrentLine, F)
            LineLength = CInt(SizeF.Width)
            If LineLength >= Bounds.Width Then
                ' FittingLine holds the line as it was before this word was added.
                lz(ln) = FittingLine

                ' A word that overflows on its own takes a full line and is clipped later.
                ' Otherwise the word moves to the next line.
                If CurrentLine <> Ar(i) Then
                    CurrentLine = Ar(i)
                    FittingLine = Ar(i)
                Else
                    CurrentLine = ""
                    FittingLine = ""
                End If

                If ln = protNRowsInCaption - 1 And i <= Ar.Length - 1 Then
                    lz(ln) = "..."
                    Exit For
                Else
                    ln += 1
                End If
            Else
                FittingLine = CurrentLine
            End If
            If i = Ar.Length - 1 And (ln <> protNRowsInCaption) Then
                lz(ln) = CurrentLine
            End If
        Next
        Dim vLines As Integer
        vLines = protNRowsInCaption - 1
        ' Lines start half of the leftover height down. For example, height 45 with font
        ' height 13 gives 45 Mod 13 = 6, so vPos 3.
        Dim vPos As Integer = (Bounds.Height Mod F.Height) \ 2
        For i = 0 To vLines
            SizeF = g.MeasureString(lz(i), F)
            TextWidth = CInt(SizeF.Width)
            If TextWidth < Bounds.Width Then
                ' For example, a width of 80 and text of 50 start at 15.
                Start = (Bounds.Width - TextWidth) \ 2
            Else
                ' Zero or negative width stops drawing. Otherwise the trimming loop could not
                ' end.
                If Bounds.Width <= 0 Then Exit For
                Do While TextWidth >= Bounds.Width
                    lz(i) = lz(i).Substring(0, lz(i).Length - 1)
                    SizeF = g.MeasureString(lz(i), F)
                    TextWidth = CInt(SizeF.Width)
                Loop
                Start = 0
            End If
            g.DrawString(lz(i), F, br, CType(Bounds.X + Start + offsetx, Single), CType(Bounds.Y + vPos + offsety, Single))
            vPos += F.Height
        Next
    End Sub


    ''' <summary>
    ''' Compute the exact width of a header string
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="Text">String to measure against</param>
    ''' <returns>Width of longest slice width </returns>
    ''' <remarks>Returns the width of the Longest Token of multiple lines 
    ''' as computed for the provided text and the font above.
    ''' useful to layout columns</remarks>
    Public Function GetHeaderWidth(ByVal g As Graphics, ByVal Text As String) As Integer
        ' Only the first RowsInCaption words are measured. For example, with 3 rows, "Year of
        ' Mint Issue" measures only "Year", "of" and "Mint".
        Dim Ar() As String = Text.Split(New Char() {" "c}) 'Tokenisierung am Blank
        Dim LineLength(Ar.Length - 1) As Integer
        Dim lines As Integer = System.Math.Min(LineLength.Length - 1, protNRowsInCaption - 1)
        ' Starts at 0, so an empty title yields 0.
        Dim maxlength As Integer 'Breite der Schmalsteilchen
        Dim F As Font 'Schriftart festlegen

        If protCustomColumnsHeaders Then
            F = protOldHeaderFont
        Else
            F = HeaderFont
        End If

        For i As Integer = 0 To lines
            LineLength(i) = CType(g.MeasureString(Ar(i), F).Width, Integer)
            maxlength = Math.Max(maxlength, LineLength(i))
        Next
        Return maxlength
    End Function

#End Region

    ''' <summary>
    ''' Shared by all three cell events.
    ''' </summary>
    Public Delegate Sub CellDelegate(ByVal sender As Object, ByVal e As CellSelectedEventArgs) 'Root Event Selector to Determine the Source and the cell


    'End of Class
End Class
'End of Namespace
