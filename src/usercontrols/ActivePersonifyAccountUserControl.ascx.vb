Imports System.Web.UI
Imports TIMSS.Common

Namespace usercontrols
Partial Public Class ActivePersonifyAccountUserControl
    Inherits UserControlBase
#Region "Controls"
    Protected dynemicTable As System.Web.UI.HtmlControls.HtmlTable

#End Region

#Region "Web Form Designer Generated Code"
    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents InstructionLabel As Generic.Foundation.WebControls.Label
    Protected WithEvents UsernameLabel As Generic.Foundation.WebControls.FieldLabel
    Protected WithEvents UsernameTextBox As Generic.Foundation.WebControls.TextBox
    Protected WithEvents PasswordLabel As Generic.Foundation.WebControls.FieldLabel
    Protected WithEvents PasswordTextBox As Generic.Foundation.WebControls.TextBox
    Protected WithEvents ConfirmPasswordLabel As Generic.Foundation.WebControls.FieldLabel
    Protected WithEvents ConfirmPasswordTextBox As Generic.Foundation.WebControls.TextBox
    Protected WithEvents EmailLabel As Generic.Foundation.WebControls.FieldLabel
    Protected WithEvents EmailTextBox As Generic.Foundation.WebControls.TextBox
    Protected WithEvents SubmitButton As Generic.Foundation.WebControls.Button
    Protected WithEvents CancelButton As Generic.Foundation.WebControls.Button
    Protected WithEvents EmailRequiredFieldValidator As Generic.Foundation.WebControls.RequiredFieldValidator

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

        ' This runs in Init, before Load and before the button click handlers, so whatever it
        ' builds into dynemicTable already exists when SubmitButton_Click runs on a postback.
        ActiveAccountSettings.InitDynamicFields(dynemicTable, "ActiveAccount")
    End Sub
#End Region

    Public Property InstructionLabelText() As String
        Get
            Return InstructionLabel.Text
        End Get
        Set(ByVal value As String)
            InstructionLabel.Text = value
        End Set
    End Property


    ''' <summary>
    ''' Reads and writes the email text box directly, so a value set here is what the user sees and
    ''' can edit unless EnableEmailChange made the box read-only.
    ''' </summary>
    Public Property ResetEmailAddress() As String
        Get
            Return EmailTextBox.Text
        End Get
        Set(ByVal value As String)
            EmailTextBox.Text = value
        End Set
    End Property

    ''' <summary>
    ''' True leaves the email box editable and False makes it read-only; the property has no getter,
    ''' so the current state cannot be read back through it.
    ''' </summary>
    Public WriteOnly Property EnableEmailChange As Boolean
        Set(ByVal value As Boolean)
            If value Then
                EmailTextBox.ReadOnly = False
            Else
                EmailTextBox.ReadOnly = True
            End If
        End Set
    End Property


    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            SettingName = "ActiveAccount"
        End If
    End Sub

    Private Sub SubmitButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SubmitButton.Click
        Dim strActiveCustomer As String
        ' Every click starts with the instruction shown and the error hidden, so a message from an
        ' earlier attempt is cleared before the new outcome is decided.
        lblError.Visible = False
        InstructionLabel.Visible = True
        If Page.IsValid Then

            Dim vi As String = Request.QueryString("vi")
            Dim vt As String = Request.QueryString("vt")
            ' An empty or Nothing result takes the error branch; otherwise the customer is looked
            ' up to see whether a Personify account already exists for it.
            strActiveCustomer = GetActiveCustomer()
            If Not String.IsNullOrEmpty(strActiveCustomer) Then
                Dim strpersonifyId As String = Business.Customer.GetPersonifyCustomerIfExist(strActiveCustomer)
                ' A non-empty id means the account already exists, so only the already-exists
                ' label stays visible and no redirect happens.
                If Not String.IsNullOrEmpty(strpersonifyId) Then
                    lblAlreadyExist.Visible = True
                    lblError.Visible = False
                    InstructionLabel.Visible = False
                Else
                    ' The customer value is encrypted and URL-encoded so it can travel as the CID
                    ' parameter to Register.aspx.
                    Dim Encrypt As String = Encryption.Encrypt(strActiveCustomer)
                    Encrypt = Replace(Server.UrlEncode(Encrypt), "", "+")

                    ' GetParseQueryString first strips any CID pair from the query string, so the
                    ' outgoing URL carries exactly one CID, the one appended here.
                    Redirect("Register.aspx?" & GetParseQueryString() & "&CID=" & Encrypt)
                End If
            Else
                InstructionLabel.Visible = False
                lblAlreadyExist.Visible = False
                lblError.Visible = True
            End If

        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click

        ' A non-empty r parameter is used as the redirect target as given; otherwise the user goes
        ' back to Login.aspx with the current query string minus any CID pair.
        If Not String.IsNullOrEmpty(Request.QueryString("r")) AndAlso Request.QueryString("r").Length > 0 Then
            Redirect(Request.QueryString("r"))
        Else
            Redirect("Login.aspx?" & GetParseQueryString())
        End If
    End Sub
    ''' <summary>
    ''' Returns the current query string without its CID pairs, rejoining the rest with &amp; in
    ''' their original order; for example a=1&amp;CID=x&amp;b=2 becomes a=1&amp;b=2.
    ''' </summary>
    Private Function GetParseQueryString() As String
        Dim strSQuery As String = String.Empty
        ' Request() also searches form fields, cookies and server variables, so this branch can
        ' run when CID is not in the query string, and then the loop keeps every pair.
        If Not Request("CID") Is Nothing Then
            Dim queryArray() As String = Request.QueryString.ToString.Split("&"c)

            For index As Integer = 0 To queryArray.Length - 1
                ' The prefix test includes the equals sign and ignores case, so cid=5 is dropped
                ' but CIDX=1 is kept.
                If queryArray(index).StartsWith("CID=", StringComparison.OrdinalIgnoreCase) = False Then
                    If Not String.IsNullOrEmpty(strSQuery) Then
                        strSQuery = strSQuery & "&" & queryArray(index)
                    Else
                        strSQuery = queryArray(index)
                    End If
                End If

            Next
            Return strSQuery
        Else
            Return Request.QueryString.ToString
        End If

    End Function

    Protected WithEvents lblError As Generic.Foundation.WebControls.Label
    Protected WithEvents lblAlreadyExist As Generic.Foundation.WebControls.Label
End Class
End Namespace
