' Stand-in for DevExpress.Utils, DevExpress.Data and DevExpress.XtraBars (commercial suite, not
' available here): enums, the appearance object, image collections loaded from an image strip,
' the ForEach extension, bar buttons, the bar/dock managers and the validation provider.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace DevExpress.Utils
    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum

    ''' <summary>Font/colour settings; Changed tells the owner to apply them.</summary>
    Public Class AppearanceObject
        ''' <summary>
        ''' Only the font and the back colour are modelled here, and DevExpress appearance settings
        ''' such as the fore colour, border colour and text options are absent.
        ''' </summary>
        Private _font As Font, _back As Color = Color.Empty
        Public ReadOnly Property Options As AppearanceOptions
        Public Event Changed As EventHandler
        Public Sub New()
            Options = New AppearanceOptions(Me)
        End Sub
        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value : OnChanged()
            End Set
        End Property
        Public Property BackColor As Color
            Get
                Return _back
            End Get
            Set(value As Color)
                _back = value : OnChanged()
            End Set
        End Property
        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        ''' <summary>Applies the used settings to a control.</summary>
        Friend Sub ApplyTo(c As Control)
            If Options.UseFont AndAlso _font IsNot Nothing Then c.Font = _font
            If Options.UseBackColor Then c.BackColor = _back
        End Sub
    End Class

    Public Class AppearanceOptions
        Private ReadOnly _owner As AppearanceObject
        Private _useFont, _useBack As Boolean
        Friend Sub New(owner As AppearanceObject)
            _owner = owner
        End Sub
        Public Property UseFont As Boolean
            Get
                Return _useFont
            End Get
            Set(value As Boolean)
                _useFont = value : _owner.OnChanged()
            End Set
        End Property
        Public Property UseBackColor As Boolean
            Get
                Return _useBack
            End Get
            Set(value As Boolean)
                _useBack = value : _owner.OnChanged()
            End Set
        End Property
    End Class

    ''' <summary>Image strip from a resource: a PNG whose width is a multiple of its height, cut
    ''' into square images. A resx file reference to a PNG with this type creates it through the
    ''' Stream constructor.</summary>
    Public Class ImageCollectionStreamer
        Friend ReadOnly Images As New List(Of Image)
        ''' <summary>
        ''' This reads the stream as a plain bitmap strip, whereas DevExpress keeps an
        ''' ImageCollection's ImageStream in its own serialized format rather than as a PNG.
        ''' </summary>
        Public Sub New(stream As IO.Stream)
            Using strip As New Bitmap(stream)
                Dim h = Math.Max(1, strip.Height)
                For i = 0 To strip.Width \ h - 1
                    Images.Add(strip.Clone(New Rectangle(i * h, 0, h, h), strip.PixelFormat))
                Next
            End Using
        End Sub
    End Class

    ''' <summary>The ModuleImage_* collections of the service container.</summary>
    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize
        Private _stream As ImageCollectionStreamer
        Public ReadOnly Property Images As New ImageCollectionImages
        Public Property ImageStream As ImageCollectionStreamer
            Get
                Return _stream
            End Get
            Set(value As ImageCollectionStreamer)
                _stream = value
                Images.Reset(If(value Is Nothing, Nothing, value.Images))
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ImageCollectionImages
        Private ReadOnly _images As New List(Of Image)
        Private ReadOnly _keys As New Dictionary(Of Integer, String)
        Friend Sub Reset(images As IEnumerable(Of Image))
            _images.Clear()
            If images IsNot Nothing Then _images.AddRange(images)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _images.Count
            End Get
        End Property
        ''' <summary>Names the image at index; a name for a missing image is kept, not an error.</summary>
        Public Sub SetKeyName(index As Integer, key As String)
            _keys(index) = key
        End Sub
        ''' <summary>The image with that name, or Nothing when the strip held no such image.</summary>
        Default Public ReadOnly Property Item(key As String) As Image
            Get
                For Each kv In _keys
                    If String.Equals(kv.Value, key, StringComparison.OrdinalIgnoreCase) Then Return Item(kv.Key)
                Next
                Return Nothing
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Image
            Get
                Return If(index >= 0 AndAlso index < _images.Count, _images(index), Nothing)
            End Get
        End Property
    End Class
End Namespace

Namespace DevExpress.Utils.Extensions
    Public Module EnumerableExtensions
        ''' <summary>Runs the action on each element.</summary>
        <Extension>
        Public Sub ForEach(Of T)(source As IEnumerable(Of T), action As Action(Of T))
            For Each item In source.ToList()
                action(item)
            Next
        End Sub
    End Module
End Namespace

Namespace DevExpress.Data
    Public Enum ColumnSortOrder
        None
        Ascending
        Descending
    End Enum
End Namespace

Namespace DevExpress.XtraBars
    ''' <summary>Value of every MenuManager; does nothing.</summary>
    Public Class BarManager
        Inherits Component
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A toolbar command; a toolbar button for it raises ItemClick.</summary>
    Public Class BarButtonItem
        Inherits Component
        Private _caption As String = "", _glyph As Image
        Public Event ItemClick(sender As Object, e As ItemClickEventArgs)
        Friend Event Changed As EventHandler
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property Glyph As Image
            Get
                Return _glyph
            End Get
            Set(value As Image)
                _glyph = value : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        ''' <summary>Raises ItemClick as a click on its toolbar button does.</summary>
        Public Sub PerformClick()
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me))
        End Sub
    End Class

    Public Class ItemClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As BarButtonItem
        Public Sub New(item As BarButtonItem)
            Me.Item = item
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraBars.Docking.Helpers
    Public Enum HidePanelsImmediatelyMode
        [Default]
        Always
        Never
    End Enum
End Namespace

Namespace DevExpress.XtraBars.Docking
    ''' <summary>
    ''' This stub hosts no dock panels: it keeps only the options, and the close, maximize and hide
    ''' settings change nothing.
    ''' </summary>
    Public Class DockManager
        Inherits Component
        Implements ISupportInitialize
        Public ReadOnly Property DockingOptions As New DockingOptions
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class DockingOptions
        Public Property HidePanelsImmediately As Helpers.HidePanelsImmediatelyMode
        Public Property ShowCloseButton As Boolean = True
        Public Property ShowMaximizeButton As Boolean = True
    End Class
End Namespace

Namespace DevExpress.XtraEditors.DXErrorProvider
    ''' <summary>
    ''' This stub holds no validation rules and checks nothing, whereas in DevExpress this component
    ''' validates editors against rules set per control and shows error icons beside them.
    ''' </summary>
    Public Class DXValidationProvider
        Inherits Component
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
