' Stand-in for CYMENEX.GoliathNet.Business.MKSBaseBusinessObject (the ERP framework's base of all
' business objects): the StrataFrame business layer plus queries on the object's own database and
' the helpers its subclasses (stubs/Frameworks/CYMENEX/Business/*BOs.vb) share.
Imports System.Data.SqlClient
Imports MicroFour.StrataFrame.Business

Namespace CYMENEX.GoliathNet.Business

    Public Class MKSBaseBusinessObject
        Inherits BusinessLayer

        Public Sub New()
            MyBase.New("", "pk_id", "ERPDATA")
        End Sub

        Protected Sub New(tableName As String, primaryKeyField As String, Optional catalog As String = "ERPDATA")
            MyBase.New(tableName, primaryKeyField, catalog)
        End Sub

        Public Property pmks_allow_index_lucene As Boolean = True

        ''' <summary>The head this object was loaded for as a child (Nothing when loaded alone).</summary>
        Friend mmks_owner As MKSBaseBusinessObject
        Private ReadOnly _children As New List(Of Tuple(Of MKSBaseBusinessObject, String, String))

        ''' <summary>Registers a child whose column childColumn matches headColumn (default: the key)
        ''' of this head; FillByPrimaryKey loads it.</summary>
        Friend Function mmks_child(Of T As {MKSBaseBusinessObject, New})(childColumn As String, Optional headColumn As String = Nothing) As T
            Dim child As New T With {.mmks_owner = Me}
            _children.Add(Tuple.Create(CType(child, MKSBaseBusinessObject), childColumn, If(headColumn, PrimaryKeyField)))
            Return child
        End Function

        Public Overrides Sub FillByPrimaryKey(pk As Object)
            MyBase.FillByPrimaryKey(pk)
            For Each c In _children
                c.Item1.FillWhere(c.Item2, If(CurrentRow Is Nothing, DBNull.Value, CurrentRow.Item(c.Item3)))
            Next
        End Sub

        ''' <summary>Saves this object and then its children.</summary>
        Friend Function mmks_saveall() As SaveUndoResult
            Dim result = Save()
            For Each c In _children
                If c.Item1.Save() <> SaveUndoResult.Saved Then result = SaveUndoResult.Failed
            Next
            Return result
        End Function

        Public Overrides Sub Dispose()
            For Each c In _children
                c.Item1.Dispose()
            Next
            MyBase.Dispose()
        End Sub

        ''' <summary>The table name usable from any catalog, e.g. ERPDATA.dbo.artikel.</summary>
        Public Function mmks_getfullname() As String
            Return DatabaseName & ".dbo." & TableName
        End Function

        Public Function GetDataTable(sql As String) As System.Data.DataTable
            Using cmd As New SqlCommand(sql)
                Return GetDataTable(cmd)
            End Using
        End Function

        Public Function GetDataTable(cmd As SqlCommand) As System.Data.DataTable
            Return LoadTable(cmd)
        End Function

        Public Function mmks_executenonquery(sql As String) As Integer
            Using cmd As New SqlCommand(sql)
                Return mmks_executenonquery(cmd)
            End Using
        End Function

        Public Function mmks_executenonquery(cmd As SqlCommand) As Integer
            Using conn = OpenConnection()
                cmd.Connection = conn
                Try
                    Return cmd.ExecuteNonQuery()
                Finally
                    cmd.Connection = Nothing
                End Try
            End Using
        End Function

        Public Sub mmks_fillalldata()
            FillWhere(Nothing, Nothing)
        End Sub

        ''' <summary>A typed field of the current row: Nothing, 0 or False for DBNull or no row.</summary>
        Friend Function Fld(Of T)(column As String) As T
            Dim value = Me.Item(column)
            If value Is Nothing Then Return Nothing
            Return CType(Convert.ChangeType(value, GetType(T), Globalization.CultureInfo.InvariantCulture), T)
        End Function

        ''' <summary>The gross sum of the loaded rows: menge * preis for positions, betrag_net for
        ''' partial-invoice positions, each times (1 + mwst / 100).</summary>
        Friend Function mmks_grosssum() As Decimal
            Dim sum As Decimal = 0
            Dim cols = CurrentDataTable.Columns
            For Each row As System.Data.DataRow In CurrentDataTable.Select()
                Dim net As Decimal = If(cols.Contains("menge"), Dec(row, "menge") * Dec(row, "preis"), Dec(row, "betrag_net"))
                sum += net * (1D + Dec(row, "mwst") / 100D)
            Next
            Return sum
        End Function

        ''' <summary>The head total: its children's gross sums plus the gross shipping of the current
        ''' row, rounded to cents half away from zero.</summary>
        Friend Function mmks_headtotal(ParamArray children As MKSBaseBusinessObject()) As Decimal
            Dim sum = children.Sum(Function(c) c.mmks_grosssum())
            If CurrentDataTable.Columns.Contains("versand") Then
                sum += Dec(CurrentRow, "versand") * (1D + Dec(CurrentRow, "mwst_proz_versand") / 100D)
            End If
            Return Math.Round(sum, 2, MidpointRounding.AwayFromZero)
        End Function

        Friend Shared Function Dec(row As System.Data.DataRow, column As String) As Decimal
            If row Is Nothing OrElse Not row.Table.Columns.Contains(column) OrElse row.IsNull(column) Then Return 0D
            Return Convert.ToDecimal(row.Item(column), Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
