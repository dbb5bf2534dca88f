''' <summary>
''' Signs an administrator in to the admin screens: a vendor whose IsAdminVendor is set, with its
''' user name and password. The session then holds the names the admin screens read: UserId and Pwd
''' (the data-service credentials RoleConfiguration passes to SvcClient) and username.
''' </summary>
Public Class AdminLogin
    Inherits System.Web.UI.Page

    Protected WithEvents txtUserName As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnLogin As System.Web.UI.WebControls.Button
    Protected WithEvents lblMessage As System.Web.UI.WebControls.Label

    Private Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click
        Dim user As String = txtUserName.Text.Trim()
        Dim pwd As String = txtPassword.Text

        If IsAdministrator(user, pwd) Then
            Session("UserId") = user
            Session("Pwd") = pwd
            Session("username") = user
            Response.Redirect("Admin_SSO_IMS.aspx")
        Else
            lblMessage.Text = "The user name or password is wrong, or the vendor is not an administrator."
        End If
    End Sub

    ''' <summary>True when the credentials are a vendor's and that vendor is an administrator.</summary>
    Private Shared Function IsAdministrator(user As String, pwd As String) As Boolean
        If Not Business.Vendor.Authenticate(user, pwd) Then
            Return False
        End If
        Dim v As New Business.Vendor
        v.Load(user)
        Return v.IsAdminVendor
    End Function

End Class
