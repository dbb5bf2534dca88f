' Plain data holders with public fields and no logic, one per customer, token, vendor or access
' outcome, each pairing an Errors string array with the values that outcome reports.
Imports Personify.DataServices.Connect
Imports TIMSSSSO.Business
Imports System.Data.Services.Client
Imports TIMSS.Shared
Imports TIMSS.Shared.Constants
Imports TIMSS.Shared.Messages.Error
Imports Personify.DataServices.Connect15_02.Security
Imports Personify.DataServices.Connect15_02.Customer
Imports TIMSSSSO.Business.Constants
Imports TIMSS.Shared.Enums
Imports SSOCustomer = TIMSSSSO.Business.Entities.SSOCustomer

Namespace webservice
    Public Class SSOCustomerAuthenticateResult
        ''' <summary>
        ''' Fields have no initializers, so Errors stays Nothing rather than an empty array until
        ''' something assigns it, and Result starts as False.
        ''' </summary>
        Public Errors() As String
        Public Result As Boolean
    End Class

    Public Class CustomerAuthenticateAndGetCustomerIdResult
        Public Errors() As String
        Public Result As Boolean
        Public CustomerId As String
    End Class

    ''' <summary>
    ''' Carries both an existence flag and user details; UserName and Email remain Nothing unless
    ''' set, independently of UserExists.
    ''' </summary>
    Public Class SSOCustomerGetResult
        Public UserExists As Boolean
        Public UserName As String
        Public Email As String
        Public DisableAccountFlag As Boolean
        Public Errors() As String
    End Class

    Public Class SSOCustomerLogoutResult
        ''' <summary>
        ''' Errors is the only field here, so this type reports nothing beyond the errors
        ''' themselves.
        ''' </summary>
        Public Errors() As String
    End Class

    Public Class SSOCustomerRegisterResult
        Public Errors() As String
        Public Result As Boolean
        Public NewCustomerToken As String
    End Class

    Public Class SSOCustomerTokenIsValidResult
        Public Errors() As String
        Public Valid As Boolean
        ''' <summary>
        ''' Valid defaults to False, so an instance left unpopulated reads as an invalid token.
        ''' </summary>
        Public NewCustomerToken As String
    End Class

    Public Class SSODeleteAnonymizedCustomerResult
        Public Errors() As String
        Public Result As Boolean
    End Class

    Public Class SSODeleteDuplicateCustomerResult
        Public Errors() As String
        Public Result As Boolean
    End Class

    Public Class SSOVendorCustomerResult
        ''' <summary>
        ''' VendorCustomerAlreadyExist defaults to False, and the identifier and name strings below
        ''' are all Nothing until set.
        ''' </summary>
        Public VendorCustomerAlreadyExist As Boolean
        Public Username As String
        Public Email As String
        Public VendorCustomerId As String
        Public VendorUserName As String
        Public CustomerId As String
        Public Errors() As String
    End Class

    Public Class TIMSSCustomerIdentifierGetResult
        Public Errors() As String
        Public CustomerIdentifier As String
    End Class

    Public Class VendorSSOCustomerIdentifierGetResult
        Public Errors() As String
        Public CustomerIdentifier As String
    End Class

    Public Class VendorSSOCustomerIdentifierSetResult
        Public Errors() As String
        Public CustomerIdentifier As String
    End Class

    Public Class VendorTokenEncryptResult
        Public Errors() As String
        Public VendorToken As String
    End Class

    Public Class CustomerTokenDecryptResult
        Public Errors() As String
        Public CustomerToken As String
    End Class

    Public Class AuthorizeAccessResult
        Public Errors() As String
        Public Result As Boolean
    End Class

    Public Class SSOCustomerUpdateResult
        ''' <summary>
        ''' As in the other types, Result is False and Errors is Nothing until assigned.
        ''' </summary>
        Public Errors() As String
        Public Result As Boolean
    End Class
End Namespace
