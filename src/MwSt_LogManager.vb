Imports System.Data.SqlClient
Imports CYMENEX.GoliathNet
Imports Microsoft.VisualBasic.Strings


Friend Class MwSt_LogManager

    Private Sub New()
        ' leave it empty
    End Sub

    ''' <summary>
    ''' Create log table if not exists.
    ''' </summary>
    Friend Shared Function mmks_createLogTable() As Boolean
        ' machine and logtime default to the client host name and the server time, so an insert
        ' only has to supply message.
        Dim pmks_mwst_log_table As String = " CREATE TABLE logmessages " & _
                                            " ( id int IDENTITY(1,1)," & _
                                            " machine varchar(100) DEFAULT HOST_NAME() NOT NULL," & _
                                            " logtime datetime NOT NULL DEFAULT getdate()," & _
                                            " processed varchar(60)," & _
                                            " message nvarchar(max) NOT NULL " & _
                                            " )"

        Using loCmd As New SqlCommand
            loCmd.CommandText = pmks_mwst_log_table
            ' The CREATE runs only when dbo.logmessages is absent in ERPDATA. If it exists, the
            ' function returns False and skips the checkpoint.
            Dim _lbSchemaCreated As Boolean = CYMENEX.GoliathNet.MKSSQLDBFunctions.CheckIfDbSchemaExists("ERPDATA", "dbo", "logmessages")

            If _lbSchemaCreated = False Then
                CYMENEX.GoliathNet.Managers.MKSDBManager.mmks_ExecNonSqlCommand("ERPDATA", loCmd)
            Else
                Return False
            End If
        End Using


        ' Checkpoint errors are swallowed, so the return value depends only on the table step.
        Try
            ' make checkpoint on ERPDATA db 
            Dim pmks_checkpoint_statement As String = "use ERPDATA" & vbCrLf & _
                                                      "checkpoint"

            Using loCmd As New SqlCommand
                loCmd.CommandText = pmks_checkpoint_statement
                CYMENEX.GoliathNet.Managers.MKSDBManager.mmks_ExecNonSqlCommand("ERPDATA", loCmd)
            End Using

        Catch loEx As Exception
            ' ignore

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Write a message to Console
    ''' </summary>
    Friend Shared Sub mmks_write_message(toMessage As String)
        Dim pmks_ERPDATAConnectionString As String = CYMENEX.GoliathNet.CYMENEXApplication.mmks_get_valueFromConfig(0)
        Using loConnection As New SqlConnection(pmks_ERPDATAConnectionString)
            Const lck_resource = "===================== "
            loConnection.Open()
            Dim pmks_comtrans As String = " bestbuy" + " " + " BEGIN TRANSACTION "
            Dim loCommand As SqlCommand = New SqlCommand(pmks_comtrans, loConnection)
            Dim loReader As SqlDataReader = loCommand.ExecuteReader()
            loReader.Close()

            Dim pmks_comInsert As String = " INSERT INTO processmessages " + "(stretch) VALUES (@toMessage) "
            loCommand = New SqlCommand(pmks_comInsert, loConnection)
            ' The stored text carries the separator prefix, while the console gets the bare
            ' message.
            Dim Pmksstretch As String = lck_resource + toMessage
            loCommand.Parameters.AddWithValue("@toMessage", Pmksstretch)
            loCommand.ExecuteNonQuery()


            Dim pmks_comupdate As String = "commit " + " bestbuy"
            loCommand = New SqlCommand(pmks_comupdate, loConnection)
            Dim mksreader As SqlDataReader = loCommand.ExecuteReader()
            mksreader.Close()

        End Using


        ' Reached only if every database command above succeeded. An exception there skips the
        ' console output.
        Console.WriteLine(toMessage)
    End Sub

End Class
