' Stand-in for the commercial FarPoint.Win.Spread grid, written from this program's callers
' (FRM_DL15_001 and its designer, CtlDef): an FpSpread shows its active SheetView in a plain
' DataGridView. The sheet holds the cells, named styles and the selection; the grid shows them
' and hands the user's row selection back. The list is display-only, as all callers use it.
' Skins, header and corner styles, visual styles and the tab strip only hold their values.

Namespace FarPoint.Win

    Public Enum VisualStyles
        Auto = 0
        [On] = 1
        [Off] = 2
        Inherit = 3
    End Enum

End Namespace

Namespace FarPoint.Win.Spread.Model

    Public Enum ReferenceStyle
        A1 = 0
        R1C1 = 1
    End Enum

    ''' <summary>A block of cells: the rows Row to Row + RowCount - 1 of the columns Column on.</summary>
    Public Class CellRange
        Public ReadOnly Row As Integer
        Public ReadOnly Column As Integer
        Public ReadOnly RowCount As Integer
        Public ReadOnly ColumnCount As Integer

        Public Sub New(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer)
            Me.Row = row
            Me.Column = column
            Me.RowCount = rowCount
            Me.ColumnCount = columnCount
        End Sub
    End Class

End Namespace

Namespace FarPoint.Win.Spread.CellType

    Public Enum LeadingZero
        UseRegional = 0
        Yes = 1
        No = 2
    End Enum

End Namespace

Namespace FarPoint.Win.Spread

    Public Enum CellHorizontalAlignment
        General = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum

    Public Enum CellVerticalAlignment
        General = 0
        Top = 1
        Center = 2
        Bottom = 3
    End Enum

    Public Enum OperationMode
        Normal = 0
        RowMode = 1
        ExtendedSelect = 2
    End Enum

    Public Enum GridLines
        None = 0
        Horizontal = 1
        Vertical = 2
        Both = 3
    End Enum

    Public Enum TabStripPlacement
        Top = 0
        Bottom = 1
    End Enum

    Public Enum VerticalPosition
        Top = 0
        Center = 1
        Bottom = 2
        Nearest = 3
    End Enum

    Public Enum HorizontalPosition
        Left = 0
        Center = 1
        Right = 2
        Nearest = 3
    End Enum

    ''' <summary>A sheet's look, held by name and settings.</summary>
    Public Class SheetSkin
        Public ReadOnly Name As String
        Public ReadOnly Settings() As Object

        Public Sub New(ByVal name As String, ByVal ParamArray settings() As Object)
            Me.Name = name
            Me.Settings = settings
        End Sub
    End Class

    ''' <summary>A cell style; registered under its Name in FpSpread.NamedStyles, a cell takes it by StyleName.</summary>
    Public Class NamedStyle
        Public Property Name As String
        Public Property HorizontalAlignment As CellHorizontalAlignment
        Public Property VerticalAlignment As CellVerticalAlignment
        ''' <summary>Longest text a cell of this style takes (0 = no limit)</summary>
        Public Property MaxLength As Integer
        ''' <summary>Number format of the cell's value, as .NET's ToString takes it</summary>
        Public Property NumberFormat As String = ""
        Public Property Locked As Boolean
        Public Property BackColor As Color
        Public Property ForeColor As Color
        Public Property Font As Font
        Public Property NoteIndicatorColor As Color
        ''' <summary>
        ''' Held only: a style here takes nothing from the style named in Parent, unlike Spread,
        ''' where the settings a style leaves unset come from its parent style.
        ''' </summary>
        Public Property Parent As String
        Public Property VisualStyles As FarPoint.Win.VisualStyles

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class NamedStyleCollection
        Inherits System.Collections.ObjectModel.KeyedCollection(Of String, NamedStyle)

        Friend Owner As FpSpread

        Protected Overrides Function GetKeyForItem(ByVal item As NamedStyle) As String
            Return item.Name
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As NamedStyle)
            MyBase.InsertItem(index, item)
            Owner.Sync()
        End Sub
    End Class

    ''' <summary>What one cell holds.</summary>
    Friend Class CellData
        Public Value As Object
        Public Font As Font
        Public StyleName As String
        Public HorizontalAlignment As CellHorizontalAlignment?
        Public VerticalAlignment As CellVerticalAlignment?
    End Class

    ''' <summary>The cells of a sheet or of a header: Cells(r, c), Cells(r1, c1, r2, c2) and Cells.Get(r, c).</summary>
    Public Class Cells
        Friend ReadOnly Store As New Dictionary(Of (Integer, Integer), CellData)
        ''' <summary>The sheet whose data area these are, Nothing for a header</summary>
        Friend ReadOnly Sheet As SheetView

        Friend Sub New(ByVal sheet As SheetView)
            Me.Sheet = sheet
        End Sub

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer) As Cell
            Get
                Return New Cell(Me, row, column, row, column)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer, ByVal row2 As Integer, ByVal column2 As Integer) As Cell
            Get
                Return New Cell(Me, row, column, row2, column2)
            End Get
        End Property

        Public Function [Get](ByVal row As Integer, ByVal column As Integer) As Cell
            Return Item(row, column)
        End Function

        Friend Function Find(ByVal row As Integer, ByVal column As Integer) As CellData
            Dim data As CellData = Nothing
            Store.TryGetValue((row, column), data)
            Return data
        End Function
    End Class

    ''' <summary>A cell or a block of cells. Setting a property sets it on every cell of the block;
    ''' reading it reads the first cell.</summary>
    Public Class Cell
        Private ReadOnly m_Cells As Cells
        Private ReadOnly m_Row, m_Column, m_Row2, m_Column2 As Integer

        Friend Sub New(ByVal cells As Cells, ByVal row As Integer, ByVal column As Integer, ByVal row2 As Integer, ByVal column2 As Integer)
            m_Cells = cells
            m_Row = row
            m_Column = column
            m_Row2 = row2
            m_Column2 = column2
        End Sub

        Private ReadOnly Property First As CellData
            Get
                Dim data As CellData = m_Cells.Find(m_Row, m_Column)
                Return If(data, New CellData)
            End Get
        End Property

        Private Sub SetAll(ByVal PI_Set As Action(Of CellData))
            For r As Integer = m_Row To m_Row2
                For c As Integer = m_Column To m_Column2
                    Dim data As CellData = m_Cells.Find(r, c)
                    If data Is Nothing Then
                        data = New CellData
                        m_Cells.Store((r, c)) = data
                    End If
                    PI_Set(data)
                Next
            Next
            If m_Cells.Sheet IsNot Nothing Then m_Cells.Sheet.CellsChanged(m_Row, m_Column, m_Row2, m_Column2)
        End Sub

        Public Property Value As Object
            Get
                Return First.Value
            End Get
            Set(ByVal value As Object)
                SetAll(Sub(d) d.Value = value)
            End Set
        End Property

        Public Property Text As String
            Get
                ' Gives the value's plain ToString with no format applied, unlike Spread, where
                ' Text is the text the cell displays.
                Return Convert.ToString(First.Value)
            End Get
            Set(ByVal value As String)
                SetAll(Sub(d) d.Value = value)
            End Set
        End Property

        Public Property Font As Font
            Get
                Return First.Font
            End Get
            Set(ByVal value As Font)
                SetAll(Sub(d) d.Font = value)
            End Set
        End Property

        Public Property StyleName As String
            Get
                Return First.StyleName
            End Get
            Set(ByVal value As String)
                SetAll(Sub(d) d.StyleName = value)
            End Set
        End Property

        ''' <summary>The alignment the cell shows: its own, else its named style's, else its column's.</summary>
        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                If m_Cells.Sheet Is Nothing Then Return First.HorizontalAlignment.GetValueOrDefault
                Return m_Cells.Sheet.HorizontalAlignmentOf(m_Row, m_Column)
            End Get
            Set(ByVal value As CellHorizontalAlignment)
                SetAll(Sub(d) d.HorizontalAlignment = value)
            End Set
        End Property

        Public Property VerticalAlignment As CellVerticalAlignment
            Get
                If m_Cells.Sheet Is Nothing Then Return First.VerticalAlignment.GetValueOrDefault
                Return m_Cells.Sheet.VerticalAlignmentOf(m_Row, m_Column)
            End Get
            Set(ByVal value As CellVerticalAlignment)
                SetAll(Sub(d) d.VerticalAlignment = value)
            End Set
        End Property
    End Class

    ''' <summary>A row or column of a sheet or header. A change is shown at once.</summary>
    Public MustInherit Class AxisItem
        Friend Owner As SheetView
        Private m_Resizable As Boolean = True

        Protected Sub Changed()
            If Owner IsNot Nothing Then Owner.LayoutChanged()
        End Sub

        Public Property Resizable As Boolean
            Get
                Return m_Resizable
            End Get
            Set(ByVal value As Boolean)
                m_Resizable = value
                Changed()
            End Set
        End Property

        Public Property VisualStyles As FarPoint.Win.VisualStyles
    End Class

    Public Class Row
        Inherits AxisItem
        ''' <summary>
        ''' Only the column header's row height reaches the grid. Heights set on data rows are held
        ''' but never shown, unlike Spread, which draws each row at its Height.
        ''' </summary>
        Private m_Height As Single = 20

        Public Property Height As Single
            Get
                Return m_Height
            End Get
            Set(ByVal value As Single)
                m_Height = value
                Changed()
            End Set
        End Property
    End Class

    Public Class Column
        Inherits AxisItem
        Private m_Label As String = ""
        Private m_Width As Single = 60
        Private m_HorizontalAlignment As CellHorizontalAlignment
        Private m_VerticalAlignment As CellVerticalAlignment

        ''' <summary>The text of the column's header</summary>
        Public Property Label As String
            Get
                Return m_Label
            End Get
            Set(ByVal value As String)
                m_Label = value
                Changed()
            End Set
        End Property

        Public Property Width As Single
            Get
                Return m_Width
            End Get
            Set(ByVal value As Single)
                m_Width = value
                Changed()
            End Set
        End Property

        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                Return m_HorizontalAlignment
            End Get
            Set(ByVal value As CellHorizontalAlignment)
                m_HorizontalAlignment = value
                Changed()
            End Set
        End Property

        Public Property VerticalAlignment As CellVerticalAlignment
            Get
                Return m_VerticalAlignment
            End Get
            Set(ByVal value As CellVerticalAlignment)
                m_VerticalAlignment = value
                Changed()
            End Set
        End Property
    End Class

    ''' <summary>Rows or columns: Get(i), Default (the settings of them all) and Count.</summary>
    Public Class AxisCollection(Of T As {AxisItem, New})
        Private ReadOnly m_Owner As SheetView
        Private ReadOnly m_Count As Func(Of Integer)
        Private ReadOnly m_Items As New Dictionary(Of Integer, T)
        Public ReadOnly Property [Default] As T

        Friend Sub New(ByVal owner As SheetView, ByVal count As Func(Of Integer))
            m_Owner = owner
            m_Count = count
            [Default] = New T With {.Owner = owner}
        End Sub

        Public Function [Get](ByVal index As Integer) As T
            If Not m_Items.ContainsKey(index) Then m_Items(index) = New T With {.Owner = m_Owner}
            Return m_Items(index)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_Count()
            End Get
        End Property
    End Class

    ''' <summary>A header, footer or filter bar of a sheet.</summary>
    Public Class SheetHeader
        Private ReadOnly m_Owner As SheetView
        Private m_Visible As Boolean = True
        ''' <summary>
        ''' Texts put in these cells are held but never shown, and the grid's column headers show
        ''' only Column.Label. In Spread, by contrast, a column header cell's text is what that
        ''' header shows.
        ''' </summary>
        Public ReadOnly Property Cells As New Cells(Nothing)
        Public ReadOnly Property Rows As AxisCollection(Of Row)
        Public ReadOnly Property Columns As AxisCollection(Of Column)
        Public ReadOnly Property DefaultStyle As New NamedStyle

        Friend Sub New(ByVal owner As SheetView, ByVal rowCount As Func(Of Integer), ByVal columnCount As Func(Of Integer))
            m_Owner = owner
            Rows = New AxisCollection(Of Row)(owner, rowCount)
            Columns = New AxisCollection(Of Column)(owner, columnCount)
        End Sub

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                m_Visible = value
                m_Owner.LayoutChanged()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A sheet: its rows, columns, cells and selection. The selection is kept by whole rows, as the
    ''' list selects rows; GetSelections returns each run of selected rows as one CellRange.
    ''' </summary>
    Public Class SheetView
        Implements ISupportInitialize

        Friend Spread As FpSpread
        Private m_RowCount As Integer
        Private m_ColumnCount As Integer
        Private m_OperationMode As OperationMode
        Private m_FrozenColumnCount As Integer
        Private ReadOnly m_Selected As New SortedSet(Of Integer)

        Public Property SheetName As String = ""
        Public Property ReferenceStyle As Model.ReferenceStyle
        Public Property ActiveSkin As SheetSkin
        Public Property VisualStyles As FarPoint.Win.VisualStyles
        Public Property Protect As Boolean
        Public Property Cells As Cells
        Public Property Rows As AxisCollection(Of Row)
        Public Property Columns As AxisCollection(Of Column)
        Public Property ColumnHeader As SheetHeader
        Public Property RowHeader As SheetHeader
        Public Property ColumnFooter As SheetHeader
        Public Property FilterBar As SheetHeader
        Public Property DefaultStyle As NamedStyle
        Public Property SheetCornerStyle As NamedStyle
        Public Property ColumnFooterSheetCornerStyle As NamedStyle
        Public Property FilterBarHeaderStyle As NamedStyle
        Friend ActiveRowIndex As Integer
        Friend ActiveColumnIndex As Integer

        Public Sub New()
            Reset()
        End Sub

        ''' <summary>Back to an empty sheet with no rows or columns.</summary>
        Public Sub Reset()
            m_RowCount = 0
            m_ColumnCount = 0
            m_OperationMode = OperationMode.Normal
            m_FrozenColumnCount = 0
            m_Selected.Clear()
            Cells = New Cells(Me)
            Rows = New AxisCollection(Of Row)(Me, Function() m_RowCount)
            Columns = New AxisCollection(Of Column)(Me, Function() m_ColumnCount)
            ColumnHeader = New SheetHeader(Me, Function() 1, Function() m_ColumnCount)
            RowHeader = New SheetHeader(Me, Function() m_RowCount, Function() 1)
            ColumnFooter = New SheetHeader(Me, Function() 1, Function() m_ColumnCount)
            FilterBar = New SheetHeader(Me, Function() 1, Function() m_ColumnCount)
            DefaultStyle = New NamedStyle
            SheetCornerStyle = New NamedStyle
            ColumnFooterSheetCornerStyle = New NamedStyle
            FilterBarHeaderStyle = New NamedStyle
            LayoutChanged()
        End Sub

        Public Property RowCount As Integer
            Get
                Return m_RowCount
            End Get
            Set(ByVal value As Integer)
                m_RowCount = value
                m_Selected.RemoveWhere(Function(r) r >= value)
                For Each key In Cells.Store.Keys.Where(Function(k) k.Item1 >= value).ToList
                    Cells.Store.Remove(key)
                Next
                LayoutChanged()
            End Set
        End Property

        Public Property ColumnCount As Integer
            Get
                Return m_ColumnCount
            End Get
            Set(ByVal value As Integer)
                m_ColumnCount = value
                LayoutChanged()
            End Set
        End Property

        Public Property OperationMode As OperationMode
            Get
                Return m_OperationMode
            End Get
            Set(ByVal value As OperationMode)
                m_OperationMode = value
                LayoutChanged()
            End Set
        End Property

        ''' <summary>The leading columns that stay in view while scrolling sideways</summary>
        Public Property FrozenColumnCount As Integer
            Get
                Return m_FrozenColumnCount
            End Get
            Set(ByVal value As Integer)
                m_FrozenColumnCount = value
                LayoutChanged()
            End Set
        End Property

        ''' <summary>
        ''' The column and columnCount arguments are ignored: the selection is kept by whole rows,
        ''' and GetSelections gives back merged runs that span every column. Spread instead keeps
        ''' each added range as given.
        ''' </summary>
        Public Sub AddSelection(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer)
            For r As Integer = Math.Max(row, 0) To Math.Min(row + rowCount, m_RowCount) - 1
                m_Selected.Add(r)
            Next
            If Spread IsNot Nothing Then Spread.PushSelection()
        End Sub

        ''' <summary>
        ''' The column arguments are ignored here too. Each row from row to row + rowCount - 1 is
        ''' deselected across all columns, unlike Spread, which removes the given block.
        ''' </summary>
        Public Sub RemoveSelection(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer)
            m_Selected.RemoveWhere(Function(r) r >= row AndAlso r < row + rowCount)
            If Spread IsNot Nothing Then Spread.PushSelection()
        End Sub

        ''' <summary>Each run of consecutive selected rows, top first.</summary>
        Public Function GetSelections() As Model.CellRange()
            Dim ranges As New List(Of Model.CellRange)
            Dim start As Integer = -1
            Dim last As Integer = -1
            For Each r As Integer In m_Selected
                If r <> last + 1 AndAlso start >= 0 Then
                    ranges.Add(New Model.CellRange(start, 0, last - start + 1, m_ColumnCount))
                    start = -1
                End If
                If start < 0 Then start = r
                last = r
            Next
            If start >= 0 Then ranges.Add(New Model.CellRange(start, 0, last - start + 1, m_ColumnCount))
            Return ranges.ToArray
        End Function

        ''' <summary>Moves the active cell; the selection stays as it is.</summary>
        Public Sub SetActiveCell(ByVal row As Integer, ByVal column As Integer)
            ActiveRowIndex = row
            ActiveColumnIndex = column
            If Spread IsNot Nothing Then Spread.PushActiveCell()
        End Sub

        Friend Function IsSelected(ByVal row As Integer) As Boolean
            Return m_Selected.Contains(row)
        End Function

        Friend Sub SetSelectedRows(ByVal rows As IEnumerable(Of Integer))
            m_Selected.Clear()
            m_Selected.UnionWith(rows)
        End Sub

        Friend Function StyleOf(ByVal row As Integer, ByVal column As Integer) As NamedStyle
            Dim data As CellData = Cells.Find(row, column)
            If data Is Nothing OrElse data.StyleName Is Nothing OrElse Spread Is Nothing OrElse
               Not Spread.NamedStyles.Contains(data.StyleName) Then Return Nothing
            Return Spread.NamedStyles(data.StyleName)
        End Function

        Friend Function HorizontalAlignmentOf(ByVal row As Integer, ByVal column As Integer) As CellHorizontalAlignment
            Dim data As CellData = Cells.Find(row, column)
            If data IsNot Nothing AndAlso data.HorizontalAlignment.HasValue Then Return data.HorizontalAlignment.Value
            Dim style As NamedStyle = StyleOf(row, column)
            If style IsNot Nothing Then Return style.HorizontalAlignment
            Return Columns.Get(column).HorizontalAlignment
        End Function

        Friend Function VerticalAlignmentOf(ByVal row As Integer, ByVal column As Integer) As CellVerticalAlignment
            Dim data As CellData = Cells.Find(row, column)
            If data IsNot Nothing AndAlso data.VerticalAlignment.HasValue Then Return data.VerticalAlignment.Value
            Dim style As NamedStyle = StyleOf(row, column)
            If style IsNot Nothing Then Return style.VerticalAlignment
            Return Columns.Get(column).VerticalAlignment
        End Function

        Friend Sub LayoutChanged()
            If Spread IsNot Nothing Then Spread.Sync()
        End Sub

        Friend Sub CellsChanged(ByVal row As Integer, ByVal column As Integer, ByVal row2 As Integer, ByVal column2 As Integer)
            If Spread IsNot Nothing Then Spread.ShowCells(Me, row, column, row2, column2)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class SheetViewCollection
        Inherits System.Collections.ObjectModel.Collection(Of SheetView)

        Friend Owner As FpSpread

        Public Sub AddRange(ByVal sheets() As SheetView)
            For Each sheet As SheetView In sheets
                Add(sheet)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As SheetView)
            MyBase.InsertItem(index, item)
            item.Spread = Owner
            Owner.Sync()
        End Sub
    End Class

    ''' <summary>
    ''' The grid control. It shows its active sheet: headers, rows, cell texts with the alignment of
    ''' their named style, frozen columns, and the sheet's row selection, which the user changes with
    ''' the mouse (Ctrl and Shift included) and the keyboard.
    ''' </summary>
    Public Class FpSpread
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_Grid As New SheetGrid
        ''' <summary>True while the sheet is written to the grid, whose selection events are then not the user's</summary>
        Private m_Pushing As Boolean

        Public ReadOnly Property Sheets As New SheetViewCollection With {.Owner = Me}
        Public ReadOnly Property NamedStyles As New NamedStyleCollection With {.Owner = Me}
        Public Property TabStripPlacement As TabStripPlacement

        Public Sub New()
            m_Grid.Owner = Me
            m_Grid.Dock = DockStyle.Fill
            ' Every cell is read-only here, whatever the sheet's Protect and a style's Locked say.
            ' In Spread, a cell can be edited unless the sheet is protected and the cell is
            ' locked.
            m_Grid.ReadOnly = True
            m_Grid.AllowUserToAddRows = False
            m_Grid.AllowUserToDeleteRows = False
            ' Rows are always selected whole, so a click in Normal mode selects a row here, unlike
            ' Spread, where Normal mode selects cells.
            m_Grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            m_Grid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            Controls.Add(m_Grid)
        End Sub

        Public ReadOnly Property ActiveSheet As SheetView
            Get
                ' Always the first sheet, unlike Spread, where ActiveSheet follows
                ' ActiveSheetIndex and can be set.
                Return If(Sheets.Count = 0, Nothing, Sheets(0))
            End Get
        End Property

        ''' <summary>Colour of the selected rows</summary>
        Public Property SelectionBackColor As Color
            Get
                Return m_Grid.DefaultCellStyle.SelectionBackColor
            End Get
            Set(ByVal value As Color)
                m_Grid.DefaultCellStyle.SelectionBackColor = value
            End Set
        End Property

        ''' <summary>True: Tab and Shift+Tab leave the grid for the next control instead of moving through its cells</summary>
        Public Property StandardTab As Boolean
            Get
                Return m_Grid.StandardTab
            End Get
            Set(ByVal value As Boolean)
                m_Grid.StandardTab = value
            End Set
        End Property

        ''' <summary>Scrolls the active cell into view, at the top or left edge where asked.</summary>
        Public Sub ShowActiveCell(ByVal vertical As VerticalPosition, ByVal horizontal As HorizontalPosition)
            Dim sheet As SheetView = ActiveSheet
            If sheet Is Nothing OrElse sheet.ActiveRowIndex >= m_Grid.RowCount OrElse sheet.ActiveColumnIndex >= m_Grid.ColumnCount Then Exit Sub
            ' Only Top and Left move the view here; Center, Bottom and Nearest leave it as it is.
            ' Spread scrolls the cell to those positions too.
            If vertical = VerticalPosition.Top Then m_Grid.FirstDisplayedScrollingRowIndex = sheet.ActiveRowIndex
            If horizontal = HorizontalPosition.Left Then
                If sheet.ActiveColumnIndex < sheet.FrozenColumnCount Then
                    m_Grid.HorizontalScrollingOffset = 0
                Else
                    m_Grid.FirstDisplayedScrollingColumnIndex = sheet.ActiveColumnIndex
                End If
            End If
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            m_Grid.Focus()
        End Sub

        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            m_Grid.BackgroundColor = BackColor
        End Sub

        ''' <summary>Writes the whole active sheet to the grid.</summary>
        Friend Sub Sync()
            Dim sheet As SheetView = ActiveSheet
            If sheet Is Nothing Then Exit Sub
            m_Pushing = True
            Try
                With m_Grid
                    .MultiSelect = (sheet.OperationMode = OperationMode.ExtendedSelect)
                    ' Only the Default row and column settings decide resizing. Resizable set on a
                    ' single row or column is held but has no effect here, unlike Spread, which
                    ' honours it per row and column.
                    .AllowUserToResizeColumns = sheet.Columns.Default.Resizable
                    .AllowUserToResizeRows = sheet.Rows.Default.Resizable
                    .ColumnHeadersVisible = sheet.ColumnHeader.Visible
                    .ColumnHeadersHeight = Math.Max(4, CInt(sheet.ColumnHeader.Rows.Get(0).Height))
                    .RowHeadersVisible = sheet.RowHeader.Visible
                    .RowHeadersWidth = Math.Max(4, CInt(sheet.RowHeader.Columns.Get(0).Width))
                    .RowHeadersWidthSizeMode = If(sheet.RowHeader.Columns.Default.Resizable,
                        DataGridViewRowHeadersWidthSizeMode.EnableResizing, DataGridViewRowHeadersWidthSizeMode.DisableResizing)
                    If sheet.ColumnCount = 0 Then .RowCount = 0
                    .ColumnCount = sheet.ColumnCount
                    For c As Integer = 0 To sheet.ColumnCount - 1
                        Dim column As Column = sheet.Columns.Get(c)
                        .Columns(c).HeaderText = column.Label
                        .Columns(c).Width = Math.Max(2, CInt(column.Width))
                        .Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
                        .Columns(c).Frozen = (c < sheet.FrozenColumnCount)
                    Next
                    If sheet.ColumnCount > 0 Then .RowCount = sheet.RowCount
                End With
            Finally
                m_Pushing = False
            End Try
            ShowCells(sheet, 0, 0, sheet.RowCount - 1, sheet.ColumnCount - 1)
            PushSelection()
        End Sub

        ''' <summary>Writes the texts and styles of a block of cells to the grid.</summary>
        Friend Sub ShowCells(ByVal sheet As SheetView, ByVal row As Integer, ByVal column As Integer, ByVal row2 As Integer, ByVal column2 As Integer)
            If sheet IsNot ActiveSheet Then Exit Sub
            For r As Integer = Math.Max(row, 0) To Math.Min(row2, m_Grid.RowCount - 1)
                For c As Integer = Math.Max(column, 0) To Math.Min(column2, m_Grid.ColumnCount - 1)
                    Dim cell As DataGridViewCell = m_Grid.Rows(r).Cells(c)
                    Dim data As CellData = If(sheet.Cells.Find(r, c), New CellData)
                    Dim style As NamedStyle = sheet.StyleOf(r, c)
                    ' Only the value, the alignment, the cell's own font and the style's
                    ' NumberFormat reach the grid. A named style's colours, font and Locked are
                    ' held but not shown, unlike Spread, which draws a cell with its style's
                    ' colours and font.
                    cell.Value = data.Value
                    cell.Style.Alignment = ToGridAlignment(sheet.HorizontalAlignmentOf(r, c), sheet.VerticalAlignmentOf(r, c))
                    cell.Style.Font = data.Font
                    cell.Style.Format = If(style Is Nothing, "", style.NumberFormat)
                Next
            Next
        End Sub

        Private Shared Function ToGridAlignment(ByVal horizontal As CellHorizontalAlignment, ByVal vertical As CellVerticalAlignment) As DataGridViewContentAlignment
            Dim h As Integer = If(horizontal = CellHorizontalAlignment.Center, 2, If(horizontal = CellHorizontalAlignment.Right, 4, 1))
            Dim v As Integer = If(vertical = CellVerticalAlignment.Top, 1, If(vertical = CellVerticalAlignment.Bottom, 256, 16))
            Return CType(h * v, DataGridViewContentAlignment)
        End Function

        ''' <summary>Shows the sheet's selection in the grid.</summary>
        Friend Sub PushSelection()
            Dim sheet As SheetView = ActiveSheet
            If sheet Is Nothing OrElse m_Pushing Then Exit Sub
            m_Pushing = True
            Try
                For Each gridRow As DataGridViewRow In m_Grid.Rows
                    If gridRow.Selected <> sheet.IsSelected(gridRow.Index) Then gridRow.Selected = sheet.IsSelected(gridRow.Index)
                Next
            Finally
                m_Pushing = False
            End Try
        End Sub

        Friend Sub PushActiveCell()
            Dim sheet As SheetView = ActiveSheet
            If sheet.ActiveRowIndex >= m_Grid.RowCount OrElse sheet.ActiveColumnIndex >= m_Grid.ColumnCount Then Exit Sub
            m_Pushing = True
            Try
                m_Grid.CurrentCell = m_Grid.Rows(sheet.ActiveRowIndex).Cells(sheet.ActiveColumnIndex)
            Finally
                m_Pushing = False
            End Try
            PushSelection()
        End Sub

        ''' <summary>Takes the rows the user selected in the grid into the sheet.</summary>
        Friend Sub PullSelection()
            If ActiveSheet Is Nothing Then Exit Sub
            ActiveSheet.SetSelectedRows(From gridRow As DataGridViewRow In m_Grid.SelectedRows Select gridRow.Index)
        End Sub

        ''' <summary>
        ''' The grid. Selection changes made by the user's mouse and keys go to the sheet; any other
        ''' change of the grid's own (a new current cell, the form being shown) is put back to the sheet's.
        ''' </summary>
        Private Class SheetGrid
            Inherits DataGridView

            Friend Owner As FpSpread
            Private m_User As Boolean

            Private Sub AsUser(ByVal PI_Action As Action)
                m_User = True
                Try
                    PI_Action()
                Finally
                    m_User = False
                End Try
                Owner.PullSelection()
            End Sub

            Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
                AsUser(Sub() MyBase.OnMouseDown(e))
            End Sub

            Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
                If e.Button = MouseButtons.None Then
                    MyBase.OnMouseMove(e)
                Else
                    AsUser(Sub() MyBase.OnMouseMove(e))
                End If
            End Sub

            Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
                AsUser(Sub() MyBase.OnKeyDown(e))
            End Sub

            Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
                Dim blnRet As Boolean
                AsUser(Sub() blnRet = MyBase.ProcessDialogKey(keyData))
                Return blnRet
            End Function

            Protected Overrides Sub OnSelectionChanged(ByVal e As EventArgs)
                MyBase.OnSelectionChanged(e)
                If Not m_User AndAlso Owner IsNot Nothing Then Owner.PushSelection()
            End Sub

            Protected Overrides Sub Dispose(ByVal disposing As Boolean)
                ' The grid clears its selection as it goes; the sheet's is no longer put back
                Owner = Nothing
                MyBase.Dispose(disposing)
            End Sub
        End Class

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
