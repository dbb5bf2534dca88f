''' <summary>
''' A token value: a vendor token carries the vendor's return URL, a customer token the single-use
''' customer token. ToString gives the text that New Token(String) reads back.
''' </summary>
Public Class Token

    Private ReadOnly _value As String

    Public Sub New(value As String)
        _value = value
    End Sub

    Public ReadOnly Property Value As String
        Get
            Return _value
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return _value
    End Function

End Class
