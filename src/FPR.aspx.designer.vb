Option Strict On
Option Explicit On

Partial Public Class FPR

    '''<summary>
    '''MainValidationSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MainValidationSummary As Generic.Foundation.WebControls.ValidationSummary
End Class
