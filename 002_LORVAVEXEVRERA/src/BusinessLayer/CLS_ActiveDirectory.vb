' Reads Windows domain accounts through System.DirectoryServices: it checks passwords, tests an
' LDAP bind and copies user principals into CLS_ADUser_Info objects. Each public lookup opens a
' PrincipalContext, either for the current domain under the caller's identity or for a named
' server with given credentials. It then finds UserPrincipal objects and passes each one to the
' private GetUserInfo, which does the copying. Contexts and principals are disposed before each
' call returns, so nothing is kept between calls.
Imports LORVAVEX.Evrera.EntityObjects
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Namespace BusinessLayer
Public Class CLS_ActiveDirectory
    ''' <summary>
    ''' Determines whether the specified user name and password is valid within this domain.
    ''' </summary>
    ''' <param name="UserName">Name of the user.</param>
    ''' <param name="Password">The password.</param>
    ''' <returns>
    ''' 	<c>true</c> if the specified user name and password is valid; otherwise, <c>false</c>.
    ''' </returns>
    Public Shared Function ValidateCredentials(ByVal ServerName As String, ByVal UserName As String, ByVal Password As String) As Boolean
        ' The context is created outside the Try block, so a failure to reach the server
        ' propagates to the caller. Only errors inside the validation itself turn into False.
        Using PrincipalContext As New PrincipalContext(ContextType.Domain, ServerName)
            Try
                Return PrincipalContext.ValidateCredentials(UserName, Password)
            Catch
                Return False
            End Try
        End Using
    End Function
    Public Shared Function CheckConnection(ByVal ServerName As String, ByVal UserName As String, ByVal Password As String) As String
        ' With no user name, the entry binds under the caller's own Windows identity instead of
        ' explicit credentials.
        If String.IsNullOrEmpty(UserName) Then
            Using DirectoryEntry As New DirectoryEntry(String.Format("LDAP://{0}", ServerName))
                Return CheckConnection(DirectoryEntry)
            End Using
        Else
            Using DirectoryEntry As New DirectoryEntry(String.Format("LDAP://{0}", ServerName), UserName, Password)
                Return CheckConnection(DirectoryEntry)
            End Using
        End If
    End Function
    Private Shared Function CheckConnection(ByVal de As DirectoryEntry) As String
        Try
            Using ds As New DirectorySearcher(de)
                ' The search forces the actual bind. A success returns the literal "OK", and any
                ' failure returns the exception text instead of throwing, so callers compare the
                ' result against "OK".
                ds.FindOne()
                Return "OK"
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    Public Shared Function GetCurrentUser() As CLS_ADUser_Info
        Using pc As New PrincipalContext(ContextType.Domain)
            ' UserPrincipal.Current resolves the identity that the current thread runs under.
            Dim user As UserPrincipal = UserPrincipal.Current
            Return GetUserInfo(user)
        End Using
    End Function
    Public Shared Function GetUserInfo(ByVal ServerName As String, ByVal UserName As String, ByVal Password As String, ByVal UserToSearch As String) As CLS_ADUser_Info
        Using pc As New PrincipalContext(ContextType.Domain, ServerName, UserName, Password)
            ' FindByIdentity returns Nothing when no account matches, and GetUserInfo turns that
            ' into a Nothing result.
            Using user As UserPrincipal = UserPrincipal.FindByIdentity(pc, IdentityType.SamAccountName, UserToSearch)
                Return GetUserInfo(user)
            End Using
        End Using
    End Function
    Public Shared Function GetUserInfo(ByVal ServerName As String, ByVal UserName As String, ByVal Password As String, ByVal GuidToSearch As Guid) As CLS_ADUser_Info
        Using pc As New PrincipalContext(ContextType.Domain, ServerName, UserName, Password)
            Using user As UserPrincipal = UserPrincipal.FindByIdentity(pc, IdentityType.Guid, GuidToSearch.ToString)
                Return GetUserInfo(user)
            End Using
        End Using
    End Function
    Public Shared Function GetUserInfo(ByVal UserToSearch As String) As CLS_ADUser_Info
        Using pc As New PrincipalContext(ContextType.Domain)
            Using user As UserPrincipal = UserPrincipal.FindByIdentity(pc, IdentityType.SamAccountName, UserToSearch)
                Return GetUserInfo(user)
            End Using
        End Using
    End Function
    Public Shared Function GetUserInfo(ByVal GuidToSearch As Guid) As CLS_ADUser_Info
        Using pc As New PrincipalContext(ContextType.Domain)
            Using user As UserPrincipal = UserPrincipal.FindByIdentity(pc, IdentityType.Guid, GuidToSearch.ToString)
                Return GetUserInfo(user)
            End Using
        End Using
    End Function
    Private Shared Function GetUserInfo(ByVal user As UserPrincipal) As CLS_ADUser_Info
        ' Any principal whose structural class is not "user" (compared after trimming, ignoring
        ' case) yields Nothing, and so does a missing principal.
        If user IsNot Nothing AndAlso user.StructuralObjectClass IsNot Nothing AndAlso user.StructuralObjectClass.Trim.ToUpper = "USER" Then
            Dim oADUser_Info As New CLS_ADUser_Info
            With oADUser_Info
                ' Enabled is nullable on the principal; an unknown state is stored as False. An
                ' unknown LastLogon is stored as the default date.
                .Enabled = If(user.Enabled, False)
                .Guid = user.Guid
                .SamAccountName = user.SamAccountName
                .Name = user.Name
                .GivenName = user.GivenName
                .Surname = user.Surname
                .DisplayName = user.DisplayName
                .Description = user.Description
                .LastLogon = If(user.LastLogon, Nothing)
                .UserPrincipalName = user.UserPrincipalName
                ' WhenCreated and WhenChanged are not exposed by UserPrincipal, so they are read
                ' from the raw directory entry.
                Using de As [DirectoryServices].[DirectoryEntry] = TryCast(user.GetUnderlyingObject(), [DirectoryServices].[DirectoryEntry])
                    Dim oTemp As Object = Nothing 'Objeto temporal'
                    oTemp = de.Properties("WhenCreated").Value
                    ' A missing or DBNull attribute leaves the matching field at its default
                    ' instead of failing the cast.
                    If oTemp IsNot Nothing AndAlso Not IsDBNull(oTemp) Then
                        .WhenCreated = CType(oTemp, Date)
                    End If
                    oTemp = de.Properties("WhenChanged").Value
                    If oTemp IsNot Nothing AndAlso Not IsDBNull(oTemp) Then
                        .WhenChanged = CType(oTemp, Date)
                    End If
                End Using
            End With
            Return oADUser_Info
        Else
            Return Nothing
        End If
    End Function
    Private Shared Function GetAllUsersInfo(ByVal Context As PrincipalContext) As List(Of CLS_ADUser_Info)
        Using Search As New PrincipalSearcher(New UserPrincipal(Context))
            Dim oColADUsersInfo As New List(Of CLS_ADUser_Info)
            Using Results As PrincipalSearchResult(Of Principal) = Search.FindAll()
                ' Each search result is cast to UserPrincipal and disposed right after its data
                ' has been copied.
                For Each user As UserPrincipal In Results
                    Using user
                        ' An entry that GetUserInfo rejects is still added, so the returned list
                        ' can contain Nothing items.
                        oColADUsersInfo.Add(GetUserInfo(user))
                    End Using
                Next
            End Using
            Return oColADUsersInfo
        End Using
    End Function
    Public Shared Function GetAllUsers(ByVal ServerName As String, ByVal UserName As String, ByVal Password As String) As List(Of CLS_ADUser_Info)
        ' An empty user name means the caller's own credentials are used, as in CheckConnection.
        If String.IsNullOrEmpty(UserName) Then
            Using Context As New PrincipalContext(ContextType.Domain, ServerName)
                Return GetAllUsersInfo(Context)
            End Using
        Else
            Using Context As New PrincipalContext(ContextType.Domain, ServerName, UserName, Password)
                Return GetAllUsersInfo(Context)
            End Using
        End If
    End Function
    Public Shared Function GetAllUsers() As List(Of CLS_ADUser_Info)
        Using Context As New PrincipalContext(ContextType.Domain)
            Return GetAllUsersInfo(Context)
        End Using
    End Function
End Class
End Namespace
