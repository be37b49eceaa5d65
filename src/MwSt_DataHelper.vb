' Checks whether a base table with the given name exists in the database behind the "ERPDATA"
' connection string, returning False on any failure.
Imports System.Data.SqlClient
Imports CYMENEX.GoliathNet.Managers.CYMENEXConfigurationManager

Public Class MwSt_DataHelper
    Public Shared Function mmks_isTable_exists(ByVal tcTablename As String) As Boolean
        Dim liRes As Boolean = False
        Using myConnection As New SqlClient.SqlConnection(CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString("ERPDATA"))
            ' The query always yields a single bit value, so ExecuteScalar converts straight to
            ' Boolean; views don't count, and a match in any schema does.
            Dim lcSql As String = "
                IF EXISTS (SELECT 1 
                FROM INFORMATION_SCHEMA.TABLES 
                WHERE 
                    TABLE_TYPE='BASE TABLE' 
                    AND TABLE_NAME=@tcTablename) 
                 SELECT CAST(1 AS bit) AS res ELSE SELECT CAST(0 AS bit) AS res"

            Using myCommand As New SqlClient.SqlCommand
                myCommand.CommandText = lcSql
                myCommand.Connection = myConnection
                ' Nothing is sent as an empty string, so the parameter always carries a value.
                myCommand.Parameters.AddWithValue("@tcTablename", If(tcTablename, String.Empty))
                Try
                    myConnection.Open()
                    liRes = CType(myCommand.ExecuteScalar(), Boolean)
                Catch ex As Exception
                    ' Any error, including a failed open, is reported as a missing table rather
                    ' than rethrown.
                    liRes = False
                Finally
                    If myConnection.State = ConnectionState.Open Then
                        myConnection.Close()
                    End If
                End Try
            End Using
        End Using
        Return liRes
    End Function
End Class
