' Stand-ins for CYMENEX.GoliathNet.MKSObjectFactory (creates framework objects by type name),
' CYMENEX.GoliathNet.Reflection.Einstellungen.__globaloptions_interface with the global options
' behind it (CYMENEX.GoliathNet.Einstellungen.GlobalOptions), and
' CYMENEX.GoliathNet.BusinessFunctions.BusinessFunctionsLibrary.mmks_getmwst (the default VAT rate).
Imports System.Data.SqlClient
Imports System.Globalization
Imports CYMENEX.GoliathNet.Managers.CYMENEXConfigurationManager

Namespace CYMENEX.GoliathNet

    Public Class MKSObjectFactory
        ''' <summary>Creates an object of this library by its type name; names under the old
        ''' MKS.GoliathNet namespace resolve to their CYMENEX.GoliathNet twins. The dll is not used.</summary>
        Public Shared Function mmks_createObject(dll As String, typeName As String) As Object
            Dim asm = GetType(MKSObjectFactory).Assembly
            Dim type = If(asm.GetType(typeName), asm.GetType(System.Text.RegularExpressions.Regex.Replace(typeName, "^MKS\.", "CYMENEX.")))
            If type Is Nothing Then Throw New TypeLoadException("Unknown type " & typeName & " (" & dll & ")")
            Return Activator.CreateInstance(type)
        End Function
    End Class

End Namespace

Namespace CYMENEX.GoliathNet.Reflection.Einstellungen

    Public Interface __globaloptions_interface
        ''' <summary>The number of decimals for prices.</summary>
        Function __mmks_getDefaultRounding() As Integer
    End Interface

End Namespace

Namespace CYMENEX.GoliathNet.Einstellungen

    Public Class GlobalOptions
        Implements Reflection.Einstellungen.__globaloptions_interface

        ''' <summary>The DefaultRounding setting of CYMENEX.Config; 2 when missing.</summary>
        Public Function __mmks_getDefaultRounding() As Integer Implements Reflection.Einstellungen.__globaloptions_interface.__mmks_getDefaultRounding
            Dim result As Integer
            If Integer.TryParse(CYMENEXConfigurationManager.mmks_GetSettingValue("DefaultRounding"), NumberStyles.Integer, CultureInfo.InvariantCulture, result) Then Return result
            Return 2
        End Function
    End Class

End Namespace

Namespace CYMENEX.GoliathNet.BusinessFunctions

    Public Module BusinessFunctionsLibrary
        ''' <summary>The default VAT rate: the pmks_artikelnr_mwst tag of the BUSINESSDEFAULTS settings
        ''' row in ERPSYSTEM.mkseinstellungen; 0 when the row or tag is missing.</summary>
        Public Function mmks_getmwst() As Decimal
            Dim xml As Object
            Using conn As New SqlConnection(CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString("ERPSYSTEM")),
                  cmd As New SqlCommand("SELECT einst_xml FROM mkseinstellungen WHERE einst_key = @key", conn)
                cmd.Parameters.AddWithValue("@key", "BUSINESSDEFAULTS")
                conn.Open()
                xml = cmd.ExecuteScalar()
            End Using
            If xml Is Nothing OrElse IsDBNull(xml) Then Return 0D
            Dim m = System.Text.RegularExpressions.Regex.Match(CStr(xml), "<pmks_artikelnr_mwst>\s*([^<]*?)\s*</pmks_artikelnr_mwst>")
            Dim rate As Decimal
            If m.Success AndAlso Decimal.TryParse(m.Groups(1).Value, NumberStyles.Number, CultureInfo.InvariantCulture, rate) Then Return rate
            Return 0D
        End Function
    End Module

End Namespace
