' Converts the VAT rates stored across the ERP data from old to new values, and can undo that
' conversion. A public entry point (mmks_update or mmks_rollback_update) first runs a key function
' that clones or restores the tax keys and fills pmks_MwStPairs. It then runs an ordered list of
' table steps that rewrite rates, recompute totals and record their changes through
' MwSt_LogManager. Rollback mostly reruns the same table steps after its own key preparation, and
' reads the logged session data to delete created rows and restore old values. The direction
' field, the pair list, the data-range year and the remembered settings XML are instance state
' shared by all steps, and progress is reported through four events.
Imports CYMENEX.GoliathNet
Imports CYMENEX.GoliathNet.Managers
Imports CYMENEX.GoliathNet.Managers.MKSTypes
Imports CYMENEX.GoliathNet.Business
Imports CYMENEX.GoliathNet.BusinessObjects.ErpData
Imports CYMENEX.GoliathNet.BusinessObjects.ErpBestbuy
Imports CYMENEX.GoliathNet.BusinessObjects.ErpSystem
Imports CYMENEX.GoliathNet.Reflection.Einstellungen
Imports CYMENEX.GoliathNet.BusinessFunctions.BusinessFunctionsLibrary
Imports MicroFour.StrataFrame.Business
Imports MicroFour.StrataFrame.Data


Public Class Mwst_UpdateManager
    ''' <summary>
    ''' Marker strings written into the change log's table and field slots to bracket an update or
    ''' rollback session; the session id goes into the value columns.
    ''' </summary>
    Public Const KEYWORD_MWSTUPDATE = "<MwStUpdate>"
    Public Const KEYWORD_START_UPDATE = "<start_update>"
    Public Const KEYWORD_END_UPDATE = "<end_update>"

    Public Const KEYWORD_START_ROLLBACK = "<start_rollback>"
    Public Const KEYWORD_END_ROLLBACK = "<end_rollback>"

    ''' <summary>
    ''' Table and field pair under which the data-range year is logged, so a later rollback can
    ''' restore the same year filter.
    ''' </summary>
    Public Const KEYWORD_DATARANGE = "<data_range>"
    Public Const KEYWORD_DATARANGE_YEAR As String = "<year>"

    ''' <summary>
    ''' Used as the field name of log rows that record an exception message for one record or one
    ''' step.
    ''' </summary>
    Public Const KEYWORD_ERROR = "<Fehler>"

    Public Const KEYWORD_MWSTFIX = "<MwStFix>"
    Public Const KEYWORD_START_FIX = "<start_fix>"
    Public Const KEYWORD_END_FIX = "<end_fix>"


    ''' <summary>
    ''' Key-preparation step: receives the requested pairs, builds pmks_MwStPairs and returns
    ''' whether any main pair exists; a False result skips every table step.
    ''' </summary>
    Private Delegate Function _dlgt_allg_mwstkey(toMwstPars As List(Of MwSt_Pair)) As Boolean
    ''' <summary>
    ''' A table step. _mmks_exec_function discards its Boolean result; only an exception marks the
    ''' step as failed.
    ''' </summary>
    Private Delegate Function _dlgt_function() As Boolean

    ''' <summary>
    ''' Level 1 reports the position in the step list and level 2 the position within the current
    ''' step's records; the two message events carry the matching texts.
    ''' </summary>
    Public Event emks_onProgress1(tnIndex As Integer, tnCount As Integer)
    Public Event emks_onProgress2(tnIndex As Integer, tnCount As Integer)
    Public Event emks_onProgressMessage1(tcMessage As String)
    Public Event emks_onProgressMessage2(tcMessage As String)

#Region "Members"
    ''' <summary>
    ''' Ordered step lists filled once by the constructor; _mmks_process_update runs them front to
    ''' back, so list position is execution order.
    ''' </summary>
    Private _pmks_update_functions As New List(Of _dlgt_function)
    Private _pmks_rollback_functions As New List(Of _dlgt_function)

    ''' <summary>
    ''' None outside a run and set by mmks_update and mmks_rollback_update. Item updaters read it to
    ''' decide whether to compare results with logged values, and _mmks_process_update reads it to
    ''' decide whether a failed step stops the run.
    ''' </summary>
    Private _pmks_UpdateDirection As UpdateDirection = UpdateDirection.None

    ''' <summary>
    ''' Shared across instances and Nothing until the first check; after that the cached answer is
    ''' reused for the life of the process.
    ''' </summary>
    Private Shared _pmks_ExcludeTabeExists? As Boolean

#End Region


#Region "Methodes"


#Region "update"
    ''' <summary>
    ''' Final rollback step. For every main pair and its referenced pairs it looks up the logged
    ''' allg_mwstkey pk_id row keyed by the pair's new key id. mmks_clone_pair keys that row by its
    ''' source key id and writes the note NEW when it inserted a fresh key. When the found row says
    ''' NEW, the pair's old key is deleted; any other note leaves the key in place.
    ''' </summary>
    Private Function _mmks_delete_unused_mwstkeys() As Boolean
        _mmks_change_message1("Lösche MwSt Keys...")

        Dim nIndex As Integer
        Dim nCount As Integer

        Using loAllg_mwstkey As New Allg_mwstkeyBO
            nIndex = 0
            nCount = pmks_MwStPairs.Count

            For Each mwstPaar In pmks_MwStPairs
                nIndex += 1

                _mmks_change_progress2(nIndex, nCount)
                _mmks_change_message2(String.Format("{0} von {1}", nIndex, nCount))

                ' Only the first matching log row is examined; an empty result leaves the key
                ' untouched.
                Dim dt As DataTable = MwSt_LogManager.mmks_getSessionData(loAllg_mwstkey.TableName, "pk_id", mwstPaar.pmks_new_mwst.pmks_id)
                If dt.Rows.Count > 0 Then
                    If CStr(dt.Rows(0).Item("note")) = "NEW" Then
                        loAllg_mwstkey.DeleteByPrimaryKey(mwstPaar.pmks_old_mwst.pmks_id)
                    End If
                End If

                ' Referenced pairs are handled the same way, one level below the main pair.
                If mwstPaar.pmks_old_mwst.pmks_referenced_pairs.Count > 0 Then
                    For Each rfMwstPaar In mwstPaar.pmks_old_mwst.pmks_referenced_pairs
                        dt = MwSt_LogManager.mmks_getSessionData(loAllg_mwstkey.TableName, "pk_id", rfMwstPaar.pmks_new_mwst.pmks_id)
                        If dt.Rows.Count > 0 Then
                            If CStr(dt.Rows(0).Item("note")) = "NEW" Then
                                loAllg_mwstkey.DeleteByPrimaryKey(rfMwstPaar.pmks_old_mwst.pmks_id)
                            End If
                        End If
                    Next
                End If
            Next
        End Using

        Return True
    End Function

    ''' <summary>
    ''' Rollback of manufacturer rates reruns the update step, which moves every value equal to a
    ''' main pair's old rate to that pair's new rate.
    ''' </summary>
    Private Function _mmks_rollback_bbay_manufacturer() As Boolean
        Return _mmks_update_bbay_manufacturer()
    End Function
    ''' <summary>
    ''' Reverses the account translation of _mmks_update_allg_warengruppen_fibu from the session
    ''' log. For each of the four account columns, every logged old/new pair is applied backwards,
    ''' setting the column back to the old account wherever it holds the new one.
    ''' </summary>
    Private Function _mmks_rollback_allg_warengruppen_fibu() As Boolean
        _mmks_change_message1("Rollback Konten in Warengruppen...")

        Using loAllg_warengruppen_fibu As New Allg_warengruppen_fibuBO
            Dim fieldList = New String() {"ekto_v", "ekto_e", "akto_v", "akto_e"}

            For Each fieldName As String In fieldList
                Dim dt As DataTable = MwSt_LogManager.mmks_getSessionData(loAllg_warengruppen_fibu.TableName, fieldName)
                Dim count As Integer = dt.Rows.Count
                Dim index As Integer = 0

                For Each row As DataRow In dt.Rows
                    ' The column name is formatted in from the fixed list above; both account
                    ' values are bound as parameters.
                    Dim sql As String = String.Format("UPDATE allg_warengruppen_fibu
                                            SET {0} = @tcOldValue
                                            WHERE {1} = @tcNewValue", fieldName, fieldName)

                    Using cmd As New SqlClient.SqlCommand(sql)
                        cmd.Parameters.AddWithValue("tcOldValue", row.Item("old_string_value").ToString())
                        cmd.Parameters.AddWithValue("tcNewValue", row.Item("new_string_value").ToString())
                        loAllg_warengruppen_fibu.mmks_executenonquery(cmd)
                    End Using

                    index += 1

                    _mmks_change_progress2(index, count)
                    _mmks_change_message2(String.Format("{0} von {1}", index, count))
                Next
            Next
        End Using

        Return True
    End Function

    ''' <summary>
    ''' Key preparation when a previous installation is resumed; no keys are cloned. Each supplied
    ''' pair is logged again into the current session (pk_id and mwstproz, old and new) and grouped
    ''' into pmks_MwStPairs by old rate, as in _mmks_update_allg_mwstkey. Then the latest steuersatz
    ''' and settings log rows are re-logged under the current session.
    ''' </summary>
    Private Function _mmks_resume_allg_mwstkey(toMwstPars As List(Of MwSt_Pair)) As Boolean
        If toMwstPars.Count > 0 Then
            Using loAllg_mwstkey As New Allg_mwstkeyBO
                For Each mwstPair In toMwstPars
                    MwSt_LogManager.mmks_logChanges(loAllg_mwstkey.TableName, "pk_id", mwstPair.pmks_old_mwst.pmks_id, mwstPair.pmks_old_mwst.pmks_id, mwstPair.pmks_new_mwst.pmks_id)
                    MwSt_LogManager.mmks_logChanges(loAllg_mwstkey.TableName, "mwstproz", mwstPair.pmks_old_mwst.pmks_id, mwstPair.pmks_old_mwst.pmks_value, mwstPair.pmks_new_mwst.pmks_value)

                    ' The first main pair with the same old rate becomes the parent. Example: two
                    ' supplied pairs 19 to 20, for key 5 and then key 8, give one main pair for
                    ' key 5 with key 8 referenced beneath it.
                    Dim pair As MwSt_Pair = pmks_MwStPairs.Where(Function(x) x.pmks_old_mwst.pmks_value = mwstPair.pmks_old_mwst.pmks_value).FirstOrDefault
                    If IsNothing(pair) Then
                        pmks_MwStPairs.Add(mwstPair)
                    Else
                        pair.pmks_old_mwst.pmks_referenced_pairs.Add(mwstPair)
                    End If
                Next
            End Using

            _mmks_copy_steuersatz_log()
            _mmks_copy_gobale_einstellungen_log()
        End If


        ' Returns False when nothing was grouped, which makes _mmks_process_update skip every
        ' table step and show its notice.
        Return pmks_MwStPairs.Count > 0
    End Function

    ''' <summary>
    ''' Re-logs only the last row that mmks_getLogData returns for the &lt;pmks_artikelnr_mwst&gt;
    ''' tag, with its old and new XML fragments.
    ''' </summary>
    Private Sub _mmks_copy_gobale_einstellungen_log()
        Dim dt As DataTable = MwSt_LogManager.mmks_getLogData("<pmks_artikelnr_mwst>", "")
        If dt.Rows.Count > 0 Then
            Dim row = dt.AsEnumerable().LastOrDefault
            If Not IsNothing(row) Then
                MwSt_LogManager.mmks_logChanges("<pmks_artikelnr_mwst>", "", 0, CStr(row.Item("old_string_value")), CStr(row.Item("new_string_value")))
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each key that has steuersatz log rows, re-logs only the last row, so a key changed
    ''' several times yields a single entry with that row's old and new codes.
    ''' </summary>
    Private Sub _mmks_copy_steuersatz_log()
        Using loAllg_mwstkey As New Allg_mwstkeyBO
            Dim dt As DataTable = MwSt_LogManager.mmks_getLogData(loAllg_mwstkey.TableName, "steuersatz")

            Dim pkIds = dt.AsEnumerable.Select(Function(x) CInt(x.Item("primarykey_value"))).Distinct

            If pkIds.Count > 0 Then
                For Each pkId In pkIds
                    Dim row = dt.AsEnumerable.Where(Function(x) CInt(x.Item("primarykey_value")) = pkId).LastOrDefault
                    If Not IsNothing(row) Then
                        MwSt_LogManager.mmks_logChanges(loAllg_mwstkey.TableName, "steuersatz", CInt(row.Item("primarykey_value")), CDec(row.Item("old_decimal_value")), CDec(row.Item("new_decimal_value")))
                    End If
                Next
            End If


        End Using

    End Sub

    ''' <summary>
    ''' Recomputes the gross price of every active price in an active price list, minus excluded
    ''' ids, from the stored net price and the article's current rate. A price is saved and logged
    ''' only when the rounded gross changes. An exception on one price is logged under KEYWORD_ERROR
    ''' and the loop moves on.
    ''' </summary>
    Private Function _mmks_update_artikel_preise() As Boolean
        _mmks_change_message1("Preise berechnen...")

        ' Loaded once per call into the field that _mmks_getArtikelMwst searches, instead of one
        ' query per price.
        Me._pmks_artikel_mwstlist = _mmks_getArtikelMwstList()
        Dim val_rounding = mmks_getRounding()

        Using loArtikel_preise As New Artikel_preiseBO
            Dim exclude_list = _mmks_getExcludeList(loArtikel_preise.TableName)
            Dim activePriceList = _mmks_getActivePrices()
            Dim all_price_list = activePriceList.Except(exclude_list).ToList()

            If all_price_list.Count > 0 Then
                Dim index As Integer = 0
                Dim count As Integer = all_price_list.Count

                For Each pk As Integer In all_price_list
                    index += 1

                    _mmks_change_progress2(index, count)
                    _mmks_change_message2(String.Format("{0} von {1}", index, count))

                    loArtikel_preise.FillByPrimaryKey(pk)

                    If loArtikel_preise.Count > 0 Then
                        Try
                            Dim mwst = _mmks_getArtikelMwst(loArtikel_preise.fk_iartnr)
                            Dim val_old As Decimal = loArtikel_preise.preis_brut
                            ' Example: net 8.40 at 19 % with 2 decimals gives 8.40 × 1.19 = 9.996,
                            ' rounded to 10.00; a midpoint such as 0.125 rounds away from zero to
                            ' 0.13.
                            Dim val_new As Decimal = Math.Round(loArtikel_preise.preis_net * (1 + mwst / 100), val_rounding, MidpointRounding.AwayFromZero)
                            If val_old <> val_new Then
                                loArtikel_preise.CurrentRow.Item("preis_brut") = val_new
                                If loArtikel_preise.Save = SaveUndoResult.Saved Then
                                    MwSt_LogManager.mmks_logChanges(loArtikel_preise.TableName, "preis_brut", loArtikel_preise.pk_id, val_old, val_new)
                                    ' In rollback the new gross is checked against the value
                                    ' logged for this price; a mismatch is logged for review.
                                    If _pmks_UpdateDirection = UpdateDirection.Rollback Then _mmks_compareRollbackValues(loArtikel_preise.TableName, "preis_brut", loArtikel_preise.pk_id, val_new)
                                End If
                            End If
                        Catch ex As Exception
                            MwSt_LogManager.mmks_logChanges(loArtikel_preise.TableName, KEYWORD_ERROR, loArtikel_preise.pk_id, 0, 0, ex.Message)
                        End Try
                    End If
                Next
            End If
        End Using

        Return True
    End Function

    ''' <summary>
    ''' Article id and rate rows from _mmks_getArtikelMwstList, refreshed at the start of each price
    ''' step.
    ''' </summary>
    Private _pmks_artikel_mwstlist As List(Of DataRow)

    ''' <summary>
    ''' Returns the first matching article's rate. A missing article and a stored rate of 0 are
    ''' treated alike and fall back to mmks_getmwst, which is fetched at most once per instance and
    ''' cached in _pmks_debitoren_mwst.
    ''' </summary>
    Private Function _mmks_getArtikelMwst(tnArtikelId As Integer) As Decimal
        Dim rows As IEnumerable(Of DataRow) = _pmks_artikel_mwstlist.Where(Function(x) CInt(x.Item("pk_iartnr")) = tnArtikelId)
        Dim mwstproz As Decimal = rows.Select(Function(x) CDec(x.Item("mwst"))).FirstOrDefault
        If mwstproz = 0 Then
            If IsNothing(_pmks_debitoren_mwst) Then
                _pmks_debitoren_mwst = mmks_getmwst()
            End If
            mwstproz = _pmks_debitoren_mwst.Value
        End If
        Return mwstproz
    End Function

    ''' <summary>
    ''' Nothing until the first fallback in _mmks_getArtikelMwst. It is assigned only there, so
    ''' later runs on the same instance reuse the first value.
    ''' </summary>
    Private _pmks_debitoren_mwst As Decimal?

    ''' <summary>
    ''' Number of decimals used for gross prices, read from the settings object that
    ''' MKSObjectFactory creates.
    ''' </summary>
    Private Function mmks_getRounding() As Integer
        Dim einstellungen As __globaloptions_interface = MKSObjectFactory.mmks_createObject("MKS.GoliathNet.Einstellungen.dll", "MKS.GoliathNet.Einstellungen.GlobalOptions")
        Return einstellungen.__mmks_getDefaultRounding()
    End Function

    ''' <summary>
    ''' Ids of active prices that belong to an active price list. Any database error yields an empty
    ''' list, and the price step then does nothing.
    ''' </summary>
    Private Function _mmks_getActivePrices() As List(Of Integer)
        Dim lnPriceIds As New List(Of Integer)

        Using conn As New SqlClient.SqlConnection(CYMENEXConfigurationManager.CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString("ERPDATA"))
            Using cmd As New SqlClient.SqlCommand


                cmd.CommandText = "
                SELECT artikel_preise.pk_id 
                FROM artikel_preise 
                INNER JOIN allg_preislisten ON allg_preislisten.pk_id = artikel_preise.fk_pliste_id
                WHERE 
                    artikel_preise.aktiv_prs = 1
                    AND allg_preislisten.aktiv = 1"
                cmd.Connection = conn
                Try
                    conn.Open()

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Using dt As New DataTable
                            da.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                lnPriceIds = dt.AsEnumerable.Select(Function(x) CInt(x(0))).ToList
                            End If
                        End Using
                    End Using

                Catch ex As Exception
                    lnPriceIds.Clear()
                Finally
                    If conn.State = ConnectionState.Open Then conn.Close()
                End Try
            End Using
        End Using

        Return lnPriceIds
    End Function

    ''' <summary>
    ''' Article id and rate rows for the price step. Any database error yields an empty list, after
    ''' which every price falls back to the default rate in _mmks_getArtikelMwst.
    ''' </summary>
    Private Function _mmks_getArtikelMwstList() As List(Of DataRow)
        Dim rows As New List(Of DataRow)

        Using conn As New SqlClient.SqlConnection(CYMENEXConfigurationManager.CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString("ERPDATA"))
            Using cmd As New SqlClient.SqlCommand
                cmd.CommandText = "
                Select artikel.pk_iartnr, 
                artikel.mwst 
                FROM artikel
                WHERE 
                    EXISTS (SELECT fk_iartnr FROM artikel_preise WHERE artikel_preise.aktiv_prs = 1)"
                cmd.Connection = conn
                Try
                    conn.Open()

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Using dt As New DataTable
                            da.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                rows = dt.AsEnumerable.ToList
                            End If
                        End Using
                    End Using

                Catch ex As Exception
                    rows.Clear()
                Finally
                    If conn.State = ConnectionState.Open Then conn.Close()
                End Try
            End Using
        End Using

        Return rows
    End Function

    ''' <summary>
    ''' For each main pair, loads every manufacturer whose rate equals the old rate, sets the new
    ''' rate and logs each row, then saves all of them with one Save.
    ''' </summary>
    Private Function _mmks_update_bbay_manufacturer() As Boolean
        Using loBbay_manufacturer As New bbay_manufacturerBO

            For Each paar As MwSt_Pair In pmks_MwStPairs
                _mmks_change_message1(String.Format("Aktualisiere Bestbuy Lieferanten-MwSt von {0:n2} %  zu {1:n2} % ...", paar.pmks_old_mwst.pmks_value, paar.pmks_new_mwst.pmks_value))
                Using cmd As New SqlClient.SqlCommand
                    cmd.CommandText = String.Format("SELECT * FROM {0} WHERE {1}=@tnMwst", loBbay_manufacturer.TableName, "manufacturer_mwst")
                    cmd.Parameters.AddWithValue("tnMwst", paar.pmks_old_mwst.pmks_value)
                    loBbay_manufacturer.FillDataTable(cmd)

                    If loBbay_manufacturer.Count > 0 Then
                        ' Do ... Loop While handles the current row before advancing, so the row
                        ' positioned after the fill is included.
                        Do
                            Dim val_old As Decimal = loBbay_manufacturer.manufacturer_mwst
                            loBbay_manufacturer.manufacturer_mwst = paar.pmks_new_mwst.pmks_value
                            MwSt_LogManager.mmks_logChanges(loBbay_manufacturer.TableName, "manufacturer_mwst", loBbay_manufacturer.pk_id, val_old, paar.pmks_new_mwst.pmks_value)
                        Loop While loBbay_manufacturer.MoveNext

                        loBbay_manufacturer.Save()
                    End If

                End Using
            Next
        End Using

        Return True
    End Function

    ''' <summary>
    ''' Applies the account translation table to the four account columns. For every translation row
    ''' whose account actually changes, each column holding the old account gets the new one. One
    ''' log row per column and translation pair, with primary key 0, lets the rollback step reverse
    ''' it by value.
    ''' </summary>
    Private Function _mmks_update_allg_warengruppen_fibu() As Boolean
        _mmks_change_message1("Update Konten in Warengruppen...")

        Using loAllg_warengruppen_fibu As New Allg_warengruppen_fibuBO
            Dim sql As String = "SELECT * FROM _mwstupdt_konto_translate WHERE new_konto <> '' AND old_konto <> new_konto"
            Dim table = loAllg_warengruppen_fibu.GetDataTable(sql)
            Dim count As Integer = table.Rows.Count
            Dim index As Integer = 0

            Dim fieldList = New String() {"ekto_v", "ekto_e", "akto_v", "akto_e"}

            For Each row As DataRow In table.Rows
                For Each field As String In fieldList
                    sql = String.Format("UPDATE allg_warengruppen_fibu
                              SET {0} = @tcNewKonto
                              WHERE {1} = @tcOldKonto", field, field)

                    Using cmd As New SqlClient.SqlCommand(sql)
                        cmd.Parameters.AddWithValue("tcNewKonto", row.Item("new_konto").ToString())
                        cmd.Parameters.AddWithValue("tcOldKonto", row.Item("old_konto").ToString())
                        loAllg_warengruppen_fibu.mmks_executenonquery(cmd)
                    End Using

                    MwSt_LogManager.mmks_logChanges(loAllg_warengruppen_fibu.TableName, field, 0, row.Item("old_konto"), row.Item("new_konto"))

                Next
                index += 1

                _mmks_change_progress2(index, count)
                _mmks_change_message2(String.Format("{0} von {1}", index, count))

            Next

        End Using


        Return True

    End Function

    ''' <summary>
    ''' Makes sure each translated account exists. When the new account is missing, the old account
    ''' record is copied and given the new number, text, rate and automatic flag from the
    ''' translation row. A new account that already exists is left unchanged, so a second run
    ''' creates nothing new.
    ''' </summary>
    Private Function _mmks_update_allg_kontenrahmen() As Boolean
        _mmks_change_message1("Update Mwst in Kontenrahmen...")


        Using loAllg_kontenrahmen As New Allg_kontenrahmenBO
            Dim sql As String = "SELECT * FROM _mwstupdt_konto_translate WHERE new_konto <> ''"
            Dim table = loAllg_kontenrahmen.GetDataTable(sql)
            Dim count As Integer = table.Rows.Count
            Dim index As Integer = 0

            For Each row As DataRow In table.Rows

                loAllg_kontenrahmen.mmks_GetKonto(row.Item("new_konto"))
                If loAllg_kontenrahmen.Count = 0 Then
                    loAllg_kontenrahmen.mmks_GetKonto(row.Item("old_konto"))
                    If loAllg_kontenrahmen.Count > 0 Then
                        loAllg_kontenrahmen.mmks_copyrecord()
                        loAllg_kontenrahmen.konto = row.Item("new_konto")
                        loAllg_kontenrahmen.text = row.Item("new_kontotext")
                        loAllg_kontenrahmen.mwstproz = CDec(row.Item("new_mwstproz"))
                        loAllg_kontenrahmen.automatik = CBool(row.Item("new_konto_automatik"))
                        loAllg_kontenrahmen.Save()
                        ' Logs the created account's id so _mmks_rollback_allg_kontenrahmen can
                        ' delete it by primarykey_value.
                        MwSt_LogManager.mmks_logChanges(loAllg_kontenrahmen.TableName, "pk_konto_id", loAllg_kontenrahmen.pk_konto_id, 0, 0)
                    End If
                End If

                index += 1

                _mmks_change_progress2(index, count)
                _mmks_change_message2(String.Format("{0} von {1}", index, count))

            Next

        End Using


        Return True

    End Function

    ''' <summary>
    ''' Flattens the pair tree. The list grows while it is walked, so referenced pairs of referenced
    ''' pairs are reached too. Example: main A referencing B, with B referencing C, yields [A, B,
    ''' C]. pmks_MwStPairs itself is not modified because ToList makes a new list.
    ''' </summary>
    Private Function _mmks_GetAllPairs() As List(Of MwSt_Pair)
        Dim pmks_MwStPairsFull = pmks_MwStPairs.ToList

        Dim i As Integer = 0
        While i < pmks_MwStPairsFull.Count
            pmks_MwStPairsFull.AddRange(pmks_MwStPairsFull(i).pmks_new_mwst.pmks_referenced_pairs)
            pmks_MwStPairsFull.AddRange(pmks_MwStPairsFull(i).pmks_old_mwst.pmks_referenced_pairs)
            i += 1
        End While

        Return pmks_MwStPairsFull
    End Function

    ''' <summary>
    ''' Public entry that runs only the two contract-position updates against the current
    ''' pmks_MwStPairs, without session markers and without setting the direction.
    ''' </summary>
    Public Sub mmks_UnitTest_OS()
        _mmks_update_vertraege_pos()
        _mmks_update_vertraegeCM_pos()
    End Sub

    ''' <summary>
    ''' Copies the default posting rules of every old key to its new key, for main and referenced
    ''' pairs alike, then translates accounts on the new keys' rows only. Deleting the new key's
    ''' rows before the copy keeps a second run from duplicating them. Each copy is logged with the
    ''' new key id as new value so the rollback step can delete those rows again.
    ''' </summary>
    Private Function _mmks_update_allg_kontierung() As Boolean
        _mmks_change_message1("Update Konten in Standart Kontierung...")

        If pmks_MwStPairs.Count = 0 Then
            Return True
        End If

        Using loAllg_kontierung As New Allg_kontierungBO
            Dim sql As String

            Dim pmks_MwStPairsFull = _mmks_GetAllPairs()

            For Each pair In pmks_MwStPairsFull
                sql = String.Format("DELETE FROM allg_kontierung WHERE fk_allg_mwstkey_id = {0}", pair.pmks_new_mwst.pmks_id)
                loAllg_kontierung.mmks_executenonquery(sql)

                ' The copy keeps every listed column, except that bezeichnung is cleared and
                ' erst_user gets a fixed value; the key ids are integers formatted into the SQL.
                sql = String.Format("INSERT INTO allg_kontierung (debi_kredi, vorgangstyp, fk_allg_mwstkey_id, fk_allg_sonder_id,
                                                       bezeichnung, konto, kstelle, steuerfreigrund, erst_user)
                          SELECT debi_kredi, vorgangstyp, {0} AS fk_allg_mwstkey_id,
                                 fk_allg_sonder_id, '' AS bezeichnung, konto, kstelle, steuerfreigrund, 'TelneTra' AS erst_user
                          FROM allg_kontierung
                          WHERE fk_allg_mwstkey_id = {1}", pair.pmks_new_mwst.pmks_id, pair.pmks_old_mwst.pmks_id)
                loAllg_kontierung.mmks_executenonquery(sql)

                MwSt_LogManager.mmks_logChanges(loAllg_kontierung.TableName, "fk_allg_mwstkey_id", 0, 0, pair.pmks_new_mwst.pmks_id)
            Next

            ' update Konto
            sql = "SELECT * FROM _mwstupdt_konto_translate WHERE new_konto <> '' AND old_konto <> new_konto"
            Dim table = loAllg_kontierung.GetDataTable(sql)
            Dim count As Integer = table.Rows.Count
            Dim index As Integer = 0

            ' The early return above guarantees at least one id, so the IN list is never empty.
            ' Limiting the update to the new keys of all pairs, referenced ones included, leaves
            ' the rows of the old keys on their accounts.
            Dim lcMwstKeys As String = String.Join(",", pmks_MwStPairsFull.Select(Function(c) c.pmks_new_mwst.pmks_id))

            For Each row As DataRow In table.Rows

                sql = String.Format("UPDATE allg_kontierung
                          SET konto = @tcNewKonto
                          WHERE konto = @tcOldKonto AND fk_allg_mwstkey_id IN ({0})", lcMwstKeys)

                Using cmd As New SqlClient.SqlCommand(sql)
                    cmd.Parameters.AddWithValue("tcNewKonto", row.Item("new_konto").ToString())
                    cmd.Parameters.AddWithValue("tcOldKonto", row.Item("old_konto").ToString())
                    loAllg_kontierung.mmks_executenonquery(cmd)
                End Using

                index += 1

                _mmks_change_progress2(index, count)
                _mmks_change_message2(String.Format("{0} von {1}", index, count))
            Next

            loAllg_kontierung.mmks_GetKontierungsRegel(KontierungVorgangsTyp.taRest)

        End Using


        Return True
    End Function

    ''' <summary>
    ''' Main pairs of the run. In the update direction a pair whose old rate matches an earlier main
    ''' pair is stored in that pair's pmks_old_mwst.pmks_referenced_pairs instead. Steps that match
    ''' by rate therefore walk only this list, while key-based steps flatten it with
    ''' _mmks_GetAllPairs.
    ''' </summary>
    Public pmks_MwStPairs As New List(Of MwSt_Pair)

    ''' <summary>
    ''' Fresh key preparation. Standard active keys with kennung D are cloned first as main pairs.
    ''' Then every other supplied pair is cloned and either added as a main pair or attached to the
    ''' main pair with the same old rate; a pair whose clone fails is dropped. Finally the
    ''' steuersatz codes of all keys are recomputed from the main pairs' new rates.
    ''' </summary>
    Private Function _mmks_update_allg_mwstkey(ByVal toMwstPars As List(Of MwSt_Pair)) As Boolean
        ' With no supplied pairs nothing is cloned, and the result only reflects pairs left from
        ' earlier calls on this instance.
        If toMwstPars.Count <= 0 Then Return pmks_MwStPairs.Count > 0

        _mmks_clone_main_pair(toMwstPars)

        For Each mwstPair In toMwstPars
            ' The keys already cloned as main pairs are skipped so they are neither cloned nor
            ' listed twice.
            If pmks_MwStPairs.Contains(mwstPair) Then Continue For

            If mmks_clone_pair(mwstPair) Then
                Dim pair As MwSt_Pair = pmks_MwStPairs.Where(Function(x) x.pmks_old_mwst.pmks_value = mwstPair.pmks_old_mwst.pmks_value).FirstOrDefault
                If IsNothing(pair) Then
                    pmks_MwStPairs.Add(mwstPair)
                Else
                    pair.pmks_old_mwst.pmks_referenced_pairs.Add(mwstPair)
                End If
            End If
        Next

        _mmks_update_steuersatz(pmks_MwStPairs)

        Return pmks_MwStPairs.Count > 0
    End Function

    ''' <summary>
    ''' Recomputes steuersatz for all keys in the table. Keys whose rate is among the used rates get
    ''' the code for that rate's rank, and every other key is set to 3. Nothing is saved when no key
    ''' matched a used rate.
    ''' </summary>
    Private Sub _mmks_update_steuersatz(ByVal toMwstPars As List(Of MwSt_Pair))
        Dim lnMwStList As List(Of Decimal) = _mmks_getUsedMwstList(toMwstPars)

        If lnMwStList.Count <= 0 Then Return

        Using toAllg_mwstkeyBO As New Allg_mwstkeyBO
            toAllg_mwstkeyBO.mmks_fillalldata()

            Dim lnUpdatedPkIds = _mmks_updateSteuersatz(toAllg_mwstkeyBO, lnMwStList)
            If lnUpdatedPkIds.Count > 0 Then
                _mmks_resetUnusedSteuersatz(toAllg_mwstkeyBO, lnUpdatedPkIds)
                toAllg_mwstkeyBO.Save()
            End If

        End Using
    End Sub

    ''' <summary>
    ''' Distinct new rates plus 0, ascending. Example: new rates 19 and 7 give {0, 7, 19}. The 0 is
    ''' added even when a new rate is already 0, so new rates 0 and 19 give {0, 0, 19}, which counts
    ''' as three entries in _mmks_getSteuerSatzList.
    ''' </summary>
    Private Function _mmks_getUsedMwstList(toMwstPars As List(Of MwSt_Pair)) As List(Of Decimal)
        Dim result = toMwstPars.Select(Function(x) x.pmks_new_mwst.pmks_value).Distinct.ToList

        result.Add(0)

        result = result.OrderBy(Function(x) x).ToList

        Return result
    End Function

    ''' <summary>
    ''' Walks the sorted rates together with their codes by position and writes the code into every
    ''' key row whose mwstproz equals that rate, logging the old code first. Example: {0, 7, 19}
    ''' with codes {0, 1, 2} sets 0 % keys to 0, 7 % keys to 1 and 19 % keys to 2. With four rates
    ''' {0, 5, 7, 19} the fourth rate has no code, and its keys are left to
    ''' _mmks_resetUnusedSteuersatz. The changes stay in the business object until the caller saves.
    ''' </summary>
    Private Function _mmks_updateSteuersatz(ByVal toAllg_mwstkeyBO As Allg_mwstkeyBO, ByVal loMwstList As List(Of Decimal)) As List(Of Integer)
        Dim lnUpdatedPkIds As New List(Of Integer)
        Dim lnSteuersatzList = _mmks_getSteuerSatzList(loMwstList)
        Dim index = 0

        For Each mwst In loMwstList
            If index > lnSteuersatzList.Count - 1 Then
                Continue For
            End If

            ' steuersatz
            Dim lnNewSteuersatz = lnSteuersatzList(index)
            Dim rows = toAllg_mwstkeyBO.CurrentDataTable.AsEnumerable.Where(Function(x) CDec(x.Item("mwstproz")) = mwst)

            If rows.Count > 0 Then
                For Each row In rows
                    MwSt_LogManager.mmks_logChanges(toAllg_mwstkeyBO.TableName, "steuersatz", CInt(row.Item("pk_id")), CDec(row.Item("steuersatz")), lnNewSteuersatz)
                    row.Item("steuersatz") = lnNewSteuersatz
                    lnUpdatedPkIds.Add(CInt(row.Item("pk_id")))
                Next

                ' The rate that receives code 2 is written into the business defaults settings
                ' XML: with two rates that is the higher one, with three or more the third lowest.
                If lnNewSteuersatz = 2 Then
                    _mmks_update_globale_einstallungen(mwst)
                End If

            End If

            index += 1
        Next

        Return lnUpdatedPkIds

    End Function

    ''' <summary>
    ''' Every key not touched by _mmks_updateSteuersatz gets code 3, logged with its previous code
    ''' so _mmks_undo_steuersatz can restore it.
    ''' </summary>
    Private Sub _mmks_resetUnusedSteuersatz(ByVal toAllg_mwstkeyBO As Allg_mwstkeyBO, ByVal lnUpdatedPkIds As List(Of Integer))
        If lnUpdatedPkIds.Count <= 0 Then Return

        Dim rows = toAllg_mwstkeyBO.CurrentDataTable.AsEnumerable.Where(Function(x) Not lnUpdatedPkIds.Contains(CInt(x.Item("pk_id"))))

        If rows.Count > 0 Then
            For Each row In rows
                MwSt_LogManager.mmks_logChanges(toAllg_mwstkeyBO.TableName, "steuersatz", CInt(row.Item("pk_id")), CDec(row.Item("steuersatz")), 3D)
                row.Item("steuersatz") = 3D
            Next
        End If

    End Sub

    ''' <summary>
    ''' Maps the sorted rate list to steuersatz codes by position. One rate gives {0}, two rates give
    ''' {0, 2}, and three or more give {0, 1, 2}.
    ''' </summary>
    Private Function _mmks_getSteuerSatzList(loMwstList As List(Of Decimal)) As List(Of Decimal)
        Dim lAllSteuerSatz As List(Of Decimal) = New Decimal() {0, 1, 2}.ToList

        If loMwstList.Count = 1 Then
            Return New Decimal() {0}.ToList
        ElseIf loMwstList.Count = 2 Then
            Return New Decimal() {0, 2}.ToList
        End If

        Return lAllSteuerSatz
    End Function

    ''' <summary>
    ''' Clones the standard active keys with kennung D that appear as an old key in the supplied
    ''' pairs, highest rate first. Each such pair is added to pmks_MwStPairs whether or not its
    ''' clone saved. Adding them here first lets the caller skip them and attach other pairs with
    ''' the same old rate beneath them.
    ''' </summary>
    Private Function _mmks_clone_main_pair(toMwstPars As List(Of MwSt_Pair)) As Integer
        Dim lnBasePk As Integer = 0
        Using loAllg_mwstkeyBO As New Allg_mwstkeyBO
            loAllg_mwstkeyBO.mmks_fillalldata()

            Dim colDeb As List(Of DataRow) = loAllg_mwstkeyBO.CurrentDataTable.AsEnumerable.Where(Function(x) CBool(x.Item("standard")) And CBool(x.Item("aktiv")) And CStr(x.Item("kennung")) = "D").OrderByDescending(Function(x) CDec(x.Item("mwstproz"))).ToList

            If colDeb.Count > 0 Then
                For Each rowDeb In colDeb
                    Dim pair As MwSt_Pair = toMwstPars.Where(Function(x) x.pmks_old_mwst.pmks_id = CInt(rowDeb.Item("pk_id"))).FirstOrDefault
                    If Not IsNothing(pair) Then
                        mmks_clone_pair(pair)

                        pmks_MwStPairs.Add(pair)
                        lnBasePk = CInt(rowDeb.Item("pk_id"))
                    End If
                Next
            End If
        End Using

        Return lnBasePk
    End Function

    ''' <summary>
    ''' Replaces the &lt;pmks_artikelnr_mwst&gt; element in the business defaults settings with the
    ''' given rate. Example: 19 is formatted as 19,0000 or 19.0000 depending on culture and is
    ''' written as 19.0000 once the comma is replaced. The old and new fragments are logged so
    ''' rollback can swap them back; a missing setting or a missing element leaves everything
    ''' unchanged.
    ''' </summary>
    Private Sub _mmks_update_globale_einstallungen(ByVal tnMwst As Decimal)
        Dim xmlAll As String = _mmks_read_businessdefaults_option_xml()
        If String.IsNullOrEmpty(xmlAll) Then Return

        Dim xmlOld As String = _mmks_read_mwstcounter_xml(xmlAll)
        If String.IsNullOrEmpty(xmlOld) Then Return

        Dim xmlNew As String = String.Format("<pmks_artikelnr_mwst>{0}</pmks_artikelnr_mwst>", tnMwst.ToString("n4").Replace(",", "."))
        MwSt_LogManager.mmks_logChanges("<pmks_artikelnr_mwst>", "", 0, xmlOld, xmlNew)

        Dim xmlAllNew As String = xmlAll.Replace(xmlOld, xmlNew)
        _mmks_update_businessdefaults_option_xml(xmlAllNew)
    End Sub

    ''' <summary>
    ''' Writes the whole business defaults XML back. Returns True when a row was updated, and False
    ''' when no row matched or any database error occurred.
    ''' </summary>
    Private Function _mmks_update_businessdefaults_option_xml(ByVal tcXML As String) As Boolean
        Dim lnSuccess As Boolean = False

        Using conn As New SqlClient.SqlConnection(CYMENEXConfigurationManager.CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString("ERPSYSTEM"))
            Using cmd As New SqlClient.SqlCommand
                cmd.Connection = conn
                cmd.CommandText = "UPDATE mkseinstellungen SET einst_xml = @tcXML WHERE einst_key = 'BUSINESSDEFAULTS'"
                cmd.Parameters.AddWithValue("tcXML", tcXML)

                Try
                    conn.Open()

                    lnSuccess = cmd.ExecuteNonQuery > 0
                Catch ex As Exception
                    lnSuccess = False
                Finally
                    conn.Close()
                End Try
            End Using
        End Using

        Return lnSuccess
    End Function


    ''' <summary>
    ''' Both tags must be present, with the opening tag first. Otherwise the result is empty and the
    ''' caller leaves the settings alone. The tag is rebuilt around the extracted value so the result
    ''' is exactly the text that Replace searches for later.
    ''' </summary>
    Private Function _mmks_read_mwstcounter_xml(ByVal tcXML As String) As String
        Dim nStart As Integer = tcXML.IndexOf("<pmks_artikelnr_mwst>")
        Dim nEnd As Integer = tcXML.IndexOf("</pmks_artikelnr_mwst>")
        If nStart < 0 OrElse nEnd < nStart Then Return ""

        ' Example: with the opening tag at index 3 and the tag 21 characters long, a value 7.0000
        ' starts at 24, and the closing tag at 30 gives a length of 30 - 3 - 21 = 6.
        Dim lcValue As String = tcXML.Substring(nStart + "<pmks_artikelnr_mwst>".Length, nEnd - nStart - "<pmks_artikelnr_mwst>".Length)

        Return String.Format("<pmks_artikelnr_mwst>{0}</pmks_artikelnr_mwst>", lcValue)
    End Function

    ''' <summary>
    ''' Reads the business defaults XML from the system database. A missing row leaves Nothing and
    ''' any error gives an empty string; callers treat both as no settings.
    ''' </summary>
    Private Function _mmks_read_businessdefaults_option_xml() As String
        Dim lcValue As String = ""

        Using conn As New SqlClient.SqlConnection(CYMENEXConfigurationManager.CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString("ERPSYSTEM"))
            Using cmd As New SqlClient.SqlCommand
                cmd.Connection = conn
                cmd.CommandText = "SELECT einst_xml FROM mkseinstellungen WHERE einst_key = 'BUSINESSDEFAULTS'"

                Try
                    conn.Open()

                    lcValue = cmd.ExecuteScalar()

                Catch ex As Exception
                    lcValue = ""
                Finally
                    conn.Close()
                End Try
            End Using
        End Using

        Return lcValue
    End Function


    ''' <summary>
    ''' Produces the new key for a pair. A key with the old key's kennung and the new rate is reused
    ''' if it exists. Otherwise a copy of the old key is added with the new rate and fibukey,
    ''' leaving out id, audit columns and rate. The target key is made active and takes the old
    ''' key's standard flag. After it saves, the old key loses its standard flag and pmks_new_mwst
    ''' is replaced by an item with the saved key's id and rate. Returns True only when the target
    ''' key saved.
    ''' </summary>
    Public Function mmks_clone_pair(loPair As MwSt_Pair) As Boolean
        Dim lcExcluded As New List(Of String)
        lcExcluded.Add("pk_id")
        lcExcluded.Add("erst_user")
        lcExcluded.Add("erst_dat")
        lcExcluded.Add("edit_user")
        lcExcluded.Add("edit_dat")
        lcExcluded.Add("mwstproz")


        Dim lSuc As Boolean = False

        Using loAllg_mwstkeyBO_OLD As New Allg_mwstkeyBO
            loAllg_mwstkeyBO_OLD.FillByPrimaryKey(loPair.pmks_old_mwst.pmks_id)

            If loAllg_mwstkeyBO_OLD.Count > 0 Then
                Using loAllg_mwstkeyBO_EXIST As New Allg_mwstkeyBO
                    Dim sqlExist As String = String.Format("
                    SELECT * FROM {0} 
                    WHERE {1}=@tcKennung 
                    AND {2} = @tnMwst", loAllg_mwstkeyBO_EXIST.TableName, "kennung", "mwstproz")

                    ' existiert schon eine Neue mwstkey mit der gleichen Kennung und dem gleichen Mwstproz?
                    Using cmdExist As New SqlClient.SqlCommand
                        cmdExist.CommandText = sqlExist
                        ' A key without kennung is matched against an empty kennung.
                        cmdExist.Parameters.AddWithValue("tcKennung", If(loAllg_mwstkeyBO_OLD.kennung, ""))
                        cmdExist.Parameters.AddWithValue("tnMwst", loPair.pmks_new_mwst.pmks_value)
                        loAllg_mwstkeyBO_EXIST.FillDataTable(cmdExist)
                    End Using

                    ' NEW marks a key created here; _mmks_delete_unused_mwstkeys deletes a key
                    ' only when the matching log row carries this note.
                    Dim note As String = ""

                    If loAllg_mwstkeyBO_EXIST.Count = 0 Then
                        note = "NEW"
                        loAllg_mwstkeyBO_EXIST.Add()

                        For Each col As DataColumn In loAllg_mwstkeyBO_OLD.CurrentDataTable.Columns
                            ' Only columns present in both tables and not in the exclusion list
                            ' are copied.
                            If loAllg_mwstkeyBO_EXIST.CurrentDataTable.Columns.IndexOf(col.ColumnName) >= 0 Then
                                If lcExcluded.IndexOf(col.ColumnName) < 0 Then
                                    loAllg_mwstkeyBO_EXIST.CurrentRow.Item(col.ColumnName) = loAllg_mwstkeyBO_OLD.CurrentRow.Item(col.ColumnName)
                                End If
                            End If
                        Next

                        loAllg_mwstkeyBO_EXIST.mwstproz = loPair.pmks_new_mwst.pmks_value
                        loAllg_mwstkeyBO_EXIST.fibukey = loPair.pmks_new_mwst.pmks_fibukey
                    End If

                    loAllg_mwstkeyBO_EXIST.aktiv = True
                    loAllg_mwstkeyBO_EXIST.standard = loAllg_mwstkeyBO_OLD.standard

                    If loAllg_mwstkeyBO_EXIST.Save() = SaveUndoResult.Saved Then
                        ' The pk_id row is keyed by the old key's id and holds the old and new id
                        ' as values; the mwstproz row holds the rate change.
                        MwSt_LogManager.mmks_logChanges(loAllg_mwstkeyBO_EXIST.TableName, "pk_id", loAllg_mwstkeyBO_OLD.pk_id, loAllg_mwstkeyBO_OLD.pk_id, loAllg_mwstkeyBO_EXIST.pk_id, note)
                        MwSt_LogManager.mmks_logChanges(loAllg_mwstkeyBO_EXIST.TableName, "mwstproz", loAllg_mwstkeyBO_OLD.pk_id, loAllg_mwstkeyBO_OLD.mwstproz, loAllg_mwstkeyBO_EXIST.mwstproz)

                        loAllg_mwstkeyBO_OLD.standard = False
                        loAllg_mwstkeyBO_OLD.Save()

                        Dim mwstItem = MwSt_Item.mmks_Create(loAllg_mwstkeyBO_EXIST.pk_id, loAllg_mwstkeyBO_EXIST.mwstproz)
                        loPair.pmks_new_mwst = mwstItem

                        lSuc = True
                    End If
                End Using
            End If
        End Using

        Return lSuc
    End Function

    ''' <summary>
    ''' For each main pair, collects the ids of articles at the old rate and bulk-updates them to
    ''' the new rate through _mmks_update_table, which also removes excluded ids. Pairs are applied
    ''' one after another on current data, so if one pair's new rate equals a later pair's old rate,
    ''' articles moved by the first are selected again by the second.
    ''' </summary>
    Private Function _mmks_update_artikel() As Boolean
        Using loArtikelBO As New Artikel_BO
            For Each mwstPair In pmks_MwStPairs
                _mmks_change_message1(String.Format("Aktualisiere Artikel-MwSt von {0:n2} %  zu {1:n2} % ...", mwstPair.pmks_old_mwst.pmks_value, mwstPair.pmks_new_mwst.pmks_value))
                Using cmd As New SqlClient.SqlCommand
                    cmd.CommandText = String.Format("SELECT {0} FROM artikel WHERE {1}=@tnMwst", "pk_iartnr", "mwst")
                    cmd.Parameters.AddWithValue("tnMwst", mwstPair.pmks_old_mwst.pmks_value)

                    Dim dt As DataTable = loArtikelBO.GetDataTable(cmd)
                    If dt.Rows.Count > 0 Then
                        Dim pk_list = dt.AsEnumerable.Select(Function(x) CInt(x.Item(0))).ToList
                        If pk_list.Count > 0 Then
                            _mmks_update_table(GetType(Artikel_BO), pk_list, "mwst", mwstPair.pmks_old_mwst.pmks_value, mwstPair.pmks_new_mwst.pmks_value)
                        End If
                    End If
                End Using
            Next
        End Using

        Return True
    End Function

    ''' <summary>
    ''' Same two phases as _mmks_update_allg_kontierung, applied to the per-article accounts. Rows
    ''' of each old key are copied to its new key after any earlier copy is removed, and each copy
    ''' is logged for rollback. Then accounts are translated only on rows of the new keys.
    ''' </summary>
    Private Function _mmks_update_artikel_konten() As Boolean
        _mmks_change_message1("Update Konten in Artikel Kontierung...")

        If pmks_MwStPairs.Count = 0 Then
            Return True
        End If

        Using loArtikel_konten As New Artikel_kontenBo
            Dim sql As String
            Dim pmks_MwStPairsFull = _mmks_GetAllPairs()

            For Each pair In pmks_MwStPairsFull

                sql = String.Format("DELETE FROM artikel_konten WHERE fk_allg_mwstkey_id = {0}", pair.pmks_new_mwst.pmks_id)
                loArtikel_konten.mmks_executenonquery(sql)

                sql = String.Format("INSERT INTO artikel_konten (fk_iartnr, fk_allg_mwstkey_id, ausland, konto, kstelle, erst_user)
                          SELECT fk_iartnr, {0} AS fk_allg_mwstkey_id,
                                 ausland, konto, kstelle, 'TelneTra' AS erst_user
                          FROM artikel_konten
                          WHERE fk_allg_mwstkey_id = {1}", pair.pmks_new_mwst.pmks_id, pair.pmks_old_mwst.pmks_id)
                loArtikel_konten.mmks_executenonquery(sql)

                MwSt_LogManager.mmks_logChanges(loArtikel_konten.TableName, "fk_allg_mwstkey_id", 0, 0, pair.pmks_new_mwst.pmks_id)
            Next

            ' update Konto
            sql = "SELECT * FROM _mwstupdt_konto_translate WHERE new_konto <> '' AND old_konto <> new_konto"
            Dim table = loArtikel_konten.GetDataTable(sql)
            Dim count As Integer = table.Rows.Count
            Dim index As Integer = 0

            Dim lcMwstKeys As String = String.Join(",", pmks_MwStPairsFull.Select(Function(c) c.pmks_new_mwst.pmks_id))

            For Each row As DataRow In table.Rows
                sql = String.Format("UPDATE artikel_konten
                          SET konto = @tcNewKonto
                          WHERE konto = @tcOldKonto
                                AND fk_allg_mwstkey_id IN ({0})", lcMwstKeys)

                Using cmd As New SqlClient.SqlCommand(sql)
                    cmd.Parameters.AddWithValue("tcNewKonto", row.Item("new_konto").ToString())
                    cmd.Parameters.AddWithValue("tcOldKonto", row.Item("old_konto").ToString())
                    loArtikel_konten.mmks_executenonquery(cmd)
                End Using

                index += 1

                _mmks_change_progress2(index, count)
                _mmks_change_message2(String.Format("{0} von {1}", index, count))
            Next

        End Using

        Return True
    End Function

    ''' <summary>
    ''' Selects open orders, optionally limited to the data-range year, whose project details are
    ''' open. Each has at least one open position with a positive rate, and no goods receipt
    ''' position refers to any of its positions. Excluded ids are removed and each order is
    ''' converted by _mmks_update_bestellung; an exception on one order is logged and the next order
    ''' continues.
    ''' </summary>
    Private Function _mmks_update_bestell_kopf() As Boolean
        _mmks_change_message1("Aktualisiere Bestellungen MwSt...")

        Using loBestell_kopf As New bestell_kopfBO
            Dim exclude_list = _mmks_getExcludeList(loBestell_kopf.TableName)
            Dim kopf_list = New List(Of Integer)

            ' 1 = 1 keeps the WHERE clause valid without a year filter, because the clause starts
            ' with this placeholder.
            Dim sqlAddYear = " 1 = 1"
            If pmks_datarange_year > 0 Then
                sqlAddYear = String.Format(" YEAR(bestell_kopf.erst_dat)>={0}", pmks_datarange_year)
            End If

            Dim sql As String = String.Format("
                                        SELECT bestell_kopf.pk_bestnr
                                        FROM bestell_kopf
                                        INNER JOIN bestell_proj ON bestell_kopf.fk_be_proj = bestell_proj.pk_proj
                                        INNER JOIN bestell_proj_details ON bestell_proj_details.fk_be_proj = bestell_proj.pk_proj
                                        WHERE {0}
	                                        AND bestell_kopf.erledigt = 0 
	                                        AND bestell_proj_details.erledigt = 0
	                                        AND EXISTS (
		                                        SELECT pk_id
		                                        FROM bestell_pos
		                                        WHERE bestell_pos.fk_bestnr = bestell_kopf.pk_bestnr
			                                        AND bestell_pos.erledigt = 0
			                                        AND bestell_pos.mwst > 0
		                                        )
	                                        AND NOT EXISTS (
		                                        SELECT *
		                                        FROM wareneingangs_pos
		                                        WHERE wareneingangs_pos.fk_bestell_pos_id IN (
				                                        SELECT pk_id
				                                        FROM bestell_pos
				                                        WHERE bestell_pos.fk_bestnr = bestell_kopf.pk_bestnr
				                                        )
		                                        )", sqlAddYear)


            Dim table = loBestell_kopf.GetDataTable(sql)
            If table.Rows.Count > 0 Then
                kopf_list.AddRange(table.AsEnumerable.Select(Function(x) CInt(x(0))))
            End If


            kopf_list = kopf_list.Except(exclude_list).ToList

            If kopf_list.Count > 0 Then
                Dim index As Integer = 0
                Dim count As Integer = kopf_list.Count

                For Each pk As Integer In kopf_list
                    index += 1

                    _mmks_change_progress2(index, count)
                    _mmks_change_message2(String.Format("{0} von {1}", index, count))
                    Try
                        _mmks_update_bestellung(pk)
                    Catch ex As Exception
                        MwSt_LogManager.mmks_logChanges(loBestell_kopf.TableName, KEYWORD_ERROR, pk, 0, 0, ex.Message)
                    End Try
                Next
            End If

        End Using

        Return True
    End Function

    ''' <summary>
    ''' For each main pair, open positions at the old rate move to the new rate, and so does a
    ''' shipping rate equal to the old rate; each change is logged. The order is then recalculated
    ''' and saved unconditionally, and its invoice amount before and after is logged. In rollback
    ''' the new amount is compared with the logged value.
    ''' </summary>
    Private Sub _mmks_update_bestellung(ByVal tnKopfId As Integer)
        Using loBestell_kopfBo As New bestell_kopfBO
            loBestell_kopfBo.FillByPrimaryKey(tnKopfId)

            If loBestell_kopfBo.Count > 0 Then
                Dim loBestell_pos As bestell_posBO = loBestell_kopfBo.pmks_bestell_posBO
                ' Captured before any rate changes, so the log holds the amount from before
                ' recalculation.
                Dim val_rech_betrag As Decimal = loBestell_kopfBo.rech_betrag

                For Each mwstPair In pmks_MwStPairs
                    If loBestell_pos.MoveFirst Then
                        Do
                            If loBestell_pos.mwst = mwstPair.pmks_old_mwst.pmks_value Then
                                If _mmks_validate_bestell_pos(loBestell_pos) Then
                                    MwSt_LogManager.mmks_logChanges(loBestell_pos.TableName, "mwst", loBestell_pos.pk_id, loBestell_pos.mwst, mwstPair.pmks_new_mwst.pmks_value)
                                    loBestell_pos.mwst = mwstPair.pmks_new_mwst.pmks_value
                                End If
                            End If
                        Loop While loBestell_pos.MoveNext()
                    End If

                    ' mwst_proz_versand
                    If loBestell_kopfBo.mwst_proz_versand = mwstPair.pmks_old_mwst.pmks_value Then
                        MwSt_LogManager.mmks_logChanges(loBestell_kopfBo.TableName, "mwst_proz_versand", loBestell_kopfBo.pk_bestnr, loBestell_kopfBo.mwst_proz_versand, mwstPair.pmks_new_mwst.pmks_value)
                        loBestell_kopfBo.mwst_proz_versand = mwstPair.pmks_new_mwst.pmks_value
                    End If

                Next

                loBestell_kopfBo.mmks_calculate()
                Dim val_rech_betrag_new As Decimal = loBestell_kopfBo.rech_betrag

                loBestell_kopfBo.mmks_save()
                MwSt_LogManager.mmks_logChanges(loBestell_kopfBo.TableName, "rech_betrag", loBestell_kopfBo.pk_bestnr, val_rech_betrag, val_rech_betrag_new)
                If _pmks_UpdateDirection = UpdateDirection.Rollback Then _mmks_compareRollbackValues(loBestell_kopfBo.TableName, "rech_betrag", loBestell_kopfBo.pk_bestnr, val_rech_betrag_new)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Only positions not marked as done are changed.
    ''' </summary>
    Private Function _mmks_validate_bestell_pos(ByVal toBePosBO As bestell_posBO) As Boolean
        Return Not (toBePosBO.erledigt)
    End Function

    ''' <summary>
    ''' Same pattern as _mmks_update_artikel for the mwst2 column of the customer rate translations.
    ''' </summary>
    Private Function _mmks_update_kontakte_knd_mwst_translate() As Boolean
        Using loKontakte_knd_mwst_translate As New kontakte_knd_mwst_translateBO
            For Each mwstPair In pmks_MwStPairs
                _mmks_change_message1(String.Format("Aktualisiere Kunden-MwSt von {0:n2} %  zu {1:n2} % ...", mwstPair.pmks_old_mwst.pmks_value, mwstPair.pmks_new_mwst.pmks_value))
                Using cmd As New SqlClient.SqlCommand
                    cmd.CommandText = String.Format("SELECT pk_id FROM {0} WHERE {1}=@tnMwSt", loKontakte_knd_mwst_translate.mmks_getfullname, "mwst2")
                    cmd.Parameters.AddWithValue("tnMwst", mwstPair.pmks_old_mwst.pmks_value)

                    Dim dt As DataTable = loKontakte_knd_mwst_translate.GetDataTable(cmd)
                    If dt.Rows.Count > 0 Then
                        Dim pk_list = dt.AsEnumerable.Select(Function(x) CInt(x.Item(0))).ToList
                        If pk_list.Count > 0 Then
                            _mmks_update_table(GetType(kontakte_knd_mwst_translateBO), pk_list, "mwst2", mwstPair.pmks_old_mwst.pmks_value, mwstPair.pmks_new_mwst.pmks_value)
                        End If
                    End If

                End Using
            Next

        End Using

        Return True
    End Function

    ''' <summary>
    ''' Same pattern as _mmks_update_artikel for the mwst_proz column of Kontakte_Vt_Master records.
    ''' </summary>
    Private Function _mmks_update_kontakte_vt_master() As Boolean
        Using loKontakte_Vt_MasterBO As New Kontakte_Vt_MasterBO
            For Each mwstPair In pmks_MwStPairs
                _mmks_change_message1(String.Format("Aktualisiere Vertreter-MwSt von {0:n2} %  zu {1:n2} % ...", mwstPair.pmks_old_mwst.pmks_value, mwstPair.pmks_new_mwst.pmks_value))
                Using cmd As New SqlClient.SqlCommand
                    cmd.CommandText = String.Format("SELECT pk_id FROM {0} WHERE {1}=@tnMwSt", loKontakte_Vt_MasterBO.mmks_getfullname, "mwst_proz")
                    cmd.Parameters.AddWithValue("tnMwst", mwstPair.pmks_old_mwst.pmks_value)

                    Dim dt As DataTable = loKontakte_Vt_MasterBO.GetDataTable(cmd)
                    If dt.Rows.Count > 0 Then
                        Dim pk_list = dt.AsEnumerable.Select(Function(x) CInt(x.Item(0))).ToList
                        If pk_list.Count > 0 Then
                            _mmks_update_table(GetType(Kontakte_Vt_MasterBO), pk_list, "mwst_proz", mwstPair.pmks_old_mwst.pmks_value, mwstPair.pmks_new_mwst.pmks_value)
                        End If
                    End If
                End Using
            Next
        End Using

        Return True
    End Function


    ''' <summary>
    ''' A registered step that changes nothing. Its False result does not stop the run, because
    ''' _mmks_exec_function treats only exceptions as failure.
    ''' </summary>
    Private Function _mmks_update_kontakte_vt_provisonsabrechung() As Boolean


        Return False
    End Function

    ''' <summary>
    ''' Selects project headers that have positions with an article, vt_pos_art 0 and a pos_art
    ''' other than taAllgemeines, plus an AV detail that is open or is done with kopf_typ 3 to 5.
    ''' Incoming invoices and ended headers are left out, and the year filter is optional. The AV
    ''' counter setting is raised before the loop and restored after it.
    ''' </summary>
    Private Function _mmks_update_projekte_kopf() As Boolean
        _mmks_change_message1("Aktualisiere Auftragsverwaltungs Positionen...")
        ' Changes the AVOPTION counter setting while the loop runs;
        ' _mmks_resume_av_globale_einstellungen at the end writes the remembered XML back.
        _mmks_suspend_av_globale_einstellungen()

        Using loProjekte_kopf As New projekte_kopfBo
            Using loProjekte_av As New projekte_avBO
                Dim exclude_list = _mmks_getExcludeList(loProjekte_av.TableName)
                ' Exclusion entries for projekte_av hold project ids, so they are turned into the
                ' header ids of those projects before being removed from the candidate list.
                Dim exclude_list_avkopf = _mmks_getExcludeAvKopfList(exclude_list)
                Dim kopf_list = New List(Of Integer)

                Dim sqlAddYear = ""
                If pmks_datarange_year > 0 Then
                    sqlAddYear = String.Format(" AND YEAR(projekte_kopf.erst_dat)>={0}", pmks_datarange_year)
                End If

                Dim sql As String = String.Format("
            SELECT projekte_position.fk_kopf_id 
            FROM projekte_position
	            INNER JOIN projekte_kopf ON projekte_position.fk_kopf_id = projekte_kopf.pk_kopf_id
	            INNER JOIN projekte_av ON projekte_av.pk_proj = projekte_kopf.fk_proj
	            INNER JOIN projekte_av_details ON projekte_av_details.fk_proj = projekte_av.pk_proj
	        WHERE 
                projekte_position.fk_iartnr > 0 
                AND projekte_position.vt_pos_art = 0
                AND projekte_position.pos_art <> {0}
	            AND (projekte_av_details.erledigt = 0 OR (projekte_av_details.erledigt = 1 AND projekte_kopf.kopf_typ BETWEEN 3 AND 5))
                AND projekte_kopf.kopf_typ <> {1}
                AND projekte_kopf.ende = 0 {2}
            GROUP BY projekte_position.fk_kopf_id
", CInt(ArtikelPositionsArt.taAllgemeines), CInt(TransactioTyp.taEingangsrechnung_ER), sqlAddYear)

                ' Aufträge und Rechnungen holen 
                Dim table = loProjekte_kopf.GetDataTable(sql)
                If table.Rows.Count > 0 Then
                    kopf_list.AddRange(table.AsEnumerable.Select(Function(x) CInt(x.Item(0))))
                End If


                'entferne abgeschlossene Aufträge
                kopf_list = kopf_list.Except(exclude_list_avkopf).ToList

                If kopf_list.Count > 0 Then
                    Dim index As Integer = 0
                    Dim count As Integer = kopf_list.Count

                    For Each pk As Integer In kopf_list
                        index += 1

                        _mmks_change_progress2(index, count)
                        _mmks_change_message2(String.Format("{0} von {1}", index, count))
                        Try
                            _mmks_update_projekte_kopf(pk)
                        Catch ex As Exception
                            MwSt_LogManager.mmks_logChanges(loProjekte_kopf.TableName, KEYWORD_ERROR, pk, 0, 0, ex.Message)
                        End Try
                    Next
                End If
            End Using
        End Using

        _mmks_resume_av_globale_einstellungen()

        Return True
    End Function

    ''' <summary>
    ''' Maps project ids to the ids of all headers in those projects. An empty input returns an
    ''' empty list without a query, which also avoids an empty IN () clause.
    ''' </summary>
    Private Function _mmks_getExcludeAvKopfList(toProjList As List(Of Integer)) As List(Of Integer)
        Dim lnResult As New List(Of Integer)

        If toProjList.Count > 0 Then
            Using loProjekte_kopfBo As New projekte_kopfBo
                Dim sql As String = String.Format("
            SELECT pk_kopf_id
            FROM {0}
            WHERE {1} IN ({2})", loProjekte_kopfBo.mmks_getfullname, "fk_proj", String.Join(",", toProjList))

                Dim table = loProjekte_kopfBo.GetDataTable(sql)
                If table.Rows.Count > 0 Then
                    lnResult = table.AsEnumerable.Select(Function(x) CInt(x.Item(0))).ToList
                End If
            End Using
        End If

        Return lnResult
    End Function


    ''' <summary>
    ''' Reads the AVOPTION XML, finds the value of &lt;pmks_mwst_counter&gt; and replaces that
    ''' element with one holding 100, then remembers the original XML for the resume call. Nothing
    ''' is changed when the setting is empty or the counter value found is 0.
    ''' </summary>
    Private Sub _mmks_suspend_av_globale_einstellungen()
        Dim lcXML As String = _mmks_read_avoption_xml()
        If String.IsNullOrEmpty(lcXML) Then Return


        Dim mwstCounter As Integer = _mmks_getMwstCounterValue(lcXML)

        If mwstCounter <= 0 Then Return

        ' Example: a stored <pmks_mwst_counter>3</pmks_mwst_counter> is replaced by the same
        ' element holding 100.
        Dim xml_old As String = String.Format("<pmks_mwst_counter>{0}</pmks_mwst_counter>", mwstCounter)
        Dim xml_new As String = "<pmks_mwst_counter>100</pmks_mwst_counter>"

        Dim xml_all As String = lcXML.Replace(xml_old, xml_new)
        _mmks_update_avoption_xml(xml_all)

        _pmks_old_avoption_xml = lcXML
    End Sub

    ''' <summary>
    ''' Tries the values 0 to 11 in turn and returns the first whose element text occurs in the XML.
    ''' When none of 0 to 10 occurs, the result is 11 whether or not 11 itself occurs.
    ''' </summary>
    Private Function _mmks_getMwstCounterValue(tcXML As String) As Integer
        Dim nValue As Integer = 0

        Dim bEnd As Boolean = False
        Do
            Dim lcCheck As String = String.Format("<pmks_mwst_counter>{0}</pmks_mwst_counter>", nValue)

            If tcXML.Contains(lcCheck) Then
                bEnd = True
            ElseIf nValue > 10 Then
                bEnd = True
            Else
                nValue += 1
            End If
        Loop While Not bEnd

        Return nValue
    End Function

    ''' <summary>
    ''' Writes the whole AVOPTION XML back; returns True when a row was updated and False otherwise
    ''' or on any error.
    ''' </summary>
    Private Function _mmks_update_avoption_xml(ByVal tcXML As String) As Boolean
        Dim lnSuccess As Boolean = False

        Using conn As New SqlClient.SqlConnection(CYMENEXConfigurationManager.CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString("ERPSYSTEM"))
            Using cmd As New SqlClient.SqlCommand
                cmd.Connection = conn
                cmd.CommandText = "UPDATE mkseinstellungen SET einst_xml = @tcXML WHERE einst_key = 'AVOPTION'"
                cmd.Parameters.AddWithValue("tcXML", tcXML)

                Try
                    conn.Open()

                    lnSuccess = cmd.ExecuteNonQuery > 0
                Catch ex As Exception
                    lnSuccess = False
                Finally
                    conn.Close()
                End Try
            End Using
        End Using

        Return lnSuccess
    End Function

    ''' <summary>
    ''' Reads the AVOPTION XML; a missing row leaves Nothing and any error gives an empty string.
    ''' </summary>
    Private Function _mmks_read_avoption_xml() As String
        Dim lcValue As String = ""

        Using conn As New SqlClient.SqlConnection(CYMENEXConfigurationManager.CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString("ERPSYSTEM"))
            Using cmd As New SqlClient.SqlCommand
                cmd.Connection = conn
                cmd.CommandText = "SELECT einst_xml FROM mkseinstellungen WHERE einst_key = 'AVOPTION'"

                Try
                    conn.Open()

                    lcValue = cmd.ExecuteScalar()

                Catch ex As Exception
                    lcValue = ""
                Finally
                    conn.Close()
                End Try
            End Using
        End Using

        Return lcValue
    End Function

    ''' <summary>
    ''' Original AVOPTION XML captured by the last suspend that changed something. Resume does not
    ''' clear it, so a later resume writes the same text again.
    ''' </summary>
    Private _pmks_old_avoption_xml As String

    ''' <summary>
    ''' Does nothing until a suspend has captured XML.
    ''' </summary>
    Private Sub _mmks_resume_av_globale_einstellungen()
        If String.IsNullOrEmpty(_pmks_old_avoption_xml) Then Return

        _mmks_update_avoption_xml(_pmks_old_avoption_xml)
    End Sub

    ''' <summary>
    ''' Moves positions at an old rate to the new rate where _mmks_validate_projekte_pos allows it.
    ''' Only when at least one position changed are the shipping rate updated, the header
    ''' recalculated and everything saved through the AV business object. Otherwise the header is
    ''' neither saved nor logged.
    ''' </summary>
    Private Sub _mmks_update_projekte_kopf(tnKopfId As Integer)
        Using loprojekte_kopfBo As New projekte_kopfBo
            loprojekte_kopfBo.FillByPrimaryKey(tnKopfId)

            If loprojekte_kopfBo.Count > 0 Then
                Dim val_rechnungsbetrag As Decimal = loprojekte_kopfBo.rechnungsbetrag
                Dim loAV As projekte_avBO = loprojekte_kopfBo.pmks_projekte_avBO
                Dim loProjekte_position = loprojekte_kopfBo.pmks_projekte_positionBO

                Dim tlChanged As Boolean = False

                For Each mwstPair In pmks_MwStPairs
                    If loProjekte_position.MoveFirst Then
                        Do
                            If loProjekte_position.mwst = mwstPair.pmks_old_mwst.pmks_value Then
                                If _mmks_validate_projekte_pos(loProjekte_position) Then
                                    MwSt_LogManager.mmks_logChanges(loProjekte_position.TableName, "mwst", loProjekte_position.pk_id, loProjekte_position.mwst, mwstPair.pmks_new_mwst.pmks_value)
                                    loProjekte_position.mwst = mwstPair.pmks_new_mwst.pmks_value

                                    tlChanged = True
                                End If
                            End If
                        Loop While loProjekte_position.MoveNext
                    End If

                Next

                ' Mwst proz versand updaten
                If tlChanged Then
                    For Each mwstPair In pmks_MwStPairs
                        If loprojekte_kopfBo.mwst_proz_versand = mwstPair.pmks_old_mwst.pmks_value Then
                            MwSt_LogManager.mmks_logChanges(loprojekte_kopfBo.TableName, "mwst_proz_versand", loprojekte_kopfBo.pk_kopf_id, loprojekte_kopfBo.mwst_proz_versand, mwstPair.pmks_new_mwst.pmks_value)
                            loprojekte_kopfBo.mwst_proz_versand = mwstPair.pmks_new_mwst.pmks_value
                        End If
                    Next
                End If
                If tlChanged Then
                    loprojekte_kopfBo.mmks_calculate()
                    ' Suspend afterSave von Kopf um Doppeltes Aufruf von Av.Apply zu vermeiden
                    loprojekte_kopfBo.pmks_projekte_positionBO.pmks_suspend_AfterSave = True

                    ' avBO wird erst nach calculate aufgerufen, so kann langer prozess von create stueckliste unterdrücht werden
                    loAV.pmks_allow_checkmwst_onsave = False
                    loAV.pmks_allow_fix_data_onsave = False
                    ' Read after mmks_calculate and before the save, so it is the recalculated
                    ' amount.
                    Dim val_rechnungsbetrag_neu As Decimal = loprojekte_kopfBo.rechnungsbetrag
                    ' keine StuecklistePos sowie Bestellungen anlegen
                    loAV.pmks_prevent_generate_stueckliste_onsave = True
                    loAV.mmks_Save()
                    MwSt_LogManager.mmks_logChanges(loprojekte_kopfBo.TableName, "rechnungsbetrag", loprojekte_kopfBo.pk_kopf_id, val_rechnungsbetrag, val_rechnungsbetrag_neu)

                    ' In rollback the recalculated amount is compared with the amount logged for
                    ' this header.
                    If _pmks_UpdateDirection = UpdateDirection.Rollback Then _mmks_compareRollbackValues(loprojekte_kopfBo.TableName, "rechnungsbetrag", loprojekte_kopfBo.pk_kopf_id, val_rechnungsbetrag_neu)
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Positions of type kp3, kp5 or kp4 may change only while their header is unprinted. Any other
    ''' position may change unless its rec_id also appears on a printed invoice position or, when
    ''' none does, on a printed credit note position. An empty rec_id always allows the change.
    ''' </summary>
    Private Function _mmks_validate_projekte_pos(ByVal toBO As projekte_positionBo) As Boolean
        Dim lResult As Boolean = True

        If toBO.pos_typ = FakturaTypes.kp3 Then
            lResult = Not (toBO.pmks_projekte_kopfBO.is_printed)
        ElseIf toBO.pos_typ = FakturaTypes.kp5 Then
            lResult = Not (toBO.pmks_projekte_kopfBO.is_printed)
        ElseIf toBO.pos_typ = FakturaTypes.kp4 Then
            lResult = Not (toBO.pmks_projekte_kopfBO.is_printed)
        Else
            ' teste ob re/gs vorhanden sind 
            If Not String.IsNullOrEmpty(toBO.rec_id) Then
                lResult = Not _mmks_test_faktura_exists(toBO, FakturaTypes.re_Rechnung)
                If lResult Then
                    lResult = Not _mmks_test_faktura_exists(toBO, FakturaTypes.gs_Gutschrift)
                End If
            End If

        End If

        Return lResult
    End Function

    ''' <summary>
    ''' Asks whether any position with the same rec_id and the given position type sits on a printed
    ''' header; the SQL returns a bit. Any database error returns False, which the validator reads
    ''' as no printed document.
    ''' </summary>
    Private Function _mmks_test_faktura_exists(toBO As projekte_positionBo, tnFakturaType As FakturaTypes) As Boolean
        Dim lResult As Boolean = False

        Dim lcSQl As String = String.Format("
                IF EXISTS (SELECT 1
                FROM projekte_position
                    INNER JOIN projekte_kopf ON projekte_position.fk_kopf_id = projekte_kopf.pk_kopf_id
                WHERE 
                    projekte_position.rec_id = @tcRecId
                    AND projekte_position.pos_typ = {0}
                    AND projekte_kopf.is_printed = 1)
                    SELECT CAST(1 as bit) AS res 
                    ELSE SELECT CAST (0 as bit) AS res
                    ", CInt(tnFakturaType))

        Using conn As New SqlClient.SqlConnection(CYMENEXConfigurationManager.CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString("ERPDATA"))
            Using cmd As New SqlClient.SqlCommand
                cmd.Connection = conn
                cmd.CommandText = lcSQl
                cmd.Parameters.AddWithValue("tcRecId", toBO.rec_id)

                Try
                    conn.Open()

                    lResult = cmd.ExecuteScalar

                Catch ex As Exception
                    lResult = False
                Finally
                    If conn.State = ConnectionState.Open Then
                        conn.Close()
                    End If
                End Try
            End Using
        End Using

        Return lResult
    End Function

    ''' <summary>
    ''' Selects headers of kopf_typ 11 that have abschlag positions and an open AV detail and have
    ''' no op_master entry with kennung D. Each must also either not be a final invoice or belong to
    ''' a project without a kopf_typ 3 header. The optional year filter uses the abschlag positions'
    ''' creation date. Exclusions and the AV counter suspend work as in _mmks_update_projekte_kopf.
    ''' </summary>
    Private Function _mmks_update_projekte_position_abschlag() As Boolean
        _mmks_change_message1("Aktualisiere Abschlagsrechnungen Positionen...")
        _mmks_suspend_av_globale_einstellungen()

        Using loProjekte_position_abschlag As New projekte_position_abschlagBO
            Using loProjekte_av As New projekte_avBO
                Dim exclude_list = _mmks_getExcludeList(loProjekte_av.TableName)
                Dim exclude_list_avkopf = _mmks_getExcludeAvKopfList(exclude_list)
                Dim kopf_list = New List(Of Integer)

                Dim sqlAddYear = ""
                If pmks_datarange_year > 0 Then
                    sqlAddYear = String.Format(" AND YEAR(pa.erst_dat)>={0}", pmks_datarange_year)
                End If

                ' Table names are qualified with the ERPDATA database in this query.
                Dim sql As String = String.Format("
            Select pk.pk_kopf_id
            From ERPDATA.dbo.projekte_kopf pk
                Join ERPDATA.dbo.projekte_position_abschlag pa On pa.fk_kopf_id = pk.pk_kopf_id
	            Join ERPDATA.dbo.projekte_av_details avd on avd.fk_proj=pk.fk_proj And avd.erledigt =0 
                Where pk.kopf_typ = 11 And Not Exists(Select op.pk_belegnr
                From ERPDATA.dbo.op_master op
                Where op.fk_kopf_id = pk.pk_kopf_id And op.kennung = 'D') And
                (pa.schlussrechnung = 0 Or Not Exists(Select re.pk_kopf_id From ERPDATA.dbo.projekte_kopf re
                Where re.fk_proj = pk.fk_proj And re.kopf_typ = 3)) {0}", sqlAddYear)


                Dim table = loProjekte_position_abschlag.GetDataTable(sql)
                If table.Rows.Count > 0 Then
                    kopf_list.AddRange(table.AsEnumerable.Select(Function(x) CInt(x.Item(0))))
                End If

                'entferne abgeschlossene Aufträge
                kopf_list = kopf_list.Except(exclude_list_avkopf).ToList

                If kopf_list.Count > 0 Then
                    Dim index As Integer = 0
                    Dim count As Integer = kopf_list.Count

                    For Each pk As Integer In kopf_list
                        index += 1

                        _mmks_change_progress2(index, count)
                        _mmks_change_message2(String.Format("{0} von {1}", index, count))
                        Try
                            _mmks_update_projekte_abschlag_kopf(pk)
                        Catch ex As Exception
                            MwSt_LogManager.mmks_logChanges(loProjekte_position_abschlag.TableName, KEYWORD_ERROR, pk, 0, 0, ex.Message)
                        End Try
                    Next
                End If
            End Using
        End Using

        _mmks_resume_av_globale_einstellungen()

        Return True
    End Function

    ''' <summary>
    ''' Unlike _mmks_update_projekte_kopf, each changed abschlag position is recalculated on its own
    ''' and a changed shipping rate also counts as a change. The header itself gets no
    ''' mmks_calculate call before its amount is read and the AV object saves.
    ''' </summary>
    Private Sub _mmks_update_projekte_abschlag_kopf(tnKopfId As Integer)
        Using loProjekte_kopf As New projekte_kopfBo
            loProjekte_kopf.FillByPrimaryKey(tnKopfId)

            If loProjekte_kopf.Count > 0 Then
                Dim val_rechnungsbetrag As Decimal = loProjekte_kopf.rechnungsbetrag
                Dim loAV As projekte_avBO = loProjekte_kopf.pmks_projekte_avBO
                Dim loProjekte_position = loProjekte_kopf.pmks_projekte_position_abschlagBO

                Dim tlChanged As Boolean = False

                For Each mwstPair In pmks_MwStPairs
                    If loProjekte_position.MoveFirst Then
                        Do
                            If loProjekte_position.mwst = mwstPair.pmks_old_mwst.pmks_value Then
                                If _mmks_validate_projekte_pos_abschlag(loProjekte_position) Then
                                    MwSt_LogManager.mmks_logChanges(loProjekte_position.TableName, "mwst", loProjekte_position.pk_id, loProjekte_position.mwst, mwstPair.pmks_new_mwst.pmks_value)
                                    loProjekte_position.mwst = mwstPair.pmks_new_mwst.pmks_value
                                    loProjekte_position.mmks_calculate(loProjekte_position.pk_id)
                                    tlChanged = True
                                End If
                            End If
                        Loop While loProjekte_position.MoveNext
                    End If

                    ' Mwst proz versand updaten
                    If loProjekte_kopf.mwst_proz_versand = mwstPair.pmks_old_mwst.pmks_value Then
                        MwSt_LogManager.mmks_logChanges(loProjekte_kopf.TableName, "mwst_proz_versand", loProjekte_kopf.pk_kopf_id, loProjekte_kopf.mwst_proz_versand, mwstPair.pmks_new_mwst.pmks_value)
                        loProjekte_kopf.mwst_proz_versand = mwstPair.pmks_new_mwst.pmks_value
                        tlChanged = True
                    End If
                Next

                If tlChanged Then
                    ' Suspend afterSave von Kopf um Doppeltes Aufruf von Av.Apply zu vermeiden
                    loProjekte_kopf.pmks_projekte_positionBO.pmks_suspend_AfterSave = True

                    loAV.pmks_allow_checkmwst_onsave = False
                    loAV.pmks_allow_fix_data_onsave = False
                    Dim val_rechnungsbetrag_neu As Decimal = loProjekte_kopf.rechnungsbetrag
                    loAV.mmks_Save()

                    MwSt_LogManager.mmks_logChanges(loProjekte_kopf.TableName, "rechnungsbetrag", loProjekte_kopf.pk_kopf_id, val_rechnungsbetrag, val_rechnungsbetrag_neu)

                    If _pmks_UpdateDirection = UpdateDirection.Rollback Then _mmks_compareRollbackValues(loProjekte_kopf.TableName, "rechnungsbetrag", loProjekte_kopf.pk_kopf_id, val_rechnungsbetrag_neu)
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Only kp11 positions are restricted, and only by the header's printed flag; every other
    ''' position type may change.
    ''' </summary>
    Private Function _mmks_validate_projekte_pos_abschlag(ByVal toBO As projekte_position_abschlagBO) As Boolean
        Dim lResult As Boolean = True

        If toBO.pos_typ = FakturaTypes.kp11 Then
            lResult = Not (toBO.pmks_projekte_kopfBO.is_printed)
        End If

        Return lResult
    End Function

    ''' <summary>
    ''' Selects service headers that are not ended, with open project details and at least one
    ''' unconverted article position with a positive rate. A position linked to a project position
    ''' qualifies only if that project position no longer exists, has an empty rec_id, or has a
    ''' rec_id that appears on a printed invoice (kopf_typ 3, pos_art 0). Exclusions come directly
    ''' from the techniker_kopf list.
    ''' </summary>
    Private Function _mmks_update_techniker_kopf() As Boolean
        _mmks_change_message1("Aktualisiere Serviceaufträge...")
        _mmks_suspend_av_globale_einstellungen()

        Using loTechniker_kopf As New techniker_kopfBO
            Dim exclude_list = _mmks_getExcludeList(loTechniker_kopf.TableName)
            Dim kopf_list = New List(Of Integer)

            Dim sqlAddYear = ""
            If pmks_datarange_year > 0 Then
                sqlAddYear = String.Format(" AND YEAR(techniker_kopf.erst_dat)>={0}", pmks_datarange_year)
            End If


            Dim sql As String = String.Format("
            SELECT techniker_kopf.pk_kopf_id  
            FROM techniker_pos
	            INNER JOIN techniker_kopf ON techniker_pos.fk_techniker_kopf_id = techniker_kopf.pk_kopf_id
	            INNER JOIN techniker_proj ON techniker_proj.pk_proj = techniker_kopf.fk_techniker_proj
	            INNER JOIN techniker_proj_details ON techniker_proj_details.fk_techniker_proj = techniker_proj.pk_proj
            WHERE 
	            techniker_kopf.ende = 0 {0}
                AND techniker_pos.{1}=0
                AND techniker_pos.fk_iartnr>0
                AND techniker_pos.{2}>0
	            AND techniker_proj_details.erledigt = 0
	            AND (techniker_pos.fk_projekte_position_id=0
	            OR (techniker_pos.fk_projekte_position_id>0 
		        AND NOT EXISTS 
		        (
		        SELECT ref_pos.pk_id
		        FROM projekte_position ref_pos 
		        WHERE 
			        ref_pos.pk_id=techniker_pos.fk_projekte_position_id 
			        AND ref_pos.rec_id<> ''
			        AND ref_pos.rec_id NOT IN 
			        (
			        SELECT re_pos.rec_id 
                    FROM projekte_position re_pos
			            INNER JOIN projekte_kopf re_kopf ON re_pos.fk_kopf_id = re_kopf.pk_kopf_id
			        WHERE 
				        re_kopf.kopf_typ = 3 
				        AND re_pos.pos_art=0 
				        AND re_pos.rec_id = ref_pos.rec_id
				        AND re_kopf.is_printed = 1
                    )
		        )
	        )
         )
         GROUP BY techniker_kopf.pk_kopf_id 
", sqlAddYear, "pos_gewandelt", "mwst")

            Dim table = loTechniker_kopf.GetDataTable(sql)
            If table.Rows.Count > 0 Then
                kopf_list.AddRange(table.AsEnumerable.Select(Function(x) CInt(x.Item(0))))
            End If

            kopf_list = kopf_list.Except(exclude_list).ToList

            If kopf_list.Count > 0 Then
                Dim index As Integer = 0
                Dim count As Integer = kopf_list.Count

                For Each pk As Integer In kopf_list
                    index += 1

                    _mmks_change_progress2(index, count)
                    _mmks_change_message2(String.Format("{0} von {1}", index, count))
                    Try
                        _mmks_update_techniker_kopf(pk)
                    Catch ex As Exception
                        MwSt_LogManager.mmks_logChanges(loTechniker_kopf.TableName, KEYWORD_ERROR, pk, 0, 0, ex.Message)
                    End Try
                Next
            End If
        End Using

        _mmks_resume_av_globale_einstellungen()

        Return True
    End Function

    ''' <summary>
    ''' Moves all positions at an old rate to the new rate, then recalculates and saves the header
    ''' even when nothing changed; the new amount is read after the save.
    ''' </summary>
    Private Sub _mmks_update_techniker_kopf(tnKopfId As Integer)
        Using loTechniker_kopf As New techniker_kopfBO
            loTechniker_kopf.FillByPrimaryKey(tnKopfId)

            If loTechniker_kopf.Count > 0 Then
                Dim val_rechnungsbetrag As Decimal = loTechniker_kopf.rechnungsbetrag
                Dim loTechniker_pos As techniker_posBO = loTechniker_kopf.pmks_techniker_posBO

                For Each mwstPair In pmks_MwStPairs
                    If loTechniker_pos.MoveFirst Then
                        Do
                            If loTechniker_pos.mwst = mwstPair.pmks_old_mwst.pmks_value Then
                                If _mmks_validate_techniker_pos(loTechniker_pos) Then
                                    MwSt_LogManager.mmks_logChanges(loTechniker_pos.TableName, "mwst", loTechniker_pos.pk_id, loTechniker_pos.mwst, mwstPair.pmks_new_mwst.pmks_value)
                                    loTechniker_pos.mwst = mwstPair.pmks_new_mwst.pmks_value
                                End If
                            End If
                        Loop While loTechniker_pos.MoveNext
                    End If

                Next

                loTechniker_kopf.mmks_calculate()
                loTechniker_kopf.mmks_save()
                Dim val_rechnungsbetrag_neu As Decimal = loTechniker_kopf.rechnungsbetrag
                MwSt_LogManager.mmks_logChanges(loTechniker_kopf.TableName, "rechnungsbetrag", loTechniker_kopf.pk_kopf_id, val_rechnungsbetrag, val_rechnungsbetrag_neu)

                If _pmks_UpdateDirection = UpdateDirection.Rollback Then _mmks_compareRollbackValues(loTechniker_kopf.TableName, "rechnungsbetrag", loTechniker_kopf.pk_kopf_id, val_rechnungsbetrag_neu)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Every service position at an old rate is changed.
    ''' </summary>
    Private Function _mmks_validate_techniker_pos(ByVal toBO As techniker_posBO) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' One set-based UPDATE per main pair on vertraegecm_pos, reusing a single command whose
    ''' parameters are cleared each time. No log rows are written, and the registered rollback for
    ''' this table changes nothing.
    ''' </summary>
    Private Function _mmks_update_vertraegeCM_pos() As Boolean
        Using loVertraegeCM_posBO As New vertraegeCM_posBO
            Using cmd As New SqlClient.SqlCommand
                For Each mwstpair In pmks_MwStPairs
                    cmd.Parameters.Clear()
                    cmd.CommandText = "UPDATE vertraegecm_pos SET mwst = @valnew WHERE mwst = @valold"
                    cmd.Parameters.AddWithValue("valnew", mwstpair.pmks_new_mwst.pmks_value)
                    cmd.Parameters.AddWithValue("valold", mwstpair.pmks_old_mwst.pmks_value)

                    loVertraegeCM_posBO.mmks_executenonquery(cmd)
                Next
            End Using
        End Using

        Return True

    End Function

    ''' <summary>
    ''' Same as _mmks_update_vertraegeCM_pos, for vertraege_pos.
    ''' </summary>
    Private Function _mmks_update_vertraege_pos() As Boolean
        Using loVertraege_posBO As New vertraege_posBO
            Using cmd As New SqlClient.SqlCommand
                For Each mwstpair In pmks_MwStPairs
                    cmd.Parameters.Clear()
                    cmd.CommandText = "UPDATE vertraege_pos SET mwst = @valnew WHERE mwst = @valold"
                    cmd.Parameters.AddWithValue("valnew", mwstpair.pmks_new_mwst.pmks_value)
                    cmd.Parameters.AddWithValue("valold", mwstpair.pmks_old_mwst.pmks_value)

                    loVertraege_posBO.mmks_executenonquery(cmd)
                Next
            End Using
        End Using

        Return True
    End Function

    ''' <summary>
    ''' Selects wareneingangs headers that are not done and whose project details are not done. Each
    ''' must have article positions not yet linked to an op detail (fk_kopf_op_detail_id 0),
    ''' optionally limited by year. Excluded ids are removed, each header is converted on its own,
    ''' and errors are logged per header.
    ''' </summary>
    Private Function _mmks_update_wareneingang_kopf() As Boolean
        _mmks_change_message1("Aktualisiere Wareneingange...")


        Using waen_kopfBo As New wareneingangs_kopfBO
            Dim exclude_list = _mmks_getExcludeList(waen_kopfBo.TableName)
            Dim kopf_list = New List(Of Integer)

            Dim sqlAddYear = ""
            If pmks_datarange_year > 0 Then
                sqlAddYear = String.Format(" AND YEAR(wareneingangs_kopf.erst_dat)>={0}", pmks_datarange_year)
            End If


            Dim sql As String = String.Format("
            SELECT wareneingangs_pos.fk_wae_nr FROM wareneingangs_pos
                INNER JOIN wareneingangs_kopf ON wareneingangs_kopf.pk_wae_nr = wareneingangs_pos.fk_wae_nr
                INNER JOIN wareneingangs_proj ON wareneingangs_proj.pk_proj = wareneingangs_kopf.fk_wae_proj
                INNER JOIN wareneingangs_proj_details ON wareneingangs_proj_details.fk_wae_proj = wareneingangs_proj.pk_proj
            WHERE 
                wareneingangs_pos.{1}=0 {0}
                AND wareneingangs_pos.fk_iartnr>0
                AND wareneingangs_kopf.erledigt = 0 
                AND wareneingangs_proj_details.erledigt = 0
            GROUP BY wareneingangs_pos.fk_wae_nr
", sqlAddYear, "fk_kopf_op_detail_id")

            Dim table = waen_kopfBo.GetDataTable(sql)
            If table.Rows.Count > 0 Then
                kopf_list.AddRange(table.AsEnumerable.Select(Function(x) CInt(x.Item(0))))
            End If

            kopf_list = kopf_list.Except(exclude_list).ToList

            If kopf_list.Count > 0 Then
                Dim index As Integer = 0
                Dim count As Integer = kopf_list.Count

                For Each pk As Integer In kopf_list
                    index += 1

                    _mmks_change_progress2(index, count)
                    _mmks_change_message2(String.Format("{0} von {1}", index, count))
                    Try
                        _mmks_update_wareneingang(pk)
                    Catch ex As Exception
                        MwSt_LogManager.mmks_logChanges(waen_kopfBo.TableName, KEYWORD_ERROR, pk, 0, 0, ex.Message)
                    End Try
                Next
            End If
        End Using

        Return True
    End Function

    ''' <summary>
    ''' Positions still unlinked to an op detail and at an old rate move to the new rate, and so
    ''' does a matching shipping rate. The header is then recalculated and saved unconditionally,
    ''' and its amount after the save is logged against the amount read at the start.
    ''' </summary>
    Private Sub _mmks_update_wareneingang(tnKopfId As Integer)
        Using loWareneingangs_kopfBO As New wareneingangs_kopfBO
            loWareneingangs_kopfBO.FillByPrimaryKey(tnKopfId)

            If loWareneingangs_kopfBO.Count > 0 Then
                Dim val_rechnungsbetrag As Decimal = loWareneingangs_kopfBO.rechnungsbetrag
                Dim loWareneingangs_pos As wareneingangs_posBO = loWareneingangs_kopfBO.pmks_wareneingangs_posBO

                For Each mwstPair In pmks_MwStPairs
                    If loWareneingangs_pos.MoveFirst Then
                        Do
                            If loWareneingangs_pos.mwst = mwstPair.pmks_old_mwst.pmks_value Then
                                If _mmks_validate_wareneingang_pos(loWareneingangs_pos) Then
                                    MwSt_LogManager.mmks_logChanges(loWareneingangs_pos.TableName, "mwst", loWareneingangs_pos.pk_id, loWareneingangs_pos.mwst, mwstPair.pmks_new_mwst.pmks_value)
                                    loWareneingangs_pos.mwst = mwstPair.pmks_new_mwst.pmks_value
                                End If
                            End If
                        Loop While loWareneingangs_pos.MoveNext
                    End If

                    ' Mwst proz versand updaten
                    If loWareneingangs_kopfBO.mwst_proz_versand = mwstPair.pmks_old_mwst.pmks_value Then
                        MwSt_LogManager.mmks_logChanges(loWareneingangs_kopfBO.TableName, "mwst_proz_versand", loWareneingangs_kopfBO.pk_wae_nr, loWareneingangs_kopfBO.mwst_proz_versand, mwstPair.pmks_new_mwst.pmks_value)
                        loWareneingangs_kopfBO.mwst_proz_versand = mwstPair.pmks_new_mwst.pmks_value
                    End If
                Next

                loWareneingangs_kopfBO.mmks_calculate()
                loWareneingangs_kopfBO.mmks_save()
                Dim val_rechnungsbetrag_neu As Decimal = loWareneingangs_kopfBO.rechnungsbetrag

                MwSt_LogManager.mmks_logChanges(loWareneingangs_kopfBO.TableName, "rechnungsbetrag", loWareneingangs_kopfBO.pk_wae_nr, val_rechnungsbetrag, val_rechnungsbetrag_neu)

                If _pmks_UpdateDirection = UpdateDirection.Rollback Then _mmks_compareRollbackValues(loWareneingangs_kopfBO.TableName, "rechnungsbetrag", loWareneingangs_kopfBO.pk_wae_nr, val_rechnungsbetrag_neu)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' A position already linked to an op detail keeps its rate.
    ''' </summary>
    Private Function _mmks_validate_wareneingang_pos(ByVal toWaePosBO As wareneingangs_posBO) As Boolean
        Return toWaePosBO.fk_kopf_op_detail_id = 0
    End Function

#End Region

    ''' <summary>
    ''' Values of _pmks_UpdateDirection; None means no run is in progress.
    ''' </summary>
    Public Enum UpdateDirection
        None
        Update
        Rollback
    End Enum

    Public ReadOnly Property pmks_UpdateDirection As UpdateDirection
        Get
            Return _pmks_UpdateDirection
        End Get
    End Property

#Region "Initialize"

    ''' <summary>
    ''' MwSt_LogManager.mmks_initializeLogTable runs before any step can log.
    ''' </summary>
    Public Sub New()
        _mmks_initialize_log()
        _mmks_register_update_functions()
        _mmks_register_rollback_functions()
    End Sub

    Private Sub _mmks_initialize_log()
        MwSt_LogManager.mmks_initializeLogTable()
    End Sub

    ''' <summary>
    ''' Article rates are converted before _mmks_update_artikel_preise reads them to compute gross
    ''' prices, so the rate step must stay ahead of the price step.
    ''' </summary>
    Private Sub _mmks_register_update_functions()
        _pmks_update_functions.Add(AddressOf _mmks_update_allg_kontenrahmen)
        _pmks_update_functions.Add(AddressOf _mmks_update_allg_kontierung)
        _pmks_update_functions.Add(AddressOf _mmks_update_artikel_konten)
        _pmks_update_functions.Add(AddressOf _mmks_update_allg_warengruppen_fibu)
        _pmks_update_functions.Add(AddressOf _mmks_update_artikel)
        _pmks_update_functions.Add(AddressOf _mmks_update_artikel_preise)
        _pmks_update_functions.Add(AddressOf _mmks_update_bbay_manufacturer)
        _pmks_update_functions.Add(AddressOf _mmks_update_bestell_kopf)
        _pmks_update_functions.Add(AddressOf _mmks_update_kontakte_knd_mwst_translate)
        _pmks_update_functions.Add(AddressOf _mmks_update_kontakte_vt_master)
        _pmks_update_functions.Add(AddressOf _mmks_update_kontakte_vt_provisonsabrechung)
        _pmks_update_functions.Add(AddressOf _mmks_update_projekte_kopf)
        'projekte_position_abschlag entspricht den projekte_position
        _pmks_update_functions.Add(AddressOf _mmks_update_projekte_position_abschlag)
        _pmks_update_functions.Add(AddressOf _mmks_update_techniker_kopf)
        _pmks_update_functions.Add(AddressOf _mmks_update_vertraege_pos)
        _pmks_update_functions.Add(AddressOf _mmks_update_vertraegeCM_pos)
        _pmks_update_functions.Add(AddressOf _mmks_update_wareneingang_kopf)

    End Sub

    ''' <summary>
    ''' Mirrors the update order with rollback steps and ends with _mmks_delete_unused_mwstkeys, so
    ''' keys are deleted only after every other rollback step has run.
    ''' </summary>
    Private Sub _mmks_register_rollback_functions()
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_allg_kontenrahmen)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_allg_kontierung)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_artikel_konten)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_allg_warengruppen_fibu)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_artikel)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_artikel_preise)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_bbay_manufacturer)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_bestell_kopf)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_kontakte_knd_mwst_translate)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_kontakte_vt_master)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_kontakte_vt_provisonsabrechung)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_projekte_kopf)
        'projekte_position_abschlag entspricht den projekte_position
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_projekte_position_abschlag)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_techniker_kopf)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_vertraege_pos)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_vertraegeCM_pos)
        _pmks_rollback_functions.Add(AddressOf _mmks_rollback_wareneingang_kopf)
        _pmks_rollback_functions.Add(AddressOf _mmks_delete_unused_mwstkeys)

    End Sub
#End Region

#Region "update"

    ''' <summary>
    ''' Runs a full conversion. It sets the direction and brackets the run with start and end marker
    ''' rows that carry a new session id. It records version and year filter, then prepares keys,
    ''' cloning fresh ones or, when resuming, only re-logging the supplied pairs. Last it runs the
    ''' update steps.
    ''' </summary>
    Public Sub mmks_update(toMwstPars As List(Of MwSt_Pair), tlResumePreviousInstallation As Boolean)
        _pmks_UpdateDirection = UpdateDirection.Update

        Dim sessionId As String = Guid.NewGuid.ToString

        MwSt_LogManager.mmks_logChanges(KEYWORD_MWSTUPDATE, KEYWORD_START_UPDATE, 0, sessionId, "")

        _mmks_log_current_version()
        _mmks_log_data_range()

        If tlResumePreviousInstallation Then
            _mmks_process_update(toMwstPars, AddressOf _mmks_resume_allg_mwstkey, _pmks_update_functions)
        Else
            _mmks_process_update(toMwstPars, AddressOf _mmks_update_allg_mwstkey, _pmks_update_functions)
        End If

        MwSt_LogManager.mmks_logChanges(KEYWORD_MWSTUPDATE, KEYWORD_END_UPDATE, 0, sessionId, "")

        _pmks_UpdateDirection = UpdateDirection.None
    End Sub

    ''' <summary>
    ''' Logs the executing assembly file's creation time as a Version row; nothing is logged when
    ''' the location does not point to an existing file.
    ''' </summary>
    Private Sub _mmks_log_current_version()
        Dim lcExePath As String = System.Reflection.Assembly.GetExecutingAssembly.Location

        If IO.File.Exists(lcExePath) Then
            Dim loDt As Date = IO.File.GetCreationTime(lcExePath)

            MwSt_LogManager.mmks_logChanges("Version", "", 0, loDt.ToString, "")
        End If
    End Sub

#End Region

#Region "rollback"

    ''' <summary>
    ''' Runs the rollback. Both markers also carry the previous installation's session id, and the
    ''' year filter is taken from the log so the same records are selected. Then the rollback key
    ''' function and step list run; unlike an update, a failed step does not stop the remaining
    ''' ones.
    ''' </summary>
    Public Sub mmks_rollback_update(toMwstPars As List(Of MwSt_Pair))
        _pmks_UpdateDirection = UpdateDirection.Rollback

        Dim sessionId As String = Guid.NewGuid.ToString

        MwSt_LogManager.mmks_logChanges(KEYWORD_MWSTUPDATE, KEYWORD_START_ROLLBACK, 0, sessionId, _mmks_getPreviousInstallationSessionId())

        _mmks_restore_data_range()

        _mmks_process_update(toMwstPars, AddressOf _mmks_rollback_allg_mwstkey, _pmks_rollback_functions)

        MwSt_LogManager.mmks_logChanges(KEYWORD_MWSTUPDATE, KEYWORD_END_ROLLBACK, 0, sessionId, _mmks_getPreviousInstallationSessionId())

        _pmks_UpdateDirection = UpdateDirection.None
    End Sub

#End Region

    ''' <summary>
    ''' Year filter for the document steps: 0 or less selects all years, any other value selects
    ''' records created in that year or later.
    ''' </summary>
    Public pmks_datarange_year As Integer = 0

    Private Sub _mmks_log_data_range()
        If pmks_datarange_year <= 0 Then Return

        ' The year goes into the old value slot; _mmks_restore_data_range reads it back from
        ' old_integer_value.
        MwSt_LogManager.mmks_logChanges(KEYWORD_DATARANGE, KEYWORD_DATARANGE_YEAR, 0, pmks_datarange_year, 0)
    End Sub

    ''' <summary>
    ''' Restores the year filter from the first matching session row; without a row the current
    ''' value stays.
    ''' </summary>
    Private Sub _mmks_restore_data_range()
        Dim dt As DataTable = MwSt_LogManager.mmks_getSessionData(KEYWORD_DATARANGE, KEYWORD_DATARANGE_YEAR)
        If dt.Rows.Count > 0 Then
            pmks_datarange_year = dt.Rows(0).Item("old_integer_value")
        End If
    End Sub

    ''' <summary>
    ''' Runs one step between &lt;start&gt; and &lt;finish&gt; log rows named after the step method.
    ''' An exception is logged, shown in a message box and turns the result to False; the step's own
    ''' return value is discarded.
    ''' </summary>
    Private Function _mmks_exec_function(tFunction As _dlgt_function) As Boolean
        Dim lSuc As Boolean = True

        Try
            MwSt_LogManager.mmks_logChanges(tFunction.Method.Name, "<start>", 0, "", "", "Function")

            tFunction.Invoke()
        Catch ex As Exception
            MwSt_LogManager.mmks_logChanges(tFunction.Method.Name, KEYWORD_ERROR, 0, ex.Message, "", "Function")

            CYMENEXMessaegeBoxes.CYMENEXMessageBoxOK(ex.Message, "MKS MwSt Aktualisierungsprogramm", MessageBoxIcon.Error)
            lSuc = False
        End Try

        MwSt_LogManager.mmks_logChanges(tFunction.Method.Name, "<finish>", 0, lSuc, lSuc, "Function")

        Return lSuc
    End Function

    ''' <summary>
    ''' Runs the key function first; the steps run only when it reports main pairs, each preceded by
    ''' a level-1 progress event. In the update direction the first failed step ends the loop, while
    ''' rollback tries every step. Progress is set to finished in both branches.
    ''' </summary>
    Private Sub _mmks_process_update(toMwStPairs As List(Of MwSt_Pair), toMwstKeyFunction As _dlgt_allg_mwstkey, toFunctionList As List(Of _dlgt_function))
        If toMwstKeyFunction.Invoke(toMwStPairs) Then
            ' The alert suspension flag is set for the whole step loop and cleared afterwards.
            MKSAlert.pmks_suspend_alert = True
            For index = 0 To toFunctionList.Count - 1
                _mmks_change_progress1(index + 1, toFunctionList.Count)
                If Not _mmks_exec_function(toFunctionList(index)) Then
                    If _pmks_UpdateDirection = UpdateDirection.Update Then Exit For
                End If
            Next
            MKSAlert.pmks_suspend_alert = False
            _mmks_finish_progress()
        Else
            CYMENEXMessaegeBoxes.CYMENEXMessageBoxOK("Mwst Optionen wurden nicht angepasst. Konvertierung nicht möglich", "Hinweis", MessageBoxIcon.Information)
            _mmks_finish_progress()
        End If
    End Sub

#Region "update_helper"

    ''' <summary>
    ''' Checks a recomputed value against the old value logged for the same table, field and record,
    ''' and does nothing unless exactly one row is found. The value's runtime type selects which old
    ''' column is compared; other types are ignored. Example: a logged old_decimal_value of 100.00
    ''' and a recomputed 100.01 add a row with both values and the note Review Required!.
    ''' </summary>
    Private Sub _mmks_compareRollbackValues(tcTablename As String, tcFieldName As String, tnPkId As Integer, toValueAfterRollback As Object)
        Dim dt As DataTable = MwSt_LogManager.mmks_getSessionData(tcTablename, tcFieldName, tnPkId)
        If dt.Rows.Count <> 1 Then Return

        Dim row As DataRow = dt.AsEnumerable.FirstOrDefault

        If TypeOf toValueAfterRollback Is Decimal Then
            If CDec(toValueAfterRollback) <> CDec(row.Item("old_decimal_value")) Then
                MwSt_LogManager.mmks_logChanges(tcTablename, tcFieldName, tnPkId, CDec(row.Item("old_decimal_value")), CDec(toValueAfterRollback), "Review Required!")
            End If
        ElseIf TypeOf toValueAfterRollback Is Integer Then
            If CInt(toValueAfterRollback) <> CInt(row.Item("old_integer_value")) Then
                MwSt_LogManager.mmks_logChanges(tcTablename, tcFieldName, tnPkId, CInt(row.Item("old_integer_value")), CInt(toValueAfterRollback), "Review Required!")
            End If
        ElseIf TypeOf toValueAfterRollback Is String Then
            If CStr(toValueAfterRollback) <> CStr(row.Item("old_string_value")) Then
                MwSt_LogManager.mmks_logChanges(tcTablename, tcFieldName, tnPkId, CStr(row.Item("old_string_value")), CStr(toValueAfterRollback), "Review Required!")
            End If
        ElseIf TypeOf toValueAfterRollback Is Boolean Then
            If CBool(toValueAfterRollback) <> CBool(row.Item("old_boolean_value")) Then
                MwSt_LogManager.mmks_logChanges(tcTablename, tcFieldName, tnPkId, CBool(row.Item("old_boolean_value")), CBool(toValueAfterRollback), "Review Required!")
            End If
        End If
    End Sub

    Private Function _mmks_getPreviousInstallationSessionId() As String
        Return MwSt_LogManager.pmks_previous_installation_sessionId
    End Function

    ''' <summary>
    ''' Bulk update used by the rate steps. It removes excluded ids and sets the field for the rest
    ''' in batches of 500, one UPDATE with an IN list per batch and a 90-second timeout. Example:
    ''' 1,234 ids give Ceiling(2.468) = 3 batches of 500, 500 and 234. Each batch writes one summary
    ''' log row with primary key 0, so single records are neither logged nor compared in rollback.
    ''' </summary>
    Private Sub _mmks_update_table(toType As Type, tnPkIds As List(Of Integer), tcFieldname As String, tnOldValue As Decimal, tnNewValue As Decimal)
        Dim loBo As MKSBaseBusinessObject = Activator.CreateInstance(toType)
        loBo.pmks_allow_index_lucene = False

        Dim exclude_list = _mmks_getExcludeList(loBo.TableName)
        Dim pk_list = tnPkIds.Except(exclude_list).ToList
        Dim count As Integer = pk_list.Count

        If count > 0 Then
            Dim dpack As Integer = 500
            Dim npacks As Integer = CInt(Math.Ceiling(count / dpack))

            For pack As Integer = 0 To npacks - 1
                Dim lnPkbatch = pk_list.Skip(pack * dpack).Take(dpack)
                Dim lcSql As String = String.Format("
                UPDATE {0}
                 SET {1} = @tnValue
                 WHERE {2} IN ({3})", loBo.mmks_getfullname, tcFieldname, loBo.PrimaryKeyField, String.Join(",", lnPkbatch))

                Dim cmd As New SqlClient.SqlCommand(lcSql)
                cmd.Parameters.AddWithValue("tnValue", tnNewValue)
                cmd.CommandTimeout = 90

                loBo.mmks_executenonquery(cmd)

                MwSt_LogManager.mmks_logChanges(loBo.TableName, tcFieldname, 0, tnOldValue, tnNewValue, "Table Updated")
            Next
        End If

        loBo.Dispose()
    End Sub


    ''' <summary>
    ''' Record-by-record alternative to _mmks_update_table. Each non-excluded record is loaded, set
    ''' and saved through the business object; each saved change is logged and, in rollback,
    ''' compared.
    ''' </summary>
    Private Sub _mmks_update_bo(toType As Type, tnPkIds As List(Of Integer), tcFieldname As String, tnValue As Object)
        Dim loBo As BusinessLayer = Activator.CreateInstance(toType)
        CType(loBo, MKSBaseBusinessObject).pmks_allow_index_lucene = False

        Dim exclude_list = _mmks_getExcludeList(loBo.TableName)
        Dim pk_list = tnPkIds.Except(exclude_list).ToList
        Dim count As Integer = pk_list.Count

        If count > 0 Then
            Dim index As Integer = 0

            For Each pk In pk_list
                index += 1
                _mmks_change_progress2(index, count)
                _mmks_change_message2(String.Format("{0} von {1}", index, count))

                loBo.FillByPrimaryKey(pk)

                If loBo.Count > 0 Then
                    ' The field is read and written by name through the business object's indexer.
                    Dim val_old As Object = loBo(tcFieldname)
                    loBo(tcFieldname) = tnValue

                    If loBo.Save = SaveUndoResult.Saved Then
                        MwSt_LogManager.mmks_logChanges(loBo.TableName, tcFieldname, pk, val_old, tnValue)
                        If _pmks_UpdateDirection = UpdateDirection.Rollback Then _mmks_compareRollbackValues(loBo.TableName, tcFieldname, pk, tnValue)
                    End If
                End If
            Next
        End If

        loBo.Dispose()
    End Sub

    ''' <summary>
    ''' Sets both progress bars to 100 of 100 and shows the finished message.
    ''' </summary>
    Private Sub _mmks_finish_progress()
        _mmks_change_progress1(100, 100)
        _mmks_change_progress2(100, 100)

        _mmks_change_message1("Konvertierung beendet!")
        _mmks_change_message2("")

    End Sub

    Private Sub _mmks_change_progress1(tnIndex As Integer, tnCount As Integer)
        RaiseEvent emks_onProgress1(tnIndex, tnCount)
    End Sub
    Private Sub _mmks_change_progress2(tnIndex As Integer, tnCount As Integer)
        RaiseEvent emks_onProgress2(tnIndex, tnCount)
    End Sub
    Private Sub _mmks_change_message1(tcMessage As String)
        RaiseEvent emks_onProgressMessage1(tcMessage)
    End Sub
    Private Sub _mmks_change_message2(tcMessage As String)
        RaiseEvent emks_onProgressMessage2(tcMessage)
    End Sub

#End Region

    ''' <summary>
    ''' Ids marked as excluded for a table. Among the netmemory rows with key MWSTUPDATE, only the
    ''' newest row (highest pk_id) per id and table name counts, and the id is excluded when that
    ''' row has boolean1 set. Example: id 42 entered as excluded and later as not excluded is not
    ''' excluded. When no MWSTUPDATE rows exist at all, the list is empty without a query.
    ''' </summary>
    Private Function _mmks_getExcludeList(tcTablename As String) As List(Of Integer)
        Dim lnResult As New List(Of Integer)

        If _mmks_isExcludeTable_exists() Then
            Using loNetmemoryBO As New netmemoryBO
                Dim sql As String = String.Format("
                SELECT * FROM 
                (
                    select integer1, string1, boolean1, nr= Row_number()  
                    OVER (PARTITION BY integer1, string1 ORDER BY pk_id DESC ) 
                    FROM {0} 
                    WHERE [key]='MWSTUPDATE' ) x 
                    WHERE nr=1 and boolean1=1 AND string1 = @tcTablename ", loNetmemoryBO.mmks_getfullname)

                Using cmd As New SqlClient.SqlCommand(sql)
                    cmd.Parameters.AddWithValue("tcTablename", If(tcTablename, ""))

                    Dim table = loNetmemoryBO.GetDataTable(cmd)
                    If table.Rows.Count > 0 Then
                        lnResult.AddRange(table.AsEnumerable.Select(Function(x) CInt(x.Item(0))))
                    End If
                End Using
            End Using
        End If

        Return lnResult

    End Function

    ''' <summary>
    ''' Checks once per process whether any MWSTUPDATE rows exist in netmemory and caches the answer
    ''' in the shared field, so rows added later in the same process are not seen.
    ''' </summary>
    Public Shared Function _mmks_isExcludeTable_exists() As Boolean
        If IsNothing(_pmks_ExcludeTabeExists) Then
            Using loNetmemoryBO As New netmemoryBO
                Dim sql As String = String.Format("
                SELECT TOP 1 pk_id 
                FROM {0} 
                WHERE [key]='MWSTUPDATE'", loNetmemoryBO.mmks_getfullname)

                Dim table = loNetmemoryBO.GetDataTable(sql)
                _pmks_ExcludeTabeExists = table.Rows.Count > 0
            End Using
        End If

        Return _pmks_ExcludeTabeExists.Value
    End Function


#Region "rollback functions"

    ''' <summary>
    ''' Rollback reruns the header step with the pairs prepared by _mmks_rollback_allg_mwstkey.
    ''' </summary>
    Private Function _mmks_rollback_projekte_kopf() As Boolean
        Return _mmks_update_projekte_kopf()
    End Function

    ''' <summary>
    ''' Rollback key preparation. For each supplied pair whose old key exists, the new key is made
    ''' active and takes the old key's standard flag, then the old key is set active and
    ''' non-standard. Pairs with a kennung D old key become main pairs; others attach to the main
    ''' pair with the same new rate, or are dropped when there is none. Steuersatz codes and the
    ''' business defaults XML are then restored from the log. The result is always True, so the
    ''' rollback steps always run.
    ''' </summary>
    Private Function _mmks_rollback_allg_mwstkey(ByVal toMwstPars As List(Of MwSt_Pair)) As Boolean

        For Each mwstPair In toMwstPars
            Dim lcExcludedFields As New List(Of String)
            lcExcludedFields.Add("pk_id")
            lcExcludedFields.Add("erst_user")
            lcExcludedFields.Add("erst_dat")
            lcExcludedFields.Add("edit_user")
            lcExcludedFields.Add("edit_dat")
            lcExcludedFields.Add("mwstproz")

            Using loAllg_mwstkeyBO_OLD As New Allg_mwstkeyBO
                loAllg_mwstkeyBO_OLD.FillByPrimaryKey(mwstPair.pmks_old_mwst.pmks_id)

                If loAllg_mwstkeyBO_OLD.Count > 0 Then

                    Using loAllg_mwstkeyBO_EXIST As New Allg_mwstkeyBO
                        loAllg_mwstkeyBO_EXIST.FillByPrimaryKey(mwstPair.pmks_new_mwst.pmks_id)
                        If loAllg_mwstkeyBO_EXIST.Count > 0 Then
                            loAllg_mwstkeyBO_EXIST.aktiv = True
                            loAllg_mwstkeyBO_EXIST.standard = loAllg_mwstkeyBO_OLD.standard
                        End If

                        If loAllg_mwstkeyBO_EXIST.Save = SaveUndoResult.Saved Then
                            MwSt_LogManager.mmks_logChanges(loAllg_mwstkeyBO_EXIST.TableName, "mwstproz", loAllg_mwstkeyBO_OLD.pk_id, loAllg_mwstkeyBO_OLD.mwstproz, loAllg_mwstkeyBO_EXIST.mwstproz)
                            loAllg_mwstkeyBO_OLD.aktiv = True
                            loAllg_mwstkeyBO_OLD.standard = False
                            ' The pair is grouped only when both keys saved.
                            If loAllg_mwstkeyBO_OLD.Save = SaveUndoResult.Saved Then
                                ' Main Pair?
                                If loAllg_mwstkeyBO_OLD.kennung = "D" Then
                                    pmks_MwStPairs.Add(mwstPair)
                                Else
                                    Dim pair = pmks_MwStPairs.Where(Function(x) x.pmks_new_mwst.pmks_value = mwstPair.pmks_new_mwst.pmks_value)
                                    If pair.Count > 0 Then
                                        pair.FirstOrDefault.pmks_old_mwst.pmks_referenced_pairs.Add(mwstPair)
                                    End If
                                End If
                            End If
                        End If
                    End Using
                End If
            End Using
        Next
        _mmks_undo_steuersatz()
        _mmks_undo_businessdefaults_globale_einstellungen()


        Return True
    End Function

    ''' <summary>
    ''' Sets each logged key's steuersatz back to the logged old value, and saves all changes
    ''' together. If a key has several logged rows, the last one processed wins.
    ''' </summary>
    Private Sub _mmks_undo_steuersatz()
        Using loAllg_mwstkeyBO As New Allg_mwstkeyBO
            loAllg_mwstkeyBO.mmks_fillalldata()
            Dim dt As DataTable = MwSt_LogManager.mmks_getSessionData(loAllg_mwstkeyBO.TableName, "steuersatz")
            If dt.Rows.Count > 0 Then

                For Each row As DataRow In dt.Rows
                    Dim mainRow = loAllg_mwstkeyBO.CurrentDataTable.AsEnumerable.Where(Function(x) CInt(x.Item("pk_id")) = CInt(row.Item("primarykey_value")))
                    If mainRow.Count > 0 Then
                        mainRow.FirstOrDefault.Item("steuersatz") = row.Item("old_decimal_value")
                    End If
                Next

                loAllg_mwstkeyBO.Save()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Swaps the new &lt;pmks_artikelnr_mwst&gt; fragment back to the old one, using the first
    ''' logged row. Nothing is written when the setting, the log row or either fragment is empty.
    ''' </summary>
    Private Sub _mmks_undo_businessdefaults_globale_einstellungen()
        Dim xmlAll As String = _mmks_read_businessdefaults_option_xml()
        If String.IsNullOrEmpty(xmlAll) Then Return

        Dim dt As DataTable = MwSt_LogManager.mmks_getSessionData("<pmks_artikelnr_mwst>", "")
        If dt.Rows.Count > 0 Then
            Dim xmlNew As String = dt.Rows(0).Item("new_string_value")
            Dim xmlOld As String = dt.Rows(0).Item("old_string_value")
            If Not String.IsNullOrEmpty(xmlNew) AndAlso Not String.IsNullOrEmpty(xmlOld) Then
                xmlAll = xmlAll.Replace(xmlNew, xmlOld)
                _mmks_update_businessdefaults_option_xml(xmlAll)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rollback reruns the article rate step with the rollback pairs.
    ''' </summary>
    Private Function _mmks_rollback_artikel() As Boolean
        Return _mmks_update_artikel()
    End Function

    ''' <summary>
    ''' Rollback reruns the price step, so gross prices are recomputed from the article rates the
    ''' preceding step restored.
    ''' </summary>
    Private Function _mmks_rollback_artikel_preise() As Boolean
        Return _mmks_update_artikel_preise()
    End Function

    ''' <summary>
    ''' Rollback reruns the order step, which also compares each recalculated amount with its logged
    ''' value.
    ''' </summary>
    Private Function _mmks_rollback_bestell_kopf() As Boolean
        Return _mmks_update_bestell_kopf()
    End Function

    ''' <summary>
    ''' Rollback reruns the Kontakte_Vt_Master rate step with the rollback pairs.
    ''' </summary>
    Private Function _mmks_rollback_kontakte_vt_master() As Boolean
        Return _mmks_update_kontakte_vt_master()
    End Function


    ''' <summary>
    ''' Rollback reruns the customer rate translation step with the rollback pairs.
    ''' </summary>
    Private Function _mmks_rollback_kontakte_knd_mwst_translate() As Boolean
        Return _mmks_update_kontakte_knd_mwst_translate()
    End Function

    ''' <summary>
    ''' Rollback reruns the service header step with the rollback pairs.
    ''' </summary>
    Private Function _mmks_rollback_techniker_kopf() As Boolean
        Return _mmks_update_techniker_kopf()
    End Function

    ''' <summary>
    ''' Rollback reruns the wareneingangs step with the rollback pairs.
    ''' </summary>
    Private Function _mmks_rollback_wareneingang_kopf() As Boolean
        Return _mmks_update_wareneingang_kopf()
    End Function

    ''' <summary>
    ''' Deletes every account whose id the update step logged as created, then restores account
    ''' texts from any logged text changes.
    ''' </summary>
    Private Function _mmks_rollback_allg_kontenrahmen() As Boolean
        _mmks_change_message1("Rollback Mwst in Kontenrahmen...")

        Using loAllg_kontenrahmen As New Allg_kontenrahmenBO

            Dim table As DataTable = MwSt_LogManager.mmks_getSessionData(loAllg_kontenrahmen.TableName, "pk_konto_id")
            Dim count As Integer = table.Rows.Count
            Dim index As Integer = 0

            For Each row As DataRow In table.Rows
                loAllg_kontenrahmen.DeleteByPrimaryKey(row.Item("primarykey_value"))
                index += 1

                _mmks_change_progress2(index, count)
                _mmks_change_message2(String.Format("{0} von {1}", index, count))
            Next

            table = MwSt_LogManager.mmks_getSessionData(loAllg_kontenrahmen.TableName, "text")
            count = table.Rows.Count
            index = 0

            For Each row As DataRow In table.Rows
                loAllg_kontenrahmen.FillByPrimaryKey(row.Item("primarykey_value"))

                If loAllg_kontenrahmen.Count > 0 Then
                    loAllg_kontenrahmen.text = row.Item("old_string_value")
                    loAllg_kontenrahmen.Save()
                End If

                index += 1

                _mmks_change_progress2(index, count)
                _mmks_change_message2(String.Format("{0} von {1}", index, count))

            Next

        End Using

        Return True

    End Function

    ''' <summary>
    ''' Deletes the posting rules of every new key id logged by the update step. The update's
    ''' account translation touched only those rows, so deleting them also discards it, and the old
    ''' keys' rules were never changed.
    ''' </summary>
    Private Function _mmks_rollback_allg_kontierung() As Boolean
        _mmks_change_message1("Rollback Konten in Standart Kontierung...")

        Using loAllg_kontierung As New Allg_kontierungBO

            Dim table As DataTable = MwSt_LogManager.mmks_getSessionData(loAllg_kontierung.TableName, "fk_allg_mwstkey_id")
            Dim count As Integer = table.Rows.Count
            Dim index As Integer = 0

            For Each row As DataRow In table.Rows
                Dim sql As String = String.Format("DELETE FROM allg_kontierung WHERE fk_allg_mwstkey_id = {0}", row.Item("new_integer_value"))
                loAllg_kontierung.mmks_executenonquery(sql)

                index += 1

                _mmks_change_progress2(index, count)
                _mmks_change_message2(String.Format("{0} von {1}", index, count))
            Next

        End Using

        Return True
    End Function

    ''' <summary>
    ''' Same as _mmks_rollback_allg_kontierung, for the per-article accounts.
    ''' </summary>
    Private Function _mmks_rollback_artikel_konten() As Boolean
        _mmks_change_message1("Rollback Konten in Artikel Kontierung...")

        Using loArtikel_konten As New Artikel_kontenBo
            Dim table As DataTable = MwSt_LogManager.mmks_getSessionData(loArtikel_konten.TableName, "fk_allg_mwstkey_id")
            Dim count As Integer = table.Rows.Count
            Dim index As Integer = 0

            For Each row As DataRow In table.Rows
                Dim sql As String = String.Format("DELETE FROM artikel_konten WHERE fk_allg_mwstkey_id = {0}", row.Item("new_integer_value"))
                loArtikel_konten.mmks_executenonquery(sql)

                index += 1

                _mmks_change_progress2(index, count)
                _mmks_change_message2(String.Format("{0} von {1}", index, count))
            Next
        End Using

        Return True
    End Function

    ''' <summary>
    ''' Registered rollback for vertraege_pos; it changes nothing.
    ''' </summary>
    Private Function _mmks_rollback_vertraege_pos() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Registered rollback for vertraegecm_pos; it changes nothing.
    ''' </summary>
    Private Function _mmks_rollback_vertraegeCM_pos() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Registered rollback step that changes nothing.
    ''' </summary>
    Private Function _mmks_rollback_kontakte_vt_provisonsabrechung() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Rollback reruns the abschlag header step with the rollback pairs.
    ''' </summary>
    Private Function _mmks_rollback_projekte_position_abschlag() As Boolean
        Return _mmks_update_projekte_position_abschlag()
    End Function

#End Region

#End Region

End Class
