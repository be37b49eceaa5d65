' Stand-in for the licence manager of the CYMENEX.GoliathNet application kernel. The real one reads
' a licence that can't be had here, so this one always refuses: no licence is loaded and its date
' counts as expired. No key, setting, date or file makes it pass.
Namespace CYMENEX.GoliathNet.CYMENEXApplicationKernel

    Public NotInheritable Class CYMENEXLicensceManager

        Public Shared ReadOnly Property IsLIcenseLoaded As Boolean
            Get
                Return False
            End Get
        End Property

        Public Shared Function mmks_isLicenseDateExpired(tlShowMessage As Boolean) As Boolean
            Return True
        End Function

    End Class

End Namespace
