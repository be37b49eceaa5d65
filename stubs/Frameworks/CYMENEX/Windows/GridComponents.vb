' Stand-in for CYMENEX.GoliathNet.Windows.Controls.GridComponents (the CYMENEX framework's grid
' parts, not available here): the grid control, its toolbar and the percent column editor.
Imports System.ComponentModel

Namespace CYMENEX.GoliathNet.Windows.Controls.GridComponents
    ''' <summary>As a ColumnEdit, shows a number as a percentage.</summary>
    Public Class CymenexPercent_RepositoryItem
        Inherits DevExpress.XtraEditors.Repository.RepositoryItem
    End Class

    ''' <summary>The framework's GridControl; the pmks_ settings only are stored (the grid stays
    ''' editable whatever pmks_GridDReadOnly says).</summary>
    Public Class CYMENEXGridControlDev
        Inherits DevExpress.XtraGrid.GridControl
        Public Property pmks_Allow_CellSelection As Boolean
        Public Property pmks_Allow_MultiSelect As Boolean
        Public Property pmks_AllowToGetCheckedSelection As Boolean
        Public Property pmks_GridDReadOnly As Boolean
        Public Property pmks_use_grid_without_toolbar As Boolean
        Public Property pmks_useCheckboxSelection As Boolean
        Public Property pmks_useDevExpressCheckboxSelection As Boolean
        Public Property Pmks_validate_Properties As Boolean
        Public Property pmks_Grid_DB_Name As String
        Public Property pmks_Grid_DB_Typ As String
        Public Property pmks_Grid_TableName As String
        Public Property pmks_GridBezeichnung As String
        Public Property pmks_GridID As String
        Public Property pmks_tag_fieldname_pk As String
        Public Property pmks_WkzSourceFieldname As String
        Public Property pmks_Toolbar As Object
    End Class

    ''' <summary>A tool strip above a grid. mmks_AddBarItem adds buttons; emks_AfterRestoreLayout is
    ''' raised once when the ParentContainer (form or user control) loads, or else when the
    ''' toolbar is first shown.</summary>
    Public Class CYMENEXBaseToolbarForGrids
        Inherits UserControl
        Implements ISupportInitialize
        Private ReadOnly _strip As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden}
        Private _parent As Control, _restored As Boolean
        Public Event emks_AfterRestoreLayout()

        Public Sub New()
            Controls.Add(_strip)
        End Sub

        ''' <summary>The strip's buttons (for tests).</summary>
        Public ReadOnly Property Items As ToolStripItemCollection
            Get
                Return _strip.Items
            End Get
        End Property

        ''' <summary>Puts a button for the item at index (clamped); its click raises ItemClick.</summary>
        Public Sub mmks_AddBarItem(index As Integer, item As DevExpress.XtraBars.BarButtonItem)
            Dim b As New ToolStripButton(item.Caption, item.Glyph) With {.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText, .Tag = item}
            AddHandler b.Click, Sub() item.PerformClick()
            AddHandler item.Changed, Sub()
                                         b.Text = item.Caption : b.Image = item.Glyph
                                     End Sub
            _strip.Items.Insert(Math.Max(0, Math.Min(index, _strip.Items.Count)), b)
        End Sub

        Public Property ParentContainer As Control
            Get
                Return _parent
            End Get
            Set(value As Control)
                _parent = value
                Dim f = TryCast(value, Form), u = TryCast(value, UserControl)
                If f IsNot Nothing Then AddHandler f.Load, Sub() RestoreLayout()
                If u IsNot Nothing Then AddHandler u.Load, Sub() RestoreLayout()
            End Set
        End Property

        Private Sub RestoreLayout()
            If _restored Then Return
            _restored = True
            RaiseEvent emks_AfterRestoreLayout()
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If _parent Is Nothing Then RestoreLayout()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Property pmks_baseGrid As CYMENEXGridControlDev
        Public Property pmks_gridControlDev As CYMENEXGridControlDev
        Public Property pmks_gridControlSF As Object
        Public Property pmks_gridControlVertical As Object
        Public Property pmks_gridServerControl As Object
        Public Property pmks_ExtendedSearchControl_1 As Object
        Public Property pmks_ExtendedSearchControl_2 As Object
        Public Property pmks_ExtendedSearchControl_3 As Object
        Public Property pmks_Change_Color_for_CboFullTextSearch As Color
        Public Property pmks_max_records_without_Warning As Integer
        Public Property pmks_custom_layoutId As String
        Public Property pmks_EditText As String
        Public Property pmks_exclude_fields_fromPreview As String
        Public Property pmks_Grid_DB_Name As String
        Public Property pmks_Grid_DB_Typ As String
        Public Property pmks_Grid_TableName As String
        Public Property pmks_titleBar_Translationkey As String
        Public Property pmks_titleBarText As String
        Public Property pmks_allow_add As Boolean
        Public Property pmks_allow_delete As Boolean
        Public Property pmks_allow_edit As Boolean
        Public Property pmks_allow_export As Boolean
        Public Property pmks_allow_extented_search As Boolean
        Public Property pmks_allow_fulltext_search As Boolean
        Public Property pmks_allow_layout As Boolean
        Public Property pmks_allow_printing As Boolean
        Public Property pmks_allow_save As Boolean
        Public Property pmks_allow_settings As Boolean
        Public Property pmks_allow_undo As Boolean
        Public Property pmks_hide_allways_SelectAllButtons As Boolean
        Public Property pmks_never_allow_export As Boolean
        Public Property pmks_never_allow_layout As Boolean
        Public Property pmks_never_allow_printing As Boolean
        Public Property pmks_never_allow_settings As Boolean
        Public Property pmks_never_collapse_toolbar As Boolean
        Public Property pmks_never_show_automerge As Boolean
        Public Property pmks_never_show_FilterRow As Boolean
        Public Property pmks_never_show_FindPanel As Boolean
        Public Property pmks_never_show_Footer As Boolean
        Public Property pmks_never_show_GridTitle As Boolean
        Public Property pmks_never_show_GroupedColumns As Boolean
        Public Property pmks_never_show_GroupPanel As Boolean
        Public Property pmks_never_show_HorzLines As Boolean
        Public Property pmks_never_show_MarkRecords As Boolean
        Public Property pmks_never_show_ModifyCaptions As Boolean
        Public Property pmks_never_show_ModifyLayout As Boolean
        Public Property pmks_never_show_Navigator As Boolean
        Public Property pmks_never_show_Preview As Boolean
        Public Property pmks_never_show_PreviewField As Boolean
        Public Property pmks_never_show_PreviewLineCounter As Boolean
        Public Property pmks_never_show_RestoreLayout As Boolean
        Public Property pmks_never_show_RestoreLayoutFor As Boolean
        Public Property pmks_never_show_SaveLayout As Boolean
        Public Property pmks_never_show_SaveLayoutFor As Boolean
        Public Property pmks_never_show_VerticalLines As Boolean
        Public Property pmks_never_show_ZebraLines As Boolean
        Public Property pmks_never_use_SaveAndRestoreLayout As Boolean
        Public Property pmks_querdruck As Boolean
        Public Property pmks_savelayout As Boolean
        Public Property pmks_show_allways_SelectAllButtons As Boolean
        Public Property pmks_show_collapsegroup As Boolean
        Public Property pmks_show_expandgroup As Boolean
        Public Property pmks_Show_RefreshButton As Boolean
        Public Property pmks_Show_titlebar As Boolean
        Public Property pmks_Work_In_ServerMode As Boolean
    End Class
End Namespace
