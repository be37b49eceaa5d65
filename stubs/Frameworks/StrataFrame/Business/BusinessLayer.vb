' Stand-in for MicroFour.StrataFrame.Business.BusinessLayer and SaveUndoResult (StrataFrame's
' business layer): a table's rows loaded through SqlClient, a current row, and a Save that writes
' added, changed and deleted rows back with parameterized SQL.
Imports System.Data.SqlClient

Namespace MicroFour.StrataFrame.Business

    Public Enum SaveUndoResult
        Saved = 0
        Failed = 1
    End Enum

    Public Class BusinessLayer
        Implements IDisposable

        Private ReadOnly _table As String, _pk As String, _catalog As String
        Private _data As New System.Data.DataTable
        Private _index As Integer = -1

        Protected Sub New(tableName As String, primaryKeyField As String, catalog As String)
            _table = tableName : _pk = primaryKeyField : _catalog = catalog
        End Sub

        Public ReadOnly Property TableName As String
            Get
                Return _table
            End Get
        End Property

        Public ReadOnly Property PrimaryKeyField As String
            Get
                Return _pk
            End Get
        End Property

        ''' <summary>The database (Initial Catalog) the table lives in: ERPDATA or ERPSYSTEM.</summary>
        Public ReadOnly Property DatabaseName As String
            Get
                Return _catalog
            End Get
        End Property

        Public ReadOnly Property CurrentDataTable As System.Data.DataTable
            Get
                Return _data
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _data.Rows.Count
            End Get
        End Property

        Public ReadOnly Property CurrentRow As System.Data.DataRow
            Get
                If _index >= 0 AndAlso _index < _data.Rows.Count Then Return _data.Rows(_index)
                Return Nothing
            End Get
        End Property

        ''' <summary>A field of the current row; DBNull reads as Nothing.</summary>
        Default Public Property Item(fieldName As String) As Object
            Get
                Dim row = CurrentRow
                If row Is Nothing OrElse row.IsNull(fieldName) Then Return Nothing
                Return row.Item(fieldName)
            End Get
            Set(value As Object)
                CurrentRow.Item(fieldName) = If(value, DBNull.Value)
            End Set
        End Property

        Public Function MoveFirst() As Boolean
            If _data.Rows.Count = 0 Then Return False
            _index = 0
            Return True
        End Function

        Public Function MoveNext() As Boolean
            If _index + 1 >= _data.Rows.Count Then Return False
            _index += 1
            Return True
        End Function

        Friend Function OpenConnection() As SqlConnection
            Dim conn As New SqlConnection(CYMENEX.GoliathNet.Managers.CYMENEXConfigurationManager.CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString(_catalog))
            conn.Open()
            Return conn
        End Function

        ''' <summary>Runs the query on this table's database and returns its rows.</summary>
        Friend Function LoadTable(cmd As SqlCommand) As System.Data.DataTable
            Using conn = OpenConnection()
                cmd.Connection = conn
                Dim table As New System.Data.DataTable(_table)
                Using adapter As New SqlDataAdapter(cmd)
                    adapter.Fill(table)
                End Using
                cmd.Connection = Nothing
                Return table
            End Using
        End Function

        ''' <summary>Loads the query's rows into the business object; the first becomes current.</summary>
        Public Sub FillDataTable(cmd As SqlCommand)
            Dim table = LoadTable(cmd)
            _data.Dispose()
            _data = table
            _index = If(table.Rows.Count > 0, 0, -1)
        End Sub

        Friend Sub FillWhere(column As String, value As Object, Optional orderBy As String = Nothing)
            Using cmd As New SqlCommand(String.Format("SELECT * FROM {0}{1} ORDER BY [{2}]", _table,
                                                      If(column Is Nothing, "", " WHERE [" & column & "] = @value"), If(orderBy, _pk)))
                If column IsNot Nothing Then cmd.Parameters.AddWithValue("@value", If(value, DBNull.Value))
                FillDataTable(cmd)
            End Using
        End Sub

        Public Overridable Sub FillByPrimaryKey(pk As Object)
            FillWhere(_pk, pk)
        End Sub

        Public Sub DeleteByPrimaryKey(pk As Object)
            Using conn = OpenConnection(), cmd As New SqlCommand(String.Format("DELETE FROM {0} WHERE [{1}] = @pk", _table, _pk), conn)
                cmd.Parameters.AddWithValue("@pk", If(pk, DBNull.Value))
                cmd.ExecuteNonQuery()
            End Using
            For Each row In _data.Select().Where(Function(r) String.Equals(r.Item(_pk).ToString(), pk.ToString())).ToList()
                _data.Rows.Remove(row)
            Next
            If _index >= _data.Rows.Count Then _index = _data.Rows.Count - 1
        End Sub

        ''' <summary>Adds an empty row (DBNull fields: Save leaves them to the table's column defaults
        ''' and reads them back); it becomes the current row.</summary>
        Public Sub Add()
            If _data.Columns.Count = 0 Then
                Using cmd As New SqlCommand(String.Format("SELECT * FROM {0} WHERE 1 = 0", _table))
                    FillDataTable(cmd)
                End Using
            End If
            _data.Rows.Add(_data.NewRow())
            _index = _data.Rows.Count - 1
        End Sub

        ''' <summary>Inserts added rows (the new identity is read back into the key, then the row is
        ''' reloaded so the column defaults show), updates changed columns of modified rows by key and
        ''' deletes deleted rows.</summary>
        Public Function Save() As SaveUndoResult
            Try
                Using conn = OpenConnection()
                    For Each row As System.Data.DataRow In _data.Rows.Cast(Of System.Data.DataRow).ToList()
                        Select Case row.RowState
                            Case System.Data.DataRowState.Added : InsertRow(conn, row)
                            Case System.Data.DataRowState.Modified : UpdateRow(conn, row)
                            Case System.Data.DataRowState.Deleted
                                Using cmd As New SqlCommand(String.Format("DELETE FROM {0} WHERE [{1}] = @pk", _table, _pk), conn)
                                    cmd.Parameters.AddWithValue("@pk", row.Item(_pk, System.Data.DataRowVersion.Original))
                                    cmd.ExecuteNonQuery()
                                End Using
                        End Select
                    Next
                End Using
                _data.AcceptChanges()
                If _index >= _data.Rows.Count Then _index = _data.Rows.Count - 1
                Return SaveUndoResult.Saved
            Catch ex As Exception
                Diagnostics.Trace.WriteLine("Save " & _table & ": " & ex.Message)
                Return SaveUndoResult.Failed
            End Try
        End Function

        Private Sub InsertRow(conn As SqlConnection, row As System.Data.DataRow)
            Dim cols = _data.Columns.Cast(Of System.Data.DataColumn).Where(Function(c) Not row.IsNull(c)).ToList()
            Using cmd As New SqlCommand("", conn)
                For i = 0 To cols.Count - 1
                    cmd.Parameters.AddWithValue("@p" & i, row.Item(cols(i)))
                Next
                cmd.CommandText = String.Format("INSERT INTO {0} ({1}) VALUES ({2}); SELECT SCOPE_IDENTITY()", _table,
                                                String.Join(", ", cols.Select(Function(c) "[" & c.ColumnName & "]")),
                                                String.Join(", ", cols.Select(Function(c, i) "@p" & i)))
                Dim id = cmd.ExecuteScalar()
                If id IsNot Nothing AndAlso Not IsDBNull(id) AndAlso _data.Columns.Contains(_pk) Then row.Item(_pk) = id
            End Using
            If Not _data.Columns.Contains(_pk) OrElse row.IsNull(_pk) Then Return
            Using cmd As New SqlCommand(String.Format("SELECT * FROM {0} WHERE [{1}] = @pk", _table, _pk), conn)
                cmd.Parameters.AddWithValue("@pk", row.Item(_pk))
                Dim fresh As New System.Data.DataTable
                Using adapter As New SqlDataAdapter(cmd)
                    adapter.Fill(fresh)
                End Using
                If fresh.Rows.Count = 1 Then
                    For Each col As System.Data.DataColumn In _data.Columns
                        If row.IsNull(col) AndAlso fresh.Columns.Contains(col.ColumnName) Then row.Item(col) = fresh.Rows(0).Item(col.ColumnName)
                    Next
                End If
            End Using
        End Sub

        Private Sub UpdateRow(conn As SqlConnection, row As System.Data.DataRow)
            Dim cols = _data.Columns.Cast(Of System.Data.DataColumn).Where(
                Function(c) Not Object.Equals(row.Item(c, System.Data.DataRowVersion.Original), row.Item(c, System.Data.DataRowVersion.Current))).ToList()
            If cols.Count = 0 Then Return
            Using cmd As New SqlCommand("", conn)
                For i = 0 To cols.Count - 1
                    cmd.Parameters.AddWithValue("@p" & i, row.Item(cols(i)))
                Next
                cmd.Parameters.AddWithValue("@pk", row.Item(_pk, System.Data.DataRowVersion.Original))
                cmd.CommandText = String.Format("UPDATE {0} SET {1} WHERE [{2}] = @pk", _table,
                                                String.Join(", ", cols.Select(Function(c, i) "[" & c.ColumnName & "] = @p" & i)), _pk)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            _data.Dispose()
        End Sub
    End Class

End Namespace
