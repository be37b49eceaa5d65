' Stand-in for StrataFrame's security layer: the signed-in user with its administrator flag (set by
' the sign-in stand-in CYMENEXBaseLoginForm), the login form type and the preferences loader.
Namespace MicroFour.StrataFrame.Security

    Public Class LoginForm
        Inherits Form
    End Class

    Public Class SecurityUser
        Public Sub New(tcName As String, tlIsAdministrator As Boolean)
            UserName = tcName
            IsAdministrator = tlIsAdministrator
        End Sub
        Public ReadOnly Property UserName As String
        Public ReadOnly Property IsAdministrator As Boolean
    End Class

    Public NotInheritable Class SecurityBasics
        ''' <summary>Nobody is signed in until the sign-in stand-in sets a user.</summary>
        Public Shared Property CurrentUser As New SecurityUser("", False)
    End Class

End Namespace

Namespace MicroFour.StrataFrame.Security.BusinessObjects

    Public NotInheritable Class SFSPreferencesBO
        ''' <summary>The stand-in keeps no security preferences, so there is nothing to load.</summary>
        Public Shared Sub RetrieveSecurityPreferences()
        End Sub
    End Class

End Namespace
