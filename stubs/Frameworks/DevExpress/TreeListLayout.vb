' Stand-in for DevExpress.XtraTreeList and DevExpress.XtraLayout (commercial suite, not available
' here): a read-only list of nodes shown in a ListView, and layout controls that keep the
' designer's positions, show SimpleLabelItem headings and hide items by Visibility.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Namespace DevExpress.XtraTreeList
    Public Enum ShowFilterPanelMode
        [Default]
        ShowAlways
        Never
    End Enum

    Public Class TreeListOptionsBehavior
        ''' <summary>
        ''' In this stub nothing reads this flag and the ListView never allows editing, whereas a
        ''' DevExpress TreeList with ReadOnly left False lets its cells be edited in place.
        ''' </summary>
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class TreeListOptionsView
        ''' <summary>
        ''' None of these view options change the ListView here, while in DevExpress they switch the
        ''' filter panel, grid lines, row indicator, root and tree lines on or off.
        ''' </summary>
        Public Property ShowFilterPanelMode As ShowFilterPanelMode
        Public Property ShowFirstLines As Boolean = True
        Public Property ShowHorzLines As Boolean = True
        Public Property ShowIndicator As Boolean = True
        Public Property ShowRoot As Boolean = True
        Public Property ShowVertLines As Boolean = True
        Public Property ShowTreeLines As Utils.DefaultBoolean
    End Class

    ''' <summary>Nodes are rows of values per column; shown read-only in a ListView.</summary>
    Public Class TreeList
        Inherits Control
        Implements ISupportInitialize
        Private ReadOnly _list As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True,
                                                     .HeaderStyle = ColumnHeaderStyle.Nonclickable, .HideSelection = True}
        Private _init As Integer
        Public ReadOnly Property Columns As New XtraEditors.Controls.ItemList(Of TreeListColumn)
        Public ReadOnly Property Nodes As New TreeListNodes
        Public ReadOnly Property RepositoryItems As New XtraEditors.Controls.ItemList(Of XtraEditors.Repository.RepositoryItem)
        Public ReadOnly Property OptionsBehavior As New TreeListOptionsBehavior
        Public ReadOnly Property OptionsView As New TreeListOptionsView
        Public Property BorderStyle As XtraEditors.Controls.BorderStyles
        Public Property MenuManager As Object

        Public Sub New()
            Controls.Add(_list)
            AddHandler Columns.Changed, Sub() RefreshView()
        End Sub

        ''' <summary>Adds a node at the end (the parent is ignored: all nodes are roots); the
        ''' values are given to the columns in order.</summary>
        Public Function AppendNode(nodeData As Object(), parentNodeId As Integer) As TreeListNode
            Dim n As New TreeListNode(Me)
            If nodeData IsNot Nothing Then
                For i = 0 To Math.Min(nodeData.Length, Columns.Count) - 1
                    n.Values(Columns(i)) = nodeData(i)
                Next
            End If
            Nodes.Add(n)
            RefreshView()
            Return n
        End Function

        Friend Sub RefreshView()
            If _init > 0 Then Return
            Dim shown = Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
            _list.BeginUpdate()
            _list.Columns.Clear()
            _list.Items.Clear()
            For Each c In shown
                _list.Columns.Add(If(String.IsNullOrEmpty(c.Caption), c.FieldName, c.Caption), 140)
            Next
            For Each n In Nodes
                Dim texts = shown.Select(Function(c) Format(c, n(c))).ToArray()
                If texts.Length > 0 Then _list.Items.Add(New ListViewItem(texts))
            Next
            _list.EndUpdate()
        End Sub

        Private Shared Function Format(c As TreeListColumn, v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            If TypeOf c.ColumnEdit Is CYMENEX.GoliathNet.Windows.Controls.GridComponents.CymenexPercent_RepositoryItem AndAlso IsNumeric(v) Then Return CDec(v).ToString("0.##") & " %"
            Return v.ToString()
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _init += 1
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _init = Math.Max(0, _init - 1)
            RefreshView()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraTreeList.Columns
    Public Class TreeListColumn
        Public Property Caption As String = ""
        Public Property FieldName As String = ""
        Public Property Name As String
        Public Property Visible As Boolean
        Public Property VisibleIndex As Integer = -1
        Public Property ColumnEdit As XtraEditors.Repository.RepositoryItem
        Public ReadOnly Property AppearanceHeader As New Utils.AppearanceObject
    End Class
End Namespace

Namespace DevExpress.XtraTreeList.Nodes
    Public Class TreeListNode
        Private ReadOnly _owner As TreeList
        Friend ReadOnly Values As New Dictionary(Of TreeListColumn, Object)
        Friend Sub New(owner As TreeList)
            _owner = owner
        End Sub
        ''' <summary>The node's value for a column (hidden columns too).</summary>
        Default Public Property Item(column As TreeListColumn) As Object
            Get
                Dim v As Object = Nothing
                Values.TryGetValue(column, v)
                Return v
            End Get
            Set(value As Object)
                Values(column) = value
                _owner.RefreshView()
            End Set
        End Property
    End Class

    Public Class TreeListNodes
        Inherits Collection(Of TreeListNode)
    End Class
End Namespace

Namespace DevExpress.XtraLayout.Utils
    Public Enum LayoutVisibility
        Always
        Never
        OnlyInCustomization
        OnlyInRuntime
    End Enum
End Namespace

Namespace DevExpress.XtraLayout
    Public Enum SizeConstraintsType
        [Default]
        SupportHorzAlignment
        Custom
    End Enum

    Public Class OptionsCustomizationForm
        Public Property DesignTimeCustomizationFormPositionAndSize As Rectangle
    End Class

    ''' <summary>Holds controls at the designer's positions; headings of SimpleLabelItems in Root
    ''' are added as labels at EndInit.</summary>
    Public Class LayoutControl
        Inherits Panel
        Implements ISupportInitialize
        Public Property Root As LayoutControlGroup
        Public ReadOnly Property OptionsCustomizationForm As New OptionsCustomizationForm
        Public Sub New()
            AutoScroll = True
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ' Headings are added only here, so a SimpleLabelItem put into Root or one of its
            ' groups after EndInit gets no label. No other item is arranged either, whereas
            ' DevExpress lays out every item whenever the item tree changes.
            If Root IsNot Nothing Then AddHeadings(Root)
        End Sub
        Private Sub AddHeadings(g As LayoutControlGroup)
            For Each it In g.Items
                Dim s = TryCast(it, SimpleLabelItem)
                If s IsNot Nothing AndAlso Not Controls.Contains(s.Label) Then Controls.Add(s.Label)
                If TypeOf it Is LayoutControlGroup Then AddHeadings(it)
            Next
        End Sub
    End Class

    Public Class BaseLayoutItem
        Inherits Component
        Implements ISupportInitialize
        Public Property Name As String
        Public Overridable Property Location As Point
        Public Overridable Property Size As Size
        ''' <summary>
        ''' These size and text settings are only stored: nothing in this stub sizes, constrains or
        ''' captions an item from them, while DevExpress applies them when it lays out the control.
        ''' </summary>
        Public Property MaxSize As Size
        Public Property MinSize As Size
        Public Property SizeConstraintsType As SizeConstraintsType
        Public Property TextSize As Size
        Public Property TextVisible As Boolean = True
        Public Property AllowHotTrack As Boolean = True
        Public Overridable Property Text As String
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class LayoutControlGroup
        Inherits BaseLayoutItem
        Public ReadOnly Property Items As New XtraEditors.Controls.ItemList(Of BaseLayoutItem)
        Public Property EnableIndentsWithoutBorders As Global.DevExpress.Utils.DefaultBoolean
        Public Property GroupBordersVisible As Boolean = True
    End Class

    ''' <summary>Visibility shows (Always) or hides (Never) its Control.</summary>
    Public Class LayoutControlItem
        Inherits BaseLayoutItem
        Private _control As Control, _vis As Utils.LayoutVisibility = Utils.LayoutVisibility.Always
        Public Property Control As Control
            Get
                Return _control
            End Get
            Set(value As Control)
                _control = value : Apply()
            End Set
        End Property
        Public Property Visibility As Utils.LayoutVisibility
            Get
                Return _vis
            End Get
            Set(value As Utils.LayoutVisibility)
                _vis = value : Apply()
            End Set
        End Property
        Private Sub Apply()
            ' Only Never hides the control, so OnlyInCustomization leaves it visible at run time,
            ' where DevExpress would hide the item outside customization.
            If _control IsNot Nothing Then _control.Visible = (_vis <> Utils.LayoutVisibility.Never)
        End Sub
    End Class

    Public Class EmptySpaceItem
        Inherits BaseLayoutItem
    End Class

    ''' <summary>A heading: its Text is shown by a label at the item's place.</summary>
    Public Class SimpleLabelItem
        Inherits BaseLayoutItem
        Friend ReadOnly Label As New Label With {.AutoSize = True}
        Public ReadOnly Property AppearanceItemCaption As New Global.DevExpress.Utils.AppearanceObject
        Public Sub New()
            AddHandler AppearanceItemCaption.Changed, Sub() AppearanceItemCaption.ApplyTo(Label)
        End Sub
        Public Overrides Property Text As String
            Get
                Return Label.Text
            End Get
            Set(value As String)
                Label.Text = value
            End Set
        End Property
        Public Overrides Property Location As Point
            Get
                Return MyBase.Location
            End Get
            Set(value As Point)
                MyBase.Location = value
                Label.Location = New Point(value.X + 12, value.Y + 12)
            End Set
        End Property
    End Class
End Namespace
