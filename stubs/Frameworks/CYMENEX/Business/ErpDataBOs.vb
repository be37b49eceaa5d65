' Stand-ins for the business objects of CYMENEX.GoliathNet.BusinessObjects.ErpData that keep no
' children (keys, accounts, articles, prices, contacts, contracts). Each is a table of ERPDATA with
' its key; the typed fields read and write the current row (Nothing, 0 or False for DBNull).
Imports CYMENEX.GoliathNet.Business
Imports CYMENEX.GoliathNet.Managers.MKSTypes

Namespace CYMENEX.GoliathNet.BusinessObjects.ErpData

    Public Class Allg_mwstkeyBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("allg_mwstkey", "pk_id")
        End Sub
        Public ReadOnly Property pk_id As Integer
            Get
                Return Fld(Of Integer)("pk_id")
            End Get
        End Property
        Public Property mwstproz As Decimal
            Get
                Return Fld(Of Decimal)("mwstproz")
            End Get
            Set(value As Decimal)
                Me("mwstproz") = value
            End Set
        End Property
        Public ReadOnly Property kennung As String
            Get
                Return Fld(Of String)("kennung")
            End Get
        End Property
        Public Property standard As Boolean
            Get
                Return Fld(Of Boolean)("standard")
            End Get
            Set(value As Boolean)
                Me("standard") = value
            End Set
        End Property
        Public Property aktiv As Boolean
            Get
                Return Fld(Of Boolean)("aktiv")
            End Get
            Set(value As Boolean)
                Me("aktiv") = value
            End Set
        End Property
        Public Property fibukey As String
            Get
                Return Fld(Of String)("fibukey")
            End Get
            Set(value As String)
                Me("fibukey") = value
            End Set
        End Property
    End Class

    Public Class Allg_kontenrahmenBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("allg_kontenrahmen", "pk_konto_id")
        End Sub
        ''' <summary>Loads the account with that number (0 or 1 row).</summary>
        Public Sub mmks_GetKonto(konto As String)
            FillWhere("konto", konto)
        End Sub
        ''' <summary>Adds a copy of the current row without its key; the copy becomes current.</summary>
        Public Sub mmks_copyrecord()
            Dim source = CurrentRow
            Add()
            For Each col As System.Data.DataColumn In CurrentDataTable.Columns
                If col.ColumnName <> PrimaryKeyField Then CurrentRow.Item(col) = source.Item(col)
            Next
        End Sub
        Public ReadOnly Property pk_konto_id As Integer
            Get
                Return Fld(Of Integer)("pk_konto_id")
            End Get
        End Property
        Public Property konto As String
            Get
                Return Fld(Of String)("konto")
            End Get
            Set(value As String)
                Me("konto") = value
            End Set
        End Property
        Public Property text As String
            Get
                Return Fld(Of String)("text")
            End Get
            Set(value As String)
                Me("text") = value
            End Set
        End Property
        Public Property automatik As Boolean
            Get
                Return Fld(Of Boolean)("automatik")
            End Get
            Set(value As Boolean)
                Me("automatik") = value
            End Set
        End Property
        Public Property mwstproz As Decimal
            Get
                Return Fld(Of Decimal)("mwstproz")
            End Get
            Set(value As Decimal)
                Me("mwstproz") = value
            End Set
        End Property
    End Class

    Public Class Allg_kontierungBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("allg_kontierung", "pk_id")
        End Sub
        ''' <summary>Loads the posting rules of that transaction type.</summary>
        Public Sub mmks_GetKontierungsRegel(vorgangstyp As KontierungVorgangsTyp)
            FillWhere("vorgangstyp", CInt(vorgangstyp))
        End Sub
    End Class

    Public Class Allg_warengruppen_fibuBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("allg_warengruppen_fibu", "pk_id")
        End Sub
    End Class

    Public Class Artikel_BO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("artikel", "pk_iartnr")
        End Sub
    End Class

    Public Class Artikel_kontenBo
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("artikel_konten", "pk_id")
        End Sub
    End Class

    Public Class Artikel_preiseBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("artikel_preise", "pk_id")
        End Sub
        Public ReadOnly Property pk_id As Integer
            Get
                Return Fld(Of Integer)("pk_id")
            End Get
        End Property
        Public ReadOnly Property fk_iartnr As Integer
            Get
                Return Fld(Of Integer)("fk_iartnr")
            End Get
        End Property
        Public ReadOnly Property preis_net As Decimal
            Get
                Return Fld(Of Decimal)("preis_net")
            End Get
        End Property
        Public ReadOnly Property preis_brut As Decimal
            Get
                Return Fld(Of Decimal)("preis_brut")
            End Get
        End Property
    End Class

    Public Class kontakte_knd_mwst_translateBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("kontakte_knd_mwst_translate", "pk_id")
        End Sub
    End Class

    Public Class Kontakte_Vt_MasterBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("kontakte_vt_master", "pk_id")
        End Sub
    End Class

    Public Class vertraege_posBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("vertraege_pos", "pk_id")
        End Sub
    End Class

    Public Class vertraegeCM_posBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("vertraegecm_pos", "pk_id")
        End Sub
    End Class

End Namespace
