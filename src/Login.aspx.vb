' Handles every login request. Page_Init first deals with the DPLF vendor hand-off, then transfers
' the request to a login template page chosen from SSOSettings.LoginTemplates by the template
' request value.
Imports Generic.Foundation.WebControls
Public Class Login
    Inherits LoginUserBase

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "PageEvents"


#Region "Page_Init"
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        ' A DPLF value of Y, in any case, together with a stored session that is still valid,
        ' sends the visitor to the vendor with a new customer token. A missing or expired session
        ' goes to SendToVendorDPLF instead.
        If ((Not Me.Request("DPLF") Is Nothing) AndAlso (Me.Request("DPLF").ToUpper() = "Y")) Then
            Dim sessionIdentifier As String = GetSessionIdentifierFromSessionOrCookie()
            If (Not String.IsNullOrEmpty(sessionIdentifier)) Then
                CheckVendorToken()
                If (Business.Customer.IsSessionValid(sessionIdentifier) = True) Then
                    Dim oCustomer As New Business.Customer
                    oCustomer.LoadBySessionIdentifier(sessionIdentifier)
                    Dim vendorToken As String = oCustomer.GenerateCustomerToken(Convert.ToInt32(VendorIdentifier))
                    SendToVendor(vendorToken)
                Else
                    '- Else session is expired so direct person to log in with redirect back to vendor
                    SendToVendorDPLF()
                End If
            Else
                '- Else session is expired so direct person to log in with redirect back to vendor
                SendToVendorDPLF()
            End If
        End If
        '-Check for map specific login templates
        If (Me.Request("template") <> "") Then
            ' The template name is upper-cased before the lookup, so template=abc reads the ABC
            ' entry. An empty entry falls back to DEFAULT, and passing True keeps the query string
            ' and form values for the target page.
            If (SSOSettings.LoginTemplates(Me.Request("template").ToUpper()) <> "") Then
                Server.Transfer(SSOSettings.LoginTemplates(Me.Request("template").ToUpper()), True)
            Else
                Server.Transfer(SSOSettings.LoginTemplates("DEFAULT"), True)
            End If
        Else
            Server.Transfer(SSOSettings.LoginTemplates("DEFAULT"), True)

        End If
        InitializeComponent()
    End Sub

#End Region
#End Region

End Class
