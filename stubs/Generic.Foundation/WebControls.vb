' Stand-in for Generic.Foundation's web controls: the standard ASP.NET controls under the names the site's
' markup and code use, and BusinessValidator, which a page fails from code to show a message in its summary.
Imports System.Web.UI.WebControls

Namespace Global.Generic.Foundation.WebControls

    Public Class Label
        Inherits System.Web.UI.WebControls.Label
    End Class

    ''' <summary>The caption of a form field.</summary>
    Public Class FieldLabel
        Inherits Label
    End Class

    Public Class TextBox
        Inherits System.Web.UI.WebControls.TextBox
    End Class

    Public Class Button
        Inherits System.Web.UI.WebControls.Button
    End Class

    Public Class CheckBox
        Inherits System.Web.UI.WebControls.CheckBox
    End Class

    Public Class HyperLink
        Inherits System.Web.UI.WebControls.HyperLink
    End Class

    Public Class RequiredFieldValidator
        Inherits System.Web.UI.WebControls.RequiredFieldValidator
    End Class

    Public Class RegularExpressionValidator
        Inherits System.Web.UI.WebControls.RegularExpressionValidator
    End Class

    Public Class ValidationSummary
        Inherits System.Web.UI.WebControls.ValidationSummary
    End Class

    ''' <summary>
    ''' Valid when the page validates; Fail(message) makes it (and so the page) invalid, and the page's
    ''' ValidationSummary shows the message. It shows nothing where it stands.
    ''' </summary>
    Public Class BusinessValidator
        Inherits CustomValidator

        Public Sub New()
            Display = ValidatorDisplay.None
            EnableClientScript = False
        End Sub

        Public Sub Fail(message As String)
            ErrorMessage = message
            IsValid = False
        End Sub

    End Class

End Namespace
