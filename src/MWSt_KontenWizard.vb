' Builds and maintains a working table that pairs each old ledger account used with 7 or 19
' percent tax with a new account, and lets the user edit the new side in a grid. On load the table
' is created or extended, any old accounts not yet in it are inserted from three posting sources,
' the table is merged into the dataset behind the grid, and each row is flagged by whether its new
' account can be found. Edits to the four new-account columns are written back cell by cell as
' they happen. Import fills the dataset from XML, re-checks it and saves every row that has a new
' account, while export writes the dataset to XML.
Imports System.Data.SqlClient
Imports DevExpress.Utils.Extensions

Public Class MwSt_KontenWizard

#Region " Member "
    ''' <summary>
    ''' Name of the working table; the FillTable SQL also names it literally in its LEFT JOINs, so
    ''' both places must stay the same.
    ''' </summary>
    Private Const TABLE_KONTO = "_mwstupdt_konto_translate"
    Private WithEvents _pmks_ButtonExport As DevExpress.XtraBars.BarButtonItem
    Private WithEvents _pmks_ButtonImport As DevExpress.XtraBars.BarButtonItem

    ''' <summary>
    ''' The only grid columns the user may edit; filled in Load, then used both to set ReadOnly and
    ''' to filter which cell changes are saved.
    ''' </summary>
    Private _pmks_EditColumns As New List(Of DevExpress.XtraGrid.Columns.GridColumn)
#End Region

#Region " Methods "
    ''' <summary>
    ''' Probes for a column by selecting it; any exception from that query is taken to mean the
    ''' column is missing, and it is added with the given type and default. Returns True only when
    ''' the column was just added.
    ''' </summary>
    Private Function _mmks_CheckField(tcField As String, tcDescription As String) As Boolean
        Dim lcSQL As String

        lcSQL = String.Format("SELECT TOP 1 {0} FROM {1}", tcField, TABLE_KONTO)
        Using loData As New CYMENEX.GoliathNet.BusinessObjects.ErpData.Artikel_BO
            Try
                loData.GetDataTable(lcSQL)
                Return False
            Catch ex As Exception
                lcSQL = String.Format("ALTER TABLE {0} ADD {1} {2}", TABLE_KONTO, tcField, tcDescription)
                loData.mmks_executenonquery(lcSQL)
                Return True
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Recomputes new_new for every dataset row: True only if new_konto is not blank and the
    ''' account lookup returns at least one record. Rows with a blank new account have their new
    ''' text, flag and rate reset in the dataset only, not in the database.
    ''' </summary>
    Private Sub _mmks_CheckNew()
        Dim lcKonto As String

        Using loKonto As New CYMENEX.GoliathNet.BusinessObjects.ErpData.Allg_kontenrahmenBO
            For Each loRow In WizKonten_DS1.TableKonto
                lcKonto = loRow.new_konto
                If String.IsNullOrWhiteSpace(lcKonto) = False Then
                    loKonto.mmks_GetKonto(lcKonto)
                    loRow.new_new = (loKonto.Count > 0)
                Else
                    loRow.new_new = False
                    loRow.new_kontotext = ""
                    loRow.new_konto_automatik = False
                    loRow.new_mwstproz = 0
                End If
            Next
        End Using
    End Sub
    ''' <summary>
    ''' Must run before FillTable and GetData, since both use columns that may only be added here.
    ''' </summary>
    Private Sub _mmks_CreateTable()
        Dim lcSQL As String
        Dim llOk As Boolean

        llOk = MwSt_DataHelper.mmks_isTable_exists(TABLE_KONTO)
        If llOk = False Then
            lcSQL = String.Format(
"CREATE TABLE {0}
                                   (pk_id         INT IDENTITY PRIMARY KEY,
                                    kennung       NVARCHAR(1) NOT NULL DEFAULT '',
                                    mwstproz      DECIMAL(14, 4) NOT NULL DEFAULT 0,
                                    old_konto     NVARCHAR(20) NOT NULL DEFAULT '',
                                    old_kontotext NVARCHAR(50) NOT NULL DEFAULT '',
                                    new_konto     NVARCHAR(20) NOT NULL DEFAULT '',
                                    new_kontotext NVARCHAR(50) NOT NULL DEFAULT '')", TABLE_KONTO)
            Call _mmks_ExecSQL(lcSQL)
        End If


        ' Each call is a no-op once the column exists, so this is safe to repeat on every load.
        Call _mmks_CheckField("fk_allg_mwstkey_id", "INTEGER NOT NULL DEFAULT 0")
        Call _mmks_CheckField("konto_automatik", "BIT NOT NULL DEFAULT 0")
        Call _mmks_CheckField("datasource", "NVARCHAR(50) NOT NULL DEFAULT ''")
        Call _mmks_CheckField("new_konto_automatik", "BIT NOT NULL DEFAULT 0")
        ' Only when new_mwstproz is first added are all rows deleted, so mappings saved before
        ' that column existed are dropped once; FillTable then re-collects the old accounts right
        ' after.
        If _mmks_CheckField("new_mwstproz", "DECIMAL(14, 4) NOT NULL DEFAULT 0") Then
            Call _mmks_ExecSQL(String.Format("DELETE FROM {0}", TABLE_KONTO))
        End If

    End Sub
    ''' <summary>
    ''' Runs one statement with up to two named parameters, adding a parameter only when its name is
    ''' non-empty. Errors are shown to the user with the SQL text and then swallowed, so callers
    ''' carry on as if the statement had succeeded.
    ''' </summary>
    Private Sub _mmks_ExecSQL(tcSQL As String, Optional tcParam1 As String = "", Optional toValue1 As Object = Nothing, Optional tcParam2 As String = "", Optional toValue2 As Object = Nothing)
        Using loData As New CYMENEX.GoliathNet.BusinessObjects.ErpData.Artikel_BO
            Using loCommand As New SqlCommand

                loCommand.CommandText = tcSQL
                If String.IsNullOrEmpty(tcParam1) = False Then
                    loCommand.Parameters.AddWithValue(tcParam1, toValue1)
                End If
                If String.IsNullOrEmpty(tcParam2) = False Then
                    loCommand.Parameters.AddWithValue(tcParam2, toValue2)
                End If

                Try
                    loData.mmks_executenonquery(loCommand)
                Catch ex As Exception
                    CYMENEX.GoliathNet.CYMENEXMessaegeBoxes.CYMENEXMessageBoxOK(tcSQL & vbCrLf & ex.Message, "Hinweis", MessageBoxIcon.Information)
                End Try
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Inserts one row per old account that is not yet in the working table. Because of GROUP BY
    ''' konto, an account found in several sources gets the MAX of each other column: e.g. an
    ''' account used at 19 percent in article postings and at 7 percent in product groups yields
    ''' mwstproz 19 and datasource 'Warengruppen', since 'W' sorts after 'A'.
    ''' </summary>
    Private Sub _mmks_FillTable()
        Dim lcSQL As String

        ' Each product-group field is mapped to a fixed code and rate: ekto_v to D/19, ekto_e to
        ' D/7, akto_v to K/19, akto_e to K/7; the article and standard posting sources keep only
        ' keys whose rate is 7 or 19. The LEFT JOIN with pk_id IS NULL skips accounts already
        ' present, so re-running only adds new ones.
        lcSQL = String.Format("
            INSERT INTO {0}
                (kennung, mwstproz, fk_allg_mwstkey_id, old_konto, konto_automatik, old_kontotext, datasource)
            SELECT MAX(kennung) AS kennung, MAX(mwstproz) AS mwstproz, MAX(fk_allg_mwstkey_id) AS fk_allg_mwstkey_id,
                   konto, MAX(konto_automatik) AS konto_automatik, MAX(text) AS text, MAX(datasource) AS datasource
            FROM (SELECT allg_mwstkey.kennung, allg_mwstkey.mwstproz, artikel_konten.fk_allg_mwstkey_id,
                  artikel_konten.konto, COALESCE(allg_kontenrahmen.automatik, 0) AS konto_automatik,
                  COALESCE(allg_kontenrahmen.text, '') AS text, 'Artikel Kontierung' AS datasource
            FROM artikel_konten
            JOIN allg_mwstkey ON allg_mwstkey.pk_id = artikel_konten.fk_allg_mwstkey_id
            LEFT JOIN allg_kontenrahmen ON allg_kontenrahmen.konto = artikel_konten.konto
            LEFT JOIN _mwstupdt_konto_translate ON _mwstupdt_konto_translate.old_konto = artikel_konten.konto
            WHERE artikel_konten.konto <> '' AND _mwstupdt_konto_translate.pk_id IS NULL AND allg_mwstkey.mwstproz IN (7, 19)
            UNION
            SELECT allg_mwstkey.kennung, allg_mwstkey.mwstproz, allg_kontierung.fk_allg_mwstkey_id,
                   allg_kontierung.konto, COALESCE(allg_kontenrahmen.automatik, 0) AS konto_automatik,
                   COALESCE(allg_kontenrahmen.text, '') AS text, 'Standart Kontierung' AS datasource
            FROM allg_kontierung
            JOIN allg_mwstkey ON allg_mwstkey.pk_id = allg_kontierung.fk_allg_mwstkey_id
            LEFT JOIN allg_kontenrahmen ON allg_kontenrahmen.konto = allg_kontierung.konto
            LEFT JOIN _mwstupdt_konto_translate ON _mwstupdt_konto_translate.old_konto = allg_kontierung.konto
            WHERE allg_kontierung.konto <> '' AND _mwstupdt_konto_translate.pk_id IS NULL AND allg_mwstkey.mwstproz IN (7, 19)
            UNION
            SELECT warengruppen.kennung, warengruppen.mwstproz, 0 AS fk_allg_mwstkey_id, warengruppen.konto,
                   COALESCE(allg_kontenrahmen.automatik, 0) AS konto_automatik,
                   COALESCE(allg_kontenrahmen.text, '') AS text, 'Warengruppen' AS datasource
            FROM (SELECT kennung, konto, mwstproz FROM
                             (SELECT ekto_v AS konto, 'D' AS kennung, 19 AS mwstproz FROM allg_warengruppen_fibu
                        UNION SELECT ekto_e AS konto, 'D' AS kennung, 7 AS mwstproz FROM allg_warengruppen_fibu
                        UNION SELECT akto_v AS konto, 'K' AS kennung, 19 AS mwstproz FROM allg_warengruppen_fibu
                        UNION SELECT akto_e AS konto, 'K' AS kennung, 7 AS mwstproz FROM allg_warengruppen_fibu
                    ) AS tab1
                    WHERE konto <> ''
                    GROUP BY kennung, konto, mwstproz
                ) AS warengruppen
                LEFT JOIN allg_kontenrahmen ON allg_kontenrahmen.konto = warengruppen.konto
                LEFT JOIN _mwstupdt_konto_translate ON _mwstupdt_konto_translate.old_konto = warengruppen.konto
                WHERE warengruppen.konto <> '' AND _mwstupdt_konto_translate.pk_id IS NULL
            ) AS tab2
            GROUP BY konto", TABLE_KONTO)

        Call _mmks_ExecSQL(lcSQL)
    End Sub
    ''' <summary>
    ''' pk_id is aliased to id so it lines up with the dataset column that SaveToDB and the grid's
    ''' colid read.
    ''' </summary>
    Private Sub _mmks_GetData()
        Dim lcSQL As String

        lcSQL = String.Format("SELECT pk_id AS id, kennung, mwstproz, fk_allg_mwstkey_id, konto_automatik, datasource,
                                       old_konto, old_kontotext, new_konto, new_kontotext, new_konto_automatik, new_mwstproz
                                FROM {0}", TABLE_KONTO)

        Using loAllgKonto As New CYMENEX.GoliathNet.BusinessObjects.ErpData.Allg_kontenrahmenBO
            Dim loData As DataTable

            loData = loAllgKonto.GetDataTable(lcSQL)
            WizKonten_DS1.TableKonto.Merge(loData)
        End Using
    End Sub
    ''' <summary>
    ''' Persists only rows with a non-blank new account, so a blank value in the dataset never
    ''' clears a stored one. Each field is a separate UPDATE; a failing one is only reported by
    ''' _mmks_ExecSQL and the rest still run.
    ''' </summary>
    Private Sub _mmks_SaveToDB()
        Dim loQuery = From row As WizKonten_DS.TableKontoRow In WizKonten_DS1.TableKonto
                      Where Not String.IsNullOrWhiteSpace(row.new_konto)
                      Select row.id, row.new_konto, row.new_kontotext, row.new_konto_automatik, row.new_mwstproz
        Dim lcSQL As String

        For Each row In loQuery
            lcSQL = String.Format("UPDATE {0} SET new_konto = @value WHERE pk_id = @id", TABLE_KONTO)
            Call _mmks_ExecSQL(lcSQL, "value", row.new_konto, "id", row.id)
            lcSQL = String.Format("UPDATE {0} SET new_kontotext = @value WHERE pk_id = @id", TABLE_KONTO)
            Call _mmks_ExecSQL(lcSQL, "value", row.new_kontotext, "id", row.id)
            lcSQL = String.Format("UPDATE {0} SET new_konto_automatik = @value WHERE pk_id = @id", TABLE_KONTO)
            Call _mmks_ExecSQL(lcSQL, "value", row.new_konto_automatik, "id", row.id)
            lcSQL = String.Format("UPDATE {0} SET new_mwstproz = @value WHERE pk_id = @id", TABLE_KONTO)
            Call _mmks_ExecSQL(lcSQL, "value", row.new_mwstproz, "id", row.id)
        Next
    End Sub
#End Region

#Region " Events "
    ''' <summary>
    ''' Writes the dataset as currently loaded, including edits already saved cell by cell.
    ''' </summary>
    Private Sub _pmks_ButtonExport_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles _pmks_ButtonExport.ItemClick
        Using loDlg As New SaveFileDialog
            loDlg.Filter = "XML-Dateien (*.xml)|*.xml|Alle Dateien (*.*)|*.*"
            loDlg.FilterIndex = 0
            If loDlg.ShowDialog() = DialogResult.OK Then
                Dim loExport As New ExportKonten

                loExport.mmks_GetFromTable(WizKonten_DS1.TableKonto)
                loExport.mmks_Serialize(loDlg.FileName)
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Order matters: the imported values go into the dataset first, CheckNew then recomputes the
    ''' found flags and resets blank rows, and SaveToDB last writes the non-blank rows to the table.
    ''' </summary>
    Private Sub _pmks_ButtonImport_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles _pmks_ButtonImport.ItemClick
        Using loDlg As New OpenFileDialog
            loDlg.Filter = "XML-Dateien (*.xml)|*.xml|Alle Dateien (*.*)|*.*"
            loDlg.FilterIndex = 0
            loDlg.CheckFileExists = True
            If loDlg.ShowDialog() = DialogResult.OK Then
                Dim loImport As ExportKonten

                loImport = ExportKonten.mmks_Deserialize(loDlg.FileName)
                loImport.mmks_PutToTable(WizKonten_DS1.TableKonto)
                Call _mmks_CheckNew()
                Call _mmks_SaveToDB()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Saves just the edited cell, using the column's FieldName as the table column name, which
    ''' works because the four editable columns are bound to fields of the same name in the working
    ''' table.
    ''' </summary>
    Private Sub GridView1_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanged
        Dim lcFieldname As String
        Dim loValue As Object
        Dim lnID As Integer

        ' Ignores every column not in the editable list, including the found flag column and any
        ' changes made before Load filled the list.
        If _pmks_EditColumns.Contains(e.Column) = False Then
            Return
        End If

        lcFieldname = e.Column.FieldName
        loValue = e.Value
        ' The row key comes from the id column, i.e. the table's pk_id.
        lnID = CInt(GridView1.GetRowCellValue(e.RowHandle, colid))

        Dim lcSQL As String

        lcSQL = String.Format("UPDATE {0} SET {1} = @value WHERE pk_id = @id", TABLE_KONTO, lcFieldname)
        _mmks_ExecSQL(lcSQL, "value", loValue, "id", lnID)

        ' Changing the new account refreshes its dependent columns from the account lookup.
        If e.Column Is colnew_konto Then
            Using loKonto As New CYMENEX.GoliathNet.BusinessObjects.ErpData.Allg_kontenrahmenBO
                loKonto.mmks_GetKonto(CStr(loValue))
                Dim lcText As String = ""
                Dim llAutomatik As Boolean = False
                Dim lnMwStProz As Decimal = 0

                ' When the account is not found the row gets an empty text, automatik False, rate
                ' 0 and the found flag False.
                If loKonto.Count > 0 Then
                    lcText = loKonto.text
                    llAutomatik = loKonto.automatik
                    lnMwStProz = loKonto.mwstproz
                End If
                GridView1.SetRowCellValue(e.RowHandle, colnew_new, loKonto.Count > 0)
                GridView1.SetRowCellValue(e.RowHandle, colnew_kontotext, lcText)
                GridView1.SetRowCellValue(e.RowHandle, colnew_konto_automatik, llAutomatik)
                GridView1.SetRowCellValue(e.RowHandle, colnew_mwstproz, lnMwStProz)

            End Using

        End If

    End Sub

    ''' <summary>
    ''' Skipped in the designer, because it needs the database and adds toolbar buttons at runtime.
    ''' </summary>
    Private Sub MyBase_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Me.DesignMode Then
            Return
        End If

        _pmks_ButtonExport = New DevExpress.XtraBars.BarButtonItem
        _pmks_ButtonExport.Caption = "Daten exportieren"
        _pmks_ButtonExport.Glyph = Me.ModuleImage_16x16.Images.Item("icon_export")
        ' Toolbar slots 3 and 4 hold export and import.
        CymenexBaseToolbarForGrids1.mmks_AddBarItem(3, _pmks_ButtonExport)


        _pmks_ButtonImport = New DevExpress.XtraBars.BarButtonItem
        _pmks_ButtonImport.Caption = "Daten importieren"
        _pmks_ButtonImport.Glyph = Me.ModuleImage_16x16.Images.Item("icon_import")
        CymenexBaseToolbarForGrids1.mmks_AddBarItem(4, _pmks_ButtonImport)

        ' Create or extend the table, add missing accounts, load into the dataset, then compute
        ' the found flags; each step relies on the one before it.
        Call _mmks_CreateTable()
        Call _mmks_FillTable()
        Call _mmks_GetData()
        Call _mmks_CheckNew()

        _pmks_EditColumns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {colnew_konto, colnew_kontotext, colnew_konto_automatik, colnew_mwstproz})

        ' Every grid column not in the editable list becomes read-only, so the found flag and all
        ' old-account columns cannot be changed.
        GridView1.Columns.ForEach(Sub(c As DevExpress.XtraGrid.Columns.GridColumn)
                                      c.OptionsColumn.ReadOnly = Not _pmks_EditColumns.Contains(c)
                                  End Sub)
    End Sub

#End Region

End Class
