Imports System.IO
Imports CYMENEX.GoliathNet.Managers.CYMENEXConfigurationManager
Imports MicroFour.StrataFrame.Security

''' <summary>
''' The start: AppMain.Main and the sign-in call.
''' </summary>
<TestFixture>
Public Class StartTests

    ''' <summary>
    ''' This is the configuration file next to the test assembly; the hidden-authorization test
    ''' rewrites it and writes the original text back in its Finally block.
    ''' </summary>
    Private ReadOnly _pmks_config As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "CYMENEX.Config")

    ''' <summary>
    ''' One fresh database serves every test of this fixture, where the other fixtures refresh it
    ''' before each test.
    ''' </summary>
    <OneTimeSetUp>
    Public Sub Setup()
        FreshDatabase()
    End Sub

    <Test>
    Public Sub Main_WithHelpArgument_EndsBeforeAnyInitialisation()
        Dim lcFolder = Path.Combine(CYMENEXConfigurationManager.mmks_GetConfigValueInit(ConfigurationKeys.ERPDATA, 0), "KILLAPPLICATION")
        ' The folder is removed first, so the assertion below sees only what Main itself would
        ' create.
        If Directory.Exists(lcFolder) Then Directory.Delete(lcFolder, True)

        AppMain.Main({"/?"})

        Assert.IsFalse(Directory.Exists(lcFolder))
    End Sub

    <Test>
    Public Sub Main_WithoutLicence_EndsAtTheLicenceCheck()
        Dim lcMarker = CYMENEXConfigurationManager.mmks_GetConfigValueInit(ConfigurationKeys.ERPDATA, 0) & "/KILLAPPLICATION/KILLERP.NOW"
        If File.Exists(lcMarker) Then File.Delete(lcMarker)

        ' AnswerDialogs collects the text of every message box that opens, so an empty list means
        ' Main showed none before it ended.
        Dim laMessages = AnswerDialogs(Sub() AppMain.Main({}))

        ' No copyright question, no log table, no marker file: nothing after the licence check ran.
        Assert.IsEmpty(laMessages)
        Assert.IsFalse(MwSt_DataHelper.mmks_isTable_exists(MwSt_LogManager.tablename_log))
        Assert.IsFalse(File.Exists(lcMarker))
    End Sub

    <Test>
    Public Sub SignIn_WithHiddenAuthorization_SignsTheConfiguredUserIn()
        Dim lcOriginal = File.ReadAllText(_pmks_config)
        Try
            ' The replacement needs the exact element text; if the file holds it differently,
            ' nothing is changed and the assertions below fail.
            File.WriteAllText(_pmks_config, lcOriginal.Replace("<HiddenAuthorization User=""admin"">false<", "<HiddenAuthorization User=""admin"">true<"))
            ' 1 is the status of a successful sign-in, as the dialog cases in
            ' SignInWith_WithTheDialog also show.
            Dim laMessages = AnswerDialogs(Sub() Assert.AreEqual(1, AppMain.MMKS_DisplayLoginandAuthUser()))
            Assert.IsEmpty(laMessages, "no dialog with hidden authorization")
            Assert.IsTrue(SecurityBasics.CurrentUser.IsAdministrator)
            ' The start asks again after a non-administrator or a failed sign-in: then the dialog comes.
            Assert.AreEqual(1, SignInWith("clerk", "clerk"))
            Assert.IsFalse(SecurityBasics.CurrentUser.IsAdministrator, "signed in through the dialog")
        Finally
            File.WriteAllText(_pmks_config, lcOriginal)
        End Try
    End Sub

    <Test>
    Public Sub SignIn_WithTheDialog_AnswersWithTheLoginStatus()
        ' The status codes are 0 for a wrong password, 1 for success and -1 when the dialog is
        ' cancelled.
        Assert.AreEqual(0, SignInWith("clerk", "wrong"), "wrong password")
        Assert.AreEqual(1, SignInWith("clerk", "clerk"))
        Assert.IsFalse(SecurityBasics.CurrentUser.IsAdministrator)
        Assert.AreEqual(-1, SignInWith(Nothing, Nothing), "cancelled")
    End Sub

    ''' <summary>
    ''' This runs the sign-in while the login form is answered: a Nothing user presses Cancel, and
    ''' otherwise user and password are typed and OK is pressed. It returns the status that
    ''' MMKS_DisplayLoginandAuthUser gave.
    ''' </summary>
    Private Function SignInWith(tcUser As String, tcPassword As String) As Integer
        Dim lnResult As Integer
        ' tvAnswer only receives modal, visible forms that have no lblMessage label, which here is
        ' the login form; any other such dialog would make the cast throw.
        AnswerDialogs(Sub() lnResult = AppMain.MMKS_DisplayLoginandAuthUser(), tvAnswer:=Sub(loForm)
                                                                                              Dim loLogin = CType(loForm, CYMENEX.GoliathNet.Application.CYMENEXBaseLoginForm)
                                                                                              If tcUser Is Nothing Then loLogin.btnCancel.PerformClick() : Return
                                                                                              loLogin.txtUser.Text = tcUser
                                                                                              loLogin.txtPassword.Text = tcPassword
                                                                                              loLogin.btnOK.PerformClick()
                                                                                          End Sub)
        Return lnResult
    End Function

    <OneTimeTearDown>
    Public Sub TearDown()
        StopServer()
    End Sub

End Class
