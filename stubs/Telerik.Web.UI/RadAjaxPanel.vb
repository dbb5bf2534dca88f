' Stand-in for Telerik's RadAjaxPanel: a plain panel (no AJAX) holding the controls added to it.
Namespace Global.Telerik.Web.UI

    Public Class RadAjaxPanel
        Inherits System.Web.UI.WebControls.Panel
    End Class

End Namespace
