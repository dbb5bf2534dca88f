' Stand-in for Telerik's RadPanelBar and RadPanelItem: a menu whose items (and their child items) are set
' in markup under <Items>, rendered as nested lists of links.
Imports System.ComponentModel
Imports System.Web.UI

Namespace Global.Telerik.Web.UI

    <ParseChildren(True), PersistChildren(False)>
    Public Class RadPanelBar
        Inherits System.Web.UI.WebControls.WebControl

        Private ReadOnly _items As New List(Of RadPanelItem)

        <PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property Items As List(Of RadPanelItem)
            Get
                Return _items
            End Get
        End Property

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            RenderList(writer, _items)
        End Sub

        ''' <summary>
        ''' Writes every item and sub-item as plain nested ul/li lists with no skin classes or
        ''' client script, so nothing expands or collapses, unlike Telerik's RadPanelBar, whose
        ''' items expand and collapse in the browser.
        ''' </summary>
        Private Sub RenderList(writer As HtmlTextWriter, items As List(Of RadPanelItem))
            If items.Count = 0 Then Return
            writer.RenderBeginTag(HtmlTextWriterTag.Ul)
            For Each item As RadPanelItem In items
                writer.RenderBeginTag(HtmlTextWriterTag.Li)
                If String.IsNullOrEmpty(item.NavigateUrl) Then
                    writer.RenderBeginTag(HtmlTextWriterTag.Span)
                Else
                    writer.AddAttribute(HtmlTextWriterAttribute.Href, ResolveClientUrl(item.NavigateUrl))
                    writer.RenderBeginTag(HtmlTextWriterTag.A)
                End If
                writer.WriteEncodedText(If(item.Text, ""))
                writer.RenderEndTag()
                RenderList(writer, item.Items)
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
        End Sub

    End Class

    <ParseChildren(True), PersistChildren(False)>
    Public Class RadPanelItem

        Private ReadOnly _items As New List(Of RadPanelItem)

        Public Property Text As String

        Public Property NavigateUrl As String

        <PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property Items As List(Of RadPanelItem)
            Get
                Return _items
            End Get
        End Property

    End Class

End Namespace
