' Stand-ins for the application kernel, sign-in, error dialog and alert switch of the CYMENEX.GoliathNet
' framework. The sign-in checks user and password against the users of CYMENEX.Config.
Imports System.IO
Imports CYMENEX.GoliathNet.Managers.CYMENEXConfigurationManager
Imports MicroFour.StrataFrame.Security

Namespace CYMENEX.GoliathNet

    Public NotInheritable Class MKSAlert
        Public Shared Property pmks_suspend_alert As Boolean
    End Class

End Namespace

Namespace CYMENEX.GoliathNet.CYMENEXApplicationKernel

    Public NotInheritable Class CYMENEXApplicationManager

        ''' <summary>Loads the settings and makes the ERP data folder with its KILLAPPLICATION
        ''' subfolder; False when the settings file is missing or unreadable.</summary>
        Public Shared Function mmks_init_MainApplication(tlArg1 As Boolean, tlArg2 As Boolean, tlArg3 As Boolean) As Boolean
            Try
                Dim lcFolder = CYMENEXConfigurationManager.mmks_GetConfigValueInit(ConfigurationKeys.ERPDATA, 0)
                Directory.CreateDirectory(Path.Combine(lcFolder, "KILLAPPLICATION"))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>The business objects connect by database name, so each one the program needs
        ''' must have a connection string; a missing one throws.</summary>
        Public Shared Sub mmks_OpenDatabases(tcApplication As String, tcTitle As String, tcDescription As String)
            For Each lcDatabase In {"ERPDATA", "ERPSYSTEM"}
                CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString(lcDatabase)
            Next
        End Sub

    End Class

End Namespace

Namespace CYMENEX.GoliathNet.Application

    Public NotInheritable Class CYMENEXBaseApplicationFormWithNB
        Public Shared Property pmks_Logged_In As Boolean
        Public Shared Property pmks_Debug_Mode As Boolean
    End Class

    ''' <summary>Sign-in dialog: +1 when signed in, -1 when cancelled, 0 after a wrong user or
    ''' password.</summary>
    Public Class CYMENEXBaseLoginForm
        Inherits Form

        Public ReadOnly txtUser As New TextBox With {.Name = "txtUser", .Location = New Point(110, 15), .Width = 160}
        Public ReadOnly txtPassword As New TextBox With {.Name = "txtPassword", .Location = New Point(110, 45), .Width = 160, .UseSystemPasswordChar = True}
        Public ReadOnly txtDomain As New TextBox With {.Name = "txtDomain", .Location = New Point(110, 75), .Width = 160}
        Public ReadOnly btnOK As New Button With {.Name = "btnOK", .Text = "Anmelden", .Location = New Point(110, 110)}
        Public ReadOnly btnCancel As New Button With {.Name = "btnCancel", .Text = "Abbrechen", .Location = New Point(195, 110)}

        Public Property pmks_login_status As Integer = -1

        Public Property ShowDomainBox As Boolean
            Get
                Return txtDomain.Visible
            End Get
            Set(value As Boolean)
                txtDomain.Visible = value
            End Set
        End Property

        Public Sub New()
            Text = "Anmeldung"
            ClientSize = New Size(290, 150)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(New Label With {.Text = "Benutzer", .Location = New Point(15, 18)})
            Controls.Add(New Label With {.Text = "Kennwort", .Location = New Point(15, 48)})
            Controls.AddRange({txtUser, txtPassword, txtDomain, btnOK, btnCancel})
            AcceptButton = btnOK
            CancelButton = btnCancel
            AddHandler btnOK.Click, Sub()
                                        pmks_login_status = If(mmks_sign_in(txtUser.Text, txtPassword.Text, True), 1, 0)
                                        Close()
                                    End Sub
            AddHandler btnCancel.Click, Sub()
                                            pmks_login_status = -1
                                            Close()
                                        End Sub
        End Sub

        ''' <summary>Hidden authorization: signs in the user that the settings name, without a
        ''' password; -1 when that user is unknown.</summary>
        Public Shared Function mmks_login() As Integer
            Dim lcUser As String = CYMENEXConfigurationManager.mmks_LoadConfig().Element("HiddenAuthorization").@User
            Return If(mmks_sign_in(lcUser, Nothing, False), 1, -1)
        End Function

        Private Shared Function mmks_sign_in(tcUser As String, tcPassword As String, tlCheckPassword As Boolean) As Boolean
            Dim loUser = CYMENEXConfigurationManager.mmks_LoadConfig().Elements("User").FirstOrDefault(Function(x) String.Equals(x.@Name, tcUser, StringComparison.OrdinalIgnoreCase))
            If loUser Is Nothing OrElse (tlCheckPassword AndAlso loUser.@Password <> tcPassword) Then Return False
            SecurityBasics.CurrentUser = New SecurityUser(loUser.@Name, Boolean.Parse(loUser.@Administrator))
            CYMENEXConfigurationManager.pmks_signed_in_user = loUser.@Name
            Return True
        End Function

    End Class

    ''' <summary>Shows an unhandled exception; "Beenden" answers Abort, "Fortfahren" Ignore.</summary>
    Public Class CYMENEXErrorHandler
        Inherits Form

        Public Sub New(e As MicroFour.StrataFrame.Application.UnhandledExceptionFoundEventArgs)
            Text = "Fehler"
            ClientSize = New Size(520, 300)
            StartPosition = FormStartPosition.CenterScreen
            Dim loText As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Location = New Point(10, 10), .Size = New Size(500, 240), .Text = If(e.Exception Is Nothing, "", e.Exception.ToString())}
            Dim loAbort As New Button With {.Text = "Beenden", .DialogResult = DialogResult.Abort, .Location = New Point(330, 262)}
            Dim loIgnore As New Button With {.Text = "Fortfahren", .DialogResult = DialogResult.Ignore, .Location = New Point(420, 262)}
            Controls.AddRange({loText, loAbort, loIgnore})
            CancelButton = loIgnore
        End Sub

    End Class

End Namespace
