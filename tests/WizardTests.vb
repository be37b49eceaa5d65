Imports System.IO
Imports CYMENEX.GoliathNet.Managers.CYMENEXConfigurationManager

''' <summary>
''' The wizard's jobs through MainForm, its buttons and its grids, on a fresh sample database:
''' welcome page, VAT key page, accounts page, update, continuing, rollback and closing.
''' </summary>
<TestFixture>
Public Class WizardTests

    ''' <summary>
    ''' This is the form opened by the current test; TearDown disposes it, and OpenWizard disposes
    ''' an earlier one before it makes a new one.
    ''' </summary>
    Private _pmks_form As MainForm

    <SetUp>
    Public Sub Setup()
        FreshDatabase()
    End Sub

    <TearDown>
    Public Sub TearDown()
        If _pmks_form IsNot Nothing Then
            ' CloseBox is set to True before disposing, as every place in these tests that closes
            ' MainForm does.
            _pmks_form.CloseBox = True
            _pmks_form.Dispose()
            _pmks_form = Nothing
        End If
    End Sub

    <OneTimeTearDown>
    Public Sub StopStandIn()
        StopServer()
    End Sub

    Private Function OpenWizard() As MainForm
        If _pmks_form IsNot Nothing Then _pmks_form.Dispose()
        _pmks_form = New MainForm
        _pmks_form.Show()
        ' DoEvents lets pending messages, such as the form's Load, be processed before the test
        ' reads its controls.
        Application.DoEvents()
        Return _pmks_form
    End Function

    Private Function ClickNext() As List(Of String)
        ' Each Next runs inside AnswerDialogs, so any message box it shows is closed with OK and
        ' its text is returned.
        Return AnswerDialogs(Sub() _pmks_form.WizardControl1.ClickNext())
    End Function

    Private Sub TypeNewRate(tnKeyId As Integer, tnRate As Decimal)
        ' Every row whose colpk_id holds the key id gets the rate typed in, and the text uses the
        ' current culture so that the grid parses its decimal separator.
        For lnRow = 0 To _pmks_form.CymenexGridControlDev1.DataGridView.Rows.Count - 1
            If CInt(_pmks_form.GridView1.GetRowCellValue(lnRow, _pmks_form.colpk_id)) = tnKeyId Then
                Assert.IsTrue(_pmks_form.GridView1.EditCellAsUser(lnRow, _pmks_form.colnew_mwstproz, tnRate.ToString(Globalization.CultureInfo.CurrentCulture)))
            End If
        Next
    End Sub

    Private Sub TypeAccount(tnRow As Integer, toColumn As DevExpress.XtraGrid.Columns.GridColumn, tcText As String)
        Assert.IsTrue(_pmks_form.MwSt_KontenWizard1.GridView1.EditCellAsUser(tnRow, toColumn, tcText))
    End Sub

    ''' <summary>
    ''' This returns the first grid row whose colold_konto equals the account, or -1 when none does.
    ''' </summary>
    Private Function AccountRow(tcOldKonto As String) As Integer
        Dim loView = _pmks_form.MwSt_KontenWizard1.GridView1
        For lnRow = 0 To _pmks_form.MwSt_KontenWizard1.CymenexGridControlDev1.DataGridView.Rows.Count - 1
            If CStr(loView.GetRowCellValue(lnRow, _pmks_form.MwSt_KontenWizard1.colold_konto)) = tcOldKonto Then Return lnRow
        Next
        Return -1
    End Function

    ''' <summary>Welcome page (confirmed) → keys 19 → 16 and 7 → 5 → accounts page, where the
    ''' sales account 8400 moves to the new account 8410.</summary>
    Private Sub GoToAccountsPage()
        OpenWizard()
        _pmks_form.chkConfirm.Checked = True
        ClickNext()
        ' Keys 1 and 4 are set to 16 and keys 2 and 5 to 5, so the D and K keys of each old rate
        ' get the same new rate.
        For Each lnKey In {1, 4}
            TypeNewRate(lnKey, 16)
        Next
        For Each lnKey In {2, 5}
            TypeNewRate(lnKey, 5)
        Next
        ' An empty list means the key page passed its checks and the wizard moved on without a
        ' message.
        Assert.IsEmpty(ClickNext())
        Assert.AreSame(_pmks_form.WizardPage_Konten, _pmks_form.WizardControl1.SelectedPage)
        Dim lnRow = AccountRow("8400")
        ' Three cells of the 8400 row are typed: the new account, its text and its rate.
        TypeAccount(lnRow, _pmks_form.MwSt_KontenWizard1.colnew_konto, "8410")
        TypeAccount(lnRow, _pmks_form.MwSt_KontenWizard1.colnew_kontotext, "Erlöse 16 % USt")
        TypeAccount(lnRow, _pmks_form.MwSt_KontenWizard1.colnew_mwstproz, "16")
    End Sub

    Private Sub UpdateThroughWizard()
        GoToAccountsPage()
        ' On the accounts page Next starts the update, and Finish is enabled once the update has
        ' run.
        Assert.IsEmpty(ClickNext())
        Assert.IsTrue(_pmks_form.WizardControl1.IsButtonEnabled("Finish"))
        _pmks_form.CloseBox = True
        _pmks_form.Dispose()
        _pmks_form = Nothing
        ' The caches are reset so that a wizard opened afterwards reads the log written by this
        ' update.
        FreshCaches()
    End Sub

    ''' <summary>
    ''' This works like UpdateRulesTests.Dec, with a choice of database.
    ''' </summary>
    Private Shared Function Dec(tcSql As String, Optional tcDatabase As String = "ERPDATA") As Decimal
        Return CDec(Scalar(tcSql, tcDatabase))
    End Function

    <Test>
    Public Sub WelcomePage_OffersTheUpdateAndAsksForConfirmation()
        OpenWizard()

        Assert.IsTrue(_pmks_form.chkDirectUpdate.Checked)
        Assert.IsFalse(_pmks_form.chkRollbackUpdate.Enabled, "nothing to roll back yet")
        Assert.AreEqual(DevExpress.XtraLayout.Utils.LayoutVisibility.Always, _pmks_form.LayoutControlItem_Warning.Visibility)
        Assert.IsTrue(_pmks_form.PanelControl_DataRange.Visible, "year range shown for an update")
        ' 2019 is the preselected year, the value RunUpdate is given in most tests.
        Assert.AreEqual(2019, _pmks_form.cboDataRange.EditValue)

        ' Without confirmation, Next shows one message and stays on the welcome page.
        Dim laMessages = ClickNext()
        StringAssert.StartsWith("Sie müssen Ihre Entscheidung bestätigen", laMessages.Single())
        Assert.AreSame(_pmks_form.WelcomeWizardPage1, _pmks_form.WizardControl1.SelectedPage)

        _pmks_form.chkConfirm.Checked = True
        Assert.IsEmpty(ClickNext())
        Assert.AreSame(_pmks_form.WizardPage_MwStKey, _pmks_form.WizardControl1.SelectedPage)
    End Sub

    <Test>
    Public Sub WelcomePage_WithExclusionRows_NeedsNoConfirmation()
        ' One exclusion row for the MWSTUPDATE key is enough to hide the warning and remove the
        ' need to confirm.
        Execute("INSERT INTO netmemory ([key], integer1, string1, boolean1) VALUES ('MWSTUPDATE', 1, 'artikel_preise', 1)", "ERPSYSTEM")
        OpenWizard()

        Assert.AreEqual(DevExpress.XtraLayout.Utils.LayoutVisibility.Never, _pmks_form.LayoutControlItem_Warning.Visibility)
        Assert.IsEmpty(ClickNext())
        Assert.AreSame(_pmks_form.WizardPage_MwStKey, _pmks_form.WizardControl1.SelectedPage)
    End Sub

    <Test>
    Public Sub VatKeyPage_ValidatesTheNewRates()
        OpenWizard()
        _pmks_form.chkConfirm.Checked = True
        ClickNext()

        ' With no new rate typed in, Next shows a message.
        StringAssert.StartsWith("Sie müssen einen neuen Wert", ClickNext().Single())
        TypeNewRate(2, 5)
        ' A new rate for key 2 alone is refused, because key 1, the standard key, has none.
        StringAssert.StartsWith("Keine Standard-MWST", ClickNext().Single())
        TypeNewRate(1, 16)
        ' Once the standard key has a new rate too, the page accepts and Next moves on.
        Assert.IsEmpty(ClickNext())

        Assert.AreSame(_pmks_form.WizardPage_Konten, _pmks_form.WizardControl1.SelectedPage)
        ' On the accounts page the Next button reads "Starte Update", and its next click runs the
        ' update.
        Assert.AreEqual("Starte Update", _pmks_form.WizardControl1.NextText)
        ' The typed rate is stored in the form's data set, in new_mwstproz of key 1.
        Assert.AreEqual(16D, _pmks_form.MwStKey_DS.allg_mwstkey.Single(Function(x) x.pk_id = 1).new_mwstproz)
    End Sub

    <Test>
    Public Sub AccountsPage_FillsTheTranslateTableAndStoresTheLookedUpAccount()
        OpenWizard()
        _pmks_form.chkConfirm.Checked = True
        ClickNext()
        TypeNewRate(1, 16)
        ClickNext()

        ' Moving to the accounts page filled _mwstupdt_konto_translate, here with four rows.
        Assert.AreEqual(4, CInt(Scalar("SELECT COUNT(*) FROM _mwstupdt_konto_translate")))
        Dim lnRow = AccountRow("8300")
        ' 8400 is an existing account, so its text and rate are looked up and saved with the row,
        ' and the row is marked automatic.
        TypeAccount(lnRow, _pmks_form.MwSt_KontenWizard1.colnew_konto, "8400")

        Dim loRow = Query("SELECT * FROM _mwstupdt_konto_translate WHERE old_konto = '8300'").Rows(0)
        Assert.AreEqual("8400", loRow("new_konto"))
        Assert.AreEqual("Erlöse 19 % USt", loRow("new_kontotext"))
        Assert.AreEqual(True, loRow("new_konto_automatik"))
        Assert.AreEqual(19D, loRow("new_mwstproz"))
        ' After the edit, the grid's colnew_new cell for the row reads True.
        Assert.AreEqual(True, _pmks_form.MwSt_KontenWizard1.GridView1.GetRowCellValue(lnRow, _pmks_form.MwSt_KontenWizard1.colnew_new))
    End Sub

    <Test>
    Public Sub Update_ChangesEveryTableAndLogsTheSession()
        UpdateThroughWizard()

        ' Keys: 1 → 7 (D 16 %), 2 → 8 (D 5 %), 4 → 9 (K 16 %), 5 → 10 (K 5 %); standard moves.
        Assert.AreEqual(10, CInt(Scalar("SELECT MAX(pk_id) FROM allg_mwstkey")))
        ' The new key 7 takes over the standard flag and code 2, while key 1 loses the flag and
        ' gets code 3, as in the single-key rule test of UpdateRulesTests.
        Assert.AreEqual("D|16.0000|True|2", String.Join("|", Query("SELECT kennung, mwstproz, standard, steuersatz FROM allg_mwstkey WHERE pk_id = 7").Rows(0).ItemArray))
        Assert.AreEqual("False|3", String.Join("|", Query("SELECT standard, steuersatz FROM allg_mwstkey WHERE pk_id = 1").Rows(0).ItemArray))
        ' After this update, codes 0 to 3 are all in use.
        Assert.AreEqual("0,1,2,3", String.Join(",", Query("SELECT DISTINCT steuersatz FROM allg_mwstkey ORDER BY steuersatz").AsEnumerable().Select(Function(x) x(0))))
        ' The default article rate in BUSINESSDEFAULTS follows the new standard rate, 16.
        StringAssert.Contains("<pmks_artikelnr_mwst>16.0000</pmks_artikelnr_mwst>", CStr(Scalar("SELECT einst_xml FROM mkseinstellungen WHERE einst_key = 'BUSINESSDEFAULTS'", "ERPSYSTEM")))
        ' Accounts: 8410 made from 8400; the new keys' kontierung and article accounts use it.
        Assert.AreEqual(16D, Dec("SELECT mwstproz FROM allg_kontenrahmen WHERE konto = '8410'"))
        Assert.AreEqual("8410", Scalar("SELECT konto FROM allg_kontierung WHERE fk_allg_mwstkey_id = 7"))
        Assert.AreEqual("8400", Scalar("SELECT konto FROM allg_kontierung WHERE fk_allg_mwstkey_id = 1"))
        Assert.AreEqual("8410", Scalar("SELECT konto FROM artikel_konten WHERE fk_allg_mwstkey_id = 7"))
        ' The product group's ekto_v was 8400 before (the rollback test restores it) and becomes
        ' 8410 too.
        Assert.AreEqual("8410", Scalar("SELECT ekto_v FROM allg_warengruppen_fibu"))
        ' Rates and totals.
        Assert.AreEqual("16,5,0,5", String.Join(",", Query("SELECT mwst FROM artikel ORDER BY pk_iartnr").AsEnumerable().Select(Function(x) CDec(x(0)).ToString("0"))))
        ' 119 gross at 19 % is 100 net, and at 16 % that gives 116.
        Assert.AreEqual(116D, Dec("SELECT preis_brut FROM artikel_preise WHERE pk_id = 1"))
        ' 11.6 matches a net of 10 at the new standard rate of 16 %.
        Assert.AreEqual(11.6D, Dec("SELECT preis_brut FROM artikel_preise WHERE pk_id = 3"), "rate 0 takes the default rate")
        ' 0.525 is 0.50 net at 5 %; rounding away from zero gives 0.53, where banker's rounding
        ' would give 0.52. The rollback test expects 0.54 for the same price, which is 0.535
        ' rounded the same way.
        Assert.AreEqual(0.53D, Dec("SELECT preis_brut FROM artikel_preise WHERE pk_id = 4"), "0.525 rounds away from zero")
        Assert.AreEqual(107.1D, Dec("SELECT preis_brut FROM artikel_preise WHERE pk_id = 5"), "inactive price list")
        Assert.AreEqual(16D, Dec("SELECT manufacturer_mwst FROM bbay_manufacturer"))
        Assert.AreEqual("16,5,7", String.Join(",", Query("SELECT mwst FROM bestell_pos ORDER BY pk_id").AsEnumerable().Select(Function(x) CDec(x(0)).ToString("0"))), "done position keeps its rate")
        ' The order total follows its changed positions, 306.15 against the 313.5 that YearFilter
        ' and the rollback test expect unchanged.
        Assert.AreEqual(306.15D, Dec("SELECT rech_betrag FROM bestell_kopf"))
        Assert.AreEqual(16D, Dec("SELECT mwst2 FROM kontakte_knd_mwst_translate WHERE pk_id = 1"))
        Assert.AreEqual(5D, Dec("SELECT mwst_proz FROM kontakte_vt_master WHERE pk_id = 2"))
        ' All three project totals change here, while with the year set to 2021 projects 1 and 3
        ' kept theirs.
        Assert.AreEqual("169.60,118.10,89.50", String.Join(",", Query("SELECT rechnungsbetrag FROM projekte_kopf ORDER BY pk_kopf_id").AsEnumerable().Select(Function(x) CDec(x(0)).ToString("0.00", Globalization.CultureInfo.InvariantCulture))))
        Assert.AreEqual(5D, Dec("SELECT mwst FROM projekte_position_abschlag WHERE pk_id = 2"))
        Assert.AreEqual(113.8D, Dec("SELECT rechnungsbetrag FROM techniker_kopf"))
        Assert.AreEqual(16D, Dec("SELECT mwst FROM vertraege_pos WHERE pk_id = 1"))
        Assert.AreEqual(5D, Dec("SELECT mwst FROM vertraegecm_pos WHERE pk_id = 2"))
        Assert.AreEqual("16,7", String.Join(",", Query("SELECT mwst FROM wareneingangs_pos ORDER BY pk_id").AsEnumerable().Select(Function(x) CDec(x(0)).ToString("0"))), "booked position keeps its rate")
        ' The session is marked and the steps ran without an error.
        Assert.AreEqual(1, CInt(Scalar("SELECT COUNT(*) FROM _mwstupdt_log WHERE tablename = '<MwStUpdate>' AND fieldname = '<end_update>'")))
        Assert.AreEqual(0, CInt(Scalar("SELECT COUNT(*) FROM _mwstupdt_log WHERE fieldname = '<Fehler>'")))
        ' The log now counts as a previous installation, which the continue and rollback tests
        ' build on.
        Assert.IsTrue(MwSt_LogManager.mmks_isPreviousInstallationExists())
    End Sub

    <Test>
    Public Sub Continue_RunsThePreviousPairsAgainInANewSession()
        ' After an update, the wizard offers to continue in place of a new update and lists the
        ' four pairs of that session.
        UpdateThroughWizard()
        OpenWizard()

        Assert.AreEqual("MwSt Aktualisierung fortsetzen", _pmks_form.chkDirectUpdate.Text)
        Assert.AreEqual(4, _pmks_form.TreeList_PreviousUpdate.Nodes.Count)
        ' Choosing to continue also asks for confirmation, as the shown warning indicates.
        _pmks_form.chkDirectUpdate.Checked = True
        Assert.AreEqual(DevExpress.XtraLayout.Utils.LayoutVisibility.Always, _pmks_form.LayoutControlItem_Warning.Visibility)
        _pmks_form.chkConfirm.Checked = True
        Assert.IsEmpty(ClickNext())
        ' Continuing skips the key page: Next goes straight to the accounts page, and Back is
        ' disabled there.
        Assert.AreSame(_pmks_form.WizardPage_Konten, _pmks_form.WizardControl1.SelectedPage)
        Assert.IsFalse(_pmks_form.WizardPage_Konten.AllowBack)
        Assert.IsEmpty(ClickNext())

        ' A second session end marker is written, one for each run.
        Assert.AreEqual(2, CInt(Scalar("SELECT COUNT(*) FROM _mwstupdt_log WHERE tablename = '<MwStUpdate>' AND fieldname = '<end_update>'")))
        Assert.AreEqual(10, CInt(Scalar("SELECT MAX(pk_id) FROM allg_mwstkey")), "no key cloned again")
        ' The new session holds the key pairs again, so it can be continued or rolled back too.
        FreshCaches()
        OpenWizard()
        Assert.AreEqual(4, _pmks_form.TreeList_PreviousUpdate.Nodes.Count)
        Assert.IsTrue(_pmks_form.chkRollbackUpdate.Enabled)
    End Sub

    <Test>
    Public Sub Rollback_RestoresTheDataAndIsNotOfferedAgain()
        UpdateThroughWizard()
        OpenWizard()

        Assert.IsTrue(_pmks_form.chkRollbackUpdate.Checked, "rollback is the default when possible")
        Assert.AreEqual("Rollback", _pmks_form.WizardControl1.NextText)
        ' The year range belongs to updates only and is hidden for a rollback.
        Assert.IsFalse(_pmks_form.PanelControl_DataRange.Visible)
        Assert.IsEmpty(ClickNext())
        ' The rollback runs on this Next, and the wizard jumps to its completion page.
        Assert.AreSame(_pmks_form.CompletionWizardPage1, _pmks_form.WizardControl1.SelectedPage)

        ' The table is back to the six keys of the sample database, with key 1 standard again and
        ' holding code 2.
        Assert.AreEqual(6, CInt(Scalar("SELECT COUNT(*) FROM allg_mwstkey")), "created keys deleted")
        Assert.AreEqual("True|2", String.Join("|", Query("SELECT standard, steuersatz FROM allg_mwstkey WHERE pk_id = 1").Rows(0).ItemArray))
        StringAssert.Contains("<pmks_artikelnr_mwst>19.0000</pmks_artikelnr_mwst>", CStr(Scalar("SELECT einst_xml FROM mkseinstellungen WHERE einst_key = 'BUSINESSDEFAULTS'", "ERPSYSTEM")))
        Assert.AreEqual(0, CInt(Scalar("SELECT COUNT(*) FROM allg_kontenrahmen WHERE konto = '8410'")))
        Assert.AreEqual(4, CInt(Scalar("SELECT COUNT(*) FROM allg_kontierung")))
        Assert.AreEqual(3, CInt(Scalar("SELECT COUNT(*) FROM artikel_konten")))
        Assert.AreEqual("8400", Scalar("SELECT ekto_v FROM allg_warengruppen_fibu"))
        Assert.AreEqual(19D, Dec("SELECT mwst FROM artikel WHERE pk_iartnr = 1"))
        Assert.AreEqual(0.54D, Dec("SELECT preis_brut FROM artikel_preise WHERE pk_id = 4"))
        Assert.AreEqual(313.5D, Dec("SELECT rech_betrag FROM bestell_kopf"))
        ' The project totals return to their values from before the update, the ones YearFilter
        ' also expects for projects 1 and 3.
        Assert.AreEqual("173.70,121.14,91.60", String.Join(",", Query("SELECT rechnungsbetrag FROM projekte_kopf ORDER BY pk_kopf_id").AsEnumerable().Select(Function(x) CDec(x(0)).ToString("0.00", Globalization.CultureInfo.InvariantCulture))))
        Assert.AreEqual(116.6D, Dec("SELECT rechnungsbetrag FROM techniker_kopf"))
        Assert.AreEqual(140.4D, Dec("SELECT rechnungsbetrag FROM wareneingangs_kopf"))
        ' Nothing changed between the update and the rollback, so no total is marked for review,
        ' unlike in Rollback_OfATotalThatNoLongerMatches_IsMarkedForReview.
        Assert.AreEqual(0, CInt(Scalar("SELECT COUNT(*) FROM _mwstupdt_log WHERE note = 'Review Required!'")))
        Assert.AreEqual(1, CInt(Scalar("SELECT COUNT(*) FROM _mwstupdt_log WHERE tablename = '<MwStUpdate>' AND fieldname = '<end_rollback>'")))

        ' After the reset the wizard reads the log afresh, and neither the continue option nor a
        ' previous installation remains.
        FreshCaches()
        OpenWizard()
        Assert.AreNotEqual("MwSt Aktualisierung fortsetzen", _pmks_form.chkDirectUpdate.Text)
        Assert.IsFalse(MwSt_LogManager.mmks_isPreviousInstallationExists())
    End Sub

    <Test>
    Public Sub Closing_DeletesTheMarkerFile()
        ' The marker path is built from the KillApplicationFile value, where StartTests use
        ' ERPDATA.
        Dim lcMarker = CYMENEXConfigurationManager.mmks_GetConfigValueInit(ConfigurationKeys.KillApplicationFile, 0) & "/KILLAPPLICATION/KILLERP.NOW"
        Directory.CreateDirectory(Path.GetDirectoryName(lcMarker))
        ' An empty marker file is enough, since closing the wizard is expected to delete it.
        File.WriteAllText(lcMarker, "")
        OpenWizard()

        _pmks_form.WizardControl1.ClickCancel()

        Assert.IsFalse(_pmks_form.Visible)
        Assert.IsFalse(File.Exists(lcMarker))
    End Sub

End Class
