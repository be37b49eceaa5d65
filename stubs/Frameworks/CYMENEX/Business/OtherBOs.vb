' Stand-ins for the business objects of CYMENEX.GoliathNet.BusinessObjects.ErpBestbuy
' (bbay_manufacturerBO, table bbay_manufacturer in ERPDATA) and .ErpSystem (netmemoryBO, table
' netmemory in ERPSYSTEM).
Imports CYMENEX.GoliathNet.Business

Namespace CYMENEX.GoliathNet.BusinessObjects.ErpBestbuy

    Public Class bbay_manufacturerBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("bbay_manufacturer", "pk_id")
        End Sub
        Public ReadOnly Property pk_id As Integer
            Get
                Return Fld(Of Integer)("pk_id")
            End Get
        End Property
        Public Property manufacturer_mwst As Decimal
            Get
                Return Fld(Of Decimal)("manufacturer_mwst")
            End Get
            Set(value As Decimal)
                Me("manufacturer_mwst") = value
            End Set
        End Property
    End Class

End Namespace

Namespace CYMENEX.GoliathNet.BusinessObjects.ErpSystem

    Public Class netmemoryBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("netmemory", "pk_id", "ERPSYSTEM")
        End Sub
    End Class

End Namespace
