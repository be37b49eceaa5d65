' Stand-in for DevExpress.XtraWizard (commercial suite, not available here): a WinForms wizard
' that shows one page at a time under a title bar, with Back/Next/Finish/Cancel buttons.
Imports System.ComponentModel

Namespace DevExpress.XtraWizard
    Public Class WizardCommandButtonClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Page As BaseWizardPage
        Public Property Handled As Boolean
        Public Sub New(page As BaseWizardPage)
            Me.Page = page
        End Sub
    End Class

    ''' <summary>A page: a container whose Allow* flags enable the wizard's buttons while selected.</summary>
    Public Class BaseWizardPage
        Inherits Panel
        Private _back As Boolean = True, _cancel As Boolean = True, _finish As Boolean = True
        Public Property AllowBack As Boolean
            Get
                Return _back
            End Get
            Set(value As Boolean)
                _back = value : Changed()
            End Set
        End Property
        Public Property AllowCancel As Boolean
            Get
                Return _cancel
            End Get
            Set(value As Boolean)
                _cancel = value : Changed()
            End Set
        End Property
        Public Property AllowFinish As Boolean
            Get
                Return _finish
            End Get
            Set(value As Boolean)
                _finish = value : Changed()
            End Set
        End Property
        Protected Sub Changed()
            Dim w = TryCast(Parent, WizardControl)
            If w IsNot Nothing AndAlso w.SelectedPage Is Me Then w.RefreshChrome()
        End Sub
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e) : Changed()
        End Sub
    End Class

    Public Class WelcomeWizardPage
        Inherits BaseWizardPage
    End Class

    Public Class WizardPage
        Inherits BaseWizardPage
        Private _desc As String = ""
        Public Property DescriptionText As String
            Get
                Return _desc
            End Get
            Set(value As String)
                _desc = value : Changed()
            End Set
        End Property
    End Class

    ''' <summary>The last page: offers Finish instead of Next.</summary>
    Public Class CompletionWizardPage
        Inherits BaseWizardPage
        Public Sub New()
            Text = "Assistent abschließen"
        End Sub
    End Class

    Public Class WizardControl
        Inherits Control
        Implements ISupportInitialize
        Private ReadOnly _header As New Panel With {.Dock = DockStyle.Top, .Height = 64, .BackColor = Color.White}
        Private ReadOnly _title As New Label With {.Location = New Point(12, 8), .AutoSize = True, .Font = New Font(SystemFonts.DefaultFont.FontFamily, 12, FontStyle.Bold)}
        Private ReadOnly _desc As New Label With {.Location = New Point(28, 36), .AutoSize = True}
        Private ReadOnly _bar As New Panel With {.Dock = DockStyle.Bottom, .Height = 44}
        Private ReadOnly _btnBack As New Button With {.Text = "< Zurück", .Size = New Size(90, 26)}
        Private ReadOnly _btnNext As New Button With {.Text = "Weiter >", .Size = New Size(110, 26)}
        Private ReadOnly _btnFinish As New Button With {.Text = "Fertigstellen", .Size = New Size(110, 26)}
        Private ReadOnly _btnCancel As New Button With {.Text = "Abbrechen", .Size = New Size(90, 26)}
        Private _selected As BaseWizardPage

        ''' <summary>The pages in navigation order.</summary>
        Public ReadOnly Property Pages As New WizardPageCollection(Me)
        Public Event NextClick(sender As Object, e As WizardCommandButtonClickEventArgs)
        Public Event PrevClick(sender As Object, e As WizardCommandButtonClickEventArgs)
        Public Event CancelClick(sender As Object, e As CancelEventArgs)
        Public Event FinishClick(sender As Object, e As CancelEventArgs)

        Public Sub New()
            _header.Controls.AddRange(New Control() {_title, _desc})
            _bar.Controls.AddRange(New Control() {_btnBack, _btnNext, _btnFinish, _btnCancel})
            Controls.Add(_header) : Controls.Add(_bar)
            AddHandler _bar.Resize, Sub() PlaceButtons()
            AddHandler _btnBack.Click, Sub() ClickBack()
            AddHandler _btnNext.Click, Sub() ClickNext()
            AddHandler _btnFinish.Click, Sub() ClickFinish()
            AddHandler _btnCancel.Click, Sub() ClickCancel()
            PlaceButtons()
        End Sub

        Public Property NextText As String
            Get
                Return _btnNext.Text
            End Get
            Set(value As String)
                _btnNext.Text = value
            End Set
        End Property

        ''' <summary>The shown page. A page's controls are created (and a UserControl's Load raised)
        ''' only when it is first shown.</summary>
        Public Property SelectedPage As BaseWizardPage
            Get
                Return _selected
            End Get
            Set(value As BaseWizardPage)
                If value Is _selected Then Return
                If value IsNot Nothing AndAlso Not Controls.Contains(value) Then Controls.Add(value)
                Dim old = _selected
                _selected = value
                If value IsNot Nothing Then
                    PlacePage(value)
                    value.Visible = True
                    value.BringToFront()
                End If
                If old IsNot Nothing Then old.Visible = False
                RefreshChrome()
            End Set
        End Property

        ' --- the buttons; these Public methods act like a click when the button is enabled ---
        Public Sub ClickNext()
            If Not _btnNext.Enabled OrElse OnLastPage OrElse _selected Is Nothing Then Return
            CommitEdits()
            Dim e As New WizardCommandButtonClickEventArgs(_selected)
            RaiseEvent NextClick(Me, e)
            If Not e.Handled Then
                Dim i = Pages.IndexOf(e.Page)
                If i >= 0 AndAlso i < Pages.Count - 1 Then SelectedPage = Pages(i + 1)
            End If
        End Sub

        Public Sub ClickBack()
            If Not _btnBack.Enabled OrElse _selected Is Nothing Then Return
            CommitEdits()
            Dim e As New WizardCommandButtonClickEventArgs(_selected)
            RaiseEvent PrevClick(Me, e)
            If Not e.Handled AndAlso e.Page.AllowBack Then
                Dim i = Pages.IndexOf(e.Page)
                If i > 0 Then SelectedPage = Pages(i - 1)
            End If
        End Sub

        Public Sub ClickCancel()
            If _btnCancel.Enabled Then RaiseEvent CancelClick(Me, New CancelEventArgs())
        End Sub

        Public Sub ClickFinish()
            If _btnFinish.Enabled AndAlso OnLastPage Then CommitEdits() : RaiseEvent FinishClick(Me, New CancelEventArgs())
        End Sub

        ''' <summary>Button state for tests: "Back", "Next", "Finish" or "Cancel".</summary>
        Public Function IsButtonEnabled(name As String) As Boolean
            Dim b = ButtonByName(name)
            Return b.Enabled AndAlso b IsNot If(OnLastPage, _btnNext, _btnFinish)
        End Function

        Private Function ButtonByName(name As String) As Button
            Select Case name.ToLowerInvariant()
                Case "back" : Return _btnBack
                Case "next" : Return _btnNext
                Case "finish" : Return _btnFinish
                Case Else : Return _btnCancel
            End Select
        End Function

        ''' <summary>Commits pending grid edits of the shown page to their rows.</summary>
        Private Sub CommitEdits()
            Dim stack As New Stack(Of Control)
            stack.Push(_selected)
            While stack.Count > 0
                Dim c = stack.Pop()
                Dim g = TryCast(c, XtraGrid.GridControl)
                If g IsNot Nothing Then g.CommitEdit()
                For Each child As Control In c.Controls
                    stack.Push(child)
                Next
            End While
        End Sub

        Private ReadOnly Property OnLastPage As Boolean
            Get
                Return TypeOf _selected Is CompletionWizardPage
            End Get
        End Property

        Friend Sub RefreshChrome()
            Dim p = _selected
            _title.Text = If(p Is Nothing, "", p.Text)
            Dim wp = TryCast(p, WizardPage)
            _desc.Text = If(wp Is Nothing, "", wp.DescriptionText)
            Dim last = TypeOf p Is CompletionWizardPage
            _btnBack.Enabled = p IsNot Nothing AndAlso p.AllowBack AndAlso Pages.IndexOf(p) > 0
            _btnNext.Visible = Not last
            _btnNext.Enabled = p IsNot Nothing
            _btnFinish.Visible = last
            _btnFinish.Enabled = last AndAlso p.AllowFinish
            _btnCancel.Enabled = p IsNot Nothing AndAlso p.AllowCancel
            PlaceButtons()
        End Sub

        Private Sub PlaceButtons()
            Dim x = _bar.Width - 12
            For Each b In New Button() {_btnCancel, _btnFinish, _btnNext, _btnBack}
                If b Is If(OnLastPage, _btnNext, _btnFinish) Then Continue For
                x -= b.Width
                b.Location = New Point(x, 9)
                b.Anchor = AnchorStyles.Top Or AnchorStyles.Right
                x -= 8
            Next
        End Sub

        Private Sub PlacePage(p As Control)
            p.SetBounds(0, _header.Height, Width, Math.Max(0, Height - _header.Height - _bar.Height))
        End Sub

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            For Each c As Control In Controls
                If TypeOf c Is BaseWizardPage Then PlacePage(c)
            Next
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is BaseWizardPage AndAlso e.Control IsNot _selected Then e.Control.Visible = False
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            RefreshChrome()
        End Sub
    End Class

    Public Class WizardPageCollection
        Inherits System.Collections.ObjectModel.Collection(Of BaseWizardPage)
        Private ReadOnly _owner As WizardControl
        Friend Sub New(owner As WizardControl)
            _owner = owner
        End Sub
        Public Sub AddRange(pages As BaseWizardPage())
            For Each p In pages
                Add(p)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As BaseWizardPage)
            MyBase.InsertItem(index, item)
            If Not _owner.Controls.Contains(item) Then _owner.Controls.Add(item)
            If _owner.SelectedPage Is Nothing Then _owner.SelectedPage = item Else _owner.RefreshChrome()
        End Sub
    End Class
End Namespace
