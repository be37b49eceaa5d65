' Stand-in for the configuration manager of the CYMENEX.GoliathNet framework. It reads the settings
' file CYMENEX.Config next to the program: connection strings by database name, the ERP data folder,
' the users of the sign-in stand-in and the hidden-authorization switch.
Imports System.IO
Imports System.Xml.Linq

Namespace CYMENEX.GoliathNet.Managers.CYMENEXConfigurationManager

    Public Enum ConfigurationKeys
        ERPDATA
        KillApplicationFile
    End Enum

    Public NotInheritable Class CYMENEXConfigurationManager

        ''' <summary>The user signed in by the sign-in stand-in; Nothing before a sign-in.</summary>
        Friend Shared pmks_signed_in_user As String

        ''' <summary>Read on every call, so a changed file counts at once.</summary>
        Friend Shared Function mmks_LoadConfig() As XElement
            Return XElement.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CYMENEX.Config"))
        End Function

        Friend Shared Function mmks_GetSettingValue(tcName As String) As String
            Dim loElement As XElement = mmks_LoadConfig().Element(tcName)
            Return If(loElement Is Nothing, Nothing, loElement.Value)
        End Function

        Public Shared Function mmks_GetAndReplaceConnectionString(tcDatabase As String) As String
            Dim loElement = mmks_LoadConfig().Elements("ConnectionString").FirstOrDefault(Function(x) String.Equals(x.@Database, tcDatabase, StringComparison.OrdinalIgnoreCase))
            If loElement Is Nothing Then Throw New InvalidOperationException("CYMENEX.Config has no connection string for " & tcDatabase)
            Return loElement.Value
        End Function

        ''' <summary>Both keys name the ERP data folder (relative paths count from the settings file).</summary>
        Public Shared Function mmks_GetConfigValueInit(toKey As ConfigurationKeys, tnIndex As Integer) As String
            Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, mmks_GetSettingValue("ErpDataFolder")))
        End Function

        Public Shared Function mmks_IsHiddenAuthorizationEnabled() As Boolean
            Return Boolean.Parse(mmks_GetSettingValue("HiddenAuthorization"))
        End Function

        Public Shared Function mmks_getCurrentUserName() As String
            Dim lcUser As String = If(pmks_signed_in_user, Environment.UserName)
            Return If(lcUser.Length > 20, lcUser.Substring(0, 20), lcUser)
        End Function

    End Class

End Namespace

Namespace CYMENEX.GoliathNet

    Public NotInheritable Class CYMENEXApplication

        ''' <summary>0 gives the ERPDATA connection string, any other index the ERPSYSTEM one.</summary>
        Public Shared Function mmks_get_valueFromConfig(tnIndex As Integer) As String
            Return Managers.CYMENEXConfigurationManager.CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString(If(tnIndex = 0, "ERPDATA", "ERPSYSTEM"))
        End Function

    End Class

End Namespace
