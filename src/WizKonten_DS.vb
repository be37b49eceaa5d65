''' <summary>
''' Typed DataSet of the accounts page: TableKonto holds the rows of _mwstupdt_konto_translate as
''' MwSt_KontenWizard selects them (pk_id read as id) plus new_new, which tells whether the new
''' account exists in the chart of accounts.
''' </summary>
Public Class WizKonten_DS
    Inherits DataSet

    ''' <summary>
    ''' Created once in New and added to Tables, so this property and Tables("TableKonto") refer to
    ''' the same table for the whole life of the set.
    ''' </summary>
    Public ReadOnly Property TableKonto As TableKontoDataTable

    Public Sub New()
        TableKonto = New TableKontoDataTable()
        Me.Tables.Add(TableKonto)
    End Sub

    Public Class TableKontoDataTable
        Inherits TypedTableBase(Of TableKontoRow)

        Public Sub New()
            Me.TableName = "TableKonto"
            ' DataAdapter.Fill matches result columns to these by name, so id is only filled when
            ' the query returns a column named id. No column has a default value, so a row added
            ' by code holds DBNull until set, which the row properties read as 0, "" or False.
            For Each loColumn In {New DataColumn("id", GetType(Integer)), New DataColumn("pk_id", GetType(Integer)),
                                  New DataColumn("kennung", GetType(String)), New DataColumn("mwstproz", GetType(Decimal)),
                                  New DataColumn("fk_allg_mwstkey_id", GetType(Integer)), New DataColumn("konto_automatik", GetType(Boolean)),
                                  New DataColumn("datasource", GetType(String)), New DataColumn("old_konto", GetType(String)),
                                  New DataColumn("old_kontotext", GetType(String)), New DataColumn("new_konto", GetType(String)),
                                  New DataColumn("new_kontotext", GetType(String)), New DataColumn("new_konto_automatik", GetType(Boolean)),
                                  New DataColumn("new_mwstproz", GetType(Decimal)), New DataColumn("new_new", GetType(Boolean))}
                Me.Columns.Add(loColumn)
            Next
        End Sub

        ''' <summary>
        ''' Makes NewRow and DataAdapter.Fill build TableKontoRow objects, so every row of this
        ''' table can be cast to TableKontoRow and its typed properties used.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New TableKontoRow(builder)
        End Function

        ''' <summary>
        ''' Must name the same type that NewRowFromBuilder creates, since the table uses it as the
        ''' row type of its typed rows.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(TableKontoRow)
        End Function
    End Class

    ''' <summary>
    ''' A DBNull reads as "", False or 0.
    ''' </summary>
    Public Class TableKontoRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' T is inferred from toDefault, so the default fixes the result type: 0 gives Integer and
        ''' 0D gives Decimal, and it has to match the column's type. For example, a new_konto
        ''' holding DBNull returns "".
        ''' </summary>
        Private Function _mmks_get(Of T)(tcColumn As String, toDefault As T) As T
            Return If(IsDBNull(Me(tcColumn)), toDefault, CType(Me(tcColumn), T))
        End Function

        Public ReadOnly Property id As Integer
            Get
                Return _mmks_get("id", 0)
            End Get
        End Property

        Public ReadOnly Property old_konto As String
            Get
                Return _mmks_get("old_konto", "")
            End Get
        End Property

        ''' <summary>
        ''' The setters write straight into the row, so a change to an Unchanged row marks it
        ''' Modified and raises the table's column change events.
        ''' </summary>
        Public Property new_konto As String
            Get
                Return _mmks_get("new_konto", "")
            End Get
            Set(value As String)
                Me("new_konto") = value
            End Set
        End Property

        Public Property new_kontotext As String
            Get
                Return _mmks_get("new_kontotext", "")
            End Get
            Set(value As String)
                Me("new_kontotext") = value
            End Set
        End Property

        Public Property new_konto_automatik As Boolean
            Get
                Return _mmks_get("new_konto_automatik", False)
            End Get
            Set(value As Boolean)
                Me("new_konto_automatik") = value
            End Set
        End Property

        ''' <summary>
        ''' A DBNull and a stored 0 both read as 0D, so a caller cannot tell a rate that was never
        ''' set from a rate of zero.
        ''' </summary>
        Public Property new_mwstproz As Decimal
            Get
                Return _mmks_get("new_mwstproz", 0D)
            End Get
            Set(value As Decimal)
                Me("new_mwstproz") = value
            End Set
        End Property

        ''' <summary>
        ''' False covers both an account found missing and a row never checked, since DBNull also
        ''' reads as False.
        ''' </summary>
        Public Property new_new As Boolean
            Get
                Return _mmks_get("new_new", False)
            End Get
            Set(value As Boolean)
                Me("new_new") = value
            End Set
        End Property
    End Class

End Class
