''' <summary>
''' The rules the update and the rollback rest on, through Mwst_UpdateManager as MainForm drives it.
''' </summary>
<TestFixture>
Public Class UpdateRulesTests

    <SetUp>
    Public Sub Setup()
        ' Each test gets a fresh sample database, since every test changes keys, prices or the
        ' log.
        FreshDatabase()
    End Sub

    <OneTimeTearDown>
    Public Sub StopStandIn()
        StopServer()
    End Sub

    ''' <summary>
    ''' Scalar returns Nothing when no row is found, and CDec of Nothing is 0, so a missing row
    ''' reads as 0 here.
    ''' </summary>
    Private Shared Function Dec(tcSql As String) As Decimal
        Return CDec(Scalar(tcSql))
    End Function

    <Test>
    Public Sub Steuersatz_WithOneNewRate_GivesCodes0And2AndSetsUnusedKeysTo3()
        ' One pair changes key 1 to 16 %. The new key is 7 and gets code 2, keys 3 and 6 have code
        ' 0, and every other key ends with code 3.
        RunUpdate(2019, 1, 16)

        Dim laCodes = Query("SELECT pk_id, steuersatz FROM allg_mwstkey ORDER BY pk_id").AsEnumerable().Select(Function(x) $"{x(0)}:{x(1)}")
        Assert.AreEqual("1:3,2:3,3:0,4:3,5:3,6:0,7:2", String.Join(",", laCodes))
    End Sub

    <Test>
    Public Sub Pairs_AreGroupedByOldRate()
        Dim loManager As Mwst_UpdateManager = Nothing
        ' The accounts page is made and filled first, as RunUpdate does; without its table the
        ' update's first step fails, as FailingStep_StopsAnUpdateButNotARollback shows.
        ClosePage(ShowAccountsPage())
        RunManager(Sub(x)
                       loManager = x
                       ' Keys 4 and 1 share their old rate and come first, while key 2 has another
                       ' rate.
                       x.mmks_update(KeyPairs(4, 16, 1, 16, 2, 5), False)
                   End Sub)

        ' The standard D key leads its rate; the K key at the same old rate hangs off it.
        Assert.AreEqual("1,2", String.Join(",", loManager.pmks_MwStPairs.Select(Function(x) x.pmks_old_mwst.pmks_id)))
        ' Key 4 gets no pair of its own; it is the only referenced pair of the pair led by key 1,
        ' even though it was passed first.
        Assert.AreEqual(4, loManager.pmks_MwStPairs(0).pmks_old_mwst.pmks_referenced_pairs.Single().pmks_old_mwst.pmks_id)
    End Sub

    <Test>
    Public Sub Pairs_OfTwoStandardDebitorKeys_AreEachClonedOnce()
        ' Key 2 becomes a second standard key, so both D keys being changed are standard ones.
        Execute("UPDATE allg_mwstkey SET standard = 1 WHERE pk_id = 2")

        RunUpdate(2019, 1, 20, 2, 8)

        ' Both new keys, 7 and 8, carry the standard flag.
        Assert.AreEqual("7:True,8:True", String.Join(",", Query("SELECT pk_id, standard FROM allg_mwstkey WHERE pk_id > 6 ORDER BY pk_id").AsEnumerable().Select(Function(x) $"{x(0)}:{x(1)}")))
        ' Each clone writes one pk_id entry for allg_mwstkey to the log, so two entries mean that
        ' neither key was cloned twice.
        Assert.AreEqual(2, Scalar("SELECT COUNT(*) FROM _mwstupdt_log WHERE tablename = 'allg_mwstkey' AND fieldname = 'pk_id'"))
    End Sub

    <Test>
    Public Sub AccountMapping_MovesTheNewKeysOfReferencedPairsToo()
        ' The page is shown first so that _mwstupdt_konto_translate holds its rows before one of
        ' them is edited.
        ClosePage(ShowAccountsPage())
        ' 3400 is the account that key 4, the K key, uses (see the checks below).
        Execute("UPDATE _mwstupdt_konto_translate SET new_konto = '3420' WHERE old_konto = '3400'")

        ' D 19 % leads the old rate; the K 19 % pair hangs off it.
        RunUpdate(2019, 1, 20, 4, 20)

        Dim lnNewK = CInt(Scalar("SELECT pk_id FROM allg_mwstkey WHERE kennung = 'K' AND mwstproz = 20"))
        For Each lcTable In {"allg_kontierung", "artikel_konten"}
            ' The new K key's rows in both tables point at 3420 while key 4 keeps 3400, so the
            ' mapping reaches the referenced pair too.
            Assert.AreEqual("3420", Scalar($"SELECT konto FROM {lcTable} WHERE fk_allg_mwstkey_id = {lnNewK}"), lcTable)
            Assert.AreEqual("3400", Scalar($"SELECT konto FROM {lcTable} WHERE fk_allg_mwstkey_id = 4"), lcTable)
        Next
    End Sub

    <Test>
    Public Sub Rollback_KeepsAReusedKeyAndDeletesACreatedOne()
        ' An inactive D key at 16 % is added and gets id 7, next after the six sample keys.
        Execute("INSERT INTO allg_mwstkey (kennung, mwstproz, standard, aktiv, steuersatz, fibukey) VALUES ('D', 16, 0, 0, 3, '4')")
        ' The update reuses that key for 1 → 16 % and creates only key 8 for 2 → 5 %.
        RunUpdate(2019, 1, 16, 2, 5)
        Assert.AreEqual(True, Scalar("SELECT aktiv FROM allg_mwstkey WHERE pk_id = 7"), "the key at 16 % is reused")
        Assert.AreEqual(8, CInt(Scalar("SELECT MAX(pk_id) FROM allg_mwstkey")))

        RunRollback()

        Assert.AreEqual("1,2,3,4,5,6,7", String.Join(",", Query("SELECT pk_id FROM allg_mwstkey ORDER BY pk_id").AsEnumerable().Select(Function(x) x(0))))
    End Sub

    <Test>
    Public Sub ExclusionList_TheNewestRowPerRecordWins()
        ' The exclusion rows live in ERPSYSTEM: integer1 is the price row's id, string1 its table
        ' and boolean1 whether it is excluded. Record 2 gets a later row that clears the flag.
        Execute("INSERT INTO netmemory ([key], integer1, string1, boolean1) VALUES ('MWSTUPDATE', 1, 'artikel_preise', 1), ('MWSTUPDATE', 2, 'artikel_preise', 1), ('MWSTUPDATE', 2, 'artikel_preise', 0)", "ERPSYSTEM")

        RunUpdate(2019, 1, 16, 2, 5)

        ' 119 stays as it was; without the exclusion it becomes 116, as WizardTests shows for the
        ' same price.
        Assert.AreEqual(119D, Dec("SELECT preis_brut FROM artikel_preise WHERE pk_id = 1"), "excluded")
        Assert.AreEqual(21D, Dec("SELECT preis_brut FROM artikel_preise WHERE pk_id = 2"), "exclusion taken back by a newer row")
    End Sub

    <Test>
    Public Sub YearFilter_LeavesHeadsOfEarlierYearsAlone()
        ' The year is set to 2021. The checked heads keep the totals they had before any update,
        ' the same ones the rollback in WizardTests restores, while articles still change.
        RunUpdate(2021, 1, 16, 2, 5)

        Assert.AreEqual(16D, Dec("SELECT mwst FROM artikel WHERE pk_iartnr = 1"), "articles have no year filter")
        Assert.AreEqual(313.5D, Dec("SELECT rech_betrag FROM bestell_kopf"))
        Assert.AreEqual(173.7D, Dec("SELECT rechnungsbetrag FROM projekte_kopf WHERE pk_kopf_id = 1"))
        Assert.AreEqual(91.6D, Dec("SELECT rechnungsbetrag FROM projekte_kopf WHERE pk_kopf_id = 3"))
        Assert.AreEqual(116.6D, Dec("SELECT rechnungsbetrag FROM techniker_kopf"))
        Assert.AreEqual(140.4D, Dec("SELECT rechnungsbetrag FROM wareneingangs_kopf"))
    End Sub

    <Test>
    Public Sub ProjectPositions_OfPrintedInvoicesKeepTheirRate()
        ' The invoice is printed, and order position 1 has its rec_id on that invoice.
        Execute("UPDATE projekte_kopf SET is_printed = 1 WHERE pk_kopf_id = 2")
        Execute("UPDATE projekte_position SET rec_id = 'R1' WHERE pk_id = 3")

        RunUpdate(2019, 1, 16, 2, 5)

        ' Only the second position takes a new rate, 5 %; positions 1 and 3 keep 19 % and the
        ' fourth keeps 7 %.
        Assert.AreEqual("19,5,19,7", String.Join(",", Query("SELECT mwst FROM projekte_position ORDER BY pk_id").AsEnumerable().Select(Function(x) CDec(x(0)).ToString("0"))))
    End Sub

    <Test>
    Public Sub AvOptionCounter_IsSuspendedDuringTheProjectStepsAndRestored()
        Dim lcOriginal = CStr(Scalar("SELECT einst_xml FROM mkseinstellungen WHERE einst_key = 'AVOPTION'", "ERPSYSTEM"))
        Dim lcStep As String = ""
        Dim laSeen As New List(Of String)
        ClosePage(ShowAccountsPage())
        RunManager(Sub(loManager)
                       ' Message 1 names the current step and message 2 fires within it, so the
                       ' setting is sampled while the project step runs.
                       AddHandler loManager.emks_onProgressMessage1, Sub(x) lcStep = x
                       AddHandler loManager.emks_onProgressMessage2, Sub(x)
                                                                         If lcStep.StartsWith("Aktualisiere Auftragsverwaltungs") Then laSeen.Add(CStr(Scalar("SELECT einst_xml FROM mkseinstellungen WHERE einst_key = 'AVOPTION'", "ERPSYSTEM")))
                                                                     End Sub
                       loManager.mmks_update(KeyPairs(1, 16), False)
                   End Sub)

        Assert.IsNotEmpty(laSeen)
        ' During the step the setting holds a counter of 100 in place of its stored value.
        StringAssert.Contains("<pmks_mwst_counter>100</pmks_mwst_counter>", laSeen(0))
        Assert.AreEqual(lcOriginal, Scalar("SELECT einst_xml FROM mkseinstellungen WHERE einst_key = 'AVOPTION'", "ERPSYSTEM"))
    End Sub

    <Test>
    Public Sub DefaultRateSetting_WithoutItsTag_IsLeftAsItIs()
        ' This BUSINESSDEFAULTS document has no pmks_artikelnr_mwst element, the element an update
        ' otherwise sets to the new standard rate.
        Const lcXml = "<businessdefaults><pmks_waehrung>EUR</pmks_waehrung></businessdefaults>"
        Execute($"UPDATE mkseinstellungen SET einst_xml = '{lcXml}' WHERE einst_key = 'BUSINESSDEFAULTS'", "ERPSYSTEM")

        RunUpdate(2019, 1, 16)

        Assert.AreEqual(lcXml, Scalar("SELECT einst_xml FROM mkseinstellungen WHERE einst_key = 'BUSINESSDEFAULTS'", "ERPSYSTEM"))
        Assert.AreEqual(16D, Dec("SELECT mwst FROM artikel WHERE pk_iartnr = 1"), "the update went on")
    End Sub

    <Test>
    Public Sub FailingHead_IsLoggedWithItsIdAndItsStepGoesOn()
        Dim lcOriginal = CStr(Scalar("SELECT einst_xml FROM mkseinstellungen WHERE einst_key = 'AVOPTION'", "ERPSYSTEM"))
        Dim lcStep As String = ""
        ClosePage(ShowAccountsPage())
        ' Once a step has chosen its heads, a table the head loads is gone: the order's positions,
        ' the partial invoice's project.
        RunManager(Sub(loManager)
                       AddHandler loManager.emks_onProgressMessage1, Sub(x) lcStep = x
                       AddHandler loManager.emks_onProgressMessage2, Sub(x)
                                                                         ' Message 2 fires repeatedly within a step, so each
                                                                         ' drop uses IF EXISTS and only its first call has an
                                                                         ' effect.
                                                                         If lcStep.StartsWith("Aktualisiere Bestellungen") Then Execute("DROP TABLE IF EXISTS bestell_pos")
                                                                         If lcStep.StartsWith("Aktualisiere Abschlagsrechnungen") Then Execute("DROP TABLE IF EXISTS projekte_av")
                                                                     End Sub
                       loManager.mmks_update(KeyPairs(1, 16), False)
                   End Sub)

        ' The failed head is logged as a '<Fehler>' row that carries the head's own id, here
        ' bestell_kopf 1.
        Assert.AreEqual(1, Scalar("SELECT primarykey_value FROM _mwstupdt_log WHERE tablename = 'bestell_kopf' AND fieldname = '<Fehler>'"))
        ' For the partial invoices, the error row names projekte_position_abschlag and id 3.
        Assert.AreEqual(3, Scalar("SELECT primarykey_value FROM _mwstupdt_log WHERE tablename = 'projekte_position_abschlag' AND fieldname = '<Fehler>'"))
        Assert.AreEqual(lcOriginal, Scalar("SELECT einst_xml FROM mkseinstellungen WHERE einst_key = 'AVOPTION'", "ERPSYSTEM"), "AV counter restored")
        ' 114.2 differs from the 116.6 kept when the step does not touch the head (YearFilter
        ' test), so the technician step ran after the failures.
        Assert.AreEqual(114.2D, Dec("SELECT rechnungsbetrag FROM techniker_kopf"), "later steps ran")
    End Sub

    <Test>
    Public Sub FailingStep_StopsAnUpdateButNotARollback()
        ' Without the accounts page's table the first step fails.
        Dim laMessages = RunManager(Sub(x) x.mmks_update(KeyPairs(1, 16), False))
        ' There is one message for the failed step, and the error row below names that step's
        ' method.
        Assert.AreEqual(1, laMessages.Count)
        Assert.AreEqual(19D, Dec("SELECT mwst FROM artikel WHERE pk_iartnr = 1"), "later steps did not run")
        Assert.AreEqual("_mmks_update_allg_kontenrahmen", Scalar("SELECT tablename FROM _mwstupdt_log WHERE fieldname = '<Fehler>'"))

        ' This time RunUpdate shows the accounts page first, so the update succeeds and leaves
        ' something to roll back.
        RunUpdate(2019, 1, 16)
        ' Dropping allg_kontierung makes one rollback step fail.
        Execute("DROP TABLE allg_kontierung")
        laMessages = RunRollback()

        Assert.AreEqual(1, laMessages.Count)
        Assert.AreEqual(19D, Dec("SELECT mwst FROM artikel WHERE pk_iartnr = 1"), "the rollback went on after the failing step")
    End Sub

    <Test>
    Public Sub Rollback_OfATotalThatNoLongerMatches_IsMarkedForReview()
        RunUpdate(2019, 1, 16, 2, 5)
        ' Changing a position's quantity means the total computed on rollback no longer matches
        ' the logged one.
        Execute("UPDATE bestell_pos SET menge = 3 WHERE pk_id = 1")

        RunRollback()

        ' Single requires exactly one marked row: the order head's rech_betrag with id 1.
        Dim loRow = Query("SELECT tablename, fieldname, primarykey_value FROM _mwstupdt_log WHERE note = 'Review Required!'").Rows.Cast(Of DataRow).Single()
        Assert.AreEqual("bestell_kopf|rech_betrag|1", String.Join("|", loRow.ItemArray))
    End Sub

End Class
