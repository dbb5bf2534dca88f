Option Strict On
Option Explicit On

Partial Public Class ForgotPasswordResetComplete

    '''<summary>
    '''MessagePasswordChangedLabel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MessagePasswordChangedLabel As Generic.Foundation.WebControls.Label

    '''<summary>
    '''MessageFollowLinkLabel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MessageFollowLinkLabel As Generic.Foundation.WebControls.FieldLabel

    '''<summary>
    '''LoginHyperLink control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LoginHyperLink As Generic.Foundation.WebControls.HyperLink
End Class
