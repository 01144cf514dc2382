' Holds one licence record as private fields behind plain Get/Set properties, with no checks or
' logic of its own. Until a property is set, strings are "", numbers are 0, booleans are False and
' dates are Date.MinValue. Each enum starts at its zero member, so a new record reads as a Demo
' licence with Active status. With Option Strict On, code that reads or writes the enums as
' numbers must convert them explicitly.
Option Explicit On
Option Strict On
Imports Microsoft.VisualBasic

Namespace EntityObjects
Public Class CLS_LicenseInfo
    ''' <summary>
    ''' The values 0 and 1 are set explicitly, so converting to an integer always gives these
    ''' numbers, whatever the order of the members.
    ''' </summary>
    Public Enum eType
        Demo = 0
        Definitive = 1
    End Enum

    ''' <summary>
    ''' Active is 0, so a record whose status was never set reads as Active, not Expired.
    ''' </summary>
    Public Enum eStatus
        Active = 0
        Expired = 1
    End Enum


    Private m_Id As Integer
    ''' <summary>
    ''' String fields start as "" instead of Nothing, so their getters return an empty string until
    ''' something sets them.
    ''' </summary>
    Private m_SerialKey As String = ""
    Private m_ClientId As Integer
    ''' <summary>
    ''' Date fields left unset keep Date.MinValue. Code that compares expiry or verification dates
    ''' sees such a date as earlier than any real one.
    ''' </summary>
    Private m_CreationDate As Date
    Private m_ExpirationDate As Date
    Private m_MaximumProjects As Integer
    Private m_MaximumUsers As Integer
    Private m_Status As eStatus
    Private m_VerificationDate As Date
    ''' <summary>
    ''' LicenseType reads and writes this field. Its name differs from the property name.
    ''' </summary>
    Private m_Type As eType
    Private m_LicenseKey As String = ""
    Private m_Initial As Boolean
    Private m_SecurityCode As String = ""
    Private m_Email As String = ""
    Private m_SecretQuestion As String = ""
    Private m_SecretAnswer As String = ""
    Private m_IsLibrary As Boolean
    Private m_LibraryName As String = ""
    Private m_Comment As String = ""
    Private m_IsMaster As Boolean
    ''' <summary>
    ''' The enum type for this field comes from CLS_ClientInfo. Its default is whichever member of
    ''' that enum has the value 0.
    ''' </summary>
    Private m_ClientType As CLS_ClientInfo.eClientType

    Public Property Id() As Integer
        Get
            Return Me.m_Id
        End Get
        Set(ByVal value As Integer)
            Me.m_Id = value
        End Set
    End Property

    Public Property SerialKey() As String
        Get
            Return Me.m_SerialKey
        End Get
        Set(ByVal value As String)
            Me.m_SerialKey = value
        End Set
    End Property

    Public Property ClientId() As Integer
        Get
            Return Me.m_ClientId
        End Get
        Set(ByVal value As Integer)
            Me.m_ClientId = value
        End Set
    End Property

    Public Property CreationDate() As Date
        Get
            Return Me.m_CreationDate
        End Get
        Set(ByVal value As Date)
            Me.m_CreationDate = value
        End Set
    End Property

    Public Property ExpirationDate() As Date
        Get
            Return Me.m_ExpirationDate
        End Get
        Set(ByVal value As Date)
            Me.m_ExpirationDate = value
        End Set
    End Property

    Public Property MaximumProjects() As Integer
        Get
            Return Me.m_MaximumProjects
        End Get
        Set(ByVal value As Integer)
            Me.m_MaximumProjects = value
        End Set
    End Property

    Public Property MaximumUsers() As Integer
        Get
            Return Me.m_MaximumUsers
        End Get
        Set(ByVal value As Integer)
            Me.m_MaximumUsers = value
        End Set
    End Property

    Public Property Status() As eStatus
        Get
            Return Me.m_Status
        End Get
        Set(ByVal value As eStatus)
            Me.m_Status = value
        End Set
    End Property

    Public Property VerificationDate() As Date
        Get
            Return Me.m_VerificationDate
        End Get
        Set(ByVal value As Date)
            Me.m_VerificationDate = value
        End Set
    End Property

    ''' <summary>
    ''' The property is named LicenseType, not Type. Code that binds by name must use LicenseType.
    ''' </summary>
    Public Property LicenseType() As eType
        Get
            Return Me.m_Type
        End Get
        Set(ByVal value As eType)
            Me.m_Type = value
        End Set
    End Property

    Public Property LicenseKey() As String
        Get
            Return Me.m_LicenseKey
        End Get
        Set(ByVal value As String)
            Me.m_LicenseKey = value
        End Set
    End Property

    Public Property Initial() As Boolean
        Get
            Return Me.m_Initial
        End Get
        Set(ByVal value As Boolean)
            Me.m_Initial = value
        End Set
    End Property

    Public Property SecurityCode() As String
        Get
            Return Me.m_SecurityCode
        End Get
        Set(ByVal value As String)
            Me.m_SecurityCode = value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return Me.m_Email
        End Get
        Set(ByVal value As String)
            Me.m_Email = value
        End Set
    End Property

    ''' <summary>
    ''' The setter here uses the parameter name Value. VB is case-insensitive, so it behaves the
    ''' same as the other setters.
    ''' </summary>
    Public Property SecretQuestion() As String
        Get
            Return Me.m_SecretQuestion
        End Get
        Set(ByVal Value As String)
            Me.m_SecretQuestion = Value
        End Set
    End Property

    Public Property SecretAnswer() As String
        Get
            Return Me.m_SecretAnswer
        End Get
        Set(ByVal Value As String)
            Me.m_SecretAnswer = Value
        End Set
    End Property

    Public Property IsLibrary() As Boolean
        Get
            Return Me.m_IsLibrary
        End Get
        Set(ByVal value As Boolean)
            Me.m_IsLibrary = value
        End Set
    End Property

    Public Property LibraryName() As String
        Get
            Return Me.m_LibraryName
        End Get
        Set(ByVal value As String)
            Me.m_LibraryName = value
        End Set
    End Property

    ''' <summary>
    ''' These last three properties use the field names without Me., which has no effect on their
    ''' behaviour.
    ''' </summary>
    Public Property Comment() As String
        Get
            Return m_Comment
        End Get
        Set(value As String)
            m_Comment = value
        End Set
    End Property

    Public Property IsMaster() As Boolean
        Get
            Return m_IsMaster
        End Get
        Set(value As Boolean)
            m_IsMaster = value
        End Set
    End Property

    Public Property ClientType As CLS_ClientInfo.eClientType
        Get
            Return m_ClientType
        End Get
        Set(value As CLS_ClientInfo.eClientType)
            m_ClientType = value
        End Set
    End Property

End Class
End Namespace
