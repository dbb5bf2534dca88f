Imports Generic.Foundation.WebControls
Imports System.Web.Security
Imports System.Web.Configuration
Imports System.Web.UI
Imports System.Web.UI.Adapters.WebControls
Imports System.Web.UI.WebControls
Imports System.Xml

Partial Public Class DefaultLogin
    Inherits LoginUserBase

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Shared across every request and page instance, so only one thread at a time can build the
    ''' cached active-account setting.
    ''' </summary>
    Private Shared _SyncObject As New Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub RegisterButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Redirect("../Register.aspx?" & Request.QueryString.ToString())
    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
        ' Set during Init, before view state is loaded, so on postbacks the user's posted checkbox
        ' value replaces this default.
        RememberMeCheckBox.Checked = Business.Customer.LoginRememberMeDefault
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The shortcut runs both when GoToRegister is absent and when it equals "Y". Any other
        ' value skips it and shows the normal login form.
        If String.IsNullOrEmpty(Request.QueryString("GoToRegister")) OrElse Request.QueryString("GoToRegister") = "Y" Then
            Dim sessionID = GetSessionIdentifierFromSessionOrCookie()
            If Not String.IsNullOrEmpty(sessionID) Then
                If Business.Customer.IsSessionValid(sessionID) Then
                    ' Session was valid, the customer is already logged in
                    Dim ssoCustomer As New Business.Customer()
                    Dim customerToken As String
                    ' Runs before the customer is loaded and the token is made. VendorIdentifier
                    ' must hold an integer string, or Convert.ToInt32 throws.
                    CheckVendorToken()
                    ssoCustomer.LoadBySessionIdentifier(sessionID)
                    customerToken = ssoCustomer.GenerateCustomerToken(Convert.ToInt32(VendorIdentifier))
                    SendToVendor(customerToken)
                End If
            End If
        End If


        ' ClientID is used because the browser's focus script needs the rendered element id, not
        ' the server-side id.
        Me.Page.Form.DefaultFocus = LoginTextBox.ClientID

        ' Each link forwards the current query string unchanged, so the target pages receive the
        ' same parameters this page got.
        ForgotPasswordHyperLink.NavigateUrl = "~/ForgotPassword.aspx?" & Request.QueryString.ToString
        ResetPasswordHyperLink.NavigateUrl = "~/ForgotPassword.aspx?" & Request.QueryString.ToString
        RegisterHyperLink.NavigateUrl = "~/Register.aspx?" & Request.QueryString.ToString
        ResetUsernameHyperLink.NavigateUrl = "~/ForgotUsername.aspx?" & Request.QueryString.ToString

        If GetActiveAccountSetting().IsActiveAccountEnable Then
            ActiveAccountHyperLink.NavigateUrl = Me.Request.ApplicationPath & "/ActiveAccount.aspx?" & Request.QueryString.ToString
            pnlActive.Visible = True
        Else
            pnlActive.Visible = False
        End If

        ' The checkbox is hidden when the setting is missing or exactly "False". Any other value,
        ' including "false", leaves it visible.
        If (Business.ServiceLocator.ConfigurationHandler.Read("EnableRememberMeFunctionality") Is Nothing OrElse Business.ServiceLocator.ConfigurationHandler.Read("EnableRememberMeFunctionality") = "False") Then
            RememberMeCheckBox.Visible = False
        End If
     
    End Sub

    Private Sub SubmitButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SubmitButton.Click
        ' Only a non-Nothing result with LoginSuccessful false shows an error. A Nothing result
        ' shows nothing here.
        Dim isSuccessfulLogin As Business.Customer.clsAuthenticateAndGetIdResult = LoginUser(LoginTextBox.Text, PasswordTextBox.Text, RememberMeCheckBox.Checked, false, "WEB_LOGIN")

        'then it was logged in through above code else user was not logged in as password was wrong
        If isSuccessfulLogin IsNot Nothing AndAlso Not isSuccessfulLogin.LoginSuccessful
            CustomBusinessValidator.Fail(isSuccessfulLogin.ErrorMessage)
        End If

    End Sub

    Private Sub btnLogout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLogout.Click
        Dim cookie As System.Web.HttpCookie = Request.Cookies(LoginUserBase.COOKIE_NAME)
        If Not (cookie Is Nothing) Then
            Dim Sessionid As String = cookie.Value
            Business.Customer.LogoutBySessionId(Sessionid)
        End If
        ' The cookie is overwritten with an empty value and an expiry a year back, so the browser
        ' discards it.
        Response.Cookies(LoginUserBase.COOKIE_NAME).Value = ""
        Response.Cookies(LoginUserBase.COOKIE_NAME).Expires = Business.ServiceLocator.DateTime.Now.AddYears(-1)
        ' The session entry with the same name is blanked too, so neither store still holds the
        ' old identifier.
        Session(LoginUserBase.COOKIE_NAME) = ""
        RememberMeCheckBox.Visible = True
        btnLogout.Visible = False
    End Sub

    Private Function GetActiveAccountSetting() As ActiveAccountManager
        ' Double-checked locking. The outer test avoids the lock once the value is cached. The
        ' inner test stops a second waiting thread from loading the XML again.
        If Application("ActiveAccountSetting") Is Nothing Then
            SyncLock _SyncObject
                If Application("ActiveAccountSetting") Is Nothing Then
                    Dim xmlFile As String
                    Dim XmlDoc As New System.Xml.XmlDocument()
                    'no context, or context.application so just do it.

                    xmlFile = Server.MapPath("~/LoginTemplates/SSOSetting.xml")
                    XmlDoc.Load(xmlFile)

                    ' The result stays in Application state for the life of the application.
                    ' Nothing here reloads it, so later edits to the XML file are not picked up.
                    Application("ActiveAccountSetting") = ConvertSettingsToObject(XmlDoc)

                End If
            End SyncLock
        End If

        Return CType(Application("ActiveAccountSetting"), ActiveAccountManager)
    End Function


    Private Function ConvertSettingsToObject(XmlDoc As XmlDocument) As ActiveAccountManager
        Dim ActiveAccount As ActiveAccountManager = Nothing
        Dim nodeExternalLogin As XmlNode
        Dim ActiveAccs As XmlNodeList = XmlDoc.GetElementsByTagName("ActiveAccount")
        Dim item As ActiveAccountSettingItem

        ' A manager is built only when exactly one ActiveAccount element exists. With zero or
        ' several, the function returns Nothing.
        If ActiveAccs.Count = 1 Then
            ActiveAccount = New ActiveAccountManager(CType(ActiveAccs(0).Attributes("Enable").Value, Boolean), ActiveAccs(0).Attributes("ActiveURL").Value)

            For Each nodeExternalLogin In ActiveAccs(0).ChildNodes()

                With nodeExternalLogin
                    ' Each child must carry key, text and CaseSensitive attributes. CaseSensitive
                    ' and Enable must be Boolean strings such as "True", or CType throws.
                    item = New ActiveAccountSettingItem(.Attributes("key").Value, .Attributes("text").Value, CType(.Attributes("CaseSensitive").Value, Boolean), True)
                End With

                ActiveAccount.ActiveAccountList.Add(item)
            Next
        End If

        Return ActiveAccount

    End Function


End Class
