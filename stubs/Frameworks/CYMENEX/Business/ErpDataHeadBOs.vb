' Stand-ins for the business objects of CYMENEX.GoliathNet.BusinessObjects.ErpData that are heads
' with positions (orders, projects, service orders, goods receipts) and their positions. A head's
' FillByPrimaryKey loads its children; mmks_calculate sets the head total from the loaded positions:
' round(sum menge*preis*(1+mwst/100) + sum betrag_net*(1+mwst/100) + versand*(1+mwst_proz_versand/100), 2).
Imports CYMENEX.GoliathNet.Business
Imports MicroFour.StrataFrame.Business

Namespace CYMENEX.GoliathNet.BusinessObjects.ErpData

    Public Class bestell_kopfBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("bestell_kopf", "pk_bestnr")
        End Sub
        Public ReadOnly Property pmks_bestell_posBO As bestell_posBO = mmks_child(Of bestell_posBO)("fk_bestnr")
        Public Sub mmks_calculate()
            rech_betrag = mmks_headtotal(pmks_bestell_posBO)
        End Sub
        Public Function mmks_save() As SaveUndoResult
            Return mmks_saveall()
        End Function
        Public ReadOnly Property pk_bestnr As Integer
            Get
                Return Fld(Of Integer)("pk_bestnr")
            End Get
        End Property
        Public Property rech_betrag As Decimal
            Get
                Return Fld(Of Decimal)("rech_betrag")
            End Get
            Set(value As Decimal)
                Me("rech_betrag") = value
            End Set
        End Property
        Public Property mwst_proz_versand As Decimal
            Get
                Return Fld(Of Decimal)("mwst_proz_versand")
            End Get
            Set(value As Decimal)
                Me("mwst_proz_versand") = value
            End Set
        End Property
    End Class

    Public Class bestell_posBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("bestell_pos", "pk_id")
        End Sub
        Public ReadOnly Property pk_id As Integer
            Get
                Return Fld(Of Integer)("pk_id")
            End Get
        End Property
        Public Property mwst As Decimal
            Get
                Return Fld(Of Decimal)("mwst")
            End Get
            Set(value As Decimal)
                Me("mwst") = value
            End Set
        End Property
        Public ReadOnly Property erledigt As Boolean
            Get
                Return Fld(Of Boolean)("erledigt")
            End Get
        End Property
    End Class

    Public Class projekte_kopfBo
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("projekte_kopf", "pk_kopf_id")
        End Sub
        Public ReadOnly Property pmks_projekte_positionBO As projekte_positionBo = mmks_child(Of projekte_positionBo)("fk_kopf_id")
        Public ReadOnly Property pmks_projekte_position_abschlagBO As projekte_position_abschlagBO = mmks_child(Of projekte_position_abschlagBO)("fk_kopf_id")
        Public ReadOnly Property pmks_projekte_avBO As projekte_avBO = mmks_child(Of projekte_avBO)("pk_proj", "fk_proj")
        Public Sub mmks_calculate()
            rechnungsbetrag = mmks_headtotal(pmks_projekte_positionBO, pmks_projekte_position_abschlagBO)
        End Sub
        ''' <summary>The head of a project position: the one it was loaded for, or else (kept in
        ''' cache) the head with key fk_kopf_id of its current row.</summary>
        Friend Shared Function mmks_headOf(child As MKSBaseBusinessObject, ByRef cache As projekte_kopfBo) As projekte_kopfBo
            If child.mmks_owner IsNot Nothing Then Return DirectCast(child.mmks_owner, projekte_kopfBo)
            Dim fk = child.Fld(Of Integer)("fk_kopf_id")
            If cache Is Nothing OrElse cache.pk_kopf_id <> fk Then
                If cache IsNot Nothing Then cache.Dispose()
                cache = New projekte_kopfBo()
                cache.FillByPrimaryKey(fk)
            End If
            Return cache
        End Function
        Public ReadOnly Property pk_kopf_id As Integer
            Get
                Return Fld(Of Integer)("pk_kopf_id")
            End Get
        End Property
        Public Property rechnungsbetrag As Decimal
            Get
                Return Fld(Of Decimal)("rechnungsbetrag")
            End Get
            Set(value As Decimal)
                Me("rechnungsbetrag") = value
            End Set
        End Property
        Public Property mwst_proz_versand As Decimal
            Get
                Return Fld(Of Decimal)("mwst_proz_versand")
            End Get
            Set(value As Decimal)
                Me("mwst_proz_versand") = value
            End Set
        End Property
        Public ReadOnly Property is_printed As Boolean
            Get
                Return Fld(Of Boolean)("is_printed")
            End Get
        End Property
    End Class

    Public Class projekte_avBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("projekte_av", "pk_proj")
        End Sub
        Public Property pmks_allow_checkmwst_onsave As Boolean = True
        Public Property pmks_allow_fix_data_onsave As Boolean = True
        Public Property pmks_prevent_generate_stueckliste_onsave As Boolean
        ''' <summary>Recalculates and stores the project head this order belongs to, with its positions,
        ''' partial-invoice positions and this row; alone, just this row.</summary>
        Public Function mmks_Save() As SaveUndoResult
            If mmks_owner IsNot Nothing Then
                DirectCast(mmks_owner, projekte_kopfBo).mmks_calculate()
                Return mmks_owner.mmks_saveall()
            End If
            Return Save()
        End Function
    End Class

    Public Class projekte_positionBo
        Inherits MKSBaseBusinessObject
        Private _head As projekte_kopfBo
        Public Sub New()
            MyBase.New("projekte_position", "pk_id")
        End Sub
        Public Property pmks_suspend_AfterSave As Boolean
        Public ReadOnly Property pmks_projekte_kopfBO As projekte_kopfBo
            Get
                Return projekte_kopfBo.mmks_headOf(Me, _head)
            End Get
        End Property
        Public ReadOnly Property pk_id As Integer
            Get
                Return Fld(Of Integer)("pk_id")
            End Get
        End Property
        Public Property mwst As Decimal
            Get
                Return Fld(Of Decimal)("mwst")
            End Get
            Set(value As Decimal)
                Me("mwst") = value
            End Set
        End Property
        Public ReadOnly Property pos_typ As Integer
            Get
                Return Fld(Of Integer)("pos_typ")
            End Get
        End Property
        Public ReadOnly Property rec_id As String
            Get
                Return Fld(Of String)("rec_id")
            End Get
        End Property
        Public Overrides Sub Dispose()
            If _head IsNot Nothing Then _head.Dispose()
            MyBase.Dispose()
        End Sub
    End Class

    Public Class projekte_position_abschlagBO
        Inherits MKSBaseBusinessObject
        Private _head As projekte_kopfBo
        Public Sub New()
            MyBase.New("projekte_position_abschlag", "pk_id")
        End Sub
        Public ReadOnly Property pmks_projekte_kopfBO As projekte_kopfBo
            Get
                Return projekte_kopfBo.mmks_headOf(Me, _head)
            End Get
        End Property
        ''' <summary>Recomputes that position's betrag_brut and its head's rechnungsbetrag.</summary>
        Public Sub mmks_calculate(pk_id As Integer)
            For Each row As System.Data.DataRow In CurrentDataTable.Select()
                If Convert.ToInt32(row.Item("pk_id")) = pk_id Then
                    row.Item("betrag_brut") = Math.Round(Dec(row, "betrag_net") * (1D + Dec(row, "mwst") / 100D), 2, MidpointRounding.AwayFromZero)
                End If
            Next
            If Count > 0 Then pmks_projekte_kopfBO.mmks_calculate()
        End Sub
        Public ReadOnly Property pk_id As Integer
            Get
                Return Fld(Of Integer)("pk_id")
            End Get
        End Property
        Public Property mwst As Decimal
            Get
                Return Fld(Of Decimal)("mwst")
            End Get
            Set(value As Decimal)
                Me("mwst") = value
            End Set
        End Property
        Public ReadOnly Property pos_typ As Integer
            Get
                Return Fld(Of Integer)("pos_typ")
            End Get
        End Property
        Public Overrides Sub Dispose()
            If _head IsNot Nothing Then _head.Dispose()
            MyBase.Dispose()
        End Sub
    End Class

    Public Class techniker_kopfBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("techniker_kopf", "pk_kopf_id")
        End Sub
        Public ReadOnly Property pmks_techniker_posBO As techniker_posBO = mmks_child(Of techniker_posBO)("fk_techniker_kopf_id")
        Public Sub mmks_calculate()
            rechnungsbetrag = mmks_headtotal(pmks_techniker_posBO)
        End Sub
        Public Function mmks_save() As SaveUndoResult
            Return mmks_saveall()
        End Function
        Public ReadOnly Property pk_kopf_id As Integer
            Get
                Return Fld(Of Integer)("pk_kopf_id")
            End Get
        End Property
        Public Property rechnungsbetrag As Decimal
            Get
                Return Fld(Of Decimal)("rechnungsbetrag")
            End Get
            Set(value As Decimal)
                Me("rechnungsbetrag") = value
            End Set
        End Property
    End Class

    Public Class techniker_posBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("techniker_pos", "pk_id")
        End Sub
        Public ReadOnly Property pk_id As Integer
            Get
                Return Fld(Of Integer)("pk_id")
            End Get
        End Property
        Public Property mwst As Decimal
            Get
                Return Fld(Of Decimal)("mwst")
            End Get
            Set(value As Decimal)
                Me("mwst") = value
            End Set
        End Property
    End Class

    Public Class wareneingangs_kopfBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("wareneingangs_kopf", "pk_wae_nr")
        End Sub
        Public ReadOnly Property pmks_wareneingangs_posBO As wareneingangs_posBO = mmks_child(Of wareneingangs_posBO)("fk_wae_nr")
        Public Sub mmks_calculate()
            rechnungsbetrag = mmks_headtotal(pmks_wareneingangs_posBO)
        End Sub
        Public Function mmks_save() As SaveUndoResult
            Return mmks_saveall()
        End Function
        Public ReadOnly Property pk_wae_nr As Integer
            Get
                Return Fld(Of Integer)("pk_wae_nr")
            End Get
        End Property
        Public Property rechnungsbetrag As Decimal
            Get
                Return Fld(Of Decimal)("rechnungsbetrag")
            End Get
            Set(value As Decimal)
                Me("rechnungsbetrag") = value
            End Set
        End Property
        Public Property mwst_proz_versand As Decimal
            Get
                Return Fld(Of Decimal)("mwst_proz_versand")
            End Get
            Set(value As Decimal)
                Me("mwst_proz_versand") = value
            End Set
        End Property
    End Class

    Public Class wareneingangs_posBO
        Inherits MKSBaseBusinessObject
        Public Sub New()
            MyBase.New("wareneingangs_pos", "pk_id")
        End Sub
        Public ReadOnly Property pk_id As Integer
            Get
                Return Fld(Of Integer)("pk_id")
            End Get
        End Property
        Public Property mwst As Decimal
            Get
                Return Fld(Of Decimal)("mwst")
            End Get
            Set(value As Decimal)
                Me("mwst") = value
            End Set
        End Property
        Public ReadOnly Property fk_kopf_op_detail_id As Integer
            Get
                Return Fld(Of Integer)("fk_kopf_op_detail_id")
            End Get
        End Property
    End Class

End Namespace
