' Stand-in for DevExpress.XtraEditors (commercial suite, not available here): label, panel,
' picture, image combo box and progress bar editors on WinForms controls, the repository items
' and the format condition of a grid rule.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace DevExpress.XtraEditors.Controls
    Public Enum ButtonPredefines
        Combo
        Ellipsis
    End Enum
    Public Enum BorderStyles
        [Default]
        NoBorder
        Simple
    End Enum
    Public Enum CameraMenuItemVisibility
        Auto
        Always
        Never
    End Enum
    Public Enum CheckBoxStyle
        [Default]
        CheckBox
        Radio
    End Enum

    Public Class EditorButton
        Public ReadOnly Property Kind As ButtonPredefines
        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub
    End Class

    Public Class ImageComboBoxItem
        Public Property Description As String
        Public Property Value As Object
        Public Property ImageIndex As Integer
        Public Sub New(description As String, value As Object, imageIndex As Integer)
            Me.Description = description : Me.Value = value : Me.ImageIndex = imageIndex
        End Sub
        Public Overrides Function ToString() As String
            Return If(String.IsNullOrEmpty(Description), If(Value Is Nothing, "", Value.ToString()), Description)
        End Function
    End Class

    ''' <summary>A list with AddRange that tells its owner when it changes.</summary>
    Public Class ItemList(Of T)
        Inherits Collection(Of T)
        Public Event Changed As EventHandler
        Public Sub AddRange(values As IEnumerable(Of T))
            For Each i In values
                Items.Add(i)
            Next
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item) : RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems() : RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository
    ''' <summary>Base of the editors' settings objects (Properties) and of column editors.</summary>
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize
        Public Property AutoHeight As Boolean = True
        Public Property Name As String
        Public ReadOnly Property Appearance As New Utils.AppearanceObject
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemImageComboBox
        Inherits RepositoryItem
        Public ReadOnly Property Items As New Controls.ItemList(Of Controls.ImageComboBoxItem)
        Public ReadOnly Property Buttons As New Controls.ItemList(Of Controls.EditorButton)
        Public Property GlyphAlignment As Utils.HorzAlignment
        Public Property SmallImages As Object
    End Class

    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem
        Public Property BorderStyle As Controls.BorderStyles
        Public Property ShowCameraMenuItem As Controls.CameraMenuItemVisibility
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem
        Private _max As Integer = 100
        Friend Event Changed As EventHandler
        Public Property Maximum As Integer
            Get
                Return _max
            End Get
            Set(value As Integer)
                _max = value : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem
        Private _caption As String = ""
        Friend Event CaptionChanged As EventHandler
        Public ReadOnly Property CheckBoxOptions As New CheckBoxOptions
        Public Property RadioGroupIndex As Integer = -1
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value : RaiseEvent CaptionChanged(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    Public Class CheckBoxOptions
        Public Property Style As Controls.CheckBoxStyle
    End Class
End Namespace

Namespace DevExpress.XtraEditors
    Public Enum LabelAutoSizeMode
        [Default]
        None
        Horizontal
        Vertical
    End Enum

    Public Enum FormatCondition
        None
        Equal
        NotEqual
        Less
        Greater
    End Enum

    ''' <summary>Grid format rule condition: with Greater, cells above Value1 get Appearance.</summary>
    Public Class FormatConditionRuleValue
        Public ReadOnly Property Appearance As New Utils.AppearanceObject
        Public Property Condition As FormatCondition
        Public Property Value1 As Object
        Friend Function Matches(value As Object) As Boolean
            ' Only numeric cell values are compared here, so text or date cells never match,
            ' whereas DevExpress value rules also compare such values.
            If Value1 Is Nothing OrElse value Is Nothing OrElse IsDBNull(value) OrElse Not IsNumeric(value) Then Return False
            Dim c = Decimal.Compare(CDec(value), CDec(Value1))
            Select Case Condition
                Case FormatCondition.Greater : Return c > 0
                Case FormatCondition.Less : Return c < 0
                Case FormatCondition.Equal : Return c = 0
                Case FormatCondition.NotEqual : Return c <> 0
            End Select
            Return False
        End Function
    End Class

    ''' <summary>A Label that sizes itself to its text (Vertical: wraps in its width and grows
    ''' in height); its Appearance font applies when UseFont is set.</summary>
    Public Class LabelControl
        Inherits Label
        Private _mode As LabelAutoSizeMode
        Public ReadOnly Property Appearance As New Utils.AppearanceObject
        Public Sub New()
            AutoSize = True
            AddHandler Appearance.Changed, Sub() Appearance.ApplyTo(Me)
        End Sub
        Public Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _mode
            End Get
            Set(value As LabelAutoSizeMode)
                _mode = value
                AutoSize = (value = LabelAutoSizeMode.Default OrElse value = LabelAutoSizeMode.Horizontal)
                FitHeight()
            End Set
        End Property
        Private Sub FitHeight()
            If _mode = LabelAutoSizeMode.Vertical Then Height = TextRenderer.MeasureText(If(Text = "", " ", Text), Font, New Size(Width, 0), TextFormatFlags.WordBreak).Height + 2
        End Sub
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e) : FitHeight()
        End Sub
        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e) : FitHeight()
        End Sub
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize
        Public Sub New()
            BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Shows the Image given as EditValue.</summary>
    Public Class PictureEdit
        Inherits PictureBox
        Public ReadOnly Property Properties As New Repository.RepositoryItemPictureEdit
        Public Property MenuManager As Object
        Public Sub New()
            ' Images are zoomed to fit here, whereas a DevExpress PictureEdit clips them by
            ' default (Properties.SizeMode is Clip).
            SizeMode = PictureBoxSizeMode.Zoom
        End Sub
        Public Property EditValue As Object
            Get
                Return Image
            End Get
            Set(value As Object)
                ' Only an Image object is shown. A byte array, which a DevExpress PictureEdit
                ' loads as a picture, leaves the box empty here, and the getter returns the Image
                ' rather than the value that was set.
                Image = TryCast(value, Image)
            End Set
        End Property
    End Class

    ''' <summary>A drop-down list of Properties.Items; EditValue is the Value of the selected item.</summary>
    Public Class ImageComboBoxEdit
        Inherits ComboBox
        Private _value As Object
        Public ReadOnly Property Properties As New Repository.RepositoryItemImageComboBox
        Public Property MenuManager As Object
        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            AddHandler Properties.Items.Changed, Sub() FillItems()
            AddHandler Properties.Appearance.Changed, Sub() Properties.Appearance.ApplyTo(Me)
        End Sub
        Private Sub FillItems()
            Items.Clear()
            For Each i In Properties.Items
                ' Items are listed as text only: ImageIndex and SmallImages are kept but never
                ' drawn, whereas DevExpress shows each item's image from SmallImages.
                Items.Add(i)
            Next
            EditValue = _value
        End Sub
        Public Property EditValue As Object
            Get
                Dim sel = TryCast(SelectedItem, Controls.ImageComboBoxItem)
                Return If(sel Is Nothing, _value, sel.Value)
            End Get
            Set(value As Object)
                _value = value
                SelectedIndex = Properties.Items.ToList().FindIndex(Function(i) Object.Equals(i.Value, value))
            End Set
        End Property
    End Class

    ''' <summary>A ProgressBar; EditValue is the position, clamped to 0..Properties.Maximum.</summary>
    Public Class ProgressBarControl
        Inherits ProgressBar
        Private _value As Integer
        Public ReadOnly Property Properties As New Repository.RepositoryItemProgressBar
        Public Property MenuManager As Object
        Public Sub New()
            AddHandler Properties.Changed, Sub() Apply()
            Apply()
        End Sub
        Public Property EditValue As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                _value = If(value Is Nothing OrElse IsDBNull(value), 0, CInt(value))
                Apply()
            End Set
        End Property
        Private Sub Apply()
            Maximum = Math.Max(1, Properties.Maximum)
            Value = Math.Max(Minimum, Math.Min(Maximum, _value))
        End Sub
    End Class
End Namespace
