' Keeps an audit log of value changes in the ERPDATA table _mwstupdt_log and reads it back. Each
' row records a table, a field and a row key, with the old and new value in the typed column pair
' that fits the value. Marker rows with tablename "<MwStUpdate>" or "<MwStFix>" mark where update
' sessions, rollbacks and fixes begin and end. The first check that finds the table loads the last
' finished update's session id and pk_id range into shared fields. The session-data reads and the
' rollback check then use those fields, so that check has to have run first.
Imports CYMENEX.GoliathNet.Managers

Partial Public Class MwSt_LogManager
    ''' <summary>
    ''' Used for the existence check, while every SQL text below spells the table name out itself.
    ''' </summary>
    Public Const tablename_log = "_mwstupdt_log"

    ''' <summary>
    ''' Stays Nothing until a check finds the table, so each check repeats the database lookup while
    ''' the table is missing; once set to True it is returned without a query.
    ''' </summary>
    Private Shared _pmks_log_exists As Boolean?
    ''' <summary>
    ''' Makes the marker-row read run at most once per process, even when it found no finished
    ''' update.
    ''' </summary>
    Private Shared _pmks_previous_installation_initialized As Boolean = False
    Private Shared _pmks_rollback_possible As Boolean = False
    Private Shared _pmks_username_isread As Boolean
    Private Shared _pmks_username As String

    ''' <summary>
    ''' Supplies erst_user for every inserted row, taken from the configuration manager's current
    ''' user name; the column holds at most 20 characters.
    ''' </summary>
    Private Shared ReadOnly Property pmks_username As String
        Get
            If Not _pmks_username_isread Then
                _pmks_username = CYMENEXConfigurationManager.CYMENEXConfigurationManager.mmks_getCurrentUserName
            End If
            Return _pmks_username
        End Get
    End Property

    ''' <summary>
    ''' Session id from the old_string_value of the last "&lt;end_update&gt;" row; it stays empty
    ''' when no finished update was found.
    ''' </summary>
    Public Shared pmks_previous_installation_sessionId As String
    ''' <summary>
    ''' pk_id bounds of that session's start and end marker rows; each is 0 when its marker was not
    ''' found.
    ''' </summary>
    Private Shared _pmks_previous_installation_startPkId As Integer
    Private Shared _pmks_previous_installation_endPkId As Integer

#Region "public getData methods"
    <ComponentModel.Description("Function return data within last update listallation")>
    Public Shared Function mmks_getSessionData(tcTablename As String, tcFieldname As String) As DataTable
        ' Limits the rows to the pk_id range of the previous session, so the range must already be
        ' loaded by an existence check.
        Return mmks_getLogData(tcTablename, tcFieldname, True)
    End Function

    Public Shared Function mmks_getSessionData(tcTablename As String, tcFieldname As String, tnPrimaryKeyValue As Integer) As DataTable
        Return mmks_getLogData(tcTablename, tcFieldname, True, tnPrimaryKeyValue)
    End Function
#End Region
#Region "Public log management methods"
    <ComponentModel.Description("Function creates log table is not exists yet")>
    Public Shared Sub mmks_initializeLogTable()
        ' The existence check also loads the previous session state as a side effect.
        If Not _mmks_isLogTable_exists() Then
            mmks_createLogTable()
        End If
    End Sub


    <ComponentModel.Description("Function return true when exists update installation and this insallation not rollbacked")>
    Public Shared Function mmks_isPreviousInstallationExists() As Boolean
        Dim lReturn As Boolean = False
        ' Calling the existence check first is what fills the session id tested on the next line.
        If _mmks_isLogTable_exists() Then
            If Not String.IsNullOrEmpty(pmks_previous_installation_sessionId) Then
                'check if rollback not exists for this installation
                If Not _mmks_isRollbackExists(pmks_previous_installation_sessionId) Then
                    lReturn = True
                End If
            End If
        End If
        Return lReturn
    End Function

    <ComponentModel.Description("Returns possibility if possible to run rollback")>
    Public Shared Function mmks_isRollbackPossible() As Boolean
        Dim lReturn As Boolean = False
        ' A start pk_id of 0 means no matching "<start_update>" row was found, so rollback is
        ' refused.
        If _pmks_previous_installation_startPkId > 0 Then
            'check if rollback possible
            lReturn = Not _mmks_isFix_exists(_pmks_previous_installation_endPkId)
        End If
        Return lReturn
    End Function
#End Region
    
#Region "Public log write methods"
    ''' <summary>
    ''' Each typed overload chooses its own old/new column pair; the other value columns of the row
    ''' keep their defaults of 0, false or ''.
    ''' </summary>
    <ComponentModel.Description("Write some decimal values into log")>
    Public Shared Sub mmks_logChanges(tcTablename As String, tcFieldname As String, tnPkId As Integer, tnOldValue As Decimal, tnNewValue As Decimal, Optional tcNote As String = "")
        _mmks_logChanges(tcTablename, tcFieldname, tnPkId, "old_decimal_value", "new_decimal_value", tnOldValue, tnNewValue, tcNote)
    End Sub

    <ComponentModel.Description("Write some boolean values into log")>
    Public Shared Sub mmks_logChanges(tcTablename As String, tcFieldname As String, tnPkId As Integer, tlOldValue As Boolean, tlNewValue As Boolean, Optional tcNote As String = "")
        _mmks_logChanges(tcTablename, tcFieldname, tnPkId, "old_boolean_value", "new_boolean_value", tlOldValue, tlNewValue, tcNote)
    End Sub

    <ComponentModel.Description("Write some integer values into log")>
    Public Shared Sub mmks_logChanges(tcTablename As String, tcFieldname As String, tnPkId As Integer, tnOldValue As Integer, tnNewValue As Integer, Optional tcNote As String = "")
        _mmks_logChanges(tcTablename, tcFieldname, tnPkId, "old_integer_value", "new_integer_value", tnOldValue, tnNewValue, tcNote)
    End Sub

    <ComponentModel.Description("Write some string values into log")>
    Public Shared Sub mmks_logChanges(tcTablename As String, tcFieldname As String, tnPkId As Integer, tcOldValue As String, tcNewValue As String, Optional tcNote As String = "")
        _mmks_logChanges(tcTablename, tcFieldname, tnPkId, "old_string_value", "new_string_value", tcOldValue, tcNewValue, tcNote)
    End Sub


    <ComponentModel.Description("Write some string values into log")>
    Public Shared Sub mmks_logChanges(tcTablename As String, tcFieldname As String, tnPkId As Integer, toOldValue As Object, toNewValue As Object, Optional tcNote As String = "")
        ' The case is chosen by the runtime type of the old value alone, and the new value is cast
        ' to that same type. An old value of Nothing or of any other type, such as Double, writes
        ' no row.
        If TypeOf toOldValue Is Decimal Then
            mmks_logChanges(tcTablename, tcFieldname, tnPkId, CType(toOldValue, Decimal), CType(toNewValue, Decimal), tcNote)
        ElseIf TypeOf toOldValue Is Integer Then
            mmks_logChanges(tcTablename, tcFieldname, tnPkId, CType(toOldValue, Integer), CType(toNewValue, Integer), tcNote)
        ElseIf TypeOf toOldValue Is String Then
            mmks_logChanges(tcTablename, tcFieldname, tnPkId, CType(toOldValue, String), CType(toNewValue, String), tcNote)
        ElseIf TypeOf toOldValue Is Boolean Then
            mmks_logChanges(tcTablename, tcFieldname, tnPkId, CType(toOldValue, Boolean), CType(toNewValue, Boolean), tcNote)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Table and field are matched exactly through parameters; the optional filters are built from
    ''' integers and added to the WHERE clause. A tnPrimaryKeyValue of 0 or less means all rows.
    ''' </summary>
    Public Shared Function mmks_getLogData(tcTablename As String, tcFieldname As String, Optional tlUseLastSession As Boolean = False, Optional tnPrimaryKeyValue As Integer = 0) As DataTable
        Dim lReturn As New DataTable
        Dim lcSessionStr As String = ""
        If tlUseLastSession Then
            ' With a session from pk_id 120 to 180, this adds "AND pk_id>=120 AND pk_id<=180".
            lcSessionStr = $"AND pk_id>={_pmks_previous_installation_startPkId} AND pk_id<={_pmks_previous_installation_endPkId}"
        End If
        Dim lcPkFilterStr As String = ""
        If tnPrimaryKeyValue > 0 Then lcPkFilterStr = $"AND primarykey_value = {tnPrimaryKeyValue}"

        ' Ordering by erst_dat makes the last row the newest, which the previous-installation read
        ' depends on.
        Dim lcSQL As String = $"
            SELECT * FROM _mwstupdt_log
            WHERE tablename = @tcTablename AND fieldname = @tcFieldname {lcSessionStr} {lcPkFilterStr}
            ORDER BY erst_dat"
        Using lConn As New SqlClient.SqlConnection(CYMENEXConfigurationManager.CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString("ERPDATA"))
            Using lCMD As New SqlClient.SqlCommand
                lCMD.Connection = lConn
                lCMD.CommandText = lcSQL
                lCMD.Parameters.AddWithValue("tcTablename", tcTablename)
                lCMD.Parameters.AddWithValue("tcFieldname", tcFieldname)
                Try
                    lConn.Open()
                    Dim lAdapter As New SqlClient.SqlDataAdapter(lCMD)
                    lAdapter.Fill(lReturn)
                Catch ex As Exception
                    ' Any failure, including a missing table, yields an empty table rather than an
                    ' exception, so callers see the same result as "no rows".
                    lReturn = New DataTable
                End Try
            End Using
        End Using

        Return lReturn
    End Function

    Public Shared Function mmks_createLogTable() As Boolean
        Dim lReturn As Boolean = False
        If Not _mmks_isLogTable_exists() Then
            
            Using lcn As New SqlClient.SqlConnection(CYMENEXConfigurationManager.CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString("ERPDATA"))
                ' Value pairs default to 0, false and '', so a row written through one typed pair
                ' reads as zero or empty in the others.
                Dim lcSQL As String = "
                CREATE TABLE _mwstupdt_log
                (
                pk_id int IDENTITY(1,1) PRIMARY KEY,
	            tablename nvarchar(255) NOT NULL,
	            fieldname nvarchar(255) NOT NULL,
                primarykey_value int NOT NULL,
	            old_decimal_value decimal(14,4) NOT NULL DEFAULT 0,
	            new_decimal_value decimal(14,4) NOT NULL DEFAULT 0,
	            old_boolean_value bit NOT NULL DEFAULT 0,
	            new_boolean_value bit NOT NULL DEFAULT 0,
	            old_integer_value int NOT NULL DEFAULT 0,
	            new_integer_value int NOT NULL DEFAULT 0,
	            old_string_value nvarchar(255) NOT NULL DEFAULT '',
	            new_string_value nvarchar(255) NOT NULL DEFAULT '',
                note nvarchar(255) NOT NULL DEFAULT '',
                erst_user nvarchar(20) DEFAULT '',
                erst_dat datetime DEFAULT GETDATE()
                )
                "
                Using lCMD As New SqlClient.SqlCommand
                    lCMD.CommandText = lcSQL
                    lCMD.Connection = lcn
                    Try
                        lcn.Open()
                        lCMD.ExecuteNonQuery()
                    Catch ex As Exception
                        lReturn = False
                    Finally
                        If lcn.State = ConnectionState.Open Then
                            lcn.Close()
                        End If
                    End Try
                End Using
            End Using
            ' The result comes from checking again after the attempt, so it is True whenever the
            ' table now exists. A successful check also loads the previous session.
            lReturn = _mmks_isLogTable_exists()
        Else
            lReturn = True
        End If
        Return lReturn
    End Function

#Region "Private functions"
    Private Shared Sub _mmks_read_previous_installation()
        If Not _pmks_previous_installation_initialized Then
            Dim lValue As DataTable = mmks_getLogData("<MwStUpdate>", "<end_update>")
            'find previous finished installation 
            If lValue.Rows.Count > 0 Then
                ' The last row by erst_dat is the most recently finished update.
                Dim lLastUpdateRow As DataRow = lValue.AsEnumerable().LastOrDefault()
                pmks_previous_installation_sessionId = CType(lLastUpdateRow.Item("old_string_value"), String)
                _pmks_previous_installation_endPkId = CType(lLastUpdateRow.Item("pk_id"), Integer)
                lValue = mmks_getLogData("<MwStUpdate>", "<start_update>")
                If lValue.Rows.Count > 0 Then
                    ' The start marker is matched by session id, so start markers from other
                    ' sessions are ignored; with no match the start pk_id stays 0.
                    Dim lStartUpdateRow As DataRow = (From x In lValue.AsEnumerable()
                                                      Where CType(x.Item("old_string_value"), String) = pmks_previous_installation_sessionId
                                                      Select x).FirstOrDefault()
                    If Not IsNothing(lStartUpdateRow) Then
                        _pmks_previous_installation_startPkId = CType(lStartUpdateRow.Item("pk_id"), Integer)
                    End If
                End If
            End If
        End If
        ' This is set even when the table held no markers, so later log rows never refresh the
        ' cached session.
        _pmks_previous_installation_initialized = True
    End Sub


    Private Shared Function _mmks_isfix_exists(tnEndUpdatePkId As Integer) As Boolean
        Dim lReturn As Boolean = False
        ' Every start_fix row is compared, so a fix after the update counts even when an
        ' earlier one exists.
        Dim lValue As DataTable = mmks_getLogData("<MwStFix>", "<start_fix>")
        If lValue.Rows.Count > 0 Then
            'id of a fix must be greater than id of update end
            lReturn = lValue.AsEnumerable().Any(Function(x) CType(x.Item("pk_id"), Integer) > tnEndUpdatePkId)

        End If
        Return lReturn
    End Function

    Private Shared Function _mmks_isRollbackExists(tcUpdateSessionId As String) As Boolean
        Dim lReturn As Boolean = False
        ' Rollback end markers carry the rolled-back session id in new_string_value, while update
        ' start and end markers use old_string_value.
        Dim lValue As DataTable = mmks_getLogData("<MwStUpdate>", "<end_rollback>")
        If lValue.Rows.Count > 0 Then
            'Search record with rollback <session_id>
            Dim lRollbackRow As DataRow = (From x In lValue.AsEnumerable()
                                           Where CType(x.Item("new_string_value"), String) = tcUpdateSessionId).FirstOrDefault()
            lReturn = Not IsNothing(lRollbackRow)
        End If
        Return lReturn
    End Function


    Private Shared Function _mmks_isLogTable_exists() As Boolean
        ' A cached True skips the database call; it is never set back to False.
        If Not IsNothing(_pmks_log_exists) Then
            Return _pmks_log_exists
        Else
            Dim llReturn As Boolean = MwSt_DataHelper.mmks_isTable_exists(tablename_log)
            If llReturn Then
                ' The session read happens before the flag is set, and mmks_getLogData does not
                ' call this check, so there is no recursion.
                _mmks_read_previous_installation()
                _pmks_log_exists = True
            End If
            Return llReturn
        End If
    End Function


    Private Shared Sub _mmks_logChanges(tcTablename As String, tcFieldname As String, tnPkId As Integer, tcStoreOldValue As String, tcStoreNewValue As String, tnOldValue As Object, tnNewValue As Object, tcNote As String)
        ' When the table is missing, the change is dropped without error; insert failures are not
        ' caught and reach the caller once the connection is closed.
        If _mmks_isLogTable_exists() Then
            Using lConn As New SqlClient.SqlConnection(CYMENEXConfigurationManager.CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString("ERPDATA"))
                ' The column names are placed into the SQL text, but only the literal pairs from
                ' the typed overloads ever arrive here; the values themselves go in as parameters.
                Dim lcSQL As String = $"
                INSERT INTO _mwstupdt_log
                (tablename, fieldname, primarykey_value, erst_user, note, {tcStoreOldValue}, {tcStoreNewValue})
                VALUES (@tTablename, @tFieldname, @tPkId, @tErstUser, @tcNote, @tParam1, @tParam2)"
                Using lCmd As New SqlClient.SqlCommand
                    lCmd.CommandText = lcSQL
                    lCmd.Connection = lConn
                    lCmd.Parameters.AddWithValue("tTablename", tcTablename)
                    lCmd.Parameters.AddWithValue("tFieldname", tcFieldname)
                    lCmd.Parameters.AddWithValue("tPkId", tnPkId)
                    lCmd.Parameters.AddWithValue("tErstUser", pmks_username)
                    lCmd.Parameters.AddWithValue("tParam1", tnOldValue)
                    lCmd.Parameters.AddWithValue("tParam2", tnNewValue)
                    lCmd.Parameters.AddWithValue("tcNote", tcNote)

                    Try
                        lConn.Open()
                        lCmd.ExecuteNonQuery()
                    Finally
                        If lConn.State = ConnectionState.Open Then
                            lConn.Close()
                        End If
                    End Try
                End Using
            End Using
        End If
    End Sub
#End Region
End Class
