Imports System.IO
Imports System.Reflection
Imports System.Data.SqlClient
Imports CYMENEX.GoliathNet.Managers.CYMENEXConfigurationManager

<Assembly: Apartment(Threading.ApartmentState.STA)>

''' <summary>
''' Set-up shared by the tests: the SQL Server stand-in on a fresh copy of the sample database (the
''' port of CYMENEX.Config), the program's per-process caches reset, database reads, and answers to
''' the dialogs that the program opens.
''' </summary>
Public Module TestEnvironment

    Private _pmks_server As Process

    ''' <summary>Restarts the stand-in on a fresh sample database and forgets what the program
    ''' cached of the previous one.</summary>
    Public Sub FreshDatabase()
        StopServer()
        Dim lcFolder = Path.Combine(Path.GetTempPath(), "telnetra-tests-db")
        Dim lcExe = Path.Combine(TestContext.CurrentContext.TestDirectory, "SqlServerStandIn.exe")
        _pmks_server = Process.Start(New ProcessStartInfo("mono", $"""{lcExe}"" 14330 ""{lcFolder}"" --fresh") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The stand-in writes its first line once it listens.
        If _pmks_server.StandardOutput.ReadLine() Is Nothing Then Throw New InvalidOperationException("the SQL Server stand-in did not start")
        FreshCaches()
    End Sub

    ''' <summary>Forgets what the program read once per process (log markers, exclusion table),
    ''' as a new start of the program would.</summary>
    Public Sub FreshCaches()
        For Each loType In {GetType(MwSt_LogManager), GetType(Mwst_UpdateManager)}
            For Each loField In loType.GetFields(BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                If Not loField.IsLiteral AndAlso Not loField.IsInitOnly Then loField.SetValue(Nothing, Nothing)
            Next
        Next
    End Sub

    Public Sub StopServer()
        If _pmks_server IsNot Nothing AndAlso Not _pmks_server.HasExited Then
            _pmks_server.Kill()
            _pmks_server.WaitForExit()
        End If
        _pmks_server = Nothing
    End Sub

    Public Function Query(tcSql As String, Optional tcDatabase As String = "ERPDATA") As DataTable
        Dim loTable As New DataTable
        Using loAdapter As New SqlDataAdapter(tcSql, CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString(tcDatabase))
            loAdapter.Fill(loTable)
        End Using
        Return loTable
    End Function

    Public Function Scalar(tcSql As String, Optional tcDatabase As String = "ERPDATA") As Object
        Dim loTable = Query(tcSql, tcDatabase)
        Return If(loTable.Rows.Count = 0, Nothing, loTable.Rows(0)(0))
    End Function

    Public Sub Execute(tcSql As String, Optional tcDatabase As String = "ERPDATA")
        Using loConnection As New SqlConnection(CYMENEXConfigurationManager.mmks_GetAndReplaceConnectionString(tcDatabase))
            loConnection.Open()
            Using loCommand As New SqlCommand(tcSql, loConnection)
                loCommand.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Runs the action while every dialog that opens is answered: a message box is read
    ''' and closed with the given answer, other dialogs are handed to tvAnswer. Returns the message
    ''' texts in the order they appeared.</summary>
    Public Function AnswerDialogs(toAction As Action, Optional toAnswer As DialogResult = DialogResult.OK, Optional tvAnswer As Action(Of Form) = Nothing) As List(Of String)
        Dim laMessages As New List(Of String)
        Dim loTimer As New Timer With {.Interval = 50}
        AddHandler loTimer.Tick, Sub()
                                     For Each loForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         If Not loForm.Modal OrElse Not loForm.Visible Then Continue For
                                         Dim laLabel = loForm.Controls.Find("lblMessage", False)
                                         If laLabel.Length > 0 Then
                                             laMessages.Add(laLabel(0).Text)
                                             loForm.DialogResult = toAnswer
                                         ElseIf tvAnswer IsNot Nothing Then
                                             tvAnswer(loForm)
                                         End If
                                     Next
                                 End Sub
        loTimer.Start()
        Try
            toAction()
        Finally
            loTimer.Stop()
            loTimer.Dispose()
        End Try
        Return laMessages
    End Function

End Module

''' <summary>
''' Runs of the program's parts that many tests share.
''' </summary>
Public Module ProgramRuns

    ''' <summary>The accounts page on a form of its own, shown, so that its Load fills it.</summary>
    Public Function ShowAccountsPage() As MwSt_KontenWizard
        Dim loPage As New MwSt_KontenWizard With {.Dock = DockStyle.Fill}
        Dim loForm As New Form With {.Size = New Size(1100, 600)}
        loForm.Controls.Add(loPage)
        loForm.Show()
        Application.DoEvents()
        Return loPage
    End Function

    Public Sub ClosePage(toPage As MwSt_KontenWizard)
        toPage.FindForm().Dispose()
    End Sub

    ''' <summary>An update as MainForm starts it, from (key id, new rate) pairs, with the accounts
    ''' page made and filled first. Returns the messages shown.</summary>
    Public Function RunUpdate(tnYear As Integer, ParamArray taPairs As Decimal()) As List(Of String)
        ClosePage(ShowAccountsPage())
        Return RunManager(Sub(loManager)
                              loManager.pmks_datarange_year = tnYear
                              loManager.mmks_update(KeyPairs(taPairs), False)
                          End Sub)
    End Function

    Public Function KeyPairs(ParamArray taPairs As Decimal()) As List(Of MwSt_Pair)
        Dim laPairs As New List(Of MwSt_Pair)
        For i = 0 To taPairs.Length - 1 Step 2
            Dim lnOld = CDec(Scalar($"SELECT mwstproz FROM allg_mwstkey WHERE pk_id = {CInt(taPairs(i))}"))
            laPairs.Add(MwSt_Pair.mmks_Create(MwSt_Item.mmks_Create(CInt(taPairs(i)), lnOld), MwSt_Item.mmks_Create(0, taPairs(i + 1))))
        Next
        Return laPairs
    End Function

    Public Function RunManager(tvRun As Action(Of Mwst_UpdateManager)) As List(Of String)
        Dim laMessages = AnswerDialogs(Sub() tvRun(New Mwst_UpdateManager))
        FreshCaches()
        Return laMessages
    End Function

    ''' <summary>A rollback of the last run through MainForm, as the user starts it.</summary>
    Public Function RunRollback() As List(Of String)
        Using loForm As New MainForm
            loForm.Show()
            Assert.IsTrue(loForm.chkRollbackUpdate.Checked, "rollback offered")
            Dim laMessages = AnswerDialogs(Sub() loForm.WizardControl1.ClickNext())
            loForm.CloseBox = True
            FreshCaches()
            Return laMessages
        End Using
    End Function

End Module

''' <summary>
''' Answers to the file dialogs (Mono's WinForms Save As/Open dialog).
''' </summary>
Public Module FileDialogs

    ''' <summary>Types the file name into the dialog and presses Save or Open.</summary>
    Public Function ChooseFile(tcFile As String) As Action(Of Form)
        Return Sub(loDialog)
                   loDialog.Controls.OfType(Of ComboBox)().First(Function(x) x.GetType() Is GetType(ComboBox) AndAlso Not x.Text.Contains("*")).Text = tcFile
                   loDialog.Controls.OfType(Of Button)().First(Function(x) x.Text = "Save" OrElse x.Text = "Open").PerformClick()
               End Sub
    End Function

End Module
