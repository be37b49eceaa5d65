' Stand-in for DevExpress.XtraGrid (commercial suite, not available here): a grid control that
' shows its BindingSource's rows in a DataGridView, with a GridView component describing the
' columns, sorting by the group columns, format rules and cell change events.
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace DevExpress.XtraGrid.Columns
    Public Class OptionsColumn
        Private ReadOnly _col As GridColumn
        Private _ro As Boolean, _edit As Boolean = True
        Friend Sub New(col As GridColumn)
            _col = col
        End Sub
        Public Property [ReadOnly] As Boolean
            Get
                Return _ro
            End Get
            Set(value As Boolean)
                _ro = value : _col.Sync()
            End Set
        End Property
        Public Property AllowEdit As Boolean
            Get
                Return _edit
            End Get
            Set(value As Boolean)
                _edit = value : _col.Sync()
            End Set
        End Property
    End Class

    Public Class GridColumn
        Private _caption As String = "", _visible As Boolean, _index As Integer = -1
        Friend View As GridView
        Friend Cell As DataGridViewColumn
        Public Property FieldName As String = ""
        Public Property Name As String
        Public Property ColumnEdit As XtraEditors.Repository.RepositoryItem
        Public ReadOnly Property OptionsColumn As OptionsColumn
        Public Sub New()
            OptionsColumn = New OptionsColumn(Me)
        End Sub
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value : Sync()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value : Relayout()
            End Set
        End Property
        Public Property VisibleIndex As Integer
            Get
                Return _index
            End Get
            Set(value As Integer)
                _index = value : Relayout()
            End Set
        End Property
        Private Sub Relayout()
            If View IsNot Nothing AndAlso View.GridControl IsNot Nothing Then View.GridControl.Rebuild()
        End Sub
        ''' <summary>Copies caption and editability to the shown column.</summary>
        Friend Sub Sync()
            If Cell Is Nothing Then Return
            Cell.HeaderText = If(String.IsNullOrEmpty(_caption), FieldName, _caption)
            ' ReadOnly and AllowEdit = False both make the shown column read-only here. In
            ' DevExpress, a ReadOnly column still opens its editor but refuses changes, while
            ' AllowEdit = False opens no editor at all.
            Cell.ReadOnly = OptionsColumn.ReadOnly OrElse Not OptionsColumn.AllowEdit
        End Sub
    End Class

    Public Class GridColumnSortInfo
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property SortOrder As Data.ColumnSortOrder
        Public Sub New(column As GridColumn, sortOrder As Data.ColumnSortOrder)
            Me.Column = column : Me.SortOrder = sortOrder
        End Sub
    End Class

    Public Class GridColumnCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridColumn)
        Private ReadOnly _view As GridView
        Friend Sub New(view As GridView)
            _view = view
        End Sub
        Public Sub AddRange(columns As GridColumn())
            For Each c In columns
                Items.Add(c) : c.View = _view
            Next
            _view.Changed()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid
    ''' <summary>Highlights the cells of Column that match Rule (a FormatConditionRuleValue).</summary>
    Public Class GridFormatRule
        Public Property Column As GridColumn
        Public Property Name As String
        Public Property Rule As Object
    End Class

    Public Class NavigatorButton
        Public Property Visible As Boolean = True
    End Class

    Public Class NavigatorButtons
        Public ReadOnly Property Append As New NavigatorButton
        Public ReadOnly Property CancelEdit As New NavigatorButton
        Public ReadOnly Property Edit As New NavigatorButton
        Public ReadOnly Property EndEdit As New NavigatorButton
        Public ReadOnly Property Remove As New NavigatorButton
    End Class

    Public Class EmbeddedNavigator
        Public ReadOnly Property Buttons As New NavigatorButtons
    End Class

    ''' <summary>A grid control: a DataGridView bound to DataSource with the columns of MainView.
    ''' Row handle = row index in the view.</summary>
    Public Class GridControl
        Inherits Control
        Implements ISupportInitialize
        Private _source As Object, _view As GridView, _init As Integer, _bs As BindingSource, _quiet As Integer
        ''' <summary>The DataGridView that shows and edits the rows (public for tests).</summary>
        Public ReadOnly Property DataGridView As New DataGridView With {.Dock = DockStyle.Fill,
            .AutoGenerateColumns = False, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .RowHeadersWidth = 24, .BackgroundColor = SystemColors.Window, .SelectionMode = DataGridViewSelectionMode.CellSelect, .MultiSelect = False,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells}
        Public ReadOnly Property ViewCollection As New XtraEditors.Controls.ItemList(Of BaseView)
        Public ReadOnly Property RepositoryItems As New XtraEditors.Controls.ItemList(Of XtraEditors.Repository.RepositoryItem)
        Public ReadOnly Property EmbeddedNavigator As New EmbeddedNavigator
        ''' <summary>
        ''' Stored only: no navigator bar is ever drawn, and the EmbeddedNavigator button flags
        ''' change nothing, whereas DevExpress shows the navigator under the grid when this is True.
        ''' </summary>
        Public Property UseEmbeddedNavigator As Boolean
        Public Property MenuManager As Object

        Public Sub New()
            Controls.Add(DataGridView)
            AddHandler DataGridView.CellValueChanged, AddressOf OnCellValueChanged
            AddHandler DataGridView.CurrentCellDirtyStateChanged, AddressOf OnDirty
            AddHandler DataGridView.CellFormatting, AddressOf OnFormatting
            AddHandler DataGridView.CellParsing, AddressOf OnParsing
            AddHandler DataGridView.DataError, Sub(s, e) e.ThrowException = False
        End Sub

        Public Property DataSource As Object
            Get
                Return _source
            End Get
            Set(value As Object)
                _source = value : Rebuild()
            End Set
        End Property

        Public Property MainView As BaseView
            Get
                Return _view
            End Get
            Set(value As BaseView)
                ' Only a GridView is taken. Any other view kind leaves the grid with no view and
                ' no rows shown, whereas DevExpress grids also host other view kinds.
                _view = TryCast(value, GridView)
                If _view IsNot Nothing AndAlso _view.GridControl Is Nothing Then _view.GridControl = Me
                Rebuild()
            End Set
        End Property

        Friend ReadOnly Property Rows As BindingSource
            Get
                Return _bs
            End Get
        End Property

        ''' <summary>Builds the shown columns from the view and binds the rows, sorted by the
        ''' sort (group) columns.</summary>
        Friend Sub Rebuild()
            If _init > 0 OrElse _view Is Nothing OrElse _source Is Nothing Then Return
            _bs = TryCast(_source, BindingSource)
            If _bs Is Nothing Then _bs = New BindingSource(_source, "")
            _quiet += 1
            Try
                Dim props = _bs.GetItemProperties(Nothing)
                DataGridView.DataSource = Nothing
                DataGridView.Columns.Clear()
                Dim shown = _view.Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
                For Each col In shown.Concat(_view.Columns.Where(Function(c) Not c.Visible))
                    Dim p = props.Find(col.FieldName, True)
                    Dim dc As DataGridViewColumn
                    If p IsNot Nothing AndAlso p.PropertyType Is GetType(Boolean) Then dc = New DataGridViewCheckBoxColumn() Else dc = New DataGridViewTextBoxColumn()
                    dc.DataPropertyName = col.FieldName
                    dc.Name = If(col.Name, col.FieldName)
                    dc.Visible = col.Visible
                    dc.Tag = col
                    DataGridView.Columns.Add(dc)
                    col.Cell = dc
                    col.Sync()
                Next
                Try
                    _bs.Sort = String.Join(",", _view.SortInfo.Where(Function(s) s.Column IsNot Nothing AndAlso props.Find(s.Column.FieldName, True) IsNot Nothing) _
                        .Select(Function(s) s.Column.FieldName & If(s.SortOrder = Data.ColumnSortOrder.Descending, " DESC", "")))
                Catch ex As Exception
                End Try
                DataGridView.DataSource = _bs
            Finally
                _quiet -= 1
            End Try
        End Sub

        Friend Function RowView(rowHandle As Integer) As DataRowView
            ' Negative handles, which DevExpress gives to group rows and the new-item row, find no
            ' row here.
            If _bs Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= _bs.Count Then Return Nothing
            ' Only DataRowView rows can be reached. When the grid is bound to a list of plain
            ' objects, GetRowCellValue and SetRowCellValue see no row, whereas DevExpress reads
            ' the properties of any bound item.
            Return TryCast(_bs(rowHandle), DataRowView)
        End Function

        ''' <summary>Ends an open cell edit and commits it to the DataRow.</summary>
        Public Sub CommitEdit()
            If DataGridView.IsCurrentCellInEditMode Then DataGridView.EndEdit()
            If _bs IsNot Nothing Then _bs.EndEdit()
        End Sub

        ''' <summary>Writes a value to the bound row without raising the user-edit path.</summary>
        Friend Sub WriteValue(rowHandle As Integer, field As String, value As Object)
            Dim drv = RowView(rowHandle)
            If drv Is Nothing Then Return
            _quiet += 1
            Try
                drv.Row(field) = If(value, DBNull.Value)
            Finally
                _quiet -= 1
            End Try
        End Sub

        Private Sub OnDirty(sender As Object, e As EventArgs)
            If TypeOf DataGridView.CurrentCell Is DataGridViewCheckBoxCell Then DataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End Sub

        ' A user's edit: commit the row, then tell the view.
        Private Sub OnCellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
            If _quiet > 0 OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse _view Is Nothing Then Return
            Dim col = TryCast(DataGridView.Columns(e.ColumnIndex).Tag, GridColumn)
            Dim drv = RowView(e.RowIndex)
            If col Is Nothing OrElse drv Is Nothing Then Return
            _quiet += 1
            Try
                drv.EndEdit()
            Finally
                _quiet -= 1
            End Try
            _view.RaiseCellValueChanged(New CellValueChangedEventArgs(e.RowIndex, col, drv(col.FieldName)))
        End Sub

        Private Sub OnFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            If e.ColumnIndex < 0 OrElse _view Is Nothing Then Return
            Dim col = TryCast(DataGridView.Columns(e.ColumnIndex).Tag, GridColumn)
            If col Is Nothing Then Return
            For Each r In _view.FormatRules
                Dim rule = TryCast(r.Rule, XtraEditors.FormatConditionRuleValue)
                If r.Column Is col AndAlso rule IsNot Nothing AndAlso rule.Matches(e.Value) Then
                    ' Only the back colour and the font of a matching rule are applied, whereas
                    ' DevExpress also applies the rule's other appearance settings, such as the
                    ' fore colour.
                    If rule.Appearance.Options.UseBackColor Then e.CellStyle.BackColor = rule.Appearance.BackColor
                    If rule.Appearance.Options.UseFont AndAlso rule.Appearance.Font IsNot Nothing Then e.CellStyle.Font = rule.Appearance.Font
                End If
            Next
            If TypeOf col.ColumnEdit Is CYMENEX.GoliathNet.Windows.Controls.GridComponents.CymenexPercent_RepositoryItem AndAlso e.Value IsNot Nothing AndAlso IsNumeric(e.Value) Then
                e.Value = CDec(e.Value).ToString("0.##") & " %"
                e.FormattingApplied = True
            End If
        End Sub

        Private Sub OnParsing(sender As Object, e As DataGridViewCellParsingEventArgs)
            Dim s = TryCast(e.Value, String)
            If s IsNot Nothing AndAlso s.Contains("%") Then
                Dim d As Decimal
                If Decimal.TryParse(s.Replace("%", "").Trim(), d) Then e.Value = d : e.ParsingApplied = True
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _init += 1
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _init = Math.Max(0, _init - 1)
            Rebuild()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Base
    Public Class CellValueChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value As Object
        Public Sub New(rowHandle As Integer, column As GridColumn, value As Object)
            Me.RowHandle = rowHandle : Me.Column = column : Me.Value = value
        End Sub
    End Class

    Public Class BaseView
        Inherits Component
        Implements ISupportInitialize
        Protected InitCount As Integer
        Public Property Name As String
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            InitCount += 1
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            InitCount = Math.Max(0, InitCount - 1)
            Changed()
        End Sub
        Friend Overridable Sub Changed()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid
    ''' <summary>The grid's view: columns, sorting/grouping, rules, cell access and events.</summary>
    Public Class GridView
        Inherits BaseView
        Private _grid As GridControl
        Public ReadOnly Property Columns As GridColumnCollection
        Public ReadOnly Property SortInfo As New XtraEditors.Controls.ItemList(Of GridColumnSortInfo)
        Public ReadOnly Property FormatRules As New XtraEditors.Controls.ItemList(Of GridFormatRule)
        ''' <summary>
        ''' Never read here: group columns only sort the rows through SortInfo, and no group rows
        ''' appear, whereas DevExpress turns the first GroupCount columns of SortInfo into
        ''' collapsible group rows.
        ''' </summary>
        Public Property GroupCount As Integer
        Public Event CellValueChanged(sender As Object, e As CellValueChangedEventArgs)

        Public Sub New()
            Columns = New GridColumnCollection(Me)
            AddHandler SortInfo.Changed, Sub() Changed()
        End Sub

        Public Property GridControl As GridControl
            Get
                Return _grid
            End Get
            Set(value As GridControl)
                _grid = value : Changed()
            End Set
        End Property

        Friend Overrides Sub Changed()
            If InitCount = 0 AndAlso _grid IsNot Nothing AndAlso _grid.MainView Is Me Then _grid.Rebuild()
        End Sub

        ''' <summary>Groups are shown as sorted runs and never collapse, so nothing to do.</summary>
        Public Sub ExpandAllGroups()
        End Sub

        Public Function GetRowCellValue(rowHandle As Integer, column As GridColumn) As Object
            Dim drv = If(_grid Is Nothing, Nothing, _grid.RowView(rowHandle))
            If drv Is Nothing OrElse column Is Nothing Then Return Nothing
            Return drv(column.FieldName)
        End Function

        ''' <summary>Writes the bound row, then raises CellValueChanged.</summary>
        Public Sub SetRowCellValue(rowHandle As Integer, column As GridColumn, value As Object)
            If _grid Is Nothing OrElse column Is Nothing OrElse _grid.RowView(rowHandle) Is Nothing Then Return
            _grid.WriteValue(rowHandle, column.FieldName, value)
            RaiseCellValueChanged(New CellValueChangedEventArgs(rowHandle, column, value))
        End Sub

        Friend Sub RaiseCellValueChanged(e As CellValueChangedEventArgs)
            RaiseEvent CellValueChanged(Me, e)
        End Sub

        ''' <summary>For tests: edits a cell through the DataGridView as a user would (refused
        ''' for read-only or hidden columns), then commits it. Returns False if refused.</summary>
        Public Function EditCellAsUser(rowHandle As Integer, column As GridColumn, text As String) As Boolean
            If _grid Is Nothing OrElse column Is Nothing OrElse column.Cell Is Nothing Then Return False
            Dim dgv = _grid.DataGridView
            If Not column.Cell.Visible OrElse column.Cell.ReadOnly OrElse rowHandle < 0 OrElse rowHandle >= dgv.Rows.Count Then Return False
            dgv.CurrentCell = dgv.Rows(rowHandle).Cells(column.Cell.Index)
            If Not dgv.BeginEdit(True) Then Return False
            If TypeOf dgv.CurrentCell Is DataGridViewCheckBoxCell Then
                dgv.CurrentCell.Value = CBool(text)
            ElseIf dgv.EditingControl IsNot Nothing Then
                dgv.EditingControl.Text = text
                dgv.NotifyCurrentCellDirty(True)
            Else
                dgv.CurrentCell.Value = text
            End If
            Dim ok = dgv.EndEdit()
            _grid.CommitEdit()
            Return ok
        End Function
    End Class
End Namespace
