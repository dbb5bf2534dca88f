Namespace usercontrols
''' <summary>
''' The member enters a member ID (the TIMSS customer identifier); CustomerEmail is the e-mail of the SSO
''' customer linked to it, or "" when there is none.
''' </summary>
Public Class LookUpEmailUserControl
    Inherits UserControlBase

#Region "Webforms controls"
    Protected WithEvents InstructionLabel As Generic.Foundation.WebControls.Label
    Protected WithEvents MemberIdLabel As Generic.Foundation.WebControls.FieldLabel
    Protected WithEvents MemberIdTextBox As Generic.Foundation.WebControls.TextBox
    Protected WithEvents MemberIdRequiredFieldValidator As Generic.Foundation.WebControls.RequiredFieldValidator
    Protected WithEvents LookUpButton As Generic.Foundation.WebControls.Button
#End Region

    Private _customerEmail As String

    Public Property InstructionLabelText() As String
        Get
            Return InstructionLabel.Text
        End Get
        Set(ByVal value As String)
            InstructionLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' On a postback, the e-mail of the customer whose member ID is in the text box; "" otherwise.
    ''' </summary>
    Public ReadOnly Property CustomerEmail() As String
        Get
            If _customerEmail Is Nothing Then
                _customerEmail = String.Empty
                Dim memberId As String = If(MemberIdTextBox.Text, String.Empty).Trim()
                If IsPostBack AndAlso memberId <> String.Empty Then
                    Dim c As New Business.Customer
                    c.LoadByTIMSSCustomerId(memberId)
                    If Not String.IsNullOrEmpty(c.Email) Then
                        _customerEmail = c.Email
                    End If
                End If
            End If
            Return _customerEmail
        End Get
    End Property

End Class
End Namespace
