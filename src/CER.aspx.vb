''' <summary>
''' Change of e-mail address after sign-in: hands the signed-in customer's current address to the
''' CustomerEmailResetUserControl. Without a valid SSO session the member is sent to sign in first.
''' </summary>
Public Class CER
    Inherits LoginUserBase

    Protected WithEvents CustomerEmailResetUserControl1 As usercontrols.CustomerEmailResetUserControl

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sessionIdentifier As String = GetSessionIdentifierFromSessionOrCookie()
        If String.IsNullOrEmpty(sessionIdentifier) OrElse Not Business.Customer.IsSessionValid(sessionIdentifier) Then
            Response.Redirect(Request.ApplicationPath & "/Login.aspx?" & Request.QueryString.ToString(), True)
            Return
        End If

        Dim customer As New Business.Customer
        customer.LoadBySessionIdentifier(sessionIdentifier)
        CustomerEmailResetUserControl1.CurrentEmail = customer.Email
        CustomerEmailResetUserControl1.EmailLabel = customer.Email
    End Sub

End Class
