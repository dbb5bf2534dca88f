' Stand-in for Telerik's RadDateTimePicker: a text box holding a date and time; the posted text sets
' SelectedDate (empty or unreadable text clears it), which is kept across postbacks.
Imports System.Globalization
Imports System.Web.UI

Namespace Global.Telerik.Web.UI

    Public Class RadDateTimePicker
        Inherits System.Web.UI.WebControls.WebControl
        Implements IPostBackDataHandler

        Private Const DateFormat As String = "yyyy-MM-dd HH:mm"

        Public Property SelectedDate As Date?
            Get
                Return CType(ViewState("SelectedDate"), Date?)
            End Get
            Set(value As Date?)
                ViewState("SelectedDate") = value
            End Set
        End Property

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Input
            End Get
        End Property

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            If Page IsNot Nothing Then Page.RegisterRequiresPostBack(Me)
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "text")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            writer.AddAttribute("placeholder", DateFormat)
            If SelectedDate.HasValue Then
                writer.AddAttribute(HtmlTextWriterAttribute.Value, SelectedDate.Value.ToString(DateFormat, CultureInfo.InvariantCulture))
            End If
            MyBase.AddAttributesToRender(writer)
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim posted As String = postCollection(postDataKey)
            If posted Is Nothing Then Return False
            Dim oldValue As Date? = SelectedDate
            SelectedDate = ParseDate(posted)
            Return Not Nullable.Equals(oldValue, SelectedDate)
        End Function

        ''' <summary>
        ''' This stub raises nothing here. Telerik's RadDateTimePicker instead raises its
        ''' SelectedDateChanged event when LoadPostData reports a changed date.
        ''' </summary>
        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

        Friend Shared Function ParseDate(text As String) As Date?
            Dim value As Date
            text = text.Trim()
            If Date.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, value) OrElse
               Date.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, value) Then
                Return value
            End If
            Return Nothing
        End Function

    End Class

End Namespace
