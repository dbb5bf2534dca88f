''' <summary>
''' Writes coded log messages to the logmessage table and to the trace output.
''' </summary>
Public NotInheritable Class LogHandler

    Private Sub New()
    End Sub

    Public Shared Sub LogMessage(code As String, ex As Exception)
        LogMessage(code, ex.ToString())
    End Sub

    Public Shared Sub LogMessage(code As String, message As String)
        System.Diagnostics.Trace.WriteLine(code & ": " & message)
        Try
            Db.Execute("insert into logmessage (code, message, logdate) values (@code, @message, @logdate)",
                       "code", code, "message", message, "logdate", ServiceLocator.DateTime.Now)
        Catch dbError As Exception
            System.Diagnostics.Trace.WriteLine("LOG: " & dbError.Message)
        End Try
    End Sub

End Class
