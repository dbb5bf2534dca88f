Option Strict On
Option Explicit On


Namespace usercontrols
Partial Public Class RegisterUserControl
	
	'''<summary>
	'''FirstNameLabel control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents FirstNameLabel As Global.Generic.Foundation.WebControls.FieldLabel
	
	'''<summary>
	'''FirstNameRequiredFieldValidator control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents FirstNameRequiredFieldValidator As Global.Generic.Foundation.WebControls.RequiredFieldValidator
	
	'''<summary>
	'''LastNameLabel control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents LastNameLabel As Global.Generic.Foundation.WebControls.FieldLabel
	
	'''<summary>
	'''LastNameRequiredFieldValidator control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents LastNameRequiredFieldValidator As Global.Generic.Foundation.WebControls.RequiredFieldValidator
	
	'''<summary>
	'''ExtraFieldsPlaceHolder control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected ExtraFieldsPlaceHolder As Global.System.Web.UI.WebControls.PlaceHolder
	
	'''<summary>
	'''InstructionLabel control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents InstructionLabel As Global.Generic.Foundation.WebControls.Label
	
	'''<summary>
	'''UsernameLabel control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents UsernameLabel As Global.Generic.Foundation.WebControls.FieldLabel
	
	'''<summary>
	'''UsernameTextBox control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents UsernameTextBox As Global.Generic.Foundation.WebControls.TextBox
	
	'''<summary>
	'''LastNameTextBox control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents LastNameTextBox As Global.Generic.Foundation.WebControls.TextBox
	
	'''<summary>
	'''FirstNameTextBox control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents FirstNameTextBox As Global.Generic.Foundation.WebControls.TextBox
	
	'''<summary>
	'''PasswordLabel control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents PasswordLabel As Global.Generic.Foundation.WebControls.FieldLabel
	
	'''<summary>
	'''PasswordTextBox control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents PasswordTextBox As Global.Generic.Foundation.WebControls.TextBox
	
	'''<summary>
	'''ConfirmPasswordLabel control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents ConfirmPasswordLabel As Global.Generic.Foundation.WebControls.FieldLabel
	
	'''<summary>
	'''ConfirmPasswordTextBox control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents ConfirmPasswordTextBox As Global.Generic.Foundation.WebControls.TextBox
	
	'''<summary>
	'''EmailLabel control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents EmailLabel As Global.Generic.Foundation.WebControls.FieldLabel
	
	'''<summary>
	'''EmailTextBox control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents EmailTextBox As Global.Generic.Foundation.WebControls.TextBox
	
	'''<summary>
	'''SubmitButton control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents SubmitButton As Global.Generic.Foundation.WebControls.Button
	
	'''<summary>
	'''CancelButton control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents CancelButton As Global.Generic.Foundation.WebControls.Button
	
	'''<summary>
	'''UsernameRequiredFieldValidator control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents UsernameRequiredFieldValidator As Global.Generic.Foundation.WebControls.RequiredFieldValidator
	
	'''<summary>
	'''PasswordRequiredFieldValidator control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents PasswordRequiredFieldValidator As Global.Generic.Foundation.WebControls.RequiredFieldValidator
	
	'''<summary>
	'''ConfirmPasswordRequiredFieldValidator control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents ConfirmPasswordRequiredFieldValidator As Global.Generic.Foundation.WebControls.RequiredFieldValidator
	
	'''<summary>
	'''EmailRequiredFieldValidator control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents EmailRequiredFieldValidator As Global.Generic.Foundation.WebControls.RequiredFieldValidator
	
	'''<summary>
	'''CustomBusinessValidator control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents CustomBusinessValidator As Global.Generic.Foundation.WebControls.BusinessValidator
	
	'''<summary>
	'''UserNameRegularExpressionValidator control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents UserNameRegularExpressionValidator As Global.Generic.Foundation.WebControls.RegularExpressionValidator
	
	'''<summary>
	'''EmailRegularExpressionValidator control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents EmailRegularExpressionValidator As Global.Generic.Foundation.WebControls.RegularExpressionValidator
	
	'''<summary>
	'''PasswordRegularExpressionValidator control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents PasswordRegularExpressionValidator As Global.Generic.Foundation.WebControls.RegularExpressionValidator
End Class
End Namespace
