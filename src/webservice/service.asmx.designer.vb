Option Strict On
Option Explicit On

Namespace webservice
Partial Public Class service
    Inherits System.Web.Services.WebService

    'Required by the Web Services Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()

        'This call is required by the Web Services Designer.
        InitializeComponent()

        'Add your own initialization code after the InitializeComponent() call

    End Sub

    'Component Designer generated code
    'Required by the Web Services Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    'Clean up any resources being used.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing AndAlso Not components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
