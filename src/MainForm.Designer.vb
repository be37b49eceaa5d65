<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits CYMENEX.GoliathNet.Windows.Forms.CYMENEXBaseStandardForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim CYMENEXConditionValidationRule1 As CYMENEX.GoliathNet.Windows.Controls.CYMENEXConditionValidationRule = New CYMENEX.GoliathNet.Windows.Controls.CYMENEXConditionValidationRule()
        Dim TM_CymenexMetaSource1 As CYMENEX.GoliathNet.Windows.Controls.TM_CymenexMetaSource = New CYMENEX.GoliathNet.Windows.Controls.TM_CymenexMetaSource()
        Dim GridFormatRule1 As DevExpress.XtraGrid.GridFormatRule = New DevExpress.XtraGrid.GridFormatRule()
        Dim FormatConditionRuleValue1 As DevExpress.XtraEditors.FormatConditionRuleValue = New DevExpress.XtraEditors.FormatConditionRuleValue()
        Dim CYMENEXConditionValidationRule2 As CYMENEX.GoliathNet.Windows.Controls.CYMENEXConditionValidationRule = New CYMENEX.GoliathNet.Windows.Controls.CYMENEXConditionValidationRule()
        Dim TM_CymenexMetaSource2 As CYMENEX.GoliathNet.Windows.Controls.TM_CymenexMetaSource = New CYMENEX.GoliathNet.Windows.Controls.TM_CymenexMetaSource()
        Dim CYMENEXConditionValidationRule3 As CYMENEX.GoliathNet.Windows.Controls.CYMENEXConditionValidationRule = New CYMENEX.GoliathNet.Windows.Controls.CYMENEXConditionValidationRule()
        Dim TM_CymenexMetaSource3 As CYMENEX.GoliathNet.Windows.Controls.TM_CymenexMetaSource = New CYMENEX.GoliathNet.Windows.Controls.TM_CymenexMetaSource()
        Dim LIC_control_license1 As CYMENEX.GoliathNet.Windows.Controls.LIC_control_license = New CYMENEX.GoliathNet.Windows.Controls.LIC_control_license()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.colnew_mwstproz = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CymenexPercent_RepositoryItem1 = New CYMENEX.GoliathNet.Windows.Controls.GridComponents.CymenexPercent_RepositoryItem()
        Me.WizardControl1 = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWizardPage1 = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.PanelControl_DataRange = New CYMENEX.GoliathNet.Windows.Controls.CYMENEXBasePanelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.lblDataRange2 = New DevExpress.XtraEditors.LabelControl()
        Me.cboDataRange = New DevExpress.XtraEditors.ImageComboBoxEdit()
        Me.PictureEdit2 = New DevExpress.XtraEditors.PictureEdit()
        Me.lblDataRange = New DevExpress.XtraEditors.LabelControl()
        Me.PanelControl_Rollback = New DevExpress.XtraEditors.PanelControl()
        Me.TreeList_PreviousUpdate = New DevExpress.XtraTreeList.TreeList()
        Me.col_new_mwst = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.txtProz = New CYMENEX.GoliathNet.Windows.Controls.GridComponents.CymenexPercent_RepositoryItem()
        Me.col_old_mwst = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.col_old_pkid = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.col_new_pkid = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.PanelControl_Warning = New DevExpress.XtraEditors.PanelControl()
        Me.chkConfirm = New CYMENEX.GoliathNet.Windows.Controls.CymenexBaseCheckbox()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.CymenexBasePanelControl1 = New CYMENEX.GoliathNet.Windows.Controls.CYMENEXBasePanelControl()
        Me.CymenexGridControlDev1 = New CYMENEX.GoliathNet.Windows.Controls.GridComponents.CYMENEXGridControlDev()
        Me.AllgmwstkeyBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.MwStKey_DS = New TelneTra.MwStKey_DS()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colpk_id = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colkennung = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colfibukey = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colmwstproz = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colsteuersatz = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colstandard = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colfibuexportkey = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colaktiv = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colerst_user = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colerst_dat = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.coledit_user = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.coledit_dat = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colpmks_gruppe = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colpmks_fibukey = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colpmks_steuersatz = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CymenexBaseToolbarForGrids1 = New CYMENEX.GoliathNet.Windows.Controls.GridComponents.CYMENEXBaseToolbarForGrids()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        Me.chkRollbackUpdate = New CYMENEX.GoliathNet.Windows.Controls.CymenexBaseCheckbox()
        Me.chkDirectUpdate = New CYMENEX.GoliathNet.Windows.Controls.CymenexBaseCheckbox()
        Me.Root = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.SimpleLabelItem1 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.EmptySpaceItem4 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem5 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem_Warning = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem6 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem7 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem_Rollback = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem_DataRange = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem8 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.WizardPage_MwStKey = New DevExpress.XtraWizard.WizardPage()
        Me.CompletionWizardPage1 = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.lblProgressTitle = New DevExpress.XtraEditors.LabelControl()
        Me.lblProgressMessage2 = New DevExpress.XtraEditors.LabelControl()
        Me.lblProgressMessage1 = New DevExpress.XtraEditors.LabelControl()
        Me.ProgressBarControl2 = New DevExpress.XtraEditors.ProgressBarControl()
        Me.ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
        Me.WizardPage_Konten = New DevExpress.XtraWizard.WizardPage()
        Me.MwSt_KontenWizard1 = New TelneTra.MwSt_KontenWizard()
        Me.col_kennung = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        CType(Me.BackgroundPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BackgroundPanel.SuspendLayout()
        CType(Me.DefaultBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CymenexPercent_RepositoryItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardControl1.SuspendLayout()
        Me.WelcomeWizardPage1.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.PanelControl_DataRange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl_DataRange.SuspendLayout()
        CType(Me.cboDataRange.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl_Rollback, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl_Rollback.SuspendLayout()
        CType(Me.TreeList_PreviousUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProz, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl_Warning, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl_Warning.SuspendLayout()
        CType(Me.chkConfirm.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.CymenexBasePanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CymenexBasePanelControl1.SuspendLayout()
        CType(Me.CymenexGridControlDev1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AllgmwstkeyBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MwStKey_DS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CymenexBaseToolbarForGrids1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRollbackUpdate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDirectUpdate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Root, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem_Warning, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem_Rollback, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem_DataRange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardPage_MwStKey.SuspendLayout()
        Me.CompletionWizardPage1.SuspendLayout()
        CType(Me.ProgressBarControl2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardPage_Konten.SuspendLayout()
        CType(Me.MwSt_KontenWizard1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BackgroundPanel
        '
        Me.BackgroundPanel.Controls.Add(Me.WizardControl1)
        Me.BackgroundPanel.Size = New System.Drawing.Size(972, 606)
        '
        'DefaultBarManager
        '
        '
        'colnew_mwstproz
        '
        Me.colnew_mwstproz.Caption = "MwSt % Neu"
        Me.colnew_mwstproz.ColumnEdit = Me.CymenexPercent_RepositoryItem1
        Me.colnew_mwstproz.FieldName = "new_mwstproz"
        Me.colnew_mwstproz.Name = "colnew_mwstproz"
        Me.colnew_mwstproz.Visible = True
        Me.colnew_mwstproz.VisibleIndex = 1
        '
        'CymenexPercent_RepositoryItem1
        '
        Me.CymenexPercent_RepositoryItem1.AutoHeight = False
        Me.CymenexPercent_RepositoryItem1.Name = "CymenexPercent_RepositoryItem1"
        '
        'WizardControl1
        '
        Me.WizardControl1.Controls.Add(Me.WelcomeWizardPage1)
        Me.WizardControl1.Controls.Add(Me.WizardPage_MwStKey)
        Me.WizardControl1.Controls.Add(Me.CompletionWizardPage1)
        Me.WizardControl1.Controls.Add(Me.WizardPage_Konten)
        Me.WizardControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardControl1.Name = "WizardControl1"
        Me.WizardControl1.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage1, Me.WizardPage_MwStKey, Me.WizardPage_Konten, Me.CompletionWizardPage1})
        Me.WizardControl1.Size = New System.Drawing.Size(968, 602)
        '
        'WelcomeWizardPage1
        '
        Me.WelcomeWizardPage1.Controls.Add(Me.LayoutControl1)
        Me.WelcomeWizardPage1.Name = "WelcomeWizardPage1"
        Me.WelcomeWizardPage1.Size = New System.Drawing.Size(751, 470)
        Me.WelcomeWizardPage1.Text = "Willkommen beim CYMENEX MwSt Aktualisierungsassistenten"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.PanelControl_DataRange)
        Me.LayoutControl1.Controls.Add(Me.PanelControl_Rollback)
        Me.LayoutControl1.Controls.Add(Me.PanelControl_Warning)
        Me.LayoutControl1.Controls.Add(Me.chkRollbackUpdate)
        Me.LayoutControl1.Controls.Add(Me.chkDirectUpdate)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(1169, 158, 650, 400)
        Me.LayoutControl1.Root = Me.Root
        Me.LayoutControl1.Size = New System.Drawing.Size(751, 470)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'PanelControl_DataRange
        '
        Me.PanelControl_DataRange.Controls.Add(Me.LabelControl3)
        Me.PanelControl_DataRange.Controls.Add(Me.lblDataRange2)
        Me.PanelControl_DataRange.Controls.Add(Me.cboDataRange)
        Me.PanelControl_DataRange.Controls.Add(Me.PictureEdit2)
        Me.PanelControl_DataRange.Controls.Add(Me.lblDataRange)
        Me.PanelControl_DataRange.Location = New System.Drawing.Point(76, 350)
        Me.PanelControl_DataRange.Name = "PanelControl_DataRange"
        Me.PanelControl_DataRange.Size = New System.Drawing.Size(600, 56)
        Me.PanelControl_DataRange.TabIndex = 8
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(65, 30)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(128, 13)
        Me.LabelControl3.TabIndex = 9
        Me.LabelControl3.Text = "Nur Projekte die nach oder"
        '
        'lblDataRange2
        '
        Me.lblDataRange2.Location = New System.Drawing.Point(280, 30)
        Me.lblDataRange2.Name = "lblDataRange2"
        Me.lblDataRange2.Size = New System.Drawing.Size(140, 13)
        Me.lblDataRange2.TabIndex = 6
        Me.lblDataRange2.Text = "erstellt wurden konvertieren."
        Me.lblDataRange2.UseMnemonic = False
        '
        'cboDataRange
        '
        Me.cboDataRange.Location = New System.Drawing.Point(199, 27)
        Me.cboDataRange.MenuManager = Me.DefaultBarManager
        Me.cboDataRange.Name = "cboDataRange"
        Me.cboDataRange.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cboDataRange.Properties.Appearance.Options.UseFont = True
        Me.cboDataRange.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboDataRange.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("2018", 2018, -1), New DevExpress.XtraEditors.Controls.ImageComboBoxItem("2019", 2019, -1), New DevExpress.XtraEditors.Controls.ImageComboBoxItem("2020", 2020, -1)})
        Me.cboDataRange.Size = New System.Drawing.Size(75, 20)
        Me.cboDataRange.TabIndex = 8
        '
        'PictureEdit2
        '
        Me.PictureEdit2.EditValue = Global.TelneTra.My.Resources.Resources.today_32x32
        Me.PictureEdit2.Location = New System.Drawing.Point(10, 8)
        Me.PictureEdit2.MenuManager = Me.DefaultBarManager
        Me.PictureEdit2.Name = "PictureEdit2"
        Me.PictureEdit2.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.PictureEdit2.Properties.Appearance.Options.UseBackColor = True
        Me.PictureEdit2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PictureEdit2.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit2.Size = New System.Drawing.Size(42, 42)
        Me.PictureEdit2.TabIndex = 6
        '
        'lblDataRange
        '
        Me.lblDataRange.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblDataRange.Appearance.Options.UseFont = True
        Me.lblDataRange.Location = New System.Drawing.Point(67, 5)
        Me.lblDataRange.Name = "lblDataRange"
        Me.lblDataRange.Size = New System.Drawing.Size(126, 16)
        Me.lblDataRange.TabIndex = 6
        Me.lblDataRange.Text = "Datumsabgrenzung"
        '
        'PanelControl_Rollback
        '
        Me.PanelControl_Rollback.Controls.Add(Me.TreeList_PreviousUpdate)
        Me.PanelControl_Rollback.Location = New System.Drawing.Point(76, 263)
        Me.PanelControl_Rollback.Name = "PanelControl_Rollback"
        Me.PanelControl_Rollback.Size = New System.Drawing.Size(600, 83)
        Me.PanelControl_Rollback.TabIndex = 7
        '
        'TreeList_PreviousUpdate
        '
        Me.TreeList_PreviousUpdate.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.TreeList_PreviousUpdate.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.col_new_mwst, Me.col_old_mwst, Me.col_old_pkid, Me.col_new_pkid, Me.col_kennung})
        Me.TreeList_PreviousUpdate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList_PreviousUpdate.Location = New System.Drawing.Point(2, 2)
        Me.TreeList_PreviousUpdate.MenuManager = Me.DefaultBarManager
        Me.TreeList_PreviousUpdate.Name = "TreeList_PreviousUpdate"
        Me.TreeList_PreviousUpdate.OptionsBehavior.ReadOnly = True
        Me.TreeList_PreviousUpdate.OptionsView.ShowFilterPanelMode = DevExpress.XtraTreeList.ShowFilterPanelMode.Never
        Me.TreeList_PreviousUpdate.OptionsView.ShowFirstLines = False
        Me.TreeList_PreviousUpdate.OptionsView.ShowHorzLines = False
        Me.TreeList_PreviousUpdate.OptionsView.ShowIndicator = False
        Me.TreeList_PreviousUpdate.OptionsView.ShowRoot = False
        Me.TreeList_PreviousUpdate.OptionsView.ShowTreeLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.TreeList_PreviousUpdate.OptionsView.ShowVertLines = False
        Me.TreeList_PreviousUpdate.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.txtProz})
        Me.TreeList_PreviousUpdate.Size = New System.Drawing.Size(596, 79)
        Me.TreeList_PreviousUpdate.TabIndex = 7
        '
        'col_new_mwst
        '
        Me.col_new_mwst.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.col_new_mwst.AppearanceHeader.Options.UseFont = True
        Me.col_new_mwst.Caption = "Aktuelle MwSt"
        Me.col_new_mwst.ColumnEdit = Me.txtProz
        Me.col_new_mwst.FieldName = "Current MwSt"
        Me.col_new_mwst.Name = "col_new_mwst"
        Me.col_new_mwst.Visible = True
        Me.col_new_mwst.VisibleIndex = 0
        '
        'txtProz
        '
        Me.txtProz.AutoHeight = False
        Me.txtProz.Name = "txtProz"
        '
        'col_old_mwst
        '
        Me.col_old_mwst.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.col_old_mwst.AppearanceHeader.Options.UseFont = True
        Me.col_old_mwst.Caption = "Vorherige MwSt"
        Me.col_old_mwst.ColumnEdit = Me.txtProz
        Me.col_old_mwst.FieldName = "Previous MwSt"
        Me.col_old_mwst.Name = "col_old_mwst"
        Me.col_old_mwst.Visible = True
        Me.col_old_mwst.VisibleIndex = 1
        '
        'col_old_pkid
        '
        Me.col_old_pkid.Caption = "Alte PK-Id"
        Me.col_old_pkid.FieldName = "col_old_pkid"
        Me.col_old_pkid.Name = "col_old_pkid"
        '
        'col_new_pkid
        '
        Me.col_new_pkid.Caption = "Neue PK-Id"
        Me.col_new_pkid.FieldName = "col_new_pkid"
        Me.col_new_pkid.Name = "col_new_pkid"
        '
        'PanelControl_Warning
        '
        Me.PanelControl_Warning.Controls.Add(Me.chkConfirm)
        Me.PanelControl_Warning.Controls.Add(Me.LabelControl2)
        Me.PanelControl_Warning.Controls.Add(Me.LabelControl1)
        Me.PanelControl_Warning.Controls.Add(Me.PictureEdit1)
        Me.PanelControl_Warning.Location = New System.Drawing.Point(76, 151)
        Me.PanelControl_Warning.Name = "PanelControl_Warning"
        Me.PanelControl_Warning.Size = New System.Drawing.Size(600, 98)
        Me.PanelControl_Warning.TabIndex = 6
        '
        'chkConfirm
        '
        Me.chkConfirm.BusinessObjectEvaluated = True
        Me.chkConfirm.Location = New System.Drawing.Point(67, 66)
        Me.chkConfirm.MenuManager = Me.DefaultBarManager
        Me.chkConfirm.Name = "chkConfirm"
        Me.chkConfirm.ParentContainer = Me
        CYMENEXConditionValidationRule1.ErrorText = ""
        CYMENEXConditionValidationRule1.pmks_tm_sfmetaSource = Nothing
        Me.chkConfirm.pmks_ConditionValidationRule = CYMENEXConditionValidationRule1
        Me.chkConfirm.pmks_labelobject = Nothing
        Me.chkConfirm.pmks_layoutmanagerobject = Nothing
        Me.chkConfirm.pmks_tm_istranslatable = True
        TM_CymenexMetaSource1.Database = ""
        TM_CymenexMetaSource1.Fieldname = ""
        TM_CymenexMetaSource1.Tablename = ""
        Me.chkConfirm.pmks_tm_mksmetaSource = TM_CymenexMetaSource1
        Me.chkConfirm.pmks_tm_sfmetaSource = ""
        Me.chkConfirm.pmks_tm_translationSource = CYMENEX.GoliathNet.Windows.Controls.TM_ControlTranslationSource.Dict
        Me.chkConfirm.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chkConfirm.Properties.Appearance.Options.UseFont = True
        Me.chkConfirm.Properties.Caption = "Ich bestätige die eingegebenen Daten und möchte mit der Konvertierung beginnen"
        Me.chkConfirm.Size = New System.Drawing.Size(494, 20)
        Me.chkConfirm.StyleController = Me.LayoutControl2
        Me.chkConfirm.TabIndex = 5
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.CymenexBasePanelControl1)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.Root = Me.LayoutControlGroup1
        Me.LayoutControl2.Size = New System.Drawing.Size(936, 459)
        Me.LayoutControl2.TabIndex = 3
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'CymenexBasePanelControl1
        '
        Me.CymenexBasePanelControl1.Controls.Add(Me.CymenexGridControlDev1)
        Me.CymenexBasePanelControl1.Controls.Add(Me.CymenexBaseToolbarForGrids1)
        Me.CymenexBasePanelControl1.Location = New System.Drawing.Point(12, 12)
        Me.CymenexBasePanelControl1.Name = "CymenexBasePanelControl1"
        Me.CymenexBasePanelControl1.Size = New System.Drawing.Size(912, 435)
        Me.CymenexBasePanelControl1.TabIndex = 2
        '
        'CymenexGridControlDev1
        '
        Me.CymenexGridControlDev1.DataSource = Me.AllgmwstkeyBindingSource
        Me.CymenexGridControlDev1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CymenexGridControlDev1.EmbeddedNavigator.Buttons.Append.Visible = False
        Me.CymenexGridControlDev1.EmbeddedNavigator.Buttons.CancelEdit.Visible = False
        Me.CymenexGridControlDev1.EmbeddedNavigator.Buttons.Edit.Visible = False
        Me.CymenexGridControlDev1.EmbeddedNavigator.Buttons.EndEdit.Visible = False
        Me.CymenexGridControlDev1.EmbeddedNavigator.Buttons.Remove.Visible = False
        Me.CymenexGridControlDev1.Location = New System.Drawing.Point(2, 28)
        Me.CymenexGridControlDev1.MainView = Me.GridView1
        Me.CymenexGridControlDev1.MenuManager = Me.DefaultBarManager
        Me.CymenexGridControlDev1.Name = "CymenexGridControlDev1"
        Me.CymenexGridControlDev1.pmks_Allow_CellSelection = True
        Me.CymenexGridControlDev1.pmks_Allow_MultiSelect = False
        Me.CymenexGridControlDev1.pmks_AllowToGetCheckedSelection = True
        Me.CymenexGridControlDev1.pmks_Grid_DB_Name = "ERPDATA"
        Me.CymenexGridControlDev1.pmks_Grid_DB_Typ = "T"
        Me.CymenexGridControlDev1.pmks_Grid_TableName = "Allg_mwstkey"
        Me.CymenexGridControlDev1.pmks_GridBezeichnung = "Allg_mwstkey"
        Me.CymenexGridControlDev1.pmks_GridDReadOnly = True
        Me.CymenexGridControlDev1.pmks_GridID = "c4ec54d8-0e13-4391-be8a-61bc757c2e29"
        Me.CymenexGridControlDev1.pmks_tag_fieldname_pk = "pk_id"
        Me.CymenexGridControlDev1.pmks_Toolbar = Nothing
        Me.CymenexGridControlDev1.pmks_use_grid_without_toolbar = False
        Me.CymenexGridControlDev1.pmks_useCheckboxSelection = False
        Me.CymenexGridControlDev1.pmks_useDevExpressCheckboxSelection = False
        Me.CymenexGridControlDev1.Pmks_validate_Properties = True
        Me.CymenexGridControlDev1.pmks_WkzSourceFieldname = ""
        Me.CymenexGridControlDev1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.CymenexPercent_RepositoryItem1})
        Me.CymenexGridControlDev1.Size = New System.Drawing.Size(908, 405)
        Me.CymenexGridControlDev1.TabIndex = 1
        Me.CymenexGridControlDev1.UseEmbeddedNavigator = True
        Me.CymenexGridControlDev1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'AllgmwstkeyBindingSource
        '
        Me.AllgmwstkeyBindingSource.DataMember = "allg_mwstkey"
        Me.AllgmwstkeyBindingSource.DataSource = Me.MwStKey_DS
        '
        'MwStKey_DS
        '
        Me.MwStKey_DS.DataSetName = "MwStKey_DS"
        Me.MwStKey_DS.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colpk_id, Me.colkennung, Me.colfibukey, Me.colmwstproz, Me.colnew_mwstproz, Me.colsteuersatz, Me.colstandard, Me.colfibuexportkey, Me.colaktiv, Me.colerst_user, Me.colerst_dat, Me.coledit_user, Me.coledit_dat, Me.colpmks_gruppe, Me.colpmks_fibukey, Me.colpmks_steuersatz})
        GridFormatRule1.Column = Me.colnew_mwstproz
        GridFormatRule1.Name = "Format_new_mwst"
        FormatConditionRuleValue1.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        FormatConditionRuleValue1.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        FormatConditionRuleValue1.Appearance.Options.UseBackColor = True
        FormatConditionRuleValue1.Appearance.Options.UseFont = True
        FormatConditionRuleValue1.Condition = DevExpress.XtraEditors.FormatCondition.Greater
        FormatConditionRuleValue1.Value1 = CType(0S, Short)
        GridFormatRule1.Rule = FormatConditionRuleValue1
        Me.GridView1.FormatRules.Add(GridFormatRule1)
        Me.GridView1.GridControl = Me.CymenexGridControlDev1
        Me.GridView1.GroupCount = 1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.colpmks_gruppe, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'colpk_id
        '
        Me.colpk_id.FieldName = "pk_id"
        Me.colpk_id.Name = "colpk_id"
        '
        'colkennung
        '
        Me.colkennung.FieldName = "kennung"
        Me.colkennung.Name = "colkennung"
        '
        'colfibukey
        '
        Me.colfibukey.FieldName = "fibukey"
        Me.colfibukey.Name = "colfibukey"
        Me.colfibukey.Visible = True
        Me.colfibukey.VisibleIndex = 2
        '
        'colmwstproz
        '
        Me.colmwstproz.ColumnEdit = Me.CymenexPercent_RepositoryItem1
        Me.colmwstproz.FieldName = "mwstproz"
        Me.colmwstproz.Name = "colmwstproz"
        Me.colmwstproz.Visible = True
        Me.colmwstproz.VisibleIndex = 0
        '
        'colsteuersatz
        '
        Me.colsteuersatz.FieldName = "steuersatz"
        Me.colsteuersatz.Name = "colsteuersatz"
        Me.colsteuersatz.Visible = True
        Me.colsteuersatz.VisibleIndex = 3
        '
        'colstandard
        '
        Me.colstandard.FieldName = "standard"
        Me.colstandard.Name = "colstandard"
        Me.colstandard.Visible = True
        Me.colstandard.VisibleIndex = 4
        '
        'colfibuexportkey
        '
        Me.colfibuexportkey.FieldName = "fibuexportkey"
        Me.colfibuexportkey.Name = "colfibuexportkey"
        '
        'colaktiv
        '
        Me.colaktiv.FieldName = "aktiv"
        Me.colaktiv.Name = "colaktiv"
        Me.colaktiv.Visible = True
        Me.colaktiv.VisibleIndex = 5
        '
        'colerst_user
        '
        Me.colerst_user.FieldName = "erst_user"
        Me.colerst_user.Name = "colerst_user"
        '
        'colerst_dat
        '
        Me.colerst_dat.FieldName = "erst_dat"
        Me.colerst_dat.Name = "colerst_dat"
        Me.colerst_dat.Visible = True
        Me.colerst_dat.VisibleIndex = 8
        '
        'coledit_user
        '
        Me.coledit_user.FieldName = "edit_user"
        Me.coledit_user.Name = "coledit_user"
        '
        'coledit_dat
        '
        Me.coledit_dat.FieldName = "edit_dat"
        Me.coledit_dat.Name = "coledit_dat"
        '
        'colpmks_gruppe
        '
        Me.colpmks_gruppe.FieldName = "pmks_gruppe"
        Me.colpmks_gruppe.Name = "colpmks_gruppe"
        Me.colpmks_gruppe.Visible = True
        Me.colpmks_gruppe.VisibleIndex = 7
        '
        'colpmks_fibukey
        '
        Me.colpmks_fibukey.FieldName = "pmks_fibukey"
        Me.colpmks_fibukey.Name = "colpmks_fibukey"
        Me.colpmks_fibukey.Visible = True
        Me.colpmks_fibukey.VisibleIndex = 6
        '
        'colpmks_steuersatz
        '
        Me.colpmks_steuersatz.FieldName = "pmks_steuersatz"
        Me.colpmks_steuersatz.Name = "colpmks_steuersatz"
        Me.colpmks_steuersatz.Visible = True
        Me.colpmks_steuersatz.VisibleIndex = 7
        '
        'CymenexBaseToolbarForGrids1
        '
        Me.CymenexBaseToolbarForGrids1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CymenexBaseToolbarForGrids1.Location = New System.Drawing.Point(2, 2)
        Me.CymenexBaseToolbarForGrids1.MaximumSize = New System.Drawing.Size(0, 26)
        Me.CymenexBaseToolbarForGrids1.Name = "CymenexBaseToolbarForGrids1"
        Me.CymenexBaseToolbarForGrids1.ParentContainer = Me
        Me.CymenexBaseToolbarForGrids1.pmks_allow_add = False
        Me.CymenexBaseToolbarForGrids1.pmks_allow_delete = False
        Me.CymenexBaseToolbarForGrids1.pmks_allow_edit = False
        Me.CymenexBaseToolbarForGrids1.pmks_allow_export = True
        Me.CymenexBaseToolbarForGrids1.pmks_allow_extented_search = False
        Me.CymenexBaseToolbarForGrids1.pmks_allow_fulltext_search = False
        Me.CymenexBaseToolbarForGrids1.pmks_allow_layout = True
        Me.CymenexBaseToolbarForGrids1.pmks_allow_printing = True
        Me.CymenexBaseToolbarForGrids1.pmks_allow_save = False
        Me.CymenexBaseToolbarForGrids1.pmks_allow_settings = True
        Me.CymenexBaseToolbarForGrids1.pmks_allow_undo = False
        Me.CymenexBaseToolbarForGrids1.pmks_baseGrid = Me.CymenexGridControlDev1
        Me.CymenexBaseToolbarForGrids1.pmks_Change_Color_for_CboFullTextSearch = System.Drawing.Color.White
        Me.CymenexBaseToolbarForGrids1.pmks_custom_layoutId = ""
        Me.CymenexBaseToolbarForGrids1.pmks_EditText = ""
        Me.CymenexBaseToolbarForGrids1.pmks_exclude_fields_fromPreview = ""
        Me.CymenexBaseToolbarForGrids1.pmks_ExtendedSearchControl_1 = Nothing
        Me.CymenexBaseToolbarForGrids1.pmks_ExtendedSearchControl_2 = Nothing
        Me.CymenexBaseToolbarForGrids1.pmks_ExtendedSearchControl_3 = Nothing
        Me.CymenexBaseToolbarForGrids1.pmks_Grid_DB_Name = "ERPDATA"
        Me.CymenexBaseToolbarForGrids1.pmks_Grid_DB_Typ = "T"
        Me.CymenexBaseToolbarForGrids1.pmks_Grid_TableName = "Allg_mwstkey"
        Me.CymenexBaseToolbarForGrids1.pmks_gridControlDev = Me.CymenexGridControlDev1
        Me.CymenexBaseToolbarForGrids1.pmks_gridControlSF = Nothing
        Me.CymenexBaseToolbarForGrids1.pmks_gridControlVertical = Nothing
        Me.CymenexBaseToolbarForGrids1.pmks_gridServerControl = Nothing
        Me.CymenexBaseToolbarForGrids1.pmks_hide_allways_SelectAllButtons = False
        Me.CymenexBaseToolbarForGrids1.pmks_max_records_without_Warning = 5000
        Me.CymenexBaseToolbarForGrids1.pmks_never_allow_export = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_allow_layout = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_allow_printing = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_allow_settings = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_collapse_toolbar = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_automerge = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_Show_FilterRow = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_Show_FindPanel = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_Footer = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_GridTitle = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_Show_GroupedColumns = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_Show_GroupPanel = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_HorzLines = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_MarkRecords = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_ModifyCaptions = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_ModifyLayout = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_Navigator = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_Preview = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_PreviewField = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_PreviewLineCounter = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_RestoreLayout = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_RestoreLayoutFor = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_SaveLayout = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_SaveLayoutFor = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_VerticalLines = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_show_ZebraLines = False
        Me.CymenexBaseToolbarForGrids1.pmks_never_use_SaveAndRestoreLayout = False
        Me.CymenexBaseToolbarForGrids1.pmks_querdruck = False
        Me.CymenexBaseToolbarForGrids1.pmks_savelayout = False
        Me.CymenexBaseToolbarForGrids1.pmks_show_allways_SelectAllButtons = False
        Me.CymenexBaseToolbarForGrids1.pmks_show_collapsegroup = False
        Me.CymenexBaseToolbarForGrids1.pmks_show_expandgroup = False
        Me.CymenexBaseToolbarForGrids1.pmks_Show_RefreshButton = True
        Me.CymenexBaseToolbarForGrids1.pmks_Show_titlebar = False
        Me.CymenexBaseToolbarForGrids1.pmks_titleBar_Translationkey = ""
        Me.CymenexBaseToolbarForGrids1.pmks_titleBarText = "Titel der Liste"
        Me.CymenexBaseToolbarForGrids1.pmks_Work_In_ServerMode = False
        Me.CymenexBaseToolbarForGrids1.Size = New System.Drawing.Size(908, 26)
        Me.CymenexBaseToolbarForGrids1.TabIndex = 1
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem3})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(936, 459)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.CymenexBasePanelControl1
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(916, 439)
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextVisible = False
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(67, 34)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(453, 26)
        Me.LabelControl2.TabIndex = 2
        Me.LabelControl2.Text = "Die Daten in der Datenbank wurden noch nicht durch das Koventierungsdashboard ange" & _
    "passt. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Alle Daten werden jetzt konvertiert. Bitte Bestätigen Sie die komp" & _
    "lette Konvertierung. "
        Me.LabelControl2.UseMnemonic = False
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(67, 11)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(64, 16)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "Warnung!"
        '
        'PictureEdit1
        '
        Me.PictureEdit1.EditValue = Global.TelneTra.My.Resources.Resources.warning_32x32
        Me.PictureEdit1.Location = New System.Drawing.Point(11, 11)
        Me.PictureEdit1.MenuManager = Me.DefaultBarManager
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.PictureEdit1.Properties.Appearance.Options.UseBackColor = True
        Me.PictureEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PictureEdit1.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.PictureEdit1.Size = New System.Drawing.Size(42, 42)
        Me.PictureEdit1.TabIndex = 0
        '
        'chkRollbackUpdate
        '
        Me.chkRollbackUpdate.BusinessObjectEvaluated = True
        Me.chkRollbackUpdate.Location = New System.Drawing.Point(76, 105)
        Me.chkRollbackUpdate.MenuManager = Me.DefaultBarManager
        Me.chkRollbackUpdate.Name = "chkRollbackUpdate"
        Me.chkRollbackUpdate.ParentContainer = Me
        CYMENEXConditionValidationRule2.ErrorText = ""
        CYMENEXConditionValidationRule2.pmks_tm_sfmetaSource = Nothing
        Me.chkRollbackUpdate.pmks_ConditionValidationRule = CYMENEXConditionValidationRule2
        Me.chkRollbackUpdate.pmks_labelobject = Nothing
        Me.chkRollbackUpdate.pmks_layoutmanagerobject = Nothing
        Me.chkRollbackUpdate.pmks_tm_istranslatable = True
        TM_CymenexMetaSource2.Database = ""
        TM_CymenexMetaSource2.Fieldname = ""
        TM_CymenexMetaSource2.Tablename = ""
        Me.chkRollbackUpdate.pmks_tm_mksmetaSource = TM_CymenexMetaSource2
        Me.chkRollbackUpdate.pmks_tm_sfmetaSource = ""
        Me.chkRollbackUpdate.pmks_tm_translationSource = CYMENEX.GoliathNet.Windows.Controls.TM_ControlTranslationSource.Dict
        Me.chkRollbackUpdate.Properties.Caption = "MwSt Aktualisierung rückgängig machen"
        Me.chkRollbackUpdate.Properties.CheckBoxOptions.Style = DevExpress.XtraEditors.Controls.CheckBoxStyle.Radio
        Me.chkRollbackUpdate.Properties.RadioGroupIndex = 1
        Me.chkRollbackUpdate.Size = New System.Drawing.Size(600, 20)
        Me.chkRollbackUpdate.StyleController = Me.LayoutControl1
        Me.chkRollbackUpdate.TabIndex = 5
        Me.chkRollbackUpdate.TabStop = False
        '
        'chkDirectUpdate
        '
        Me.chkDirectUpdate.BusinessObjectEvaluated = True
        Me.chkDirectUpdate.EditValue = True
        Me.chkDirectUpdate.Location = New System.Drawing.Point(76, 81)
        Me.chkDirectUpdate.MenuManager = Me.DefaultBarManager
        Me.chkDirectUpdate.Name = "chkDirectUpdate"
        Me.chkDirectUpdate.ParentContainer = Me
        CYMENEXConditionValidationRule3.ErrorText = ""
        CYMENEXConditionValidationRule3.pmks_tm_sfmetaSource = Nothing
        Me.chkDirectUpdate.pmks_ConditionValidationRule = CYMENEXConditionValidationRule3
        Me.chkDirectUpdate.pmks_labelobject = Nothing
        Me.chkDirectUpdate.pmks_layoutmanagerobject = Nothing
        Me.chkDirectUpdate.pmks_tm_istranslatable = True
        TM_CymenexMetaSource3.Database = ""
        TM_CymenexMetaSource3.Fieldname = ""
        TM_CymenexMetaSource3.Tablename = ""
        Me.chkDirectUpdate.pmks_tm_mksmetaSource = TM_CymenexMetaSource3
        Me.chkDirectUpdate.pmks_tm_sfmetaSource = ""
        Me.chkDirectUpdate.pmks_tm_translationSource = CYMENEX.GoliathNet.Windows.Controls.TM_ControlTranslationSource.Dict
        Me.chkDirectUpdate.Properties.Caption = "MwSt Aktualisierung"
        Me.chkDirectUpdate.Properties.CheckBoxOptions.Style = DevExpress.XtraEditors.Controls.CheckBoxStyle.Radio
        Me.chkDirectUpdate.Properties.RadioGroupIndex = 1
        Me.chkDirectUpdate.Size = New System.Drawing.Size(600, 20)
        Me.chkDirectUpdate.StyleController = Me.LayoutControl1
        Me.chkDirectUpdate.TabIndex = 4
        '
        'Root
        '
        Me.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.Root.GroupBordersVisible = False
        Me.Root.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.EmptySpaceItem1, Me.EmptySpaceItem2, Me.EmptySpaceItem3, Me.SimpleLabelItem1, Me.EmptySpaceItem4, Me.EmptySpaceItem5, Me.LayoutControlItem_Warning, Me.EmptySpaceItem6, Me.EmptySpaceItem7, Me.LayoutControlItem_Rollback, Me.LayoutControlItem_DataRange, Me.EmptySpaceItem8})
        Me.Root.Name = "Root"
        Me.Root.Size = New System.Drawing.Size(751, 470)
        Me.Root.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.chkDirectUpdate
        Me.LayoutControlItem1.Location = New System.Drawing.Point(64, 69)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(604, 24)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.chkRollbackUpdate
        Me.LayoutControlItem2.Location = New System.Drawing.Point(64, 93)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(604, 24)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(64, 117)
        Me.EmptySpaceItem1.MaxSize = New System.Drawing.Size(0, 22)
        Me.EmptySpaceItem1.MinSize = New System.Drawing.Size(10, 22)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(604, 22)
        Me.EmptySpaceItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(37, 0)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(631, 39)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 0)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(37, 450)
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'SimpleLabelItem1
        '
        Me.SimpleLabelItem1.AllowHotTrack = False
        Me.SimpleLabelItem1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.SimpleLabelItem1.AppearanceItemCaption.Options.UseFont = True
        Me.SimpleLabelItem1.Location = New System.Drawing.Point(37, 39)
        Me.SimpleLabelItem1.Name = "SimpleLabelItem1"
        Me.SimpleLabelItem1.Size = New System.Drawing.Size(631, 20)
        Me.SimpleLabelItem1.Text = "Aktualisierungs-Optionen"
        Me.SimpleLabelItem1.TextSize = New System.Drawing.Size(164, 16)
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = False
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(37, 69)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(27, 381)
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = False
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(37, 59)
        Me.EmptySpaceItem5.MaxSize = New System.Drawing.Size(0, 10)
        Me.EmptySpaceItem5.MinSize = New System.Drawing.Size(10, 10)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(631, 10)
        Me.EmptySpaceItem5.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem_Warning
        '
        Me.LayoutControlItem_Warning.Control = Me.PanelControl_Warning
        Me.LayoutControlItem_Warning.Location = New System.Drawing.Point(64, 139)
        Me.LayoutControlItem_Warning.MaxSize = New System.Drawing.Size(604, 102)
        Me.LayoutControlItem_Warning.MinSize = New System.Drawing.Size(604, 102)
        Me.LayoutControlItem_Warning.Name = "LayoutControlItem_Warning"
        Me.LayoutControlItem_Warning.Size = New System.Drawing.Size(604, 102)
        Me.LayoutControlItem_Warning.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem_Warning.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem_Warning.TextVisible = False
        '
        'EmptySpaceItem6
        '
        Me.EmptySpaceItem6.AllowHotTrack = False
        Me.EmptySpaceItem6.Location = New System.Drawing.Point(64, 398)
        Me.EmptySpaceItem6.Name = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Size = New System.Drawing.Size(604, 52)
        Me.EmptySpaceItem6.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem7
        '
        Me.EmptySpaceItem7.AllowHotTrack = False
        Me.EmptySpaceItem7.Location = New System.Drawing.Point(668, 0)
        Me.EmptySpaceItem7.Name = "EmptySpaceItem7"
        Me.EmptySpaceItem7.Size = New System.Drawing.Size(63, 450)
        Me.EmptySpaceItem7.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem_Rollback
        '
        Me.LayoutControlItem_Rollback.Control = Me.PanelControl_Rollback
        Me.LayoutControlItem_Rollback.Location = New System.Drawing.Point(64, 251)
        Me.LayoutControlItem_Rollback.Name = "LayoutControlItem_Rollback"
        Me.LayoutControlItem_Rollback.Size = New System.Drawing.Size(604, 87)
        Me.LayoutControlItem_Rollback.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem_Rollback.TextVisible = False
        '
        'LayoutControlItem_DataRange
        '
        Me.LayoutControlItem_DataRange.Control = Me.PanelControl_DataRange
        Me.LayoutControlItem_DataRange.Location = New System.Drawing.Point(64, 338)
        Me.LayoutControlItem_DataRange.MaxSize = New System.Drawing.Size(604, 60)
        Me.LayoutControlItem_DataRange.MinSize = New System.Drawing.Size(604, 60)
        Me.LayoutControlItem_DataRange.Name = "LayoutControlItem_DataRange"
        Me.LayoutControlItem_DataRange.Size = New System.Drawing.Size(604, 60)
        Me.LayoutControlItem_DataRange.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem_DataRange.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem_DataRange.TextVisible = False
        '
        'EmptySpaceItem8
        '
        Me.EmptySpaceItem8.AllowHotTrack = False
        Me.EmptySpaceItem8.Location = New System.Drawing.Point(64, 241)
        Me.EmptySpaceItem8.MaxSize = New System.Drawing.Size(0, 10)
        Me.EmptySpaceItem8.MinSize = New System.Drawing.Size(10, 10)
        Me.EmptySpaceItem8.Name = "EmptySpaceItem8"
        Me.EmptySpaceItem8.Size = New System.Drawing.Size(604, 10)
        Me.EmptySpaceItem8.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.EmptySpaceItem8.TextSize = New System.Drawing.Size(0, 0)
        '
        'WizardPage_MwStKey
        '
        Me.WizardPage_MwStKey.Controls.Add(Me.LayoutControl2)
        Me.WizardPage_MwStKey.DescriptionText = "MwSt-Sätze überprüfen"
        Me.WizardPage_MwStKey.Name = "WizardPage_MwStKey"
        Me.WizardPage_MwStKey.Size = New System.Drawing.Size(936, 459)
        Me.WizardPage_MwStKey.Text = "MwSt Aktualisierung"
        '
        'CompletionWizardPage1
        '
        Me.CompletionWizardPage1.Controls.Add(Me.lblProgressTitle)
        Me.CompletionWizardPage1.Controls.Add(Me.lblProgressMessage2)
        Me.CompletionWizardPage1.Controls.Add(Me.lblProgressMessage1)
        Me.CompletionWizardPage1.Controls.Add(Me.ProgressBarControl2)
        Me.CompletionWizardPage1.Controls.Add(Me.ProgressBarControl1)
        Me.CompletionWizardPage1.Name = "CompletionWizardPage1"
        Me.CompletionWizardPage1.Size = New System.Drawing.Size(751, 470)
        '
        'lblProgressTitle
        '
        Me.lblProgressTitle.Location = New System.Drawing.Point(128, 74)
        Me.lblProgressTitle.Name = "lblProgressTitle"
        Me.lblProgressTitle.Size = New System.Drawing.Size(184, 13)
        Me.lblProgressTitle.TabIndex = 4
        Me.lblProgressTitle.Text = "Der Assistent aktualisiert die Daten...."
        '
        'lblProgressMessage2
        '
        Me.lblProgressMessage2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblProgressMessage2.Location = New System.Drawing.Point(130, 186)
        Me.lblProgressMessage2.Name = "lblProgressMessage2"
        Me.lblProgressMessage2.Size = New System.Drawing.Size(387, 13)
        Me.lblProgressMessage2.TabIndex = 3
        '
        'lblProgressMessage1
        '
        Me.lblProgressMessage1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblProgressMessage1.Location = New System.Drawing.Point(128, 136)
        Me.lblProgressMessage1.Name = "lblProgressMessage1"
        Me.lblProgressMessage1.Size = New System.Drawing.Size(392, 13)
        Me.lblProgressMessage1.TabIndex = 2
        '
        'ProgressBarControl2
        '
        Me.ProgressBarControl2.Location = New System.Drawing.Point(128, 160)
        Me.ProgressBarControl2.MenuManager = Me.DefaultBarManager
        Me.ProgressBarControl2.Name = "ProgressBarControl2"
        Me.ProgressBarControl2.Size = New System.Drawing.Size(392, 18)
        Me.ProgressBarControl2.TabIndex = 1
        '
        'ProgressBarControl1
        '
        Me.ProgressBarControl1.Location = New System.Drawing.Point(128, 93)
        Me.ProgressBarControl1.MenuManager = Me.DefaultBarManager
        Me.ProgressBarControl1.Name = "ProgressBarControl1"
        Me.ProgressBarControl1.Size = New System.Drawing.Size(392, 37)
        Me.ProgressBarControl1.TabIndex = 0
        '
        'WizardPage_Konten
        '
        Me.WizardPage_Konten.Controls.Add(Me.MwSt_KontenWizard1)
        Me.WizardPage_Konten.DescriptionText = "Bitte stellen Sie hier die Konten für die verschiedenen MwSt-Steuersätze ein."
        Me.WizardPage_Konten.Name = "WizardPage_Konten"
        Me.WizardPage_Konten.Size = New System.Drawing.Size(936, 459)
        Me.WizardPage_Konten.Text = "Konten Einstellungen :"
        '
        'MwSt_KontenWizard1
        '
        Me.MwSt_KontenWizard1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MwSt_KontenWizard1.Location = New System.Drawing.Point(0, 0)
        Me.MwSt_KontenWizard1.Name = "MwSt_KontenWizard1"
        Me.MwSt_KontenWizard1.ParentContainer = Me
        Me.MwSt_KontenWizard1.pmks_control_guid = "623b85c9-b935-4f26-904e-a394bacc29cb"
        Me.MwSt_KontenWizard1.pmks_custom_layoutId = ""
        Me.MwSt_KontenWizard1.pmks_hasGuid = False
        Me.MwSt_KontenWizard1.pmks_isclosable = False
        Me.MwSt_KontenWizard1.pmks_isNavigationListener = False
        Me.MwSt_KontenWizard1.pmks_lic_haslicense = False
        LIC_control_license1.pmks_license_category = Nothing
        LIC_control_license1.pmks_license_key = Nothing
        LIC_control_license1.pmks_license_type = CYMENEX.GoliathNet.Windows.Controls.LIC_licensetype.Monthly
        Me.MwSt_KontenWizard1.pmks_lic_license = LIC_control_license1
        Me.MwSt_KontenWizard1.pmks_module_guid = Nothing
        Me.MwSt_KontenWizard1.pmks_panel_width_in_percent = 20
        Me.MwSt_KontenWizard1.pmks_pdffile_for_help = ""
        Me.MwSt_KontenWizard1.pmks_privatedockmanger_panel_width_in_percent = 33
        Me.MwSt_KontenWizard1.pmks_releasewhendockout = True
        Me.MwSt_KontenWizard1.pmks_save_docklayout = True
        Me.MwSt_KontenWizard1.pmks_savelayout = True
        Me.MwSt_KontenWizard1.pmks_service_guid = Nothing
        Me.MwSt_KontenWizard1.pmks_servicecontainer_caption = Nothing
        Me.MwSt_KontenWizard1.Size = New System.Drawing.Size(936, 459)
        Me.MwSt_KontenWizard1.TabIndex = 0
        '
        'col_kennung
        '
        Me.col_kennung.Caption = "Kennung"
        Me.col_kennung.FieldName = "col_kennung"
        Me.col_kennung.Name = "col_kennung"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(972, 606)
        Me.ErrorProviderBlinkStyle = System.Windows.Forms.ErrorBlinkStyle.BlinkIfDifferentError
        Me.ErrorProviderIconAlignment = System.Windows.Forms.ErrorIconAlignment.MiddleRight
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.IconOptions.Icon = CType(resources.GetObject("MainForm.IconOptions.Icon"), System.Drawing.Icon)
        Me.IconOptions.Image = CType(resources.GetObject("MainForm.IconOptions.Image"), System.Drawing.Image)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.RememberFormLocation = False
        Me.RememberFormMaximizedState = False
        Me.RememberFormSize = False
        Me.ShowInTaskbar = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "CYMENEX MwSt Aktualisierungsprogramm"
        CType(Me.BackgroundPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BackgroundPanel.ResumeLayout(False)
        CType(Me.DefaultBarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CymenexPercent_RepositoryItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardControl1.ResumeLayout(False)
        Me.WelcomeWizardPage1.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.PanelControl_DataRange, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl_DataRange.ResumeLayout(False)
        Me.PanelControl_DataRange.PerformLayout()
        CType(Me.cboDataRange.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl_Rollback, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl_Rollback.ResumeLayout(False)
        CType(Me.TreeList_PreviousUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtProz, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl_Warning, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl_Warning.ResumeLayout(False)
        Me.PanelControl_Warning.PerformLayout()
        CType(Me.chkConfirm.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.CymenexBasePanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CymenexBasePanelControl1.ResumeLayout(False)
        CType(Me.CymenexGridControlDev1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AllgmwstkeyBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MwStKey_DS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CymenexBaseToolbarForGrids1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRollbackUpdate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDirectUpdate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Root, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem_Warning, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem_Rollback, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem_DataRange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardPage_MwStKey.ResumeLayout(False)
        Me.CompletionWizardPage1.ResumeLayout(False)
        Me.CompletionWizardPage1.PerformLayout()
        CType(Me.ProgressBarControl2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardPage_Konten.ResumeLayout(False)
        CType(Me.MwSt_KontenWizard1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents WizardControl1 As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage1 As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents WizardPage_MwStKey As DevExpress.XtraWizard.WizardPage
    Friend WithEvents CompletionWizardPage1 As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents chkRollbackUpdate As CYMENEX.GoliathNet.Windows.Controls.CymenexBaseCheckbox
    Friend WithEvents chkDirectUpdate As CYMENEX.GoliathNet.Windows.Controls.CymenexBaseCheckbox
    Friend WithEvents Root As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SimpleLabelItem1 As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents EmptySpaceItem4 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents CymenexBasePanelControl1 As CYMENEX.GoliathNet.Windows.Controls.CYMENEXBasePanelControl
    Friend WithEvents CymenexGridControlDev1 As CYMENEX.GoliathNet.Windows.Controls.GridComponents.CYMENEXGridControlDev
    Friend WithEvents AllgmwstkeyBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents MwStKey_DS As MwStKey_DS
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colpk_id As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colkennung As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colfibukey As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colmwstproz As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colnew_mwstproz As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colsteuersatz As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colstandard As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colfibuexportkey As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colaktiv As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colerst_user As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colerst_dat As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents coledit_user As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents coledit_dat As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CymenexBaseToolbarForGrids1 As CYMENEX.GoliathNet.Windows.Controls.GridComponents.CYMENEXBaseToolbarForGrids
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents CymenexPercent_RepositoryItem1 As CYMENEX.GoliathNet.Windows.Controls.GridComponents.CymenexPercent_RepositoryItem
    Friend WithEvents colpmks_gruppe As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colpmks_fibukey As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colpmks_steuersatz As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem5 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents ProgressBarControl2 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents ProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents PanelControl_Warning As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents LayoutControlItem_Warning As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem6 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem7 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents chkConfirm As CYMENEX.GoliathNet.Windows.Controls.CymenexBaseCheckbox
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblProgressTitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblProgressMessage2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblProgressMessage1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents PanelControl_Rollback As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LayoutControlItem_Rollback As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TreeList_PreviousUpdate As DevExpress.XtraTreeList.TreeList
    Friend WithEvents col_new_mwst As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents txtProz As CYMENEX.GoliathNet.Windows.Controls.GridComponents.CymenexPercent_RepositoryItem
    Friend WithEvents col_old_mwst As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents col_old_pkid As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents col_new_pkid As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents WizardPage_Konten As DevExpress.XtraWizard.WizardPage
    Friend WithEvents MwSt_KontenWizard1 As MwSt_KontenWizard
    Friend WithEvents PanelControl_DataRange As CYMENEX.GoliathNet.Windows.Controls.CYMENEXBasePanelControl
    Friend WithEvents PictureEdit2 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents lblDataRange As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LayoutControlItem_DataRange As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lblDataRange2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboDataRange As DevExpress.XtraEditors.ImageComboBoxEdit
    Friend WithEvents EmptySpaceItem8 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents col_kennung As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
