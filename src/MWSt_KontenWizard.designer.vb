<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.ComponentModel.ToolboxItem(True)> _
Partial Class MwSt_KontenWizard
	Inherits CYMENEX.GoliathNet.Windows.Controls.CYMENEXBaseServiceContainer

	'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MwSt_KontenWizard))
		Me.TableKontoBS = New System.Windows.Forms.BindingSource(Me.components)
		Me.WizKonten_DS1 = New TelneTra.WizKonten_DS()
		Me.CymenexBaseLayoutContainer1 = New CYMENEX.GoliathNet.Windows.Controls.CYMENEXBaseLayoutContainer()
		Me.CymenexGridControlDev1 = New CYMENEX.GoliathNet.Windows.Controls.GridComponents.CYMENEXGridControlDev()
		Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
		Me.colpk_id = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.colid = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.colkennung = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.colmwstproz = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.colfk_allg_mwstkey_id = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.colold_konto = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.colold_kontotext = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.colnew_konto = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.colnew_kontotext = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.colkonto_automatik = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.coldatasource = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.colnew_new = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.RepositoryNewKonto = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox()
		Me.colnew_mwstproz = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.colnew_konto_automatik = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.CymenexBasePanelControl1 = New CYMENEX.GoliathNet.Windows.Controls.CYMENEXBasePanelControl()
		Me.CymenexBaseToolbarForGrids1 = New CYMENEX.GoliathNet.Windows.Controls.GridComponents.CYMENEXBaseToolbarForGrids()
		Me.Root = New DevExpress.XtraLayout.LayoutControlGroup()
		Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
		Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
		CType(Me.DxValidationProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ModuleImage_16x16, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ModuleImage_24x24, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ModuleImage_32x32, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ModuleImage_48x48, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PrivateModuleDockManager, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TableKontoBS, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.WizKonten_DS1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.CymenexBaseLayoutContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.CymenexBaseLayoutContainer1.SuspendLayout()
		CType(Me.CymenexGridControlDev1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RepositoryNewKonto, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.CymenexBasePanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.CymenexBasePanelControl1.SuspendLayout()
		CType(Me.CymenexBaseToolbarForGrids1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Root, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ModuleImage_16x16
		'
		Me.ModuleImage_16x16.ImageStream = CType(resources.GetObject("ModuleImage_16x16.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
		Me.ModuleImage_16x16.Images.SetKeyName(0, "Window.png")
		Me.ModuleImage_16x16.Images.SetKeyName(1, "icon_new")
		Me.ModuleImage_16x16.Images.SetKeyName(2, "icon_import")
		Me.ModuleImage_16x16.Images.SetKeyName(3, "icon_export")
		'
		'ModuleImage_24x24
		'
		Me.ModuleImage_24x24.ImageStream = CType(resources.GetObject("ModuleImage_24x24.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
		Me.ModuleImage_24x24.Images.SetKeyName(0, "Window.png")
		'
		'ModuleImage_32x32
		'
		Me.ModuleImage_32x32.ImageStream = CType(resources.GetObject("ModuleImage_32x32.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
		Me.ModuleImage_32x32.Images.SetKeyName(0, "Window.png")
		'
		'ModuleImage_48x48
		'
		Me.ModuleImage_48x48.ImageStream = CType(resources.GetObject("ModuleImage_48x48.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
		Me.ModuleImage_48x48.Images.SetKeyName(0, "Window.png")
		'
		'PrivateModuleDockManager
		'
		Me.PrivateModuleDockManager.DockingOptions.HidePanelsImmediately = CType(1, DevExpress.XtraBars.Docking.Helpers.HidePanelsImmediatelyMode)
		Me.PrivateModuleDockManager.DockingOptions.ShowCloseButton = False
		Me.PrivateModuleDockManager.DockingOptions.ShowMaximizeButton = False
		'
		'TableKontoBS
		'
		Me.TableKontoBS.DataMember = "TableKonto"
		Me.TableKontoBS.DataSource = Me.WizKonten_DS1
		'
		'WizKonten_DS1
		'
		Me.WizKonten_DS1.DataSetName = "WizKonten_DS"
		Me.WizKonten_DS1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
		'
		'CymenexBaseLayoutContainer1
		'
		Me.CymenexBaseLayoutContainer1.Controls.Add(Me.CymenexGridControlDev1)
		Me.CymenexBaseLayoutContainer1.Controls.Add(Me.CymenexBasePanelControl1)
		Me.CymenexBaseLayoutContainer1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.CymenexBaseLayoutContainer1.Location = New System.Drawing.Point(0, 0)
		Me.CymenexBaseLayoutContainer1.Name = "CymenexBaseLayoutContainer1"
		Me.CymenexBaseLayoutContainer1.pmks_control_guid = ""
		Me.CymenexBaseLayoutContainer1.Root = Me.Root
		Me.CymenexBaseLayoutContainer1.Size = New System.Drawing.Size(1082, 517)
		Me.CymenexBaseLayoutContainer1.TabIndex = 0
		Me.CymenexBaseLayoutContainer1.Text = "CymenexBaseLayoutContainer1"
		'
		'CymenexGridControlDev1
		'
		Me.CymenexGridControlDev1.DataSource = Me.TableKontoBS
		Me.CymenexGridControlDev1.EmbeddedNavigator.Buttons.Append.Visible = False
		Me.CymenexGridControlDev1.EmbeddedNavigator.Buttons.CancelEdit.Visible = False
		Me.CymenexGridControlDev1.EmbeddedNavigator.Buttons.Edit.Visible = False
		Me.CymenexGridControlDev1.EmbeddedNavigator.Buttons.EndEdit.Visible = False
		Me.CymenexGridControlDev1.EmbeddedNavigator.Buttons.Remove.Visible = False
		Me.CymenexGridControlDev1.Location = New System.Drawing.Point(12, 40)
		Me.CymenexGridControlDev1.MainView = Me.GridView1
		Me.CymenexGridControlDev1.Name = "CymenexGridControlDev1"
		Me.CymenexGridControlDev1.pmks_Allow_CellSelection = True
		Me.CymenexGridControlDev1.pmks_Allow_MultiSelect = False
		Me.CymenexGridControlDev1.pmks_AllowToGetCheckedSelection = True
		Me.CymenexGridControlDev1.pmks_Grid_DB_Name = "ERPDATA"
		Me.CymenexGridControlDev1.pmks_Grid_DB_Typ = "V"
		Me.CymenexGridControlDev1.pmks_Grid_TableName = "MWSTUPDATER_KONTEN"
		Me.CymenexGridControlDev1.pmks_GridBezeichnung = "MWSTUPDATER_KONTEN"
		Me.CymenexGridControlDev1.pmks_GridDReadOnly = True
		Me.CymenexGridControlDev1.pmks_GridID = "1ee4d712-1305-4617-8c4c-1e4719a5ebca"
		Me.CymenexGridControlDev1.pmks_tag_fieldname_pk = "pk_id"
		Me.CymenexGridControlDev1.pmks_Toolbar = Nothing
		Me.CymenexGridControlDev1.pmks_use_grid_without_toolbar = False
		Me.CymenexGridControlDev1.pmks_useCheckboxSelection = False
		Me.CymenexGridControlDev1.pmks_useDevExpressCheckboxSelection = False
		Me.CymenexGridControlDev1.Pmks_validate_Properties = True
		Me.CymenexGridControlDev1.pmks_WkzSourceFieldname = ""
		Me.CymenexGridControlDev1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryNewKonto})
		Me.CymenexGridControlDev1.Size = New System.Drawing.Size(1058, 465)
		Me.CymenexGridControlDev1.TabIndex = 5
		Me.CymenexGridControlDev1.UseEmbeddedNavigator = True
		Me.CymenexGridControlDev1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
		'
		'GridView1
		'
		Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colpk_id, Me.colid, Me.colkennung, Me.colmwstproz, Me.colfk_allg_mwstkey_id, Me.colold_konto, Me.colold_kontotext, Me.colnew_konto, Me.colnew_kontotext, Me.colkonto_automatik, Me.coldatasource, Me.colnew_new, Me.colnew_mwstproz, Me.colnew_konto_automatik})
		Me.GridView1.GridControl = Me.CymenexGridControlDev1
		Me.GridView1.GroupCount = 2
		Me.GridView1.Name = "GridView1"
		Me.GridView1.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.colkennung, DevExpress.Data.ColumnSortOrder.Ascending), New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.colmwstproz, DevExpress.Data.ColumnSortOrder.Ascending)})
		'
		'colpk_id
		'
		Me.colpk_id.FieldName = "pk_id"
		Me.colpk_id.Name = "colpk_id"
		'
		'colid
		'
		Me.colid.FieldName = "id"
		Me.colid.Name = "colid"
		'
		'colkennung
		'
		Me.colkennung.Caption = "Kennung"
		Me.colkennung.FieldName = "kennung"
		Me.colkennung.Name = "colkennung"
		Me.colkennung.Visible = True
		Me.colkennung.VisibleIndex = 0
		'
		'colmwstproz
		'
		Me.colmwstproz.Caption = "MwSt%"
		Me.colmwstproz.FieldName = "mwstproz"
		Me.colmwstproz.Name = "colmwstproz"
		Me.colmwstproz.Visible = True
		Me.colmwstproz.VisibleIndex = 0
		'
		'colfk_allg_mwstkey_id
		'
		Me.colfk_allg_mwstkey_id.FieldName = "fk_allg_mwstkey_id"
		Me.colfk_allg_mwstkey_id.Name = "colfk_allg_mwstkey_id"
		'
		'colold_konto
		'
		Me.colold_konto.Caption = "Konto alt"
		Me.colold_konto.FieldName = "old_konto"
		Me.colold_konto.Name = "colold_konto"
		Me.colold_konto.Visible = True
		Me.colold_konto.VisibleIndex = 2
		'
		'colold_kontotext
		'
		Me.colold_kontotext.Caption = "Text alt"
		Me.colold_kontotext.FieldName = "old_kontotext"
		Me.colold_kontotext.Name = "colold_kontotext"
		Me.colold_kontotext.Visible = True
		Me.colold_kontotext.VisibleIndex = 3
		'
		'colnew_konto
		'
		Me.colnew_konto.Caption = "Konto neu"
		Me.colnew_konto.FieldName = "new_konto"
		Me.colnew_konto.Name = "colnew_konto"
		Me.colnew_konto.Visible = True
		Me.colnew_konto.VisibleIndex = 4
		'
		'colnew_kontotext
		'
		Me.colnew_kontotext.Caption = "Text neu"
		Me.colnew_kontotext.FieldName = "new_kontotext"
		Me.colnew_kontotext.Name = "colnew_kontotext"
		Me.colnew_kontotext.Visible = True
		Me.colnew_kontotext.VisibleIndex = 5
		'
		'colkonto_automatik
		'
		Me.colkonto_automatik.Caption = "Automatik Konto"
		Me.colkonto_automatik.FieldName = "konto_automatik"
		Me.colkonto_automatik.Name = "colkonto_automatik"
		Me.colkonto_automatik.Visible = True
		Me.colkonto_automatik.VisibleIndex = 1
		'
		'coldatasource
		'
		Me.coldatasource.Caption = "Datenquelle"
		Me.coldatasource.FieldName = "datasource"
		Me.coldatasource.Name = "coldatasource"
		Me.coldatasource.Visible = True
		Me.coldatasource.VisibleIndex = 0
		'
		'colnew_new
		'
		Me.colnew_new.Caption = "Konto vorhanden?"
		Me.colnew_new.ColumnEdit = Me.RepositoryNewKonto
		Me.colnew_new.FieldName = "new_new"
		Me.colnew_new.Name = "colnew_new"
		Me.colnew_new.Visible = True
		Me.colnew_new.VisibleIndex = 6
		'
		'RepositoryNewKonto
		'
		Me.RepositoryNewKonto.AutoHeight = False
		Me.RepositoryNewKonto.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
		Me.RepositoryNewKonto.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
		Me.RepositoryNewKonto.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", True, 1), New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", False, -1)})
		Me.RepositoryNewKonto.Name = "RepositoryNewKonto"
		Me.RepositoryNewKonto.SmallImages = Me.ModuleImage_16x16
		'
		'colnew_mwstproz
		'
		Me.colnew_mwstproz.Caption = "Mwst% neu"
		Me.colnew_mwstproz.FieldName = "new_mwstproz"
		Me.colnew_mwstproz.Name = "colnew_mwstproz"
		Me.colnew_mwstproz.Visible = True
		Me.colnew_mwstproz.VisibleIndex = 7
		'
		'colnew_konto_automatik
		'
		Me.colnew_konto_automatik.Caption = "Automatik Konto neu"
		Me.colnew_konto_automatik.FieldName = "new_konto_automatik"
		Me.colnew_konto_automatik.Name = "colnew_konto_automatik"
		Me.colnew_konto_automatik.Visible = True
		Me.colnew_konto_automatik.VisibleIndex = 8
		'
		'CymenexBasePanelControl1
		'
		Me.CymenexBasePanelControl1.Controls.Add(Me.CymenexBaseToolbarForGrids1)
		Me.CymenexBasePanelControl1.Location = New System.Drawing.Point(12, 12)
		Me.CymenexBasePanelControl1.Name = "CymenexBasePanelControl1"
		Me.CymenexBasePanelControl1.Size = New System.Drawing.Size(1058, 24)
		Me.CymenexBasePanelControl1.TabIndex = 4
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
		Me.CymenexBaseToolbarForGrids1.pmks_Grid_DB_Typ = "V"
		Me.CymenexBaseToolbarForGrids1.pmks_Grid_TableName = "MWSTUPDATER_KONTEN"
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
		Me.CymenexBaseToolbarForGrids1.pmks_Show_RefreshButton = False
		Me.CymenexBaseToolbarForGrids1.pmks_Show_titlebar = False
		Me.CymenexBaseToolbarForGrids1.pmks_titleBar_Translationkey = ""
		Me.CymenexBaseToolbarForGrids1.pmks_titleBarText = "Titel der Liste"
		Me.CymenexBaseToolbarForGrids1.pmks_Work_In_ServerMode = False
		Me.CymenexBaseToolbarForGrids1.Size = New System.Drawing.Size(1054, 26)
		Me.CymenexBaseToolbarForGrids1.TabIndex = 0
		'
		'Root
		'
		Me.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
		Me.Root.GroupBordersVisible = False
		Me.Root.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2})
		Me.Root.Name = "Root"
		Me.Root.Size = New System.Drawing.Size(1082, 517)
		Me.Root.TextVisible = False
		'
		'LayoutControlItem1
		'
		Me.LayoutControlItem1.Control = Me.CymenexBasePanelControl1
		Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
		Me.LayoutControlItem1.Name = "LayoutControlItem1"
		Me.LayoutControlItem1.Size = New System.Drawing.Size(1062, 28)
		Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
		Me.LayoutControlItem1.TextVisible = False
		'
		'LayoutControlItem2
		'
		Me.LayoutControlItem2.Control = Me.CymenexGridControlDev1
		Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 28)
		Me.LayoutControlItem2.Name = "LayoutControlItem2"
		Me.LayoutControlItem2.Size = New System.Drawing.Size(1062, 469)
		Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
		Me.LayoutControlItem2.TextVisible = False
		'
		'MwSt_KontenWizard
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.CymenexBaseLayoutContainer1)
		Me.Name = "MwSt_KontenWizard"
		Me.Size = New System.Drawing.Size(1082, 517)
		CType(Me.DxValidationProvider1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ModuleImage_16x16, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ModuleImage_24x24, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ModuleImage_32x32, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ModuleImage_48x48, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PrivateModuleDockManager, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TableKontoBS, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.WizKonten_DS1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.CymenexBaseLayoutContainer1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.CymenexBaseLayoutContainer1.ResumeLayout(False)
		CType(Me.CymenexGridControlDev1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.RepositoryNewKonto, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.CymenexBasePanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.CymenexBasePanelControl1.ResumeLayout(False)
		CType(Me.CymenexBaseToolbarForGrids1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Root, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents TableKontoBS As System.Windows.Forms.BindingSource
	Friend WithEvents WizKonten_DS1 As WizKonten_DS
	Friend WithEvents CymenexBaseLayoutContainer1 As CYMENEX.GoliathNet.Windows.Controls.CYMENEXBaseLayoutContainer
	Friend WithEvents CymenexGridControlDev1 As CYMENEX.GoliathNet.Windows.Controls.GridComponents.CYMENEXGridControlDev
	Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
	Friend WithEvents CymenexBasePanelControl1 As CYMENEX.GoliathNet.Windows.Controls.CYMENEXBasePanelControl
	Friend WithEvents CymenexBaseToolbarForGrids1 As CYMENEX.GoliathNet.Windows.Controls.GridComponents.CYMENEXBaseToolbarForGrids
	Friend WithEvents Root As DevExpress.XtraLayout.LayoutControlGroup
	Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
	Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
	Friend WithEvents colpk_id As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents colid As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents colkennung As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents colmwstproz As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents colold_konto As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents colold_kontotext As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents colnew_konto As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents colnew_kontotext As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents colfk_allg_mwstkey_id As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents colkonto_automatik As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents coldatasource As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents colnew_new As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents RepositoryNewKonto As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
	Friend WithEvents colnew_mwstproz As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents colnew_konto_automatik As DevExpress.XtraGrid.Columns.GridColumn
End Class
