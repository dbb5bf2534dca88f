Imports System.Web.SessionState
Public Class [Global]
    Inherits System.Web.HttpApplication

#Region " Component Designer Generated Code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

    ''' <summary>
    ''' Runs once each time the application starts, so session monitoring starts once per
    ''' application, not per request.
    ''' </summary>
    Public Sub Application_Start(sender As Object, e As EventArgs)
        'Fires when the application is started
        Business.SessionMonitor.StartMonitoring()
    End Sub

    Public Sub Session_Start(sender As Object, e As EventArgs)
        'Fires when the session is started
    End Sub

    Public Sub Application_BeginRequest(sender As Object, e As EventArgs)
        'Fires at the beginning of each request

    End Sub

    Public Sub Application_AuthenticateRequest(sender As Object, e As EventArgs)
        'Fires upon attempting to authenticate the use
    End Sub

    Public Sub Application_Error(sender As Object, e As EventArgs)
        'Fires when an error occurs
        LogGeneralException()
    End Sub

    ''' <summary>
    ''' Logs the inner exception when there is one, because the last server error is usually a
    ''' wrapper around the real cause.
    ''' </summary>
    Private Sub LogGeneralException()
        Dim lastError As Exception = System.Web.HttpContext.Current.Server.GetLastError()
        Dim ex As Exception = lastError.InnerException
        If ex Is Nothing Then
            ex = lastError
        End If
        ' Errors whose text mentions ClientScriptException are not logged.
        If ex.ToString().IndexOf("Generic.Foundation.WebControls.ClientScriptException") = -1 Then
            Business.LogHandler.LogMessage("GENERAL", ex)
        End If
    End Sub

    Public Sub Session_End(sender As Object, e As EventArgs)
        'Fires when the session ends
    End Sub

    Public Sub Application_End(sender As Object, e As EventArgs)
        'Fires when the application ends
    End Sub

End Class
