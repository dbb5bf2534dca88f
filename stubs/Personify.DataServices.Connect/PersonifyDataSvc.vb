' Stand-in for the Personify data service's request and answer types (PersonifyDataSvc): a stored
' procedure call and its rows as XML.
Imports System.Data.Services.Client

Namespace Global.Personify.DataServices.Connect.PersonifyDataSvc

    Public Class StoredProcedureRequest
        Public Property StoredProcedureName As String
        Public Property IsUserDefinedFunction As Boolean
        Public Property SPParameterList As DataServiceCollection(Of StoredProcedureParameter)
    End Class

    Public Class StoredProcedureParameter
        ''' <summary>The function's argument name; a leading "@" is dropped.</summary>
        Public Property Name As String
        Public Property Value As String
        ''' <summary>1 (input) as callers set it; every parameter is passed as an input.</summary>
        Public Property Direction As Integer
    End Class

    Public Class StoredProcedureOutput
        ''' <summary>&lt;Data&gt;&lt;Row&gt;&lt;column&gt;value&lt;/column&gt;...&lt;/Row&gt;...&lt;/Data&gt;</summary>
        Public Property Data As String
    End Class

End Namespace
