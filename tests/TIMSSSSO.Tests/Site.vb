Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports TIMSSSSO.Business

''' <summary>
''' Drives the running site (scripts/start.sh) the way a browser and a vendor do: one cookie jar per
''' browser, postbacks carrying the page's hidden fields, SOAP 1.1 calls to the web service.
''' </summary>
Public Class Browser

    Public Const Root As String = "http://127.0.0.1:8080/SSO/"

    Public ReadOnly Cookies As New CookieContainer()
    Public Property Status As HttpStatusCode
    Public Property Location As String
    Public Property Html As String
    Public Property Headers As WebHeaderCollection

    Public Function [Get](url As String) As String
        Return Send(url, Nothing)
    End Function

    ''' <summary>Posts the last page's hidden and given fields back to the last page (or to url).</summary>
    Public Function Post(fields As Dictionary(Of String, String), Optional url As String = Nothing) As String
        Dim all As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(If(Html, ""), "<input[^>]*type=""hidden""[^>]*>", RegexOptions.IgnoreCase)
            Dim name As Match = Regex.Match(m.Value, "name=""([^""]*)""")
            Dim value As Match = Regex.Match(m.Value, "value=""([^""]*)""")
            If name.Success Then all(name.Groups(1).Value) = WebUtility.HtmlDecode(If(value.Success, value.Groups(1).Value, ""))
        Next
        For Each pair In fields
            all(pair.Key) = pair.Value
        Next
        Dim body As String = String.Join("&", all.Select(Function(p) Uri.EscapeDataString(p.Key) & "=" & Uri.EscapeDataString(p.Value)))
        Return Send(If(url, FormAction()), body)
    End Function

    Private Function FormAction() As String
        Dim action As Match = Regex.Match(Html, "<form[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase)
        Return New Uri(New Uri(LastUrl), WebUtility.HtmlDecode(action.Groups(1).Value)).ToString()
    End Function

    Private LastUrl As String

    Public Function Send(url As String, body As String) As String
        If Not url.StartsWith("http") Then url = Root & url
        Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
        request.CookieContainer = Cookies
        request.AllowAutoRedirect = False
        request.Timeout = 120000
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
            request.GetRequestStream().Write(bytes, 0, bytes.Length)
        End If
        Dim response As HttpWebResponse
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = CType(ex.Response, HttpWebResponse)
        End Try
        Using response
            Status = response.StatusCode
            Headers = response.Headers
            Location = response.Headers("Location")
            If Location IsNot Nothing Then Location = New Uri(New Uri(url), Location).ToString()
            Html = New StreamReader(response.GetResponseStream()).ReadToEnd()
        End Using
        If Location Is Nothing Then LastUrl = url
        Return Html
    End Function

    ''' <summary>Follows redirects within the site; stops at the first one that leaves it.</summary>
    Public Function Follow() As String
        While Location IsNot Nothing AndAlso Location.StartsWith(Root)
            [Get](Location)
        End While
        Return Html
    End Function

End Class

''' <summary>Vendors, customers and mail set up for the tests, through the business layer.</summary>
Public Module Fixture

    Public Const VendorUrl As String = "http://vendor.example/return"

    Public ReadOnly Property Admin As Vendor
        Get
            Dim v As New Vendor()
            v.Load(1)
            Return v
        End Get
    End Property

    Private ReadOnly Random As New Random()

    Public Function Unique(prefix As String) As String
        SyncLock Random
            Return prefix & Random.Next(100000, 999999).ToString()
        End SyncLock
    End Function

    ''' <summary>A new vendor granted the given web-service methods (all of them when none are named).</summary>
    Public Function NewVendor(ParamArray methods As String()) As Vendor
        Dim name As String = Unique("vendor")
        Dim id As Integer
        SyncLock Random
            ' Negative ids and identifiers stay clear of the ones the admin screen gives (max + 1).
            id = CInt(Db.Scalar("insert into vendor (id, name, identifier, username, password, block) " &
                                "select coalesce(min(id), 0) - 1, @name, coalesce(min(id), 0) - 1, @name, @password, @block from vendor where id < 0 returning id",
                                "name", name, "password", Guid.NewGuid().ToString("N").ToUpper(), "block", Guid.NewGuid().ToString("N").ToUpper()))
        End SyncLock
        Db.Execute("insert into vendorwebservicesecurity (vendorid, webserviceid, grantaccess) select @id, id, 1 from webservice where @all or name = any(@methods)",
                   "id", id, "all", methods.Length = 0, "methods", methods)
        Dim v As New Vendor()
        v.Load(name)
        Return v
    End Function

    Public Const Password As String = "secret123"

    ''' <summary>A registered customer; its user name is also the local part of its e-mail address.</summary>
    Public Function NewCustomer(Optional TIMSSId As String = Nothing) As String
        Dim userName As String = Unique("member")
        Assert(Customer.RegisterNewUser(userName, Password, userName & "@mail.example", "First", "Last", "TEST"))
        If TIMSSId IsNot Nothing Then Vendor.SetTIMSSCustomerIdentifier(userName, TIMSSId, "TEST")
        Return userName
    End Function

    Private Sub Assert(condition As Boolean)
        If Not condition Then Throw New InvalidOperationException("Fixture setup failed.")
    End Sub

    ''' <summary>The query string that sends a member to the site from the vendor: vi and an encrypted vt.</summary>
    Public Function VendorQuery(v As Vendor, Optional url As String = VendorUrl) As String
        Return "vi=" & v.Identifier & "&vt=" & Uri.EscapeDataString(v.Encrypt(New Token(url)))
    End Function

    ''' <summary>The customer token carried by ct= in a redirect to the vendor.</summary>
    Public Function CustomerTokenFrom(v As Vendor, location As String) As String
        Dim ct As Match = Regex.Match(location, "[?&]ct=([0-9A-Fa-f]+)")
        If Not ct.Success Then Return Nothing
        Return v.Decrypt(ct.Groups(1).Value).Value
    End Function

    Public ReadOnly Property MailFolder As String
        Get
            Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
            While Not Directory.Exists(Path.Combine(folder, ".run"))
                folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
            End While
            Return Path.Combine(folder, ".run", "mail", "new")
        End Get
    End Property

    ''' <summary>The newest mail to the address, waiting a few seconds for it.</summary>
    Public Function MailTo(address As String) As String
        For attempt As Integer = 1 To 50
            For Each file As String In Directory.GetFiles(MailFolder).OrderByDescending(Function(f) System.IO.File.GetLastWriteTimeUtc(f))
                Dim text As String = System.IO.File.ReadAllText(file)
                If text.IndexOf("To: " & address, StringComparison.OrdinalIgnoreCase) >= 0 Then Return text
            Next
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    ''' <summary>A SOAP 1.1 call to the web service; answers the method's Result element.</summary>
    Public Function Soap(method As String, ParamArray arguments As Object()) As XElement
        Dim ns As XNamespace = "http://TIMSSSSO/webservice"
        Dim soapNs As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
        Dim call_ As New XElement(ns + method)
        For index As Integer = 0 To arguments.Length - 2 Step 2
            call_.Add(New XElement(ns + CStr(arguments(index)), arguments(index + 1)))
        Next
        Dim envelope As New XDocument(New XElement(soapNs + "Envelope", New XElement(soapNs + "Body", call_)))
        Dim request As HttpWebRequest = CType(WebRequest.Create(Browser.Root & "webservice/service.asmx"), HttpWebRequest)
        request.Method = "POST"
        request.ContentType = "text/xml; charset=utf-8"
        request.Headers.Add("SOAPAction", """http://TIMSSSSO/webservice/" & method & """")
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(envelope.ToString())
        request.GetRequestStream().Write(bytes, 0, bytes.Length)
        Dim response As WebResponse
        Try
            response = request.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            response = ex.Response
        End Try
        Using response
            Dim answer As XDocument = XDocument.Load(response.GetResponseStream())
            Dim fault As XElement = answer.Descendants(soapNs + "Fault").FirstOrDefault()
            If fault IsNot Nothing Then Throw New SoapFault(fault.Element("faultstring").Value)
            Return answer.Descendants(ns + (method & "Result")).First()
        End Using
    End Function

    Public Class SoapFault
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>A child element's text of a SOAP result (Nothing when absent).</summary>
    <Runtime.CompilerServices.Extension>
    Public Function Field(result As XElement, name As String) As String
        Dim element As XElement = result.Elements().FirstOrDefault(Function(e) e.Name.LocalName = name)
        Return element?.Value
    End Function

End Module
