Imports System.Collections.Specialized
Imports System.Configuration

''' <summary>
''' Site settings read from Web.config sections.
''' </summary>
Public NotInheritable Class SSOSettings

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The loginTemplates section: template name (upper case) to login page; a missing name reads as Nothing.
    ''' </summary>
    Public Shared ReadOnly Property LoginTemplates As NameValueCollection
        Get
            Return CType(ConfigurationManager.GetSection("loginTemplates"), NameValueCollection)
        End Get
    End Property

End Class
