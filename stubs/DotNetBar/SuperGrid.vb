' Stand-in for the grid of the WinForms control library under DevComponents.DotNetBar.SuperGrid:
' a control that draws a panel of rows (plain data, which may be filled from another thread),
' their child panels below them, selects rows with the mouse and edits cells in place.
Imports System.Collections.ObjectModel
Imports DevComponents.DotNetBar.SuperGrid.Style

Namespace DevComponents.DotNetBar.SuperGrid

    Public Enum ColumnAutoSizeMode
        Fill = 2
    End Enum

    Public Enum ColumnResizeMode
        NonPercentageFill
        Proportional
    End Enum

    Public Enum FilterMatchType
        Contains = 1
        Regex = 2
    End Enum

    Public Enum ImageVisibility
        Auto = 0
        [True]
    End Enum

    Public Class GridImageEditControl
    End Class

    Public Class GridLabelXEditControl
    End Class

    Public Class FilterColorTable
        Public Property SysFunction As Color
    End Class

    Public Class GridColumnHeader
        Public Property FilterImageAlignment As Alignment
        Public Property RowHeight As Integer = 24
        Public Property SortImageAlignment As Alignment
    End Class

    Public Class GridFilter
        Public Property Visible As Boolean
    End Class

    Public Class GridGroupByRow
        Public Property FilterImageVisibility As ImageVisibility
        Public Property Visible As Boolean
    End Class

    Public Class GridColumn
        Public Property Name As String = ""
        Public Property AllowEdit As Boolean = True
        Public Property AutoSizeMode As ColumnAutoSizeMode
        ''' <summary>
        ''' Stored only: every edit here uses a plain TextBox and commits the typed text as a
        ''' String, while the library's grid edits a cell with the control of this type.
        ''' </summary>
        Public Property EditorType As Type
        ''' <summary>
        ''' These filtering settings, and the ones on GridPanel, are only held: this stub shows no
        ''' filter row and hides no rows, whereas the library's grid filters rows by them.
        ''' </summary>
        Public Property EnableFiltering As Tbool
        Public Property FilterAutoScan As Boolean
        Public Property FilterMatchType As FilterMatchType
        Public Property ResizeMode As ColumnResizeMode
        Public Property ShowPanelFilterExpr As Tbool

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class GridCaption
        Public Property Text As String = ""
    End Class

    ''' <summary>
    ''' A panel or a row. Parent is the element whose Rows hold it; the top panel knows its grid.
    ''' </summary>
    Public MustInherit Class GridElement
        Public Property Parent As GridElement
        Public ReadOnly Property Rows As GridItemsCollection

        Protected Sub New()
            Rows = New GridItemsCollection(Me)
        End Sub

        Friend Function FindGrid() As SuperGridControl
            Dim top As GridElement = Me
            While top.Parent IsNot Nothing
                top = top.Parent
            End While
            Return TryCast(top, GridPanel)?.SuperGrid
        End Function
    End Class

    ''' <summary>
    ''' The rows of a panel, or the child panels of a row: each change repaints the grid.
    ''' </summary>
    Public Class GridItemsCollection
        Inherits Collection(Of GridElement)
        Friend Shared ReadOnly DataLock As New Object
        Private ReadOnly owner As GridElement

        Friend Sub New(owner As GridElement)
            Me.owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, newItem As GridElement)
            SyncLock DataLock
                newItem.Parent = owner
                MyBase.InsertItem(index, newItem)
            End SyncLock
            owner.FindGrid()?.RequestRepaint()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            SyncLock DataLock
                MyBase.RemoveItem(index)
            End SyncLock
            owner.FindGrid()?.RequestRepaint()
        End Sub

        Protected Overrides Sub ClearItems()
            SyncLock DataLock
                MyBase.ClearItems()
            End SyncLock
            owner.FindGrid()?.RequestRepaint()
        End Sub
    End Class

    Public Class GridPanel
        Inherits GridElement
        Friend Property SuperGrid As SuperGridControl
        Public Property Caption As GridCaption = New GridCaption
        Public ReadOnly Property Columns As New List(Of GridColumn)
        Public ReadOnly Property ColumnHeader As New GridColumnHeader
        ''' <summary>
        ''' Never read when drawing: this stub paints with system colors, while the library paints
        ''' captions, headers and cells by these styles.
        ''' </summary>
        Public ReadOnly Property DefaultVisualStyles As New PanelVisualStyles
        Public ReadOnly Property Filter As New GridFilter
        Public ReadOnly Property GroupByRow As New GridGroupByRow
        Public Property AllowRowHeaderResize As Boolean
        Public Property AllowRowResize As Boolean
        Public Property DefaultRowHeight As Integer = 20
        Public Property EnableColumnFiltering As Boolean
        Public Property EnableFiltering As Boolean
        Public Property EnableRowFiltering As Boolean
        Public Property NullString As String = ""
        Public Property RowHeaderWidth As Integer = 30
        Public Property ShowRowGridIndex As Boolean
        ''' <summary>
        ''' ShowTreeButtons and ShowTreeLines are ignored: child panels are always drawn open under
        ''' their row, with no expand or collapse button and no tree lines, whatever these are set
        ''' to.
        ''' </summary>
        Public Property ShowTreeButtons As Boolean
        Public Property ShowTreeLines As Boolean

        Public Function GetSelectedRows() As List(Of GridElement)
            SyncLock GridItemsCollection.DataLock
                Return Rows.Where(Function(r) TypeOf r Is GridRow AndAlso DirectCast(r, GridRow).IsSelected).ToList()
            End SyncLock
        End Function

        Public Sub ClearAll()
            Rows.Clear()
        End Sub
    End Class

    Public Class GridRow
        Inherits GridElement
        Private selected As Boolean

        Public ReadOnly Property Cells As New List(Of GridCell)
        Public Property Tag As Object

        Public Sub New(ParamArray values As Object())
            For Each value In values
                Cells.Add(New GridCell(Me, value))
            Next
        End Sub

        Public Property IsSelected As Boolean
            Get
                Return selected
            End Get
            Set(value As Boolean)
                selected = value
                FindGrid()?.RequestRepaint()
            End Set
        End Property
    End Class

    Public Class GridCell
        Private cellValue As Object

        Public ReadOnly Property GridRow As GridRow

        Friend Sub New(row As GridRow, value As Object)
            GridRow = row
            cellValue = value
        End Sub

        ''' <summary>
        ''' Setting another value raises the grid's CellValueChanged with this cell.
        ''' </summary>
        Public Property Value As Object
            Get
                Return cellValue
            End Get
            Set(value As Object)
                If Equals(cellValue, value) Then Return
                cellValue = value
                Dim grid = GridRow.FindGrid()
                If grid IsNot Nothing Then
                    grid.OnCellValueChanged(New GridCellValueChangedEventArgs(Me))
                    grid.RequestRepaint()
                End If
            End Set
        End Property
    End Class

    Public Class GridCellValueChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property GridCell As GridCell

        Public Sub New(cell As GridCell)
            GridCell = cell
        End Sub
    End Class

    ''' <summary>
    ''' Draws PrimaryGrid: its caption, column headers and rows, each row's child panels indented
    ''' under it. A click selects a row of PrimaryGrid (Ctrl+click adds or removes one); a
    ''' double-click edits a cell whose column allows it (Enter commits, Esc cancels).
    ''' </summary>
    Public Class SuperGridControl
        Inherits ScrollableControl
        Private Const ChildIndent As Integer = 20
        Private ReadOnly boxes As New List(Of RowBox)
        Private updateCount As Integer
        Private editor As TextBox

        Public Event CellValueChanged As EventHandler(Of GridCellValueChangedEventArgs)

        Public ReadOnly Property PrimaryGrid As New GridPanel
        Public ReadOnly Property FilterExprColors As New FilterColorTable
        Public Property LicenseKey As String

        Private Class RowBox
            Public Row As GridRow
            Public Bounds As Rectangle
            Public Lefts As Integer()
            Public Widths As Integer()
        End Class

        Public Sub New()
            PrimaryGrid.SuperGrid = Me
            AutoScroll = True
            DoubleBuffered = True
            ResizeRedraw = True
        End Sub

        Public Function GetSelectedRows() As List(Of GridElement)
            Return PrimaryGrid.GetSelectedRows()
        End Function

        Public Sub BeginUpdate()
            updateCount += 1
        End Sub

        Public Sub EndUpdate()
            updateCount = Math.Max(0, updateCount - 1)
            RequestRepaint()
        End Sub

        Friend Sub OnCellValueChanged(e As GridCellValueChangedEventArgs)
            RaiseEvent CellValueChanged(Me, e)
        End Sub

        ''' <summary>
        ''' Rows may change on another thread: the repaint is handed to the UI thread.
        ''' </summary>
        Friend Sub RequestRepaint()
            If updateCount > 0 OrElse Not IsHandleCreated Then Return
            If InvokeRequired Then
                BeginInvoke(New MethodInvoker(Sub() Invalidate()))
            Else
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If updateCount > 0 Then Return
            Dim bottom As Integer
            SyncLock GridItemsCollection.DataLock
                boxes.Clear()
                e.Graphics.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
                bottom = DrawPanel(e.Graphics, PrimaryGrid, 0, 0, ClientSize.Width)
            End SyncLock
            If AutoScrollMinSize.Height <> bottom Then AutoScrollMinSize = New Size(0, bottom)
        End Sub

        Private Function DrawPanel(g As Graphics, panel As GridPanel, x As Integer, y As Integer, width As Integer) As Integer
            Dim rows = panel.Rows.OfType(Of GridRow)().ToList()
            If panel.Caption IsNot Nothing AndAlso panel.Caption.Text <> "" Then
                g.FillRectangle(SystemBrushes.ControlDark, x, y, width, 22)
                TextRenderer.DrawText(g, panel.Caption.Text, Font, New Rectangle(x + 4, y, width - 4, 22), Color.White, TextFormatFlags.VerticalCenter)
                y += 22
            End If

            Dim headerWidth = If(panel.ShowRowGridIndex, panel.RowHeaderWidth, 0)
            Dim count = panel.Columns.Count
            Dim widths(count - 1) As Integer, lefts(count - 1) As Integer
            For j = 0 To count - 1
                widths(j) = TextRenderer.MeasureText(panel.Columns(j).Name, Font).Width + 8
                For Each row In rows
                    If j < row.Cells.Count Then widths(j) = Math.Max(widths(j), CellSize(panel, row.Cells(j).Value).Width + 8)
                Next
            Next
            Dim fills = Enumerable.Range(0, count).Where(Function(j) panel.Columns(j).AutoSizeMode = ColumnAutoSizeMode.Fill).ToList()
            Dim spare = width - headerWidth - widths.Sum()
            If spare > 0 Then fills.ForEach(Sub(j) widths(j) += spare \ fills.Count)
            Dim left = x + headerWidth
            For j = 0 To count - 1
                lefts(j) = left
                left += widths(j)
            Next

            Dim headerHeight = panel.ColumnHeader.RowHeight
            ' Headers are only painted: clicking one does not sort the rows, unlike the library's
            ' grid, which sorts by a column when its header is clicked.
            g.FillRectangle(SystemBrushes.Control, x, y, width, headerHeight)
            For j = 0 To count - 1
                DrawText(g, panel.Columns(j).Name, New Rectangle(lefts(j), y, widths(j), headerHeight), ForeColor)
                g.DrawLine(SystemPens.ControlDark, lefts(j), y, lefts(j), y + headerHeight)
            Next
            y += headerHeight

            For i = 0 To rows.Count - 1
                Dim row = rows(i)
                Dim height = panel.DefaultRowHeight
                For Each cell In row.Cells.Where(Function(c) TypeOf c.Value Is Image)
                    height = Math.Max(height, DirectCast(cell.Value, Image).Height + 4)
                Next
                Dim bounds As New Rectangle(x, y, width, height)
                Dim textColor = If(row.IsSelected, SystemColors.HighlightText, ForeColor)
                If row.IsSelected Then g.FillRectangle(SystemBrushes.Highlight, bounds)
                If panel.ShowRowGridIndex Then DrawText(g, i.ToString(), New Rectangle(x, y, headerWidth, height), textColor)
                For j = 0 To Math.Min(count, row.Cells.Count) - 1
                    Dim value = row.Cells(j).Value
                    If TypeOf value Is Image Then
                        g.DrawImage(DirectCast(value, Image), lefts(j) + 4, y + 2)
                    Else
                        DrawText(g, CellText(panel, value), New Rectangle(lefts(j), y, widths(j), height), textColor)
                    End If
                Next
                g.DrawLine(SystemPens.ControlLight, x, y + height - 1, x + width, y + height - 1)
                boxes.Add(New RowBox With {.Row = row, .Bounds = bounds, .Lefts = lefts, .Widths = widths})
                y += height
                For Each child In row.Rows.OfType(Of GridPanel)()
                    y = DrawPanel(g, child, x + ChildIndent, y, width - ChildIndent)
                Next
            Next
            Return y
        End Function

        Private Function CellText(panel As GridPanel, value As Object) As String
            Return If(value Is Nothing, panel.NullString, value.ToString())
        End Function

        Private Function CellSize(panel As GridPanel, value As Object) As Size
            If TypeOf value Is Image Then Return DirectCast(value, Image).Size
            Return TextRenderer.MeasureText(CellText(panel, value), Font)
        End Function

        Private Sub DrawText(g As Graphics, text As String, bounds As Rectangle, color As Color)
            bounds.Inflate(-4, 0)
            TextRenderer.DrawText(g, text, Font, bounds, color, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        End Sub

        Private Function HitBox(location As Point) As RowBox
            location.Offset(-AutoScrollPosition.X, -AutoScrollPosition.Y)
            Return boxes.FirstOrDefault(Function(b) b.Bounds.Contains(location))
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim box = HitBox(e.Location)
            If box Is Nothing Then Return
            Dim row = box.Row
            ' A click on a row of a child panel climbs to the PrimaryGrid row that holds it and
            ' selects that row instead, so rows of child panels are never selected here, unlike in
            ' the library's grid.
            While row.Parent IsNot PrimaryGrid
                row = TryCast(row.Parent.Parent, GridRow)
                If row Is Nothing Then Return
            End While
            If (ModifierKeys And Keys.Control) = Keys.Control Then
                row.IsSelected = Not row.IsSelected
            Else
                For Each other In PrimaryGrid.Rows.OfType(Of GridRow)()
                    other.IsSelected = other Is row
                Next
            End If
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim box = HitBox(e.Location)
            If box Is Nothing Then Return
            Dim panel = DirectCast(box.Row.Parent, GridPanel)
            For j = 0 To Math.Min(box.Lefts.Length, box.Row.Cells.Count) - 1
                Dim cellLeft = box.Lefts(j) + AutoScrollPosition.X
                If e.X >= cellLeft AndAlso e.X < cellLeft + box.Widths(j) AndAlso panel.Columns(j).AllowEdit Then
                    BeginEdit(box.Row.Cells(j), New Rectangle(cellLeft, box.Bounds.Y + AutoScrollPosition.Y, box.Widths(j), box.Bounds.Height))
                End If
            Next
        End Sub

        Private Sub BeginEdit(cell As GridCell, bounds As Rectangle)
            editor = New TextBox With {.Bounds = bounds, .Text = If(cell.Value Is Nothing, "", cell.Value.ToString())}
            Dim current = editor
            AddHandler current.KeyDown, Sub(sender, e)
                                            If e.KeyCode = Keys.Enter Then
                                                e.SuppressKeyPress = True
                                                EndEdit(current)
                                                cell.Value = current.Text
                                            ElseIf e.KeyCode = Keys.Escape Then
                                                e.SuppressKeyPress = True
                                                EndEdit(current)
                                            End If
                                        End Sub
            AddHandler current.LostFocus, Sub() EndEdit(current)
            Controls.Add(current)
            current.Focus()
            current.SelectAll()
        End Sub

        Private Sub EndEdit(current As TextBox)
            If editor IsNot current Then Return
            editor = Nothing
            Controls.Remove(current)
            current.Dispose()
            Focus()
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar.SuperGrid.Style

    Public Enum Alignment
        MiddleLeft = 3
        MiddleCenter = 4
    End Enum

    Public Enum Tbool
        [False]
        [True]
    End Enum

    Public Class BackColorBlend
        Public Property Colors As Color()
        Public Property Positions As Single()
    End Class

    Public Class Background
        Public Property BackColorBlend As BackColorBlend
    End Class

    Public Class CellVisualStyle
        Public Property Alignment As Alignment
        Public Property Background As Background
        Public Property GroupBoxBackground As Background
    End Class

    Public Class VisualStyles
        Public ReadOnly Property [Default] As New CellVisualStyle
        Public ReadOnly Property MouseOver As New CellVisualStyle
        Public ReadOnly Property Selected As New CellVisualStyle
        Public ReadOnly Property SelectedMouseOver As New CellVisualStyle
    End Class

    Public Class PanelVisualStyles
        Public ReadOnly Property CaptionStyles As New VisualStyles
        Public ReadOnly Property CellStyles As New VisualStyles
        Public ReadOnly Property FilterColumnHeaderStyles As New VisualStyles
        Public ReadOnly Property GroupByStyles As New VisualStyles
    End Class

End Namespace
