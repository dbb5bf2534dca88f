' Stand-in for Telerik's RadDateTimePicker: a text box holding a date and time; the posted text sets
' SelectedDate (empty or unreadable text clears it), which is kept across postbacks.
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Globalization
Imports System.Web.UI

Namespace Global.Telerik.Web.UI

    Public Class RadDateTimePicker
        Inherits System.Web.UI.WebControls.WebControl
        Implements IPostBackDataHandler

        Private Const DateFormat As String = "yyyy-MM-dd HH:mm"

        <TypeConverter(GetType(NullableDateConverter))>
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

    ''' <summary>Lets markup set SelectedDate="2024-01-31 09:00".</summary>
    Public Class NullableDateConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As Object) As Object
            If TypeOf value Is String Then Return RadDateTimePicker.ParseDate(CStr(value))
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        ' The page compiler writes the parsed date into the page's code as New Date(ticks).
        Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
            Return destinationType Is GetType(InstanceDescriptor) OrElse MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As Object, destinationType As Type) As Object
            If destinationType Is GetType(InstanceDescriptor) AndAlso TypeOf value Is Date Then
                Return New InstanceDescriptor(GetType(Date).GetConstructor({GetType(Long)}), New Object() {CDate(value).Ticks})
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

    End Class

End Namespace
