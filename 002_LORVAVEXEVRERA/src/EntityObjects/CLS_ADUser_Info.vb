Namespace EntityObjects
    ''' <summary>
    ''' Datos de una cuenta de Active Directory (CLS_ActiveDirectory.GetUserInfo).
    ''' </summary>
    Public Class CLS_ADUser_Info
        Public Property Enabled As Boolean
        ''' <summary>
        ''' Guid is nullable, so a missing value can be Nothing. Enabled, WhenCreated and
        ''' WhenChanged are not nullable, so unset they hold False and Date.MinValue.
        ''' </summary>
        Public Property Guid As Guid?
        Public Property SamAccountName As String
        Public Property Name As String
        Public Property GivenName As String
        Public Property Surname As String
        Public Property DisplayName As String
        Public Property Description As String
        Public Property UserPrincipalName As String
        ''' <summary>
        ''' LastLogon is nullable, unlike WhenCreated and WhenChanged, so an account without a
        ''' recorded logon can be told apart from one with a date.
        ''' </summary>
        Public Property LastLogon As Date?
        Public Property WhenCreated As Date
        Public Property WhenChanged As Date
    End Class
End Namespace
