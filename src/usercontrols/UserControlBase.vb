Imports Generic.Foundation.WebControls
Imports System.Net
Imports System.IO
Imports System.Xml
Imports System.Text

Namespace usercontrols
Public Class UserControlBase
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Shared by every instance, so the application-wide settings object below is created under a
    ''' single lock.
    ''' </summary>
    Private Shared _SyncObject As Object = New Object

    ''' <summary>
    ''' Passing True ends the current response after the redirect, so code after a call to Redirect
    ''' does not run. Subclasses can override this to change how navigation happens.
    ''' </summary>
    Protected Overridable Sub Redirect(ByVal url As String)
        Response.Redirect(url, True)
    End Sub

    ''' <summary>
    ''' The "e" parameter is URL-decoded and then decrypted, with the "vi" query value supplied as
    ''' the second argument.
    ''' </summary>
    Protected Function GetEmailAddressfromUrl() As String
        Return Business.Customer.Decrypt(System.Web.HttpUtility.UrlDecode(Request.QueryString.Item("e")), Request.QueryString.Item("vi"))
    End Function

    ''' <summary>
    ''' Builds a setDefaultFocus script that addresses the control through
    ''' document.formName.clientId. It is attached to window load with addEventListener, or with
    ''' attachEvent where addEventListener is absent.
    ''' </summary>
    Protected Sub SetFocus(ByVal formName As String, ByVal control As System.Web.UI.Control)
        Dim currentPage As BasePage = CType(Me.Page, BasePage)
        Dim controlClientId As String = control.ClientID
        currentPage.ClientScriptBlocks("defaultfocus") = "function setDefaultFocus() " & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    "document." & formName & "." & controlClientId & ".focus();" & Environment.NewLine & _
                    "}" & Environment.NewLine & _
                    "if (window.addEventListener){ " & Environment.NewLine & _
                            "window.addEventListener(""load"", setDefaultFocus, false) " & Environment.NewLine & _
                    "} else {" & Environment.NewLine & _
                            "window.attachEvent(""onload"", setDefaultFocus);" & Environment.NewLine & _
                    "}" + Environment.NewLine + _
                    ";" & Environment.NewLine

    End Sub
    ''' <summary>
    ''' Uses double-checked locking so that only one ActiveAccountManagers is built and stored in
    ''' Application state. The relative path is resolved by Server.MapPath against the directory of
    ''' the request that first reads this property.
    ''' </summary>
    Protected ReadOnly Property ActiveAccountSettings() As ActiveAccountManagers
        Get
            If Application.Item("ActiveAccountSettings") Is Nothing Then
                SyncLock _SyncObject
                    If Application.Item("ActiveAccountSettings") Is Nothing Then
                        Application.Item("ActiveAccountSettings") = New ActiveAccountManagers(Server.MapPath("LoginTemplates\" & "SSOSetting.xml"))
                    End If
                End SyncLock
            End If
            Return CType(Application.Item("ActiveAccountSettings"), ActiveAccountManagers)
        End Get

    End Property
    ''' <summary>
    ''' Kept in ViewState so it survives postbacks. It returns Nothing until it has been set.
    ''' </summary>
    Protected Property SettingName() As String
        Get
            Dim strSettingName As String = Nothing
            If Not ViewState.Item("SettingName") Is Nothing Then
                strSettingName = CStr(ViewState.Item("SettingName"))
            End If
            Return strSettingName
        End Get
        Set(ByVal Value As String)
            ViewState.Item("SettingName") = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept in ViewState, and reads as False until it has been set.
    ''' </summary>
    Protected Property IsDuplicateUser() As Boolean
        Get
            Dim blnDuplicateUser As Boolean
            If Not ViewState.Item("IsDuplicateUser") Is Nothing Then
                blnDuplicateUser = CBool(ViewState.Item("IsDuplicateUser"))
            End If
            Return blnDuplicateUser
        End Get
        Set(ByVal Value As Boolean)
            ViewState.Item("IsDuplicateUser") = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when SettingName is empty and makes no request in that case. A response of
    ''' "NO" yields an empty string. Any other response yields its second "$"-separated segment, so
    ''' "A$B" gives "B". Exceptions from the request or the split go to the caller.
    ''' </summary>
    Protected Function GetPersonifyCustomerId(ByVal requestString As String) As String
        Dim PersonifyCustId As String = Nothing
        If Not String.IsNullOrEmpty(SettingName) Then
            Dim getRequest As HttpWebRequest = CType(WebRequest.Create(requestString), HttpWebRequest)
            getRequest.Method = "GET"
            Dim getResponse As HttpWebResponse = CType(getRequest.GetResponse(), HttpWebResponse)
            Dim reader As StreamReader = New StreamReader(getResponse.GetResponseStream)
            Dim responseText As String = reader.ReadToEnd()
            reader.Close()
            If responseText = "NO" Then
                Return String.Empty
            Else
                PersonifyCustId = responseText.Split("$"c)(1)
                Return PersonifyCustId
            End If
        End If
        Return PersonifyCustId
    End Function
    ''' <summary>
    ''' For each configured property, the text box named "txt_" plus the property name supplies a
    ''' "Name=value|" pair. For example, FirstName and Zip give "FirstName=A|Zip=1|".
    ''' </summary>
    Protected Function GetActiveCustomer() As String
        Try
            Dim sbTextBoxString As New StringBuilder
            Dim accountManager As ActiveAccountManager = ActiveAccountSettings.Find(SettingName)
            For index As Integer = 0 To accountManager.ActiveAccountList.Count - 1
                Dim propertyTextBox As System.Web.UI.WebControls.TextBox = CType(FindControl("txt_" & accountManager.ActiveAccountList.Item(index).PropertyName), System.Web.UI.WebControls.TextBox)
                sbTextBoxString.Append(accountManager.ActiveAccountList.Item(index).PropertyName)
                sbTextBoxString.Append("=")
                sbTextBoxString.Append(propertyTextBox.Text)
                sbTextBoxString.Append("|")

            Next
            Dim strTextBoxString As String = sbTextBoxString.ToString
            ' The setting name is compared without regard to case. For reset, the email taken from
            ' the URL is appended after the trailing "|", which stays as a separator. Otherwise
            ' the trailing "|" is trimmed, giving "FirstName=A|Zip=1".
            If SettingName.ToLower.Equals("resetusernameorpassword") AndAlso Not strTextBoxString.Contains("PrimaryEmailAddress") Then
                sbTextBoxString.Append("PrimaryEmailAddress")
                sbTextBoxString.Append("=")
                sbTextBoxString.Append(GetEmailAddressfromUrl)
                strTextBoxString = sbTextBoxString.ToString
            ElseIf Not String.IsNullOrEmpty(strTextBoxString) Then
                strTextBoxString = strTextBoxString.Substring(0, strTextBoxString.Length - 1)
            End If

            ' The pair string is encrypted, URL-encoded and sent as vp to ValidateUser.aspx under
            ' the setting's ActiveURL.
            Dim requestString As String = accountManager.ActiveURL & "ValidateUser.aspx?vp=" + Server.UrlEncode(TIMSS.Common.Encryption.Encrypt(strTextBoxString))
            Return GetPersonifyCustomerId(requestString)
        Catch ex As Exception
            ' Any failure, including a missing text box or an unknown setting, returns "NO". A
            ' "NO" answer from the server comes back as an empty string instead.
            Return "NO"
        End Try
    End Function

End Class
End Namespace
