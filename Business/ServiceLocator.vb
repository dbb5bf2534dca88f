Imports System.Configuration

''' <summary>
''' Where the site reads its settings and the current time.
''' </summary>
Public NotInheritable Class ServiceLocator

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property ConfigurationHandler As New AppSettingsConfigurationHandler()

    Public Shared ReadOnly Property DateTime As New SystemClock()

    Public Class AppSettingsConfigurationHandler
        ''' <summary>The appSettings value, or Nothing when the key is absent.</summary>
        Public Function Read(key As String) As String
            Return ConfigurationManager.AppSettings(key)
        End Function
    End Class

    Public Class SystemClock
        Public ReadOnly Property Now As Date
            Get
                Return Date.Now
            End Get
        End Property
    End Class

End Class
