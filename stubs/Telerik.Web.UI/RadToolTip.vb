' Stand-in for Telerik's RadToolTip: after Show() it renders its child controls (the message) in a visible
' box, centred in the browser window, that the reader closes; before Show() it renders nothing.
Imports System.Web.UI

Namespace Global.Telerik.Web.UI

    Public Enum ToolTipPosition
        Center
    End Enum

    Public Enum ToolTipRelativeDisplay
        BrowserWindow
    End Enum

    Public Enum ToolTipAnimation
        Fade
    End Enum

    Public Enum ToolTipHideEvent
        ManualClose
    End Enum

    Public Class RadToolTip
        Inherits System.Web.UI.WebControls.WebControl

        Private _shown As Boolean

        Public Property Position As ToolTipPosition
        Public Property RelativeTo As ToolTipRelativeDisplay
        Public Property Animation As ToolTipAnimation
        ''' <summary>Milliseconds; only an automatic hide would use it, and ManualClose waits for the reader.</summary>
        Public Property HideDelay As Integer
        Public Property HideEvent As ToolTipHideEvent
        ''' <summary>The box is positioned against the browser window, so it shows the same wherever it sits.</summary>
        Public Property RenderInPageRoot As Boolean

        Public Sub Show()
            _shown = True
        End Sub

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            If _shown Then MyBase.Render(writer)
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            Style("position") = "fixed"
            Style("left") = "50%"
            Style("top") = "50%"
            Style("transform") = "translate(-50%, -50%)"
            Style("z-index") = "1000"
            Style("background") = "#fff"
            Style("border") = "1px solid #888"
            Style("padding") = "4px"
            If Animation = ToolTipAnimation.Fade Then Style("transition") = "opacity 0.3s"
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            If HideEvent = ToolTipHideEvent.ManualClose Then
                writer.AddAttribute(HtmlTextWriterAttribute.Href, "#")
                writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "var box=this.parentNode;box.style.opacity=0;setTimeout(function(){box.style.display='none';},300);return false;", False)
                writer.AddStyleAttribute(HtmlTextWriterStyle.Position, "absolute")
                writer.AddStyleAttribute("right", "4px")
                writer.RenderBeginTag(HtmlTextWriterTag.A)
                writer.Write("Close")
                writer.RenderEndTag()
            End If
            RenderChildren(writer)
        End Sub

    End Class

End Namespace
