' Stand-in for CYMENEX.GoliathNet.Windows.Forms (the CYMENEX framework's base form, not available
' here): a Form with a background panel, a bar manager, icon options and a CloseBox switch.
Imports System.ComponentModel

Namespace CYMENEX.GoliathNet.Windows.Forms
    Public Class FormIconOptions
        Private ReadOnly _form As System.Windows.Forms.Form
        Private _icon As Icon
        Public Property Image As Image
        Friend Sub New(form As System.Windows.Forms.Form)
            _form = form
        End Sub
        Public Property Icon As Icon
            Get
                Return _icon
            End Get
            Set(value As Icon)
                _icon = value
                If value IsNot Nothing Then _form.Icon = value
            End Set
        End Property
    End Class

    Public Class CYMENEXBaseStandardForm
        Inherits System.Windows.Forms.Form
        Private _closeBox As Boolean = True
        ''' <summary>Holds the content; docked Fill.</summary>
        Public ReadOnly BackgroundPanel As New DevExpress.XtraEditors.PanelControl With {.Dock = DockStyle.Fill, .BorderStyle = System.Windows.Forms.BorderStyle.None}
        Public ReadOnly DefaultBarManager As New DevExpress.XtraBars.BarManager
        Public ReadOnly Property IconOptions As FormIconOptions
        Public Property ErrorProviderBlinkStyle As ErrorBlinkStyle
        Public Property ErrorProviderIconAlignment As ErrorIconAlignment
        Public Property RememberFormLocation As Boolean
        Public Property RememberFormMaximizedState As Boolean
        Public Property RememberFormSize As Boolean

        Public Sub New()
            IconOptions = New FormIconOptions(Me)
            Controls.Add(BackgroundPanel)
        End Sub

        ''' <summary>False hides the window's close box (ControlBox) and refuses every user or code
        ''' close of the form; True allows them again.</summary>
        Public Property CloseBox As Boolean
            Get
                Return _closeBox
            End Get
            Set(value As Boolean)
                _closeBox = value
                ControlBox = value
            End Set
        End Property

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            If Not _closeBox AndAlso (e.CloseReason = CloseReason.UserClosing OrElse e.CloseReason = CloseReason.None) Then e.Cancel = True
            MyBase.OnFormClosing(e)
        End Sub
    End Class
End Namespace
