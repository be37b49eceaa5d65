' Stand-in for the enums of CYMENEX.GoliathNet.Managers.MKSTypes (the ERP's own codes, as stored
' in its tables: vorgangstyp, pos_art, kopf_typ, pos_typ).
Namespace CYMENEX.GoliathNet.Managers.MKSTypes

    Public Enum KontierungVorgangsTyp
        taRest = 9
    End Enum

    Public Enum ArtikelPositionsArt
        taAllgemeines = 1
    End Enum

    Public Enum TransactioTyp
        taEingangsrechnung_ER = 8
    End Enum

    Public Enum FakturaTypes
        kp3 = 3
        kp4 = 4
        kp5 = 5
        kp11 = 11
        re_Rechnung = 3
        gs_Gutschrift = 4
    End Enum

End Namespace
