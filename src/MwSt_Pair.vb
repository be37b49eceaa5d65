''' <summary>
''' Links an old tax item to the item that replaces it. The private constructor forces creation
''' through mmks_Create.
''' </summary>
Public Class MwSt_Pair

    Public pmks_old_mwst As MwSt_Item
    Public pmks_new_mwst As MwSt_Item

    Private Sub New()
        ' leave it empty
    End Sub

    Public Shared Function mmks_Create(toOldItem As MwSt_Item, toNewItem As MwSt_Item)
        Return New MwSt_Pair() With {.pmks_old_mwst = toOldItem, .pmks_new_mwst = toNewItem}
    End Function

End Class
