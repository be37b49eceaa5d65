' Stand-in for the StrataFrame application host: RunApplication raises the start events, runs the
' first registered form as the main form and hands exceptions of the UI thread to
' UnhandledExceptionFound.
Imports System.Threading

Namespace MicroFour.StrataFrame.Application

    Public Class ShowGatewayEventArgs
        Inherits EventArgs
        Public Property ShowGatewayAfterMainFormClose As Boolean
        Public Property ExitApplication As Boolean
    End Class

    Public Class InitializingApplicationEventArgs
        Inherits EventArgs
        Public ReadOnly Property Forms As New List(Of Type)
    End Class

    Public Class ShowLoginAndInitFormEventArgs
        Inherits EventArgs
        Public Property ShowMainForm As Boolean = True
    End Class

    Public Class UnhandledExceptionFoundEventArgs
        Inherits EventArgs
        Public Sub New(toException As Exception)
            Exception = toException
        End Sub
        Public ReadOnly Property Exception As Exception
        Public Property KillApplication As Boolean
        Public Property Handled As Boolean
    End Class

    Public NotInheritable Class StrataFrameApplication

        Public Shared Event ShowGateway(e As ShowGatewayEventArgs)
        Public Shared Event InitializingApplication(e As InitializingApplicationEventArgs)
        Public Shared Event SetDataSources()
        Public Shared Event UnhandledExceptionFound(e As UnhandledExceptionFoundEventArgs)
        Public Shared Event ShowLoginAndInitializeForm(e As ShowLoginAndInitFormEventArgs)

        Public Shared Property IgnoreLoadLocalization As Boolean

        Public Shared Sub RunApplication()
            Dim loInit As New InitializingApplicationEventArgs
            RaiseEvent InitializingApplication(loInit)
            RaiseEvent SetDataSources()
            Dim loLogin As New ShowLoginAndInitFormEventArgs
            RaiseEvent ShowLoginAndInitializeForm(loLogin)
            If Not loLogin.ShowMainForm OrElse loInit.Forms.Count = 0 Then Return

            System.Windows.Forms.Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
            AddHandler System.Windows.Forms.Application.ThreadException, AddressOf _mmks_thread_exception
            System.Windows.Forms.Application.Run(CType(Activator.CreateInstance(loInit.Forms(0)), Form))
            RaiseEvent ShowGateway(New ShowGatewayEventArgs)
        End Sub

        Private Shared Sub _mmks_thread_exception(sender As Object, e As ThreadExceptionEventArgs)
            Dim loArgs As New UnhandledExceptionFoundEventArgs(e.Exception)
            RaiseEvent UnhandledExceptionFound(loArgs)
            If loArgs.KillApplication Then System.Windows.Forms.Application.Exit()
        End Sub

    End Class

End Namespace
