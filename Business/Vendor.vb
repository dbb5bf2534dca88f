Imports Generic.Foundation

''' <summary>
''' A vendor site that sends members here to sign in and calls the web service. Its Password and
''' Block are the key material of the tokens exchanged with it, and its credentials for the web service.
''' </summary>
Public Class Vendor

    Public Property Id As Integer
    Public Property Name As String
    Public Property Identifier As Integer
    Public Property UserName As String
    Public Property Password As String
    Public Property Block As String
    Public Property IsAdminVendor As Boolean

    Private Const SelectVendor As String = "select id, name, identifier, username, password, block, isadminvendor from vendor "

    ''' <summary>Loads the vendor by its identifier; throws when there is none.</summary>
    Public Sub Load(identifier As Integer)
        Fill(Db.Query(SelectVendor & "where identifier = @identifier", "identifier", identifier))
    End Sub

    ''' <summary>Loads the vendor by its web-service user name; throws when there is none.</summary>
    Public Sub Load(userName As String)
        Fill(Db.Query(SelectVendor & "where lower(username) = lower(@username)", "username", userName))
    End Sub

    Private Sub Fill(rows As DataTable)
        If rows.Rows.Count = 0 Then
            Throw New ApplicationException("Vendor not found.")
        End If
        Dim row As DataRow = rows.Rows(0)
        Id = CInt(row("id"))
        Name = CStr(row("name"))
        Identifier = CInt(row("identifier"))
        UserName = CStr(row("username"))
        Password = CStr(row("password"))
        Block = CStr(row("block"))
        IsAdminVendor = CBool(row("isadminvendor"))
    End Sub

    Public Function Encrypt(value As Token) As String
        Return Cipher.Encrypt(value.ToString(), CipherAlgorithm.Rijndael, Password, Block)
    End Function

    Public Function Decrypt(value As String) As Token
        Return New Token(Cipher.Decrypt(value, CipherAlgorithm.Rijndael, Password, Block))
    End Function

    ''' <summary>True when the vendor token decrypts with this vendor's key to a non-empty value.</summary>
    Public Function IsValidToken(vendorToken As String) As Boolean
        If String.IsNullOrEmpty(vendorToken) OrElse Password Is Nothing Then
            Return False
        End If
        Try
            Return Not String.IsNullOrEmpty(Decrypt(vendorToken).Value)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' A vendor token carries only the vendor's return URL: it holds no sign-in credentials.
    Public Function GetUserIdFromToken(vendorToken As String) As String
        Return String.Empty
    End Function

    Public Function GetPasswordFromToken(vendorToken As String) As String
        Return String.Empty
    End Function

    Public Function GetRememberMeFromToken(vendorToken As String) As Boolean
        Return False
    End Function

    Public Shared Function Authenticate(userName As String, password As String) As Boolean
        If String.IsNullOrEmpty(userName) OrElse String.IsNullOrEmpty(password) Then
            Return False
        End If
        Dim stored As Object = Db.Scalar("select password from vendor where lower(username) = lower(@username)", "username", userName)
        Return stored IsNot Nothing AndAlso String.Equals(CStr(stored), password, StringComparison.Ordinal)
    End Function

    Public Shared Function AuthenticateAndAuthorizeAccess(userName As String, password As String, webServiceUrl As String) As Boolean
        Return Authenticate(userName, password) AndAlso AuthorizeAccess(userName, webServiceUrl)
    End Function

    ''' <summary>
    ''' True when the vendor is granted the web-service method that the URL (or plain name) ends with.
    ''' </summary>
    Public Shared Function AuthorizeAccess(userName As String, webServiceUrl As String) As Boolean
        If String.IsNullOrEmpty(webServiceUrl) Then
            Return False
        End If
        Dim methodName As String = webServiceUrl.Split("?"c)(0).TrimEnd("/"c)
        methodName = methodName.Substring(methodName.LastIndexOf("/"c) + 1)
        Return CLng(Db.Scalar("select count(*) from vendorwebservicesecurity s join vendor v on v.id = s.vendorid " &
                              "join webservice w on w.id = s.webserviceid " &
                              "where lower(v.username) = lower(@username) and lower(w.name) = lower(@method) and s.grantaccess = 1",
                              "username", userName, "method", methodName)) > 0
    End Function

    Private Shared Function TIMSSVendorId() As Integer
        Dim id As Object = Db.Scalar("select id from vendor where istimssvendor order by id limit 1")
        If id Is Nothing Then
            Throw New ApplicationException("No TIMSS vendor is configured.")
        End If
        Return CInt(id)
    End Function

    Private Shared Function GetIdentifier(vendorId As Integer, customerId As Integer?) As String
        If customerId Is Nothing Then
            Return Nothing
        End If
        Return CStr(Db.Scalar("select vendorcustomerid from vendorcustomer where vendorid = @vendorid and customerid = @customerid",
                              "vendorid", vendorId, "customerid", customerId.Value))
    End Function

    Private Shared Sub SetIdentifier(vendorId As Integer, customerId As Integer?, vendorCustomerId As String, oper As String)
        If customerId Is Nothing Then
            Throw New ApplicationException("Customer not found.")
        End If
        Db.Execute("insert into vendorcustomer (vendorid, customerid, vendorcustomerid, addoper, adddate) " &
                   "values (@vendorid, @customerid, @vendorcustomerid, @oper, @now) " &
                   "on conflict (vendorid, customerid) do update set vendorcustomerid = excluded.vendorcustomerid",
                   "vendorid", vendorId, "customerid", customerId.Value, "vendorcustomerid", vendorCustomerId,
                   "oper", oper, "now", ServiceLocator.DateTime.Now)
    End Sub

    ''' <summary>The TIMSS identifier of the customer whose customer token is given.</summary>
    Public Shared Function GetTIMSSCustomerIdentifier(vendorUserName As String, customerToken As String) As String
        Return GetIdentifier(TIMSSVendorId(), Customer.CustomerIdFromToken(customerToken))
    End Function

    Public Shared Sub SetTIMSSCustomerIdentifier(userName As String, TIMSSCustomerIdentifier As String, oper As String)
        SetIdentifier(TIMSSVendorId(), Customer.CustomerIdFromUserName(userName), TIMSSCustomerIdentifier, oper)
    End Sub

    ''' <summary>The calling vendor's own identifier for the customer whose customer token is given.</summary>
    Public Shared Function GetCustomerIdentifier(vendorUserName As String, customerToken As String) As String
        Dim vendor As New Vendor()
        vendor.Load(vendorUserName)
        Return GetIdentifier(vendor.Id, Customer.CustomerIdFromToken(customerToken))
    End Function

    Public Shared Sub SetCustomerIdentifier(vendorUserName As String, customerToken As String, vendorsCustomerIdentifier As String, oper As String)
        Dim vendor As New Vendor()
        vendor.Load(vendorUserName)
        SetIdentifier(vendor.Id, Customer.CustomerIdFromToken(customerToken), vendorsCustomerIdentifier, oper)
    End Sub

End Class
