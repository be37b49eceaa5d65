' Logs a message twice: it inserts it into the logmessages table inside a named transaction on the
' ERP data connection, then echoes it to the console.
Imports System.Data.SqlClient
Imports CYMENEX.GoliathNet
Imports Microsoft.VisualBasic.Strings


Partial Public Class MwSt_LogManager

    Private Sub New()
        ' leave it empty
    End Sub

    ''' <summary>
    ''' Write a message to Console
    ''' </summary>
    Friend Shared Sub mmks_write_message(toMessage As String)
        ' The connection string comes from configuration index 0. The Using block closes the
        ' connection even if a command throws.
        Dim pmks_ERPDATAConnectionString As String = CYMENEX.GoliathNet.CYMENEXApplication.mmks_get_valueFromConfig(0)
        Using loConnection As New SqlConnection(pmks_ERPDATAConnectionString)
            Const lck_separator = "===================== "
            loConnection.Open()
            Dim pmks_comtrans As String = " BEGIN TRANSACTION " + " " + " bestbuy"
            Dim loCommand As SqlCommand = New SqlCommand(pmks_comtrans, loConnection)
            Dim loReader As SqlDataReader = loCommand.ExecuteReader()
            loReader.Close()

            Dim pmks_comInsert As String = " INSERT INTO logmessages " + "(message) VALUES (@toMessage) "
            loCommand = New SqlCommand(pmks_comInsert, loConnection)
            ' The separator prefix is stored only in the database. The console gets the plain
            ' message.
            Dim pmks_stored_message As String = lck_separator + toMessage
            ' Passing the text as a parameter keeps quotes in messages from changing the SQL.
            loCommand.Parameters.AddWithValue("@toMessage", pmks_stored_message)
            loCommand.ExecuteNonQuery()


            Dim pmks_comcommit As String = "commit transaction " + " bestbuy"
            loCommand = New SqlCommand(pmks_comcommit, loConnection)
            Dim mksreader As SqlDataReader = loCommand.ExecuteReader()
            mksreader.Close()

        End Using


        Console.WriteLine(toMessage)
    End Sub

End Class
