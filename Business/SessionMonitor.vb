Imports System.Threading

''' <summary>
''' Ends SSO sessions whose expiry has passed, once a minute, from the application's start.
''' </summary>
Public NotInheritable Class SessionMonitor

    Private Shared ReadOnly _syncObject As New Object()
    Private Shared _timer As Timer

    Private Sub New()
    End Sub

    ''' <summary>Starts the monitor once per application; later calls do nothing.</summary>
    Public Shared Sub StartMonitoring()
        SyncLock _syncObject
            If _timer Is Nothing Then
                _timer = New Timer(AddressOf EndExpiredSessions, Nothing, 0, 60000)
            End If
        End SyncLock
    End Sub

    Public Shared Function EndExpiredSessions() As Integer
        Return Db.Execute("update ssosession set enddate = @now where enddate is null and expiredate <= @now",
                          "now", ServiceLocator.DateTime.Now)
    End Function

    Private Shared Sub EndExpiredSessions(state As Object)
        Try
            EndExpiredSessions()
        Catch ex As Exception
            LogHandler.LogMessage("SESSIONMONITOR", ex)
        End Try
    End Sub

End Class
