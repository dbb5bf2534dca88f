' Turns an XML settings file into named groups of account fields and builds form rows for one
' group. ActiveAccountManagers loads the file once in its constructor. Each child of the single
' Settings element becomes an ActiveAccountManager, named after the element and holding one item
' per child of that element. Find picks a group by name, and InitDynamicFields uses it to add a
' label and a textbox per item to an HtmlTable. The lists are public and settable, so callers
' share them and can replace them after loading.
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml
Imports System.Linq
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Generic.Foundation.WebControls
Public Class ActiveAccountManager
    Dim _IsActiveAccountEnable As Boolean
    Dim _PersonifyActiveURL As String
    Dim _ActiveAccountManagerName As String
    ''' <summary>
    ''' Both constructors start this list empty, so Add can be called at once, and items keep the
    ''' order in which they were added.
    ''' </summary>
    Private _ActiveAccountList As List(Of ActiveAccountSettingItem)

    Public ReadOnly Property ActiveURL As String
        Get
            Return _PersonifyActiveURL
        End Get
    End Property
    Public ReadOnly Property IsActiveAccountEnable As Boolean
        Get
            Return _IsActiveAccountEnable
        End Get
    End Property

    Public Property ActiveAccountList As List(Of ActiveAccountSettingItem)
        Get
            Return _ActiveAccountList
        End Get
        Set(value As List(Of ActiveAccountSettingItem))
            _ActiveAccountList = value
        End Set
    End Property

    Public Property ActiveAccountManagerName As String
        Get
            Return _ActiveAccountManagerName
        End Get
        Set(value As String)
            _ActiveAccountManagerName = value
        End Set
    End Property


    Public Sub New(IsActive As Boolean, ActiveURL As String, ActiveAccountManagerName As String)
        _PersonifyActiveURL = ActiveURL
        _IsActiveAccountEnable = IsActive
        _ActiveAccountManagerName = ActiveAccountManagerName
        _ActiveAccountList = New List(Of ActiveAccountSettingItem)()
    End Sub

    ''' <summary>
    ''' Works like the other constructor but uses the fixed name ActiveAccount, which Find matches
    ''' in any letter case.
    ''' </summary>
    Public Sub New(IsActive As Boolean, ActiveURL As String)
        _PersonifyActiveURL = ActiveURL
        _IsActiveAccountEnable = IsActive
        _ActiveAccountManagerName = "ActiveAccount"
        _ActiveAccountList = New List(Of ActiveAccountSettingItem)()
    End Sub
End Class
Public Class ActiveAccountManagers
    Private _ActiveAccountManagerList As List(Of ActiveAccountManager)
    Public Property ActiveAccountManagerList As List(Of ActiveAccountManager)
        Get
            Return _ActiveAccountManagerList
        End Get
        Set(value As List(Of ActiveAccountManager))
            _ActiveAccountManagerList = value
        End Set
    End Property

    Public Sub New(path As String)
        _ActiveAccountManagerList = New List(Of ActiveAccountManager)()
        Dim _XmlDoc As New System.Xml.XmlDocument()
        Dim childNode As XmlNode, oActiveAccountMananger As ActiveAccountManager = Nothing
        Dim nodeList As XmlNodeList
        _XmlDoc.Load(path)
        nodeList = _XmlDoc.GetElementsByTagName("Settings")
        ' Only a document with exactly one Settings element is read. With none or several, the
        ' list stays empty and Find returns Nothing for every name.
        If (nodeList.Count = 1) Then
            For Each childNode In nodeList(0).ChildNodes
                oActiveAccountMananger = ConvertSettingsToObject(childNode)
                If (oActiveAccountMananger IsNot Nothing) Then
                    _ActiveAccountManagerList.Add(oActiveAccountMananger)
                End If
            Next
        End If


    End Sub
    Private Function ConvertSettingsToObject(oNode As XmlNode) As ActiveAccountManager
        Dim returnSettings As ActiveAccountManager = Nothing
        Dim oSettingItem As ActiveAccountSettingItem
        ' Enable and ActiveURL must be present on each group element, and Enable must be text that
        ' CBool accepts, such as True or False. A missing attribute makes .Value throw, which
        ' stops the whole load.
        returnSettings = New ActiveAccountManager(CBool(oNode.Attributes("Enable").Value), oNode.Attributes("ActiveURL").Value, oNode.Name)
        For Each Child As XmlNode In oNode.ChildNodes
            With Child
                ' Every item gets Require set to True, whatever the XML holds. The key, text and
                ' CaseSensitive attributes are required in the same way as the group attributes.
                oSettingItem = New ActiveAccountSettingItem(.Attributes("key").Value, .Attributes("text").Value, CBool(.Attributes("CaseSensitive").Value), True)
            End With
            returnSettings.ActiveAccountList.Add(oSettingItem)
        Next

        Return returnSettings
    End Function
    Public Function Find(strSettingName As String) As ActiveAccountManager
        Dim returnSetting As ActiveAccountManager = Nothing
        If String.IsNullOrEmpty(strSettingName) = False Then
            Dim oList As List(Of ActiveAccountManager)
            oList = (From oManger As ActiveAccountManager In _ActiveAccountManagerList
            Where oManger.ActiveAccountManagerName.ToLower().Equals(strSettingName.ToLower())).ToList()
            ' If two groups have names that differ only in case, both match and no group is
            ' returned; zero matches also give Nothing.
            If oList.Count = 1 Then
                returnSetting = oList(0)
            End If
        End If
        Return returnSetting
    End Function
    Public Sub InitDynamicFields(oTable As HtmlTable, strSettingName As String)
        Dim oManager As ActiveAccountManager = Find(strSettingName)
        If oManager IsNot Nothing Then
            For inx As Integer = 0 To oManager.ActiveAccountList.Count - 1
                Dim tr As New HtmlTableRow()
                Dim tdLabel As New HtmlTableCell()
                Dim tdSeperate As New HtmlTableCell()
                Dim tdTextbox As New HtmlTableCell()
                With oManager.ActiveAccountList(inx)
                    Dim oLabel As New FieldLabel()
                    ' Controls are named lbl_ or txt_ plus the item key, for example lbl_City and
                    ' txt_City for the key City, so keys must be unique within a group to keep IDs
                    ' apart.
                    oLabel.ID = "lbl_" & .PropertyName
                    oLabel.Text = .Text
                    tdLabel.Controls.Add(oLabel)
                    tr.Controls.Add(tdLabel)
                    tr.Controls.Add(tdSeperate)
                    Dim oTextbox As New System.Web.UI.WebControls.TextBox()
                    oTextbox.ID = "txt_" & .PropertyName
                    tdTextbox.Controls.Add(oTextbox)
                    tr.Controls.Add(tdTextbox)
                End With
                ' Inserting at index inx puts the new rows at the top in list order. With items A
                ' and B and one existing row R, the table ends as A, B, R.
                oTable.Controls.AddAt(inx, tr)
            Next
        End If

    End Sub
End Class
Public Class ActiveAccountSettingItem
    Private _PropertyName As String
    Private _Text As String
    Private _CaseSensitive As Boolean
    Private _Require As Boolean
    Public ReadOnly Property PropertyName As String
        Get
            Return _PropertyName
        End Get
    End Property
    Public ReadOnly Property Text As String
        Get
            Return _Text
        End Get
    End Property

    Public ReadOnly Property CaseSensitive As Boolean
        Get
            Return _CaseSensitive
        End Get
    End Property
    Public ReadOnly Property Require As Boolean
        Get
            Return _Require
        End Get
    End Property

    Public Sub New(Key As String, Value As String, IsCaseSensitive As Boolean, IsRequire As Boolean)
        _PropertyName = Key
        _Text = Value
        _CaseSensitive = IsCaseSensitive
        _Require = IsRequire

    End Sub
End Class
