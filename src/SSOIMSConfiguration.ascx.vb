' Picks one of several configuration user controls from the "s" query value and hosts it inside an
' AJAX panel, and sends users without a session UserId to the admin login page. During Init the
' chosen control is loaded first. Then each submenu link in the panel bar that has a NavigateUrl
' is rewritten to point back at the current page with that link's own query string. Load runs the
' session check afterwards, so the hosted control is already in the tree when the redirect
' decision is made.
Imports TIMSSSSO.Business
Imports System.Security.Cryptography
Imports Generic.Foundation.WebControls.UI
Imports System.ComponentModel
Imports System

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Web.HttpResponse
Imports Personify.DataServices.Connect
Imports System.xml
Imports TIMSS.Common.Web
Imports TIMSS.Common.Foundation
Imports System.Data.Services
Imports TIMSS.Common.Entities


Public MustInherit Class SSOIMSConfiguration
    Inherits System.Web.UI.UserControl

    Protected WithEvents ajaxPanel As Global.Telerik.Web.UI.RadAjaxPanel

    Protected WithEvents PanelBarList As Global.Telerik.Web.UI.RadPanelBar

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Loading the screen here rather than in Load recreates the dynamic control on each request,
    ''' including postbacks, before its view state and events are processed.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
        Dim menuItem As Telerik.Web.UI.RadPanelItem
        Dim subMenuItem As Telerik.Web.UI.RadPanelItem
        LoadScreen(Request("s"))
        For Each menuItem In PanelBarList.Items
            For Each subMenuItem In menuItem.Items
                If (Not String.IsNullOrEmpty(subMenuItem.NavigateUrl)) Then
                    ' Any existing query is cut off first so repeated navigation never piles up
                    ' parameters.
                    If (Request.Url.AbsoluteUri.IndexOf("?") > 0) Then
                        subMenuItem.NavigateUrl = Request.Url.AbsoluteUri.Remove(Request.Url.AbsoluteUri.IndexOf("?")) + "?" + subMenuItem.NavigateUrl
                    Else
                        subMenuItem.NavigateUrl = Request.Url.AbsoluteUri + "?" + subMenuItem.NavigateUrl
                    End If

                End If
            Next
        Next
    End Sub

#End Region


#Region "Page Events"

#Region "Page Load"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Redirects when the UserId session entry is absent or empty; passing True ends the
            ' current response.
            If Session("UserId") Is Nothing OrElse String.IsNullOrEmpty(Session("UserId").ToString()) Then
                Response.Redirect("AdminLogin.aspx", True)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Maps screen ids "1" to "6" to user control files; a missing id falls back to the vendor
    ''' screen, while an unrecognised id leaves ctrlName empty so nothing is added.
    ''' </summary>
    Private Sub LoadScreen(screenId As String)
        Dim ctrlName As String = String.Empty
        Dim ImsControl As System.Web.UI.Control
        If Not String.IsNullOrEmpty(screenId) Then
            Select Case screenId
                Case "1"
                    ctrlName = "SSOVendor.ascx"
                Case "2"
                    ctrlName = "SSOVendorEmail.ascx"
                Case "3"
                    ctrlName = "RoleConfiguration.ascx"
                Case "4"
                    ctrlName = "VendorManagement.ascx"
                Case "5"
                    ctrlName = "CusRoleManagement.ascx"
                Case "6"
                    ctrlName = "SSOWebService.ascx"
            End Select

        Else
            'Default control will be vendor
            ctrlName = "SSOVendor.ascx"
        End If
        If Not String.IsNullOrEmpty(ctrlName) Then
            ImsControl = LoadControl(ctrlName)
            ajaxPanel.Controls.Add(ImsControl)

        End If
    End Sub

#End Region

#End Region

End Class
