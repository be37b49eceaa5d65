' Stand-in for CYMENEX.GoliathNet.Windows.Controls (the CYMENEX framework's controls, not
' available here): the service container base, layout/panel bases, the check box with radio
' groups, and the small settings classes the designers set.
Imports System.ComponentModel

Namespace CYMENEX.GoliathNet.Windows.Controls
    Public Enum TM_ControlTranslationSource
        Dict
        Meta
        None
    End Enum

    Public Enum LIC_licensetype
        Monthly
        Yearly
        Unlimited
    End Enum

    Public Class CYMENEXConditionValidationRule
        Public Property ErrorText As String
        Public Property pmks_tm_sfmetaSource As String
    End Class

    Public Class TM_CymenexMetaSource
        Public Property Database As String
        Public Property Fieldname As String
        Public Property Tablename As String
    End Class

    Public Class LIC_control_license
        Public Property pmks_license_category As String
        Public Property pmks_license_key As String
        Public Property pmks_license_type As LIC_licensetype
    End Class

    Public Class CYMENEXBaseLayoutContainer
        Inherits DevExpress.XtraLayout.LayoutControl
        Public Property pmks_control_guid As String
    End Class

    Public Class CYMENEXBasePanelControl
        Inherits DevExpress.XtraEditors.PanelControl
    End Class

    ''' <summary>A UserControl with the framework's module members; Load is raised when it is first
    ''' shown.</summary>
    Public Class CYMENEXBaseServiceContainer
        Inherits UserControl
        Implements ISupportInitialize
        Public ReadOnly DxValidationProvider1 As New DevExpress.XtraEditors.DXErrorProvider.DXValidationProvider
        Public ReadOnly ModuleImage_16x16 As New DevExpress.Utils.ImageCollection
        Public ReadOnly ModuleImage_24x24 As New DevExpress.Utils.ImageCollection
        Public ReadOnly ModuleImage_32x32 As New DevExpress.Utils.ImageCollection
        Public ReadOnly ModuleImage_48x48 As New DevExpress.Utils.ImageCollection
        Public ReadOnly PrivateModuleDockManager As New DevExpress.XtraBars.Docking.DockManager
        Public Property ParentContainer As Control
        Public Property pmks_control_guid As String
        Public Property pmks_custom_layoutId As String
        Public Property pmks_pdffile_for_help As String
        Public Property pmks_module_guid As String
        Public Property pmks_service_guid As String
        Public Property pmks_servicecontainer_caption As String
        Public Property pmks_hasGuid As Boolean
        Public Property pmks_isclosable As Boolean
        Public Property pmks_isNavigationListener As Boolean
        Public Property pmks_lic_haslicense As Boolean
        Public Property pmks_releasewhendockout As Boolean
        Public Property pmks_save_docklayout As Boolean
        Public Property pmks_savelayout As Boolean
        Public Property pmks_panel_width_in_percent As Integer
        Public Property pmks_privatedockmanger_panel_width_in_percent As Integer
        Public Property pmks_lic_license As LIC_control_license
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A CheckEdit-like check box. With Properties.CheckBoxOptions.Style = Radio, checking
    ''' it clears the boxes of the same RadioGroupIndex under the same parent first.</summary>
    Public Class CymenexBaseCheckbox
        Inherits CheckBox
        Public ReadOnly Property Properties As New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
        Public Property MenuManager As Object
        Public Property StyleController As Object
        Public Property BusinessObjectEvaluated As Boolean
        Public Property ParentContainer As Control
        Public Property pmks_ConditionValidationRule As CYMENEXConditionValidationRule
        Public Property pmks_labelobject As Object
        Public Property pmks_layoutmanagerobject As Object
        Public Property pmks_tm_istranslatable As Boolean
        Public Property pmks_tm_mksmetaSource As TM_CymenexMetaSource
        Public Property pmks_tm_sfmetaSource As String
        Public Property pmks_tm_translationSource As TM_ControlTranslationSource

        Public Sub New()
            AddHandler Properties.CaptionChanged, Sub() Text = Properties.Caption
            AddHandler Properties.Appearance.Changed, Sub() Properties.Appearance.ApplyTo(Me)
        End Sub

        Public Property EditValue As Object
            Get
                Return Checked
            End Get
            Set(value As Object)
                Checked = value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso CBool(value)
            End Set
        End Property

        Private ReadOnly Property IsRadio As Boolean
            Get
                Return Properties.CheckBoxOptions.Style = DevExpress.XtraEditors.Controls.CheckBoxStyle.Radio
            End Get
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            If IsRadio AndAlso Checked Then Return ' a radio stays checked when clicked again
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            If Checked AndAlso IsRadio AndAlso Parent IsNot Nothing Then
                For Each c In Parent.Controls.OfType(Of CymenexBaseCheckbox)()
                    ' Boxes left at the default RadioGroupIndex of -1 clear one another here as if
                    ' they were one group, whereas in DevExpress a check editor with index -1
                    ' belongs to no radio group.
                    If c IsNot Me AndAlso c.IsRadio AndAlso c.Properties.RadioGroupIndex = Properties.RadioGroupIndex Then c.Checked = False
                Next
            End If
            MyBase.OnCheckedChanged(e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Not IsRadio Then MyBase.OnPaint(e) : Return
            ' draw as a radio button
            e.Graphics.Clear(If(Parent IsNot Nothing, Parent.BackColor, BackColor))
            Dim sz = 13, y = (Height - sz) \ 2
            RadioButtonRenderer.DrawRadioButton(e.Graphics, New Point(0, y),
                If(Checked, If(Enabled, VisualStyles.RadioButtonState.CheckedNormal, VisualStyles.RadioButtonState.CheckedDisabled),
                            If(Enabled, VisualStyles.RadioButtonState.UncheckedNormal, VisualStyles.RadioButtonState.UncheckedDisabled)))
            TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(sz + 4, 0, Width - sz - 4, Height), If(Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
        End Sub
    End Class
End Namespace
