Imports System
Imports System.IO
Imports MicroFour.StrataFrame.Application
Imports System.Threading
Imports System.Security
Imports CYMENEX.GoliathNet.Managers.CYMENEXConfigurationManager
Imports MicroFour.StrataFrame.UI
Imports CYMENEX.GoliathNet.Application
Imports CYMENEX.GoliathNet.BusinessObjects.ErpData
Imports CYMENEX.GoliathNet.Types
Imports MicroFour.StrataFrame.Business
Imports CYMENEX.GoliathNet.CYMENEXMessaegeBoxes
Imports CYMENEX.GoliathNet.CYMENEXApplicationKernel

Public NotInheritable Class AppMain
    Private Shared _FailedLogins As New SortedDictionary(Of DateTime, String)


    ''' <summary>
    ''' True only while the login dialog is open modally; it is set and cleared under _LoginLock.
    ''' </summary>
    Private Shared _IsLoginFormShown As Boolean = False
    ''' <summary>
    ''' Ensures hidden authorization runs at most once per process, so every later login attempt
    ''' shows the dialog.
    ''' </summary>
    Private Shared _HiddenAuthorizationTried As Boolean = False
    Private Shared _LoginDelayTimer As System.Threading.Timer
    Private Shared _DomainNames As String()
    Private Shared _LoginFormType As Type = GetType(MicroFour.StrataFrame.Security.LoginForm)
    Private Shared _CurrentLoginForm As CYMENEXBaseLoginForm
    ''' <summary>
    ''' Guards _CurrentLoginForm and _IsLoginFormShown, so that setting up and tearing down the
    ''' dialog each happen under one lock.
    ''' </summary>
    Private Shared _LoginLock As New Object
    Public Shared _pmks_priceliste As String = ""
    Public Shared _pmks_prozent As Decimal = 0.0
    Public Shared pmks_no_exit As Boolean

    ''' <summary>
    ''' Holds 0 while not yet logged in or retrying, -1 when the user was not verified and +1 when
    ''' verified, matching the constants in the login handler.
    ''' </summary>
    Public Shared Property pmks_login_success() As Integer
        Get
            Return _pmks_login_Success
        End Get
        Set(ByVal value As Integer)
            _pmks_login_Success = value

        End Set
    End Property
    Private Shared _pmks_login_Success As Integer = 0

    <STAThread()>
    Public Shared Sub Main(ByVal args As String())
        ' A "/?" argument ends the program before any initialization or event wiring.
        If args.Contains("/?") Then
            Exit Sub
        End If
        ' If manager initialization fails, no handlers are attached and the framework is never
        ' started.
        If CYMENEXApplicationManager.mmks_init_MainApplication(False, False, True) = False Then
            Exit Sub
        End If
        ' Handlers must be attached before RunApplication, because that call raises these events.
        AddHandler StrataFrameApplication.ShowGateway, AddressOf ShowGateway
        AddHandler StrataFrameApplication.InitializingApplication, AddressOf InitApplication
        AddHandler StrataFrameApplication.SetDataSources, AddressOf SetDataSources
        AddHandler StrataFrameApplication.UnhandledExceptionFound, AddressOf UnhandledExceptionFound
        AddHandler StrataFrameApplication.ShowLoginAndInitializeForm, AddressOf CYMENEXShowLoginAndInitMainForm
        'Run the application.
        StrataFrameApplication.RunApplication()
    End Sub

    Private Shared Sub SetDataSources()

        CYMENEXApplicationManager.mmks_OpenDatabases("MyGoliathNet", "MyGoliathNet Datenbanken", "Alle Datenbanken die MyGoliathNet benötigt")

    End Sub

    Private Shared Sub ShowGateway(ByVal e As ShowGatewayEventArgs)
        e.ShowGatewayAfterMainFormClose = False
        e.ExitApplication = False
    End Sub

    Private Shared Sub CYMENEXShowLoginAndInitMainForm(ByVal e As ShowLoginAndInitFormEventArgs)


        ' With no license loaded or an expired license, the main form is suppressed before any
        ' login is offered.
        If CYMENEXLicensceManager.IsLIcenseLoaded Then
            If CYMENEXLicensceManager.mmks_isLicenseDateExpired(False) Then
                e.ShowMainForm = False
                Exit Sub
            End If
        Else
            e.ShowMainForm = False
            Exit Sub
        End If
        Dim pmks_copyright As String = "Das Konvertierungsprogramm ist urheberrechtlich durch die Nordwind Systemhaus GmbH geschützt. " & vbNewLine & "Hiermit bestätigte ich, dass ich das Programm käuflich erworben habe."
        ' Answering No ends startup. The default button is the first one, Yes.
        If CYMENEXMessageBoxYesNo(pmks_copyright, "Nordwind MwSt Aktualisierungsprogramm", MessageBoxDefaultButton.Button1) = DialogResult.No Then
            e.ShowMainForm = False
            Exit Sub
        End If
        Const _pmks_iUser_Not_Verified As Integer = -1
        Const _pmks_iUser_Verified As Integer = +1


        ' Trace: the dialog returns 0, no branch matches and the dialog shows again. It returns +1
        ' for a non-administrator, the status is reset to 0 and the loop repeats. It returns -1
        ' and startup ends. Only +1 for an administrator leaves the loop.
        Do Until pmks_login_success = _pmks_iUser_Verified
            pmks_login_success = MMKS_DisplayLoginandAuthUser()

            If pmks_login_success = _pmks_iUser_Not_Verified Then
                e.ShowMainForm = False
                Exit Sub
            ElseIf pmks_login_success = _pmks_iUser_Verified Then

                If MicroFour.StrataFrame.Security.SecurityBasics.CurrentUser.IsAdministrator = False Then

                    CYMENEXMessageBoxOK("Der Benutzer muss über Administratorrechte verfügen", "Authentifizierung", MessageBoxIcon.Exclamation)
                    ' Resetting to 0 keeps the loop running, so that another user can log in with
                    ' administrator rights.
                    pmks_login_success = 0
                Else
                End If
            Else
            End If
        Loop

        ' A failure to create the log table is reported as missing administrator rights, and the
        ' main form is not shown.
        If MwSt_LogManager.mmks_createLogTable() = False Then
            CYMENEXMessageBoxOK("Die Konfigurationsdatei <CYMENEX.Config> hat festgestellt, daß Sie keine Administrator Berechtigungen haben." & vbNewLine & _
                            "Bitte erstellen Sie eine neue CYMENEX.Config Datei mit der Anmelde-Information als Administrator.", "Hinweis", MessageBoxIcon.Information)
            e.ShowMainForm = False
        Else


            ' Set only after both verification and log table creation have succeeded.
            CYMENEXBaseApplicationFormWithNB.pmks_Logged_In = True

            ' Builds the marker path from the ERPDATA configuration value. An existing file is
            ' left as is, and a new one is created empty and closed at once so that no handle
            ' stays open.
            Dim pmks_kill As String = CYMENEXConfigurationManager.mmks_GetConfigValueInit(ConfigurationKeys.ERPDATA, 0) + "\KILLAPPLICATION\KILLERP.NOW"
            If File.Exists(pmks_kill) = False Then
                File.Create(pmks_kill).Close()
            End If
            e.ShowMainForm = True
            Return
        End If
    End Sub


    Private Shared Sub InitApplication(ByVal e As InitializingApplicationEventArgs)
        CYMENEXBaseApplicationFormWithNB.pmks_Debug_Mode = False

        StrataFrameApplication.IgnoreLoadLocalization = True
        'Register the framework's business objects to retrieve preferences.
        MicroFour.StrataFrame.Security.BusinessObjects.SFSPreferencesBO.RetrieveSecurityPreferences()

        'Add application forms.
        e.Forms.Add(GetType(MainForm))
    End Sub

    Private Shared Sub UnhandledExceptionFound(ByVal e As UnhandledExceptionFoundEventArgs)
        Dim loErrorHandler As New CYMENEXErrorHandler(e)
        Dim dr As DialogResult = loErrorHandler.ShowDialog()
        ' Abort ends the application. Any other choice keeps it running, and the exception is
        ' marked handled in both cases.
        If dr = Windows.Forms.DialogResult.Abort Then
            e.KillApplication = True
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Returns the hidden-authorization result of the first call when it is enabled and not
    ''' negative. Otherwise, and on every later call, it returns the status set by the login dialog.
    ''' </summary>
    Public Shared Function MMKS_DisplayLoginandAuthUser()

        Dim CYMENEX_login_success As Integer = 0
        ' Starting at -1 means the dialog is shown when hidden authorization is disabled, was
        ' tried already or returns a negative value.
        Dim _Result As Integer = -1
        ' Hidden authorization runs only on the first call. A negative result falls through to the
        ' visible dialog.
        If CYMENEXConfigurationManager.mmks_IsHiddenAuthorizationEnabled() AndAlso Not _HiddenAuthorizationTried Then
            _HiddenAuthorizationTried = True
            _Result = CYMENEXBaseLoginForm.mmks_login()
        End If
        If _Result < 0 Then
            SyncLock _LoginLock
                Dim loLoginForm As New CYMENEXBaseLoginForm
                loLoginForm.ShowDomainBox = False
                _CurrentLoginForm = loLoginForm
                _IsLoginFormShown = True
            End SyncLock
            ' The modal dialog runs outside the lock, so the lock is not held while the user
            ' types.
            _CurrentLoginForm.ShowDialog()
            SyncLock _LoginLock
                _IsLoginFormShown = False
                ' The status is read before Dispose, because the form cannot be used afterwards.
                CYMENEX_login_success = _CurrentLoginForm.pmks_login_status
                _CurrentLoginForm.Dispose()
                Return CYMENEX_login_success
            End SyncLock

        Else
            Return _Result
        End If

    End Function




End Class
