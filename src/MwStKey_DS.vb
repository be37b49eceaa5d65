Imports CYMENEX.GoliathNet.Managers.CYMENEXConfigurationManager

''' <summary>
''' Typed DataSet of the VAT key page: the keys of allg_mwstkey, with new_mwstproz for the new rate
''' that the user types. pmks_gruppe names the group the grid groups by (Debitoren/Kreditoren from
''' kennung); pmks_fibukey and pmks_steuersatz keep the key's values as loaded, next to the editable
''' fibukey that the new key takes.
''' </summary>
Public Class MwStKey_DS
    Inherits DataSet

    Public ReadOnly Property allg_mwstkey As allg_mwstkeyDataTable

    Public Sub New()
        allg_mwstkey = New allg_mwstkeyDataTable()
        Me.Tables.Add(allg_mwstkey)
    End Sub

    ''' <summary>
    ''' Replaces the rows with the VAT keys of the database. new_mwstproz starts at 0, so only the
    ''' rates the user types count as new.
    ''' </summary>
    Public Sub mmks_getData()
        Dim lcSql As String = "
            SELECT pk_id, kennung, fibukey, mwstproz, steuersatz, standard, fibuexportkey, aktiv,
                   erst_user, erst_dat, edit_user, edit_dat, fibukey AS pmks_fibukey, steuersatz AS pmks_steuersatz
            FROM allg_mwstkey
            ORDER BY kennung, mwstproz DESC"
        Using loAdapter As New SqlClient.SqlDataAdapter(lcSql, CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString("ERPDATA"))
            allg_mwstkey.Clear()
            loAdapter.Fill(allg_mwstkey)
        End Using
    End Sub

    Public Class allg_mwstkeyDataTable
        Inherits TypedTableBase(Of allg_mwstkeyRow)

        Public Sub New()
            Me.TableName = "allg_mwstkey"
            For Each loColumn In {New DataColumn("pk_id", GetType(Integer)), New DataColumn("kennung", GetType(String)),
                                  New DataColumn("fibukey", GetType(String)), New DataColumn("mwstproz", GetType(Decimal)),
                                  New DataColumn("new_mwstproz", GetType(Decimal)) With {.DefaultValue = 0D},
                                  New DataColumn("steuersatz", GetType(Integer)), New DataColumn("standard", GetType(Boolean)),
                                  New DataColumn("fibuexportkey", GetType(String)), New DataColumn("aktiv", GetType(Boolean)),
                                  New DataColumn("erst_user", GetType(String)), New DataColumn("erst_dat", GetType(DateTime)),
                                  New DataColumn("edit_user", GetType(String)), New DataColumn("edit_dat", GetType(DateTime)),
                                  New DataColumn("pmks_gruppe", GetType(String), "IIF(kennung = 'D', 'Debitoren', IIF(kennung = 'K', 'Kreditoren', kennung))"),
                                  New DataColumn("pmks_fibukey", GetType(String)), New DataColumn("pmks_steuersatz", GetType(Integer))}
                Me.Columns.Add(loColumn)
            Next
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New allg_mwstkeyRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(allg_mwstkeyRow)
        End Function
    End Class

    Public Class allg_mwstkeyRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public ReadOnly Property pk_id As Integer
            Get
                Return CInt(Me("pk_id"))
            End Get
        End Property

        Public ReadOnly Property mwstproz As Decimal
            Get
                Return CDec(Me("mwstproz"))
            End Get
        End Property

        Public ReadOnly Property new_mwstproz As Decimal
            Get
                Return If(IsDBNull(Me("new_mwstproz")), 0D, CDec(Me("new_mwstproz")))
            End Get
        End Property

        Public ReadOnly Property standard As Boolean
            Get
                Return Not IsDBNull(Me("standard")) AndAlso CBool(Me("standard"))
            End Get
        End Property

        Public ReadOnly Property fibukey As String
            Get
                Return If(IsDBNull(Me("fibukey")), Nothing, CStr(Me("fibukey")))
            End Get
        End Property
    End Class

End Class
