Imports System.IO

''' <summary>
''' The accounts page (MwSt_KontenWizard through its grid and toolbar) and ExportKonten.
''' </summary>
<TestFixture>
Public Class AccountsPageTests

    ''' <summary>
    ''' Drives the accounts page through its grid and toolbar against a database that is reset
    ''' before each test, then checks the results in _mwstupdt_konto_translate with SQL;
    ''' ExportKontenTests checks separately how ExportKonten copies rows into and out of its
    ''' KontoList. Each test opens pages through OpenPage, and TearDown closes whatever page is
    ''' left, so a test that closes a page itself must clear _pmks_page. StopServer runs once, after
    ''' every test of the fixture has finished.
    ''' </summary>
    Private _pmks_page As MwSt_KontenWizard

    <SetUp>
    Public Sub Setup()
        FreshDatabase()
    End Sub

    <TearDown>
    Public Sub TearDown()
        If _pmks_page IsNot Nothing Then ClosePage(_pmks_page)
        _pmks_page = Nothing
    End Sub

    <OneTimeTearDown>
    Public Sub StopStandIn()
        StopServer()
    End Sub

    Private Sub OpenPage()
        If _pmks_page IsNot Nothing Then ClosePage(_pmks_page)
        _pmks_page = ShowAccountsPage()
    End Sub

    ''' <summary>
    ''' Returns the index of the first grid row whose old_konto cell equals the text, or -1 when no
    ''' row matches.
    ''' </summary>
    Private Function Row(tcOldKonto As String) As Integer
        For lnRow = 0 To _pmks_page.CymenexGridControlDev1.DataGridView.Rows.Count - 1
            If CStr(_pmks_page.GridView1.GetRowCellValue(lnRow, _pmks_page.colold_konto)) = tcOldKonto Then Return lnRow
        Next
        Return -1
    End Function

    Private Sub ClickToolbar(tcCaption As String, tcFile As String)
        ' Single throws unless exactly one toolbar item has this caption; the click runs inside
        ' AnswerDialogs, with ChooseFile(tcFile) as the answer.
        Dim loButton = _pmks_page.CymenexBaseToolbarForGrids1.Items.Cast(Of ToolStripItem)().Single(Function(x) x.Text = tcCaption)
        AnswerDialogs(Sub() loButton.PerformClick(), tvAnswer:=ChooseFile(tcFile))
    End Sub

    Private Shared Function Mapping(tcOldKonto As String) As String
        ' Joins new_konto and new_kontotext of the first matching row with a bar, so a row with
        ' both empty reads "|"; Rows(0) throws when the account has no row.
        Return String.Join("|", Query($"SELECT new_konto, new_kontotext FROM _mwstupdt_konto_translate WHERE old_konto = '{tcOldKonto}'").Rows(0).ItemArray)
    End Function

    <Test>
    Public Sub ExportAndImport_CarryTheMappingsToAFreshPage()
        Dim lcFile = Path.Combine(Path.GetTempPath(), "telnetra-konten.xml")
        ' Removes any file left by an earlier run, so the File.Exists check below proves that this
        ' export wrote it.
        File.Delete(lcFile)
        OpenPage()
        Assert.IsTrue(_pmks_page.GridView1.EditCellAsUser(Row("8400"), _pmks_page.colnew_konto, "8410"))
        Assert.IsTrue(_pmks_page.GridView1.EditCellAsUser(Row("8400"), _pmks_page.colnew_kontotext, "Erlöse 16 %"))
        ClickToolbar("Daten exportieren", lcFile)
        Assert.IsTrue(File.Exists(lcFile))

        ' Clearing the field after closing stops TearDown from closing the page twice, and the
        ' reset makes the import start from fresh data.
        ClosePage(_pmks_page)
        _pmks_page = Nothing
        FreshDatabase()
        OpenPage()
        ClickToolbar("Daten importieren", lcFile)

        Assert.AreEqual("8410|Erlöse 16 %", Mapping("8400"))
        ' 8300 never got a new account, so the export leaves it out and the import blanks it,
        ' which gives "|".
        Assert.AreEqual("|", Mapping("8300"))
        Assert.AreEqual("8410", _pmks_page.GridView1.GetRowCellValue(Row("8400"), _pmks_page.colnew_konto))
    End Sub

    <Test>
    Public Sub OlderTranslateTable_GetsTheMissingColumnsAndIsEmptiedForTheNewRateColumn()
        ' Builds the table in an older shape, without the columns that the later query names, and
        ' adds one row for account 9999 before the page opens.
        Execute("CREATE TABLE _mwstupdt_konto_translate (pk_id INT IDENTITY PRIMARY KEY, kennung NVARCHAR(1) NOT NULL DEFAULT '', mwstproz DECIMAL(14, 4) NOT NULL DEFAULT 0, old_konto NVARCHAR(20) NOT NULL DEFAULT '', old_kontotext NVARCHAR(50) NOT NULL DEFAULT '', new_konto NVARCHAR(20) NOT NULL DEFAULT '', new_kontotext NVARCHAR(50) NOT NULL DEFAULT '')")
        Execute("INSERT INTO _mwstupdt_konto_translate (kennung, mwstproz, old_konto) VALUES ('D', 19, '9999')")

        OpenPage()

        ' Opening the page must add the five newer columns, or the SELECT below fails, and must
        ' replace the old rows, so 9999 is gone and the four rows of the fresh data remain.
        Assert.AreEqual(0, CInt(Scalar("SELECT COUNT(*) FROM _mwstupdt_konto_translate WHERE old_konto = '9999'")))
        Assert.AreEqual(4, Query("SELECT fk_allg_mwstkey_id, konto_automatik, datasource, new_konto_automatik, new_mwstproz FROM _mwstupdt_konto_translate").Rows.Count)
    End Sub

    <Test>
    Public Sub SecondFill_KeepsTheEnteredMappings()
        OpenPage()
        Assert.IsTrue(_pmks_page.GridView1.EditCellAsUser(Row("3400"), _pmks_page.colnew_konto, "3410"))

        ' A second open fills the table again; the count stays at 4 and the 3400 edit survives, so
        ' the fill keeps the existing rows instead of adding new ones.
        OpenPage()

        Assert.AreEqual(4, CInt(Scalar("SELECT COUNT(*) FROM _mwstupdt_konto_translate")))
        Assert.AreEqual("3410", _pmks_page.GridView1.GetRowCellValue(Row("3400"), _pmks_page.colnew_konto))
        Assert.AreEqual(False, _pmks_page.GridView1.GetRowCellValue(Row("3400"), _pmks_page.colnew_new), "3410 is no account yet")
    End Sub

    <Test>
    Public Sub CellChanges_AreStoredForTheEditColumnsOnly()
        OpenPage()
        Dim lnRow = Row("8300")

        ' Changes one text that is not editable and one that is; only new_kontotext reaches the
        ' database, and old_kontotext keeps its loaded value.
        _pmks_page.GridView1.SetRowCellValue(lnRow, _pmks_page.colold_kontotext, "geändert")
        _pmks_page.GridView1.SetRowCellValue(lnRow, _pmks_page.colnew_kontotext, "neu")

        Assert.AreEqual("Erlöse 7 % USt|neu", String.Join("|", Query("SELECT old_kontotext, new_kontotext FROM _mwstupdt_konto_translate WHERE old_konto = '8300'").Rows(0).ItemArray))
    End Sub

End Class

''' <summary>
''' ExportKonten on its own: what goes into the file and how a file is put back into the table.
''' </summary>
<TestFixture>
Public Class ExportKontenTests

    ''' <summary>
    ''' Builds rows from pairs of old and new accounts, each with the text "Text " plus the new
    ''' account and a rate of 16; for example, Table("8400","8410","8300","  ") gives ids 0 and 2,
    ''' because id takes the index where the pair starts.
    ''' </summary>
    Private Shared Function Table(ParamArray taRows As String()) As WizKonten_DS.TableKontoDataTable
        Dim loData As New WizKonten_DS
        For i = 0 To taRows.Length - 1 Step 2
            Dim loRow = loData.TableKonto.NewRow()
            loRow("id") = i
            loRow("old_konto") = taRows(i)
            loRow("new_konto") = taRows(i + 1)
            loRow("new_kontotext") = "Text " & taRows(i + 1)
            loRow("new_mwstproz") = 16D
            loData.TableKonto.Rows.Add(loRow)
        Next
        Return loData.TableKonto
    End Function

    <Test>
    Public Sub GetFromTable_LeavesOutBlankNewAccounts()
        Dim loExport As New ExportKonten

        ' The new accounts are "8410", two spaces and empty; only the first survives, so a value
        ' of only whitespace counts as blank.
        loExport.mmks_GetFromTable(Table("8400", "8410", "8300", "  ", "3400", ""))

        Assert.AreEqual("8400>8410", String.Join(",", loExport.KontoList.Select(Function(x) x.old_konto & ">" & x.new_konto)))
    End Sub

    <Test>
    Public Sub PutToTable_BlanksEveryRowThenFillsTheFirstMatchOnly()
        Dim loTable = Table("8400", "alt", "8400", "alt", "3300", "alt")
        Dim loImport As New ExportKonten
        ' This item matches both 8400 rows, while the next item, 9999, matches no row.
        loImport.KontoList.Add(New ExportKonten.KontoItem With {.old_konto = "8400", .new_konto = "8410", .new_kontotext = "Erlöse 16 %", .new_mwstproz = 16D})
        loImport.KontoList.Add(New ExportKonten.KontoItem With {.old_konto = "9999", .new_konto = "9990"})

        loImport.mmks_PutToTable(loTable)

        ' The first 8400 row takes the item's values, while the second 8400 row and the 3300 row
        ' are blanked with a rate of 0, and 9999 adds nothing.
        Assert.AreEqual("8410|Erlöse 16 %|16,||0,||0", String.Join(",", loTable.Select(Function(x) $"{x.new_konto}|{x.new_kontotext}|{x.new_mwstproz:0}")))
    End Sub

End Class
