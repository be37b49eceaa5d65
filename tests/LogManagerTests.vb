''' <summary>
''' MwSt_LogManager: its answers about the previous run, and how it logs a value.
''' </summary>
<TestFixture>
Public Class LogManagerTests

    ''' <summary>
    ''' FreshDatabase runs before each test, so each test starts without the log table and with the
    ''' program's per-process caches emptied.
    ''' </summary>
    <SetUp>
    Public Sub Setup()
        FreshDatabase()
    End Sub

    <OneTimeTearDown>
    Public Sub StopStandIn()
        StopServer()
    End Sub

    <Test>
    Public Sub Answers_FollowTheUpdatesAndFixesInTheLog()
        ' Both answers are false while mmks_initializeLogTable has not yet made the log table.
        Assert.IsFalse(MwSt_LogManager.mmks_isPreviousInstallationExists(), "no log yet")
        Assert.IsFalse(MwSt_LogManager.mmks_isRollbackPossible())

        ' A fix before the update leaves its rollback possible.
        MwSt_LogManager.mmks_initializeLogTable()
        MwSt_LogManager.mmks_logChanges(Mwst_UpdateManager.KEYWORD_MWSTFIX, Mwst_UpdateManager.KEYWORD_START_FIX, 0, "fix", "")
        ' RunUpdate resets the caches when it ends, so the next two answers are read from the log
        ' as it now stands.
        RunUpdate(2019, 1, 16)
        Assert.IsTrue(MwSt_LogManager.mmks_isPreviousInstallationExists())
        Assert.IsTrue(MwSt_LogManager.mmks_isRollbackPossible())

        ' A fix after the update rules out its rollback.
        MwSt_LogManager.mmks_logChanges(Mwst_UpdateManager.KEYWORD_MWSTFIX, Mwst_UpdateManager.KEYWORD_START_FIX, 0, "fix", "")
        ' Without this reset, the answers cached before the second fix would be used again, and
        ' rollback would still read as possible.
        FreshCaches()
        Assert.IsTrue(MwSt_LogManager.mmks_isPreviousInstallationExists())
        Assert.IsFalse(MwSt_LogManager.mmks_isRollbackPossible())
    End Sub

    <Test>
    Public Sub WriteMessage_StoresTheMessageInTheLogMessagesTable()
        ' Only message has no default here, because the machine and logtime columns fill
        ' themselves, so an insert that names only the message column succeeds.
        Execute("CREATE TABLE logmessages (id int IDENTITY(1,1), machine varchar(100) DEFAULT HOST_NAME() NOT NULL, logtime datetime NOT NULL DEFAULT getdate(), processed varchar(60), message nvarchar(max) NOT NULL)")

        MwSt_LogManager.mmks_write_message("Update beendet")

        ' The stored text has a run of equals signs and a space in front of the message.
        Assert.AreEqual("===================== Update beendet", Scalar("SELECT message FROM logmessages"))
    End Sub

    <Test>
    Public Sub LogChanges_ThatCannotBeWritten_Throw()
        MwSt_LogManager.mmks_initializeLogTable()
        ' The table is dropped after it is initialised, so the failure comes from the insert and
        ' not from the set-up.
        Execute("DROP TABLE _mwstupdt_log")

        Assert.Throws(Of SqlClient.SqlException)(Sub() MwSt_LogManager.mmks_logChanges("t", "f", 1, 1D, 2D))
    End Sub

    <Test>
    Public Sub LogChanges_OfObjects_WritesTheColumnsOfTheOldValuesType()
        MwSt_LogManager.mmks_initializeLogTable()

        ' The old value's type chooses the column pair, and the new value is converted to that
        ' type. So 2 is stored as decimal 2, 4D as integer 4, 5 as the string "5" and 0 as boolean
        ' False.
        MwSt_LogManager.mmks_logChanges("t", "decimal", 1, CObj(1.5D), CObj(2))
        MwSt_LogManager.mmks_logChanges("t", "integer", 1, CObj(3), CObj(4D))
        MwSt_LogManager.mmks_logChanges("t", "string", 1, CObj("a"), CObj(5))
        MwSt_LogManager.mmks_logChanges("t", "boolean", 1, CObj(True), CObj(0))
        ' The single and Nothing calls add no row, since the expected list below ends with the
        ' boolean row.
        MwSt_LogManager.mmks_logChanges("t", "single", 1, CObj(1.5F), CObj(2.5F))
        MwSt_LogManager.mmks_logChanges("t", "nothing", 1, Nothing, CObj(1))

        ' Decimals are formatted with "0.#" in the invariant culture, so 1.5 reads "1.5" and 0
        ' reads "0" on a machine of any culture.
        Dim laRows = Query("SELECT fieldname, old_decimal_value, new_decimal_value, old_integer_value, new_integer_value, old_string_value, new_string_value, old_boolean_value, new_boolean_value FROM _mwstupdt_log ORDER BY pk_id").AsEnumerable().Select(Function(x) String.Join("|", x.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.#", Globalization.CultureInfo.InvariantCulture), v.ToString()))))
        Assert.AreEqual({"decimal|1.5|2|0|0|||False|False", "integer|0|0|3|4|||False|False", "string|0|0|0|0|a|5|False|False", "boolean|0|0|0|0|||True|False"}, laRows.ToArray())
    End Sub

End Class
