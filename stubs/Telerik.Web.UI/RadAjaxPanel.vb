' Stand-in for Telerik's RadAjaxPanel: a plain panel (no AJAX) holding the controls added to it.
Namespace Global.Telerik.Web.UI

    Public Class RadAjaxPanel
        Inherits System.Web.UI.WebControls.Panel

        ' Rendered without indentation: Mono writes a text area's text after the indentation, so each
        ' postback would add a tab to it.
        Protected Overrides Sub RenderContents(writer As System.Web.UI.HtmlTextWriter)
            Dim indent As Integer = writer.Indent
            writer.Indent = 0
            MyBase.RenderContents(writer)
            writer.Indent = indent
        End Sub
    End Class

End Namespace
