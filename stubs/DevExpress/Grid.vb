' Stands in for the DevExpress WinForms controls (DevExpress.XtraGrid): a small replacement written
' on System.Windows.Forms (a DataGridView) with only what VelriVan uses.

Imports System.ComponentModel
Imports System.Data
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace DevExpress.XtraGrid

    ''' <summary>Hosts a DataGridView; its MainView (a GridView) shows DataSource (a DataTable) in it.</summary>
    Public Class GridControl
        Inherits Control
        Implements ISupportInitialize

        Public Const InvalidRowHandle As Integer = Integer.MinValue

        Private _mainView As BaseView
        Private _dataSource As Object

        Friend ReadOnly Grid As New DataGridView With {
            .Dock = DockStyle.Fill, .VirtualMode = True, .ReadOnly = True, .MultiSelect = False,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False,
            .AllowUserToOrderColumns = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .BackgroundColor = SystemColors.Window, .StandardTab = True}

        Public ReadOnly Property RepositoryItems As New List(Of RepositoryItem)
        Public ReadOnly Property ViewCollection As New List(Of BaseView)

        Public Sub New()
            Controls.Add(Grid)
        End Sub

        Public Property MainView As BaseView
            Get
                Return _mainView
            End Get
            Set(value As BaseView)
                _mainView = value
                ' Assigning a view does not bind it to a DataSource set earlier; only the
                ' DataSource setter calls Bind, unlike DevExpress, where the main view shows the
                ' grid's data whenever it is assigned.
                If value IsNot Nothing Then value.GridControl = Me
            End Set
        End Property

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                _mainView?.Bind(value)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property AllowFocus As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property ShowCaption As Boolean = True
    End Class

    ''' <summary>A grid column: shown when Visible, in VisibleIndex order; its cells follow ColumnEdit.</summary>
    Public Class GridColumn
        Public Property Name As String
        Public Property Caption As String
        Public Property FieldName As String
        Public Property Visible As Boolean
        Public Property VisibleIndex As Integer = -1
        Public Property Width As Integer = 75
        Public Property MinWidth As Integer = 20
        Public Property MaxWidth As Integer
        Public Property ColumnEdit As RepositoryItem
        Public ReadOnly Property OptionsColumn As New OptionsColumn
        Public ReadOnly Property AppearanceCell As New AppearanceObject
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    Public Enum ShowFilterPanelMode
        [Default]
        ShowAlways
        Never
    End Enum

    Public Class FocusedRowChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property PrevFocusedRowHandle As Integer
        Public ReadOnly Property FocusedRowHandle As Integer

        Public Sub New(prevFocusedRowHandle As Integer, focusedRowHandle As Integer)
            Me.PrevFocusedRowHandle = prevFocusedRowHandle
            Me.FocusedRowHandle = focusedRowHandle
        End Sub
    End Class

    Public Class FocusedRowObjectChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        ''' <summary>The focused row's DataRowView, or Nothing.</summary>
        Public ReadOnly Property Row As Object

        Public Sub New(rowHandle As Integer, row As Object)
            Me.RowHandle = rowHandle
            Me.Row = row
        End Sub
    End Class

    Public Class CellValueChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value As Object

        Public Sub New(rowHandle As Integer, column As GridColumn, value As Object)
            Me.RowHandle = rowHandle
            Me.Column = column
            Me.Value = value
        End Sub
    End Class

    Public Class RowCellCustomDrawEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property CellValue As Object
        ''' <summary>The cell is drawn with its ForeColor, BackColor and Font after the handlers ran.</summary>
        Public ReadOnly Property Appearance As AppearanceObject

        Public Sub New(rowHandle As Integer, column As GridColumn, cellValue As Object, appearance As AppearanceObject)
            Me.RowHandle = rowHandle
            Me.Column = column
            Me.CellValue = cellValue
            Me.Appearance = appearance
        End Sub
    End Class

    Public Delegate Sub FocusedRowChangedEventHandler(sender As Object, e As FocusedRowChangedEventArgs)
    Public Delegate Sub FocusedRowObjectChangedEventHandler(sender As Object, e As FocusedRowObjectChangedEventArgs)
    Public Delegate Sub CellValueChangedEventHandler(sender As Object, e As CellValueChangedEventArgs)
    Public Delegate Sub RowCellCustomDrawEventHandler(sender As Object, e As RowCellCustomDrawEventArgs)

    Public MustInherit Class BaseView
        Inherits Component
        Implements ISupportInitialize

        Private _gridControl As GridControl

        Public Property Name As String

        Public Property GridControl As GridControl
            Get
                Return _gridControl
            End Get
            Set(value As GridControl)
                If value Is _gridControl Then Return
                _gridControl = value
                If value IsNot Nothing Then Attach(value.Grid)
            End Set
        End Property

        Protected MustOverride Sub Attach(grid As DataGridView)
        Friend MustOverride Sub Bind(dataSource As Object)

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Enum DrawFocusRectStyle
        None
        RowFocus
        RowFullFocus
    End Enum

    Public Enum GridMultiSelectMode
        RowSelect
        CheckBoxRowSelect
    End Enum

    Public Class GridOptionsBehavior
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class GridOptionsCustomization
        Public Property AllowColumnMoving As Boolean = True
        Public Property AllowColumnResizing As Boolean = True
        Public Property AllowFilter As Boolean = True
        Public Property AllowGroup As Boolean = True
        Public Property AllowQuickHideColumns As Boolean = True
        Public Property AllowSort As Boolean = True
    End Class

    Public Class GridOptionsFilter
        Public Property AllowColumnMRUFilterList As Boolean = True
        Public Property AllowFilterEditor As Boolean = True
        Public Property AllowFilterIncrementalSearch As Boolean = True
        Public Property AllowMRUFilterList As Boolean = True
        Public Property AllowMultiSelectInCheckedFilterPopup As Boolean = True
    End Class

    Public Class GridOptionsFind
        Public Property AllowFindPanel As Boolean = True
    End Class

    Public Class GridOptionsMenu
        Public Property EnableColumnMenu As Boolean = True
        Public Property EnableFooterMenu As Boolean = True
        Public Property EnableGroupPanelMenu As Boolean = True
    End Class

    Public Class GridOptionsSelection
        Public Property CheckBoxSelectorColumnWidth As Integer
        Public Property EnableAppearanceFocusedCell As Boolean = True
        ''' <summary>False: the focused row is drawn like the others.</summary>
        Public Property EnableAppearanceFocusedRow As Boolean = True
        Public Property EnableAppearanceHideSelection As Boolean = True
        Public Property MultiSelectMode As GridMultiSelectMode
        Public Property ShowCheckBoxSelectorInColumnHeader As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowCheckBoxSelectorInGroupRow As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowCheckBoxSelectorInPrintExport As DefaultBoolean = DefaultBoolean.Default
    End Class

    Public Class GridOptionsView
        ''' <summary>True: the columns stretch (in proportion to Width) to fill the grid.</summary>
        Public Property ColumnAutoWidth As Boolean = True
        Public Property ShowDetailButtons As Boolean = True
        Public Property ShowFilterPanelMode As ShowFilterPanelMode
        Public Property ShowGroupExpandCollapseButtons As Boolean = True
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowHorizontalLines As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowIndicator As Boolean = True
        Public Property ShowVerticalLines As DefaultBoolean = DefaultBoolean.Default
    End Class

    Public Class CustomRowCellEditEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property CellValue As Object
        ''' <summary>The editor that shows this cell; starts as the column's ColumnEdit.</summary>
        Public Property RepositoryItem As RepositoryItem

        Public Sub New(rowHandle As Integer, column As GridColumn, cellValue As Object, repositoryItem As RepositoryItem)
            Me.RowHandle = rowHandle
            Me.Column = column
            Me.CellValue = cellValue
            Me.RepositoryItem = repositoryItem
        End Sub
    End Class

    Public Delegate Sub CustomRowCellEditEventHandler(sender As Object, e As CustomRowCellEditEventArgs)

    ''' <summary>
    ''' Shows the rows of a DataTable (through a DataView filtered by ActiveFilterString) in the
    ''' GridControl's DataGridView, drawing every cell itself. A row handle is the row's position in
    ''' that view. The view keeps its own focused row: the first row when data arrives, none when
    ''' there are no rows, the clicked row on a click.
    ''' </summary>
    Public Class GridView
        Inherits BaseView

        Private Const NoRow As Integer = XtraGrid.GridControl.InvalidRowHandle
        Private _grid As DataGridView
        Private _view As DataView
        Private _rowCount As Integer
        Private _focusedRowHandle As Integer = NoRow
        Private _focusedRow As DataRow
        Private _activeFilterString As String = ""

        Public ReadOnly Property Columns As New List(Of GridColumn)
        Public Property FocusRectStyle As DrawFocusRectStyle
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization
        Public ReadOnly Property OptionsFilter As New GridOptionsFilter
        Public ReadOnly Property OptionsFind As New GridOptionsFind
        Public ReadOnly Property OptionsMenu As New GridOptionsMenu
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection
        Public ReadOnly Property OptionsView As New GridOptionsView

        Public Event FocusedRowChanged As FocusedRowChangedEventHandler
        Public Event FocusedRowObjectChanged As FocusedRowObjectChangedEventHandler
        ''' <summary>A user changes an editable cell (a check box); raised before the value is posted to the row.</summary>
        Public Event CellValueChanging As CellValueChangedEventHandler
        ''' <summary>Raised for each cell drawn; a handler may pick another editor for the cell.</summary>
        Public Event CustomRowCellEdit As CustomRowCellEditEventHandler
        ''' <summary>Raised for each cell drawn; a handler may change its Appearance.</summary>
        Public Event CustomDrawCell As RowCellCustomDrawEventHandler

        Protected Overrides Sub Attach(grid As DataGridView)
            _grid = grid
            AddHandler grid.CellPainting, AddressOf OnCellPainting
            AddHandler grid.CellMouseDown, AddressOf OnCellMouseDown
            AddHandler grid.CellMouseClick, AddressOf OnCellMouseClick
            AddHandler grid.KeyDown, AddressOf OnKeyDown
            LayoutColumns()
        End Sub

        Public Overrides Sub EndInit()
            LayoutColumns()
        End Sub

#Region " Data and focus "

        Friend Overrides Sub Bind(dataSource As Object)
            If _view IsNot Nothing Then
                RemoveHandler _view.ListChanged, AddressOf OnListChanged
                _view.Dispose()
            End If
            ' Only a DataTable or a DataView (through its Table) gives rows here; any other
            ' source, such as a list of objects, leaves the view empty, unlike DevExpress, which
            ' binds other list sources too.
            Dim table = If(TryCast(dataSource, DataTable), TryCast(dataSource, DataView)?.Table)
            _view = If(table Is Nothing, Nothing, New DataView(table) With {.RowFilter = _activeFilterString})
            If _view IsNot Nothing Then AddHandler _view.ListChanged, AddressOf OnListChanged
            LayoutColumns()
            SyncRows(True)
        End Sub

        ''' <summary>A DataView row filter, e.g. "Mostra=TRUE AND NaoAdicionavel&lt;&gt;TRUE".</summary>
        Public Property ActiveFilterString As String
            Get
                Return _activeFilterString
            End Get
            Set(value As String)
                _activeFilterString = If(value, "")
                ' The string goes straight to DataView.RowFilter, so it must use ADO.NET filter
                ' expression syntax, not the DevExpress criteria language that the real
                ' ActiveFilterString takes.
                If _view IsNot Nothing Then _view.RowFilter = _activeFilterString
            End Set
        End Property

        Private Sub OnListChanged(sender As Object, e As ListChangedEventArgs)
            If sender IsNot _view Then Return
            If _grid IsNot Nothing AndAlso _grid.InvokeRequired Then
                _grid.BeginInvoke(New Action(Sub() OnListChanged(sender, e)))
            ElseIf e.ListChangedType = ListChangedType.ItemChanged Then
                _grid?.Invalidate()
            Else
                SyncRows()
            End If
        End Sub

        ''' <summary>
        ''' Matches the grid's rows to the view and keeps the focus valid: the first row when the
        ''' data is (re)bound or rows arrive in an empty view, none without rows.
        ''' </summary>
        Private Sub SyncRows(Optional rebound As Boolean = False)
            Dim count = If(_view Is Nothing, 0, _view.Count)
            Dim wasEmpty = _rowCount = 0
            _rowCount = count
            If _grid IsNot Nothing Then
                If _grid.ColumnCount > 0 AndAlso _grid.RowCount <> count Then _grid.RowCount = count
                _grid.Invalidate()
            End If
            Dim handle = _focusedRowHandle
            If count = 0 Then
                handle = NoRow
            ElseIf rebound OrElse (handle = NoRow AndAlso wasEmpty) Then
                handle = 0
            ElseIf handle >= count Then
                handle = count - 1
            End If
            FocusRow(handle)
        End Sub

        Private Sub FocusRow(handle As Integer)
            If handle < 0 OrElse handle >= _rowCount Then handle = NoRow
            Dim row = GetDataRow(handle)
            If handle = _focusedRowHandle AndAlso row Is _focusedRow Then Return
            Dim previous = _focusedRowHandle
            _focusedRowHandle = handle
            _focusedRow = row
            If _grid IsNot Nothing Then
                _grid.Invalidate()
                Dim shown = _grid.DisplayedRowCount(False)
                Dim first = _grid.FirstDisplayedScrollingRowIndex
                If row IsNot Nothing AndAlso shown > 0 AndAlso first >= 0 AndAlso (handle < first OrElse handle >= first + shown) Then
                    _grid.FirstDisplayedScrollingRowIndex = If(handle < first, handle, handle - shown + 1)
                End If
            End If
            RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(previous, handle))
            RaiseEvent FocusedRowObjectChanged(Me, New FocusedRowObjectChangedEventArgs(handle, If(row Is Nothing, Nothing, _view(handle))))
        End Sub

        ''' <summary>The focused row's handle, or GridControl.InvalidRowHandle.</summary>
        Public Property FocusedRowHandle As Integer
            Get
                Return _focusedRowHandle
            End Get
            Set(value As Integer)
                FocusRow(value)
            End Set
        End Property

        ''' <summary>Redraws the rows from the data, keeping the focus.</summary>
        Public Sub RefreshData()
            SyncRows()
        End Sub

        Private Function GetDataRow(rowHandle As Integer) As DataRow
            If _view Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= _view.Count Then Return Nothing
            Return _view(rowHandle).Row
        End Function

        Public Function GetFocusedDataRow() As DataRow
            Return GetDataRow(_focusedRowHandle)
        End Function

        ''' <summary>The field's value in the row (DBNull when empty), Nothing for no row or no such field.</summary>
        Public Function GetRowCellValue(rowHandle As Integer, fieldName As String) As Object
            Dim row = GetDataRow(rowHandle)
            If row Is Nothing OrElse String.IsNullOrEmpty(fieldName) OrElse Not row.Table.Columns.Contains(fieldName) Then Return Nothing
            Return row(fieldName)
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, column As GridColumn) As Object
            Return GetRowCellValue(rowHandle, column?.FieldName)
        End Function

        Public Function GetFocusedRowCellValue(column As GridColumn) As Object
            Return GetRowCellValue(_focusedRowHandle, column)
        End Function

#End Region

#Region " Drawing and input "

        ''' <summary>Builds the DataGridView's columns from the visible GridColumns.</summary>
        Private Sub LayoutColumns()
            If _grid Is Nothing Then Return
            _grid.Columns.Clear()
            ' Of OptionsView, only ShowIndicator, ColumnAutoWidth and the line options take
            ' effect; no group panel is drawn even though ShowGroupPanel defaults to True, unlike
            ' DevExpress, which shows one by default.
            _grid.RowHeadersVisible = OptionsView.ShowIndicator
            _grid.AllowUserToResizeColumns = OptionsCustomization.AllowColumnResizing
            ' Visible and VisibleIndex are independent here, so a column with Visible True and
            ' VisibleIndex -1 is still shown, sorted first; in DevExpress the two are linked, and
            ' an index of -1 hides the column.
            For Each column In Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex)
                Dim fixedWidth = column.MaxWidth > 0 AndAlso column.MaxWidth <= column.MinWidth
                ' Columns are never sortable here, whatever OptionsCustomization.AllowSort says,
                ' unlike DevExpress, where clicking a header sorts by that column when AllowSort
                ' is True.
                _grid.Columns.Add(New DataGridViewTextBoxColumn With {
                    .Tag = column, .HeaderText = If(column.OptionsColumn.ShowCaption, column.Caption, ""),
                    .Width = column.Width, .MinimumWidth = Math.Max(2, column.MinWidth), .FillWeight = Math.Max(1, column.Width),
                    .SortMode = DataGridViewColumnSortMode.NotSortable,
                    .AutoSizeMode = If(OptionsView.ColumnAutoWidth AndAlso Not fixedWidth, DataGridViewAutoSizeColumnMode.Fill, DataGridViewAutoSizeColumnMode.None)})
            Next
            If _grid.ColumnCount > 0 Then _grid.RowCount = _rowCount
        End Sub

        ''' <summary>The editor for a cell: the column's ColumnEdit unless a CustomRowCellEdit handler picks another.</summary>
        Private Function GetCellEditor(rowHandle As Integer, column As GridColumn, value As Object) As RepositoryItem
            Dim e As New CustomRowCellEditEventArgs(rowHandle, column, value, column.ColumnEdit)
            RaiseEvent CustomRowCellEdit(Me, e)
            Return e.RepositoryItem
        End Function

        Private Shared Function IsChecked(value As Object) As Boolean
            Return value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso CBool(value)
        End Function

        Private Sub OnCellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim column = CType(_grid.Columns(e.ColumnIndex).Tag, GridColumn)
            Dim value = GetRowCellValue(e.RowIndex, column)
            Dim editor = GetCellEditor(e.RowIndex, column, value)
            Dim focused = e.RowIndex = _focusedRowHandle AndAlso OptionsSelection.EnableAppearanceFocusedRow
            Dim look As New AppearanceObject With {
                .BackColor = If(focused, SystemColors.Highlight, SystemColors.Window),
                .ForeColor = If(focused, SystemColors.HighlightText, SystemColors.WindowText), .Font = _grid.Font}
            If column.AppearanceCell.Options.UseTextOptions Then look.TextOptions.HAlignment = column.AppearanceCell.TextOptions.HAlignment
            RaiseEvent CustomDrawCell(Me, New RowCellCustomDrawEventArgs(e.RowIndex, column, value, look))

            Dim g = e.Graphics, r = e.CellBounds
            Using back As New SolidBrush(look.BackColor)
                g.FillRectangle(back, r)
            End Using
            If OptionsView.ShowHorizontalLines <> DefaultBoolean.False Then g.DrawLine(SystemPens.ControlLight, r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1)
            If OptionsView.ShowVerticalLines <> DefaultBoolean.False Then g.DrawLine(SystemPens.ControlLight, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1)
            Dim inner = Rectangle.Inflate(r, -2, -2)
            If TypeOf editor Is RepositoryItemPictureEdit Then
                Dim image = TryCast(value, Image)
                If image IsNot Nothing Then g.DrawImage(image, Place(Squeeze(image.Size, inner.Size), inner, ContentAlignment.MiddleCenter))
            ElseIf TypeOf editor Is RepositoryItemCheckEdit Then
                ControlPaint.DrawCheckBox(g, Place(New Size(13, 13), r, ContentAlignment.MiddleCenter), If(IsChecked(value), ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
            ElseIf TypeOf editor Is RepositoryItemButtonEdit Then
                Dim buttons = CType(editor, RepositoryItemButtonEdit).Buttons
                If buttons.Count > 0 Then
                    ControlPaint.DrawButton(g, inner, If(buttons(0).Enabled, ButtonState.Normal, ButtonState.Inactive))
                    TextRenderer.DrawText(g, buttons(0).DisplayText, look.Font, inner, If(buttons(0).Enabled, SystemColors.ControlText, SystemColors.GrayText),
                                          TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
                End If
            Else
                Dim align = look.TextOptions.HAlignment
                TextRenderer.DrawText(g, Convert.ToString(value), If(look.Font, _grid.Font), Rectangle.Inflate(r, -3, 0), look.ForeColor,
                                      TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or
                                      If(align = HorzAlignment.Center, TextFormatFlags.HorizontalCenter, If(align = HorzAlignment.Far, TextFormatFlags.Right, TextFormatFlags.Left)))
            End If
            e.Handled = True
        End Sub

        Private Sub OnCellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs)
            If e.RowIndex >= 0 Then FocusRow(e.RowIndex)
        End Sub

        ''' <summary>A click on a button cell raises the editor's ButtonClick; on a check box cell it toggles the value.</summary>
        Private Sub OnCellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.Button <> MouseButtons.Left Then Return
            Dim column = CType(_grid.Columns(e.ColumnIndex).Tag, GridColumn)
            If Not (OptionsBehavior.Editable AndAlso column.OptionsColumn.AllowEdit) Then Return
            Dim row = GetDataRow(e.RowIndex)
            Dim value = GetRowCellValue(e.RowIndex, column)
            Dim editor = GetCellEditor(e.RowIndex, column, value)
            If TypeOf editor Is RepositoryItemButtonEdit Then
                Dim buttonEdit = CType(editor, RepositoryItemButtonEdit)
                If buttonEdit.Buttons.Count > 0 AndAlso buttonEdit.Buttons(0).Enabled Then
                    buttonEdit.RaiseButtonClick(buttonEdit, New ButtonPressedEventArgs(buttonEdit.Buttons(0)))
                End If
            ElseIf TypeOf editor Is RepositoryItemCheckEdit AndAlso row IsNot Nothing AndAlso
                   Not (OptionsBehavior.ReadOnly OrElse column.OptionsColumn.ReadOnly) Then
                Dim newValue = Not IsChecked(value)
                RaiseEvent CellValueChanging(Me, New CellValueChangedEventArgs(e.RowIndex, column, newValue))
                row(column.FieldName) = newValue
            End If
        End Sub

        Private Sub OnKeyDown(sender As Object, e As KeyEventArgs)
            ' Only Up and Down move the focus; Page Up, Page Down, Home and End do not move the
            ' view's own focused row here, unlike DevExpress, which handles those keys as well.
            If e.KeyCode <> Keys.Up AndAlso e.KeyCode <> Keys.Down Then Return
            e.Handled = True
            Dim target = If(_focusedRowHandle < 0, -1, _focusedRowHandle) + If(e.KeyCode = Keys.Up, -1, 1)
            If target >= 0 AndAlso target < _rowCount Then FocusRow(target)
        End Sub

#End Region

    End Class

End Namespace
