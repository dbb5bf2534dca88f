Imports Generic.Foundation.WebControls
''' <summary>
''' Adds no page logic beyond what LoginUserBase provides.
''' </summary>
Public Class FPR
    Inherits LoginUserBase

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "PageEvents"


#Region "Page_Init"
    ''' <summary>
    ''' Runs on the Init event, before Load, and calls InitializeComponent, whose body is empty
    ''' here.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub
#End Region

#Region "Page_Load"
    ''' <summary>
    ''' Handles Load but does nothing, so this page adds no load-time work of its own.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

    End Sub
#End Region


#End Region

End Class
