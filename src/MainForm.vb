' A wizard form that either converts MwSt key rates or rolls back an earlier conversion, driving
' Mwst_UpdateManager from the UI thread. The constructor loads the key dataset, asks
' MwSt_LogManager whether an earlier run exists, and fills TreeList_PreviousUpdate with its
' old/new key pairs. NextClick then routes between pages: a direct update goes through MwStKey and
' Konten to the completion page, where the conversion runs; otherwise the completion page runs the
' rollback at once. Both runs build MwSt_Pair lists, attach the four progress handlers for the
' length of one manager call, and detach them afterwards. Three fields carry state between the
' event handlers.
Imports CYMENEX.GoliathNet.Managers
Imports CYMENEX.GoliathNet.Windows.Forms

Public Class MainForm

    ''' <summary>
    ''' True only when Mwst_UpdateManager reports no exclude table; the user must then tick
    ''' chkConfirm before a direct update.
    ''' </summary>
    Private _pmks_confirmation_required As Boolean = False
    ''' <summary>
    ''' Set once in the constructor; it makes conversion reuse the tree-list pairs instead of the
    ''' grid edits, and it is passed on to mmks_update.
    ''' </summary>
    Private _pmks_PreviousInstallationExists As Boolean = False
    ''' <summary>
    ''' Holds the wizard's Next caption while it is replaced by "Starte Update" or "Rollback"; an
    ''' empty string means no caption is saved, so nothing is restored.
    ''' </summary>
    Private _pmks_previous_nexttext As String = ""

#Region "Init"

    Public Sub New()
        InitializeComponent()

        If Not Me.DesignMode Then
            Call _mmks_load_data()
            Call _mmks_read_previous_installations()
        End If
    End Sub

    Private Sub _mmks_load_data()
        Me.MwStKey_DS.mmks_getData()
    End Sub

    ''' <summary>
    ''' Reads the log state and sets the welcome page to match: rollback is pre-checked only when
    ''' the log says it is possible, and the previous-run tree is filled when an earlier
    ''' installation exists.
    ''' </summary>
    Private Sub _mmks_read_previous_installations()
        Dim llExcludeTable_exists As Boolean = Mwst_UpdateManager._mmks_isExcludeTable_exists

        _pmks_PreviousInstallationExists = MwSt_LogManager.mmks_isPreviousInstallationExists
        Dim llCanRollback As Boolean = MwSt_LogManager.mmks_isRollbackPossible
        Me.chkRollbackUpdate.Enabled = llCanRollback
        Me.chkRollbackUpdate.Checked = llCanRollback

        ' Example: with no exclude table, confirmation is required, and the warning below shows as
        ' long as rollback stays unchecked.
        _pmks_confirmation_required = llExcludeTable_exists = False

        Me.LayoutControlItem_Warning.Visibility = If(_pmks_confirmation_required And Me.chkRollbackUpdate.Checked = False, DevExpress.XtraLayout.Utils.LayoutVisibility.Always, DevExpress.XtraLayout.Utils.LayoutVisibility.Never)

        Me.LayoutControlItem_Rollback.Visibility = If(_pmks_PreviousInstallationExists, DevExpress.XtraLayout.Utils.LayoutVisibility.Always, DevExpress.XtraLayout.Utils.LayoutVisibility.Never)

        If _pmks_PreviousInstallationExists Then
            Me.chkDirectUpdate.Text = "MwSt Aktualisierung fortsetzen"
            Call _mmks_display_previous_installation_data()
        End If

        Call _mmks_refresh_nextbutton_text()

        ' Default year for the data range handed to the manager in _mmks_convert.
        Me.cboDataRange.EditValue = 2019

    End Sub

    ''' <summary>
    ''' Builds one tree node per logged old key id from the session data of allg_mwstkey.pk_id,
    ''' resolving both ids through business objects to show their rates and kennung.
    ''' </summary>
    Private Sub _mmks_display_previous_installation_data()
        Dim ldtData As DataTable = MwSt_LogManager.mmks_getSessionData("allg_mwstkey", "pk_id")

        Dim newNodeList As New List(Of Integer)
        If ldtData.Rows.Count > 0 Then
            Using laBo As New CYMENEX.GoliathNet.BusinessObjects.ErpData.Allg_mwstkeyBO, laNewBO As New CYMENEX.GoliathNet.BusinessObjects.ErpData.Allg_mwstkeyBO
                For Each dr As DataRow In ldtData.Rows
                    Dim Old_pk_id As Integer = dr.Item("old_integer_value")
                    Dim new_pk_id As Integer = dr.Item("new_integer_value")

                    ' Keeps only the first log row for each old id. For example, rows 5→12 and
                    ' then 5→13 yield a single node, 5→12.
                    If newNodeList.IndexOf(Old_pk_id) > -1 Then
                        Continue For
                    End If
                    newNodeList.Add(Old_pk_id)

                    laBo.FillByPrimaryKey(Old_pk_id)
                    ' A node is added only when both the old and the new key still load; log rows
                    ' pointing at deleted keys are dropped silently.
                    If laBo.Count > 0 Then
                        laNewBO.FillByPrimaryKey(new_pk_id)
                        If laNewBO.Count > 0 Then
                            Dim newnode As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.TreeList_PreviousUpdate.AppendNode(New Object() {}, -1)
                            newnode(Me.col_old_pkid) = laBo.pk_id
                            newnode(Me.col_old_mwst) = laBo.mwstproz
                            newnode(Me.col_new_pkid) = laNewBO.pk_id
                            newnode(Me.col_new_mwst) = laNewBO.mwstproz
                            newnode(Me.col_kennung) = laNewBO.kennung
                        End If
                    End If
                Next


            End Using

        End If
    End Sub


#End Region

#Region "Wizard Flow Control"

    Private Sub WizardControl1_NextClick(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardCommandButtonClickEventArgs) Handles WizardControl1.NextClick
        ' Every branch sets Handled, so the wizard never advances on its own; pages change only
        ' through the SelectedPage assignments below.
        If e.Page Is Me.WelcomeWizardPage1 Then
            e.Handled = True

            If chkDirectUpdate.Checked Then
                If Me._mmks_validate_confirmation Then
                    ' A continued run skips the MwStKey page and locks Back on Konten, because its
                    ' pairs come from the tree list rather than from grid edits.
                    If _pmks_PreviousInstallationExists Then
                        Me.WizardControl1.SelectedPage = Me.WizardPage_Konten
                        Me.WizardPage_Konten.AllowBack = False
                    Else
                        Me.WizardControl1.SelectedPage = Me.WizardPage_MwStKey
                    End If
                End If
            Else
                ' Rollback runs synchronously right after switching to the completion page, and
                ' Finish is re-enabled only once it returns.
                If _mmks_validate_previous_installation Then
                    Me.CompletionWizardPage1.AllowBack = False
                    Me.CompletionWizardPage1.AllowCancel = False
                    Me.CompletionWizardPage1.AllowFinish = False
                    Me.WizardControl1.SelectedPage = Me.CompletionWizardPage1
                    Call _mmks_start_rollback()
                    Me.CompletionWizardPage1.AllowFinish = True
                Else
                    CYMENEX.GoliathNet.CYMENEXMessaegeBoxes.CYMENEXMessageBoxOK("Keine vorige Installation gefunden !", "Hinweis", MessageBoxIcon.Information)
                End If


            End If


        ElseIf e.Page Is Me.WizardPage_MwStKey Then
            e.Handled = True

            If _mmks_validate_mwst Then
                Me.WizardControl1.SelectedPage = Me.WizardPage_Konten
                ' Saves the current caption before replacing it; PrevClick restores it.
                _pmks_previous_nexttext = Me.WizardControl1.NextText
                Me.WizardControl1.NextText = "Starte Update"
            End If

        ElseIf e.Page Is Me.WizardPage_Konten Then
            e.Handled = True

            If Me._mmks_validate_konten() Then
                Me.CompletionWizardPage1.AllowBack = False
                Me.CompletionWizardPage1.AllowCancel = False
                Me.CompletionWizardPage1.AllowFinish = False
                Me.WizardControl1.SelectedPage = Me.CompletionWizardPage1
                Call _mmks_start_convert()
                Me.CompletionWizardPage1.AllowFinish = True
            End If

        End If
    End Sub

    Private Function _mmks_validate_konten() As Boolean
        Return True
    End Function

#Region "Converting"

    ''' <summary>
    ''' Runs the conversion with the close box disabled. DoEvents lets the page switch repaint
    ''' before the blocking work starts. An empty pair list skips the manager call.
    ''' </summary>
    Private Sub _mmks_start_convert()
        Me.CloseBox = False
        Application.DoEvents()

        Dim ltPairs As List(Of MwSt_Pair)
        If _pmks_PreviousInstallationExists Then
            ltPairs = Me._mmks_getpreviousinstallation_pairs
        Else
            ltPairs = Me._mmks_getconvert_pairs
        End If

        If ltPairs.Count > 0 Then
            Call Me._mmks_convert(ltPairs)
        End If

        Me.CloseBox = True
    End Sub

    Private Function _mmks_getconvert_pairs() As List(Of MwSt_Pair)
        Dim toList As New List(Of MwSt_Pair)
        ' Selects only the rows whose new rate is set and different from the old one. Example:
        ' 19→16 is taken, while 19→0 and 19→19 are skipped.
        Dim loRows = From x In Me.MwStKey_DS.allg_mwstkey
                     Where x.new_mwstproz > 0 And x.new_mwstproz <> x.mwstproz
                     Select x
        '
        If Not IsNothing(loRows) Then
            For Each loRow In loRows
                Dim toFrom As MwSt_Item = MwSt_Item.mmks_Create(loRow.pk_id, loRow.mwstproz)
                ' The target carries id 0 and the new rate, plus the fibukey edited in the grid.
                Dim toTo As MwSt_Item = MwSt_Item.mmks_Create(0, loRow.new_mwstproz)
                '
                toTo.pmks_fibukey = loRow.fibukey
                '
                toList.Add(MwSt_Pair.mmks_Create(toFrom, toTo))
            Next
        End If
        '
        Return toList
    End Function

    ''' <summary>
    ''' Collects the "D" nodes first and then the "K" nodes; nodes with any other kennung are left
    ''' out of the conversion.
    ''' </summary>
    Private Function _mmks_getpreviousinstallation_pairs() As List(Of MwSt_Pair)
        Dim toList As New List(Of MwSt_Pair)
        '
        toList.AddRange(Me._mmks_getpreviousinstallation_pairs("D"))
        toList.AddRange(Me._mmks_getpreviousinstallation_pairs("K"))
        '
        Return toList
    End Function

    Private Function _mmks_getpreviousinstallation_pairs(tcKennung As String) As List(Of MwSt_Pair)
        Dim toList As New List(Of MwSt_Pair)
        '
        For Each toNode In Me.TreeList_PreviousUpdate.Nodes
            If toNode(Me.col_kennung) = tcKennung Then
                Dim toFrom As MwSt_Item = MwSt_Item.mmks_Create(toNode(Me.col_old_pkid), toNode(Me.col_old_mwst))
                Dim toTo As MwSt_Item = MwSt_Item.mmks_Create(toNode(Me.col_new_pkid), toNode(Me.col_new_mwst))
                '
                toList.Add(MwSt_Pair.mmks_Create(toFrom, toTo))
            End If
        Next
        '
        Return toList
    End Function

    Private Sub _mmks_convert(toPairs As List(Of MwSt_Pair))
        Dim loManager As New Mwst_UpdateManager
        ' The year comes from cboDataRange, which is 2019 unless the user changes it.
        loManager.pmks_datarange_year = Me.cboDataRange.EditValue
        Call _mmks_addprogresshandlers(loManager)
        '
        loManager.mmks_update(toPairs, Me._pmks_PreviousInstallationExists)
        '
        Call _mmks_removeprogresshandlers(loManager)
    End Sub

#End Region

#Region "Rollback"

    ''' <summary>
    ''' Builds pairs that reverse every tree node, whatever its kennung: each pair goes from the new
    ''' key and rate back to the old ones.
    ''' </summary>
    Private Sub _mmks_start_rollback()
        Me.CloseBox = False
        Application.DoEvents()

        Dim toPairs As New List(Of MwSt_Pair)
        '
        For Each toNode In Me.TreeList_PreviousUpdate.Nodes
            Dim toFrom As MwSt_Item = MwSt_Item.mmks_Create(toNode(Me.col_new_pkid), toNode(Me.col_new_mwst))
            Dim toTo As MwSt_Item = MwSt_Item.mmks_Create(toNode(Me.col_old_pkid), toNode(Me.col_old_mwst))
            toPairs.Add(MwSt_Pair.mmks_Create(toFrom, toTo))
        Next

        If toPairs.Count > 0 Then
            Call Me._mmks_rollback(toPairs)
        End If

        Me.CloseBox = True
    End Sub

    Private Sub _mmks_rollback(toPairs As List(Of MwSt_Pair))
        Dim loManager As New Mwst_UpdateManager
        '
        Call _mmks_addprogresshandlers(loManager)
        loManager.mmks_rollback_update(toPairs)
        Call _mmks_removeprogresshandlers(loManager)
    End Sub

#End Region

#Region "Progress Handling"

    ''' <summary>
    ''' Handlers are attached for the length of one manager call and removed right after it, in the
    ''' order the calling code uses.
    ''' </summary>
    Private Sub _mmks_addprogresshandlers(toManager As Mwst_UpdateManager)
        AddHandler toManager.emks_onProgress1, AddressOf _mmks_change_progress1
        AddHandler toManager.emks_onProgress2, AddressOf _mmks_change_progress2
        AddHandler toManager.emks_onProgressMessage1, AddressOf _mmks_change_message1
        AddHandler toManager.emks_onProgressMessage2, AddressOf _mmks_change_message2
    End Sub

    Private Sub _mmks_removeprogresshandlers(toManager As Mwst_UpdateManager)
        RemoveHandler toManager.emks_onProgress1, AddressOf _mmks_change_progress1
        RemoveHandler toManager.emks_onProgress2, AddressOf _mmks_change_progress2
        RemoveHandler toManager.emks_onProgressMessage1, AddressOf _mmks_change_message1
        RemoveHandler toManager.emks_onProgressMessage2, AddressOf _mmks_change_message2
    End Sub

    ''' <summary>
    ''' Each event resets the maximum before the value. Example: index 3 of count 10 shows the bar
    ''' at 30%.
    ''' </summary>
    Private Sub _mmks_change_progress1(tnIndex As Integer, tnCount As Integer)
        ProgressBarControl1.Properties.Maximum = tnCount
        ProgressBarControl1.EditValue = tnIndex
    End Sub

    Private Sub _mmks_change_progress2(tnIndex As Integer, tnCount As Integer)
        ProgressBarControl2.Properties.Maximum = tnCount
        ProgressBarControl2.EditValue = tnIndex
    End Sub

    ''' <summary>
    ''' DoEvents repaints the label, because the update blocks the UI thread while it sends these
    ''' messages.
    ''' </summary>
    Private Sub _mmks_change_message1(tcMessage As String)
        lblProgressMessage1.Text = tcMessage
        Application.DoEvents()
    End Sub

    Private Sub _mmks_change_message2(tcMessage As String)
        lblProgressMessage2.Text = tcMessage
        Application.DoEvents()
    End Sub


#End Region

#End Region

    Private Function _mmks_validate_confirmation() As Boolean
        Dim llOK As Boolean = True

        ' Blocks only when confirmation is required; without that requirement the checkbox is
        ' ignored.
        If _pmks_confirmation_required AndAlso Not Me.chkConfirm.Checked Then
            CYMENEX.GoliathNet.CYMENEXMessaegeBoxes.CYMENEXMessageBoxOK("Sie müssen Ihre Entscheidung bestätigen bevor Sie mit dem Aktualisierungsassistenten fortfahren", "MwSt Aktualisierung", MessageBoxIcon.Exclamation)
            llOK = False
        End If

        Return llOK
    End Function

    Private Function _mmks_validate_previous_installation() As Boolean
        Return Me.TreeList_PreviousUpdate.Nodes.Count > 0
    End Function

    ''' <summary>
    ''' Two checks in sequence. At least one row must have a changed new rate, and at least one such
    ''' changed row must be the standard key; if only non-standard rows change, the second message
    ''' appears.
    ''' </summary>
    Private Function _mmks_validate_mwst()
        Dim llOK As Boolean = True
        Dim llANew As Boolean = 0 < (From x In Me.MwStKey_DS.allg_mwstkey
                           Where x.new_mwstproz > 0 And x.new_mwstproz <> x.mwstproz
                           Select x).Count
        If Not llANew Then
            CYMENEX.GoliathNet.CYMENEXMessaegeBoxes.CYMENEXMessageBoxOK("Sie müssen einen neuen Wert für die MwSt eingeben", "MwSt Aktualisierung", MessageBoxIcon.Exclamation)
            Return False
        End If

        Dim llStandard As Boolean = 0 < (From x In Me.MwStKey_DS.allg_mwstkey
                           Where x.new_mwstproz > 0 And x.new_mwstproz <> x.mwstproz And x.standard
                           Select x).Count
        If Not llStandard Then
            CYMENEX.GoliathNet.CYMENEXMessaegeBoxes.CYMENEXMessageBoxOK("Keine Standard-MWST festgelegt. Konvertierung nicht möglich", "MwSt Aktualisierung", MessageBoxIcon.Exclamation)
            Return False
        End If

        Return llOK
    End Function

#Region "Events"

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not Me.DesignMode Then
            Me.GridView1.ExpandAllGroups()
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the welcome-page layout. The rollback panel needs both a logged earlier
    ''' installation, queried again here, and the checkbox ticked. The data range shows only while
    ''' the direct update is checked.
    ''' </summary>
    Private Sub chkRollbackUpdate_CheckedChanged(sender As Object, e As EventArgs) Handles chkRollbackUpdate.CheckedChanged
        Me.LayoutControlItem_Warning.Visibility = If(_pmks_confirmation_required And Me.chkRollbackUpdate.Checked = False, DevExpress.XtraLayout.Utils.LayoutVisibility.Always, DevExpress.XtraLayout.Utils.LayoutVisibility.Never)
        Me.LayoutControlItem_Rollback.Visibility = If(MwSt_LogManager.mmks_isPreviousInstallationExists And Me.chkRollbackUpdate.Checked, DevExpress.XtraLayout.Utils.LayoutVisibility.Always, DevExpress.XtraLayout.Utils.LayoutVisibility.Never)
        Me.LayoutControlItem_DataRange.Visibility = If(Me.chkDirectUpdate.Checked, DevExpress.XtraLayout.Utils.LayoutVisibility.Always, DevExpress.XtraLayout.Utils.LayoutVisibility.Never)

        _mmks_refresh_nextbutton_text()

    End Sub

    ''' <summary>
    ''' Swaps the Next caption to "Rollback" while rollback is checked, saving the original caption
    ''' only if none is stored yet, so repeated toggles cannot overwrite it with "Rollback";
    ''' unchecking restores and clears it.
    ''' </summary>
    Private Sub _mmks_refresh_nextbutton_text()
        If Me.chkRollbackUpdate.Checked Then
            If String.IsNullOrEmpty(_pmks_previous_nexttext) Then
                _pmks_previous_nexttext = Me.WizardControl1.NextText
            End If
            Me.WizardControl1.NextText = "Rollback"
        Else
            If Not String.IsNullOrEmpty(_pmks_previous_nexttext) Then
                Me.WizardControl1.NextText = _pmks_previous_nexttext
                _pmks_previous_nexttext = ""
            End If
        End If

    End Sub

    Private Sub WizardControl1_CancelClick(sender As Object, e As ComponentModel.CancelEventArgs) Handles WizardControl1.CancelClick
        Me.Close()
    End Sub

    Private Sub WizardControl1_FinishClick(sender As Object, e As ComponentModel.CancelEventArgs) Handles WizardControl1.FinishClick
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' The path is the configured KillApplicationFile folder plus KILLAPPLICATION\KILLERP.NOW;
        ' the file is deleted on close only if it exists.
        Dim lcFileName As String = CYMENEX.GoliathNet.Managers.CYMENEXConfigurationManager.CYMENEXConfigurationManager.mmks_GetConfigValueInit(CYMENEX.GoliathNet.Managers.CYMENEXConfigurationManager.ConfigurationKeys.KillApplicationFile, 0) & "\KILLAPPLICATION\KILLERP.NOW"
        If IO.File.Exists(lcFileName) Then
            IO.File.Delete(lcFileName)
        End If
    End Sub

    Private Sub WizardControl1_PrevClick(sender As Object, e As DevExpress.XtraWizard.WizardCommandButtonClickEventArgs) Handles WizardControl1.PrevClick
        If Not String.IsNullOrEmpty(_pmks_previous_nexttext) Then
            Me.WizardControl1.NextText = _pmks_previous_nexttext
            _pmks_previous_nexttext = ""
        End If
    End Sub

    ''' <summary>
    ''' A restored grid layout can overwrite captions and column options, so this reapplies them.
    ''' Only fibukey and new_mwstproz accept changes; the other columns stay ReadOnly with AllowEdit
    ''' on, so their editors can open but cannot change values.
    ''' </summary>
    Private Sub CymenexBaseToolbarForGrids1_emks_AfterRestoreLayout() Handles CymenexBaseToolbarForGrids1.emks_AfterRestoreLayout
        Me.colnew_mwstproz.Caption = "MwSt% Neu"
        For Each laColumn As DevExpress.XtraGrid.Columns.GridColumn In Me.GridView1.Columns
            If laColumn Is colfibukey Then
                laColumn.OptionsColumn.ReadOnly = False
                laColumn.OptionsColumn.AllowEdit = True
            ElseIf laColumn Is colnew_mwstproz Then
                laColumn.OptionsColumn.ReadOnly = False
                laColumn.OptionsColumn.AllowEdit = True
            Else
                laColumn.OptionsColumn.ReadOnly = True
                laColumn.OptionsColumn.AllowEdit = True
            End If
        Next
    End Sub

#End Region



End Class
