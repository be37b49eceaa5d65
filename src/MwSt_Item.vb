''' <summary>
''' Holds one tax key: its id, its rate and the old/new pairs that reference it. Instances come only
''' from mmks_Create. For a positive id, the factory loads the standard flag and code from the key
''' table by primary key. For an id of zero or below, or when no row is found, both stay at their
''' defaults (False and Nothing).
''' </summary>
Public Class MwSt_Item

    Public pmks_id As Integer
    Public pmks_value As Decimal
    Public pmks_standard As Boolean
    Public pmks_kennung As String
    Public pmks_fibukey As String ' may be used in the future
    Public pmks_referenced_pairs As New List(Of MwSt_Pair)

    Private Sub New()
        ' leave it empty
    End Sub

    Public Shared Function mmks_Create(tnId As Integer, tnValue As Decimal) As MwSt_Item

        Dim loReturn As MwSt_Item = New MwSt_Item() With {.pmks_id = tnId, .pmks_value = tnValue}

        If tnId > 0 Then
            Using loBO As New CYMENEX.GoliathNet.BusinessObjects.ErpData.Allg_mwstkeyBO()
                loBO.FillByPrimaryKey(tnId)

                If loBO.Count > 0 Then
                    loReturn.pmks_standard = loBO.standard
                    loReturn.pmks_kennung = loBO.kennung
                End If

            End Using
        End If

        Return loReturn
    End Function

End Class
