Option Explicit On
Option Strict On
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Namespace EntityObjects
''' <summary>
''' One project record: server, database, user and password for several data sources, plus library
''' and license links. It is a plain holder, and setters do no checks.
''' </summary>
Public Class CLS_ProjectInfo

    ''' <summary>
    ''' Name strings for this record's fields. The text must match the stored names exactly. Some
    ''' constant names differ from their strings, so Id is "CVE_ENC" and CreationDate is "FHA_ALTA".
    ''' Look up by the constant, not by its text.
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' FieldName covers ids, project data, the Ebook, Config, Password and Minetra sources, and
        ''' license data. There are no constants for ClientId, ConfigurationName, ImageName,
        ''' IdSerial, Comment, the Library fields or the Estuder fields, so those values cannot be
        ''' named through FieldName.
        ''' </summary>
        Public Const Id As String = "CVE_ENC"
        Public Const CreationDate As String = "FHA_ALTA"
        ''' <summary>
        ''' ProjectId has no matching property on this class. Only Id is mapped, and its constant is
        ''' "CVE_ENC".
        ''' </summary>
        Public Const ProjectId As String = "PROJECTID"
        Public Const ProjectKey As String = "PROJECTKEY"
        Public Const ProjectCode As String = "PROJECTCODE"
        Public Const ProjectName As String = "PROJECTNAME"
        ''' <summary>
        ''' The Ebook, Password and Minetra groups each pair four constants with four properties of
        ''' the same names. For these, FieldName.X and property X refer to the same value.
        ''' </summary>
        Public Const EbookDatabase As String = "EBOOKDATABASE"
        Public Const EbookPassword As String = "EBOOKPASSWORD"
        Public Const EbookServer As String = "EBOOKSERVER"
        Public Const EbookUser As String = "EBOOKUSER"
        ''' <summary>
        ''' The four Config constants name fields that this class has no property for.
        ''' ConfigurationName is a separate property and has no constant.
        ''' </summary>
        Public Const ConfigDatabase As String = "CONFIGDATABASE"
        Public Const ConfigPassword As String = "CONFIGPASSWORD"
        Public Const ConfigServer As String = "CONFIGSERVER"
        Public Const ConfigUser As String = "CONFIGUSER"
        Public Const PasswordDatabase As String = "PASSWORDDATABASE"
        Public Const PasswordPassword As String = "PASSWORDPASSWORD"
        Public Const PasswordServer As String = "PASSWORDSERVER"
        Public Const PasswordUser As String = "PASSWORDUSER"
        Public Const MinetraDatabase As String = "MINETRADATABASE"
        Public Const MinetraPassword As String = "MINETRAPASSWORD"
        Public Const MinetraServer As String = "MINETRASERVER"
        Public Const MinetraUser As String = "MINETRAUSER"
        Public Const LicenseObjectId As String = "LICENSEOBJECTID"
        Public Const LicenseSerial As String = "LICENSESERIAL"
        Public Const Consecutivo As String = "CONSECUTIVO"
        ''' <summary>
        ''' The constant is ExeVersion, the property is Exe_Version, and the string is
        ''' "EXE_VERSION".
        ''' </summary>
        Public Const ExeVersion As String = "EXE_VERSION"
    End Class

    ''' <summary>
    ''' Integer fields start at 0, and LibraryPrice starts at 0D.
    ''' </summary>
    Private m_Id As Integer
    ''' <summary>
    ''' ClientId starts at 0 like Id, but it has no FieldName constant.
    ''' </summary>
    Private m_ClientId As Integer
    ''' <summary>
    ''' String fields start as "" so getters do not return Nothing on a new object.
    ''' </summary>
    Private m_PasswordServer As String = ""
    ''' <summary>
    ''' The Estuder server, database, user and password fields form a fourth source group beside
    ''' Password, Ebook and Minetra. Unlike those three, it has no FieldName constants.
    ''' </summary>
    Private m_EstuderServer As String = ""
    Private m_EbookServer As String = ""
    Private m_PasswordDatabase As String = ""
    Private m_EstuderDatabase As String = ""
    Private m_EbookDatabase As String = ""
    Private m_PassWordUser As String = ""
    Private m_EstuderUser As String = ""
    Private m_EbookUser As String = ""
    ''' <summary>
    ''' Each password field holds its text exactly as it was set, and the getter returns it
    ''' unchanged. Nothing in this class transforms or clears it.
    ''' </summary>
    Private m_PasswordPassword As String = ""
    Private m_EstuderPassword As String = ""
    Private m_EbookPassword As String = ""
    Private m_ConfigurationName As String = ""
    ''' <summary>
    ''' A new record reports the date built here rather than the Date default. Code that tests for
    ''' "no date" has to compare against this value.
    ''' </summary>
    Private m_CreationDate As Date = New Date(1900, 1, 1)
    Private m_ImageName As String = ""
    Private m_IdSerial As Integer
    Private m_Comment As String = ""
    Private m_ProjectKey As String = ""
    Private m_LibraryCategory As Integer
    ''' <summary>
    ''' A LibraryPrice of 0D reads the same whether it was never set or was set to zero.
    ''' </summary>
    Private m_LibraryPrice As Decimal
    Private m_LibraryName As String = ""
    ''' <summary>
    ''' This one has no initializer, so Exe_Version returns Nothing until it is set. Callers must
    ''' handle that case, unlike the other strings here.
    ''' </summary>
    Private m_Exe_Version As String

    ''' <summary>
    ''' The field is spelled m_LicenceObjectId. It backs the LicenseObjectId property.
    ''' </summary>
    Private m_LicenceObjectId As String = ""
    Private m_LicenseSerial As String = ""
    Private m_ProjectName As String = ""
    Private m_ProjectCode As String = ""

    ''' <summary>
    ''' The Minetra fields follow the same server, user, password and database pattern as the other
    ''' source groups, with the same "" start.
    ''' </summary>
    Private m_MinetraServer As String = ""
    Private m_MinetraUser As String = ""
    Private m_MinetraPassword As String = ""
    Private m_MinetraDatabase As String = ""
    ''' <summary>
    ''' Consecutivo is an Integer, so it holds values from -2,147,483,648 to 2,147,483,647 and
    ''' starts at 0.
    ''' </summary>
    Private m_Consecutivo As Integer

    ''' <summary>
    ''' Id starts at 0, and the setter stores any Integer, including 0 and negatives. The property
    ''' therefore cannot tell a new record from one that was assigned 0.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return Me.m_Id
        End Get
        Set(ByVal value As Integer)
            Me.m_Id = value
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

    ''' <summary>
    ''' Like every String property in this class, the setter stores Nothing as given. After
    ''' PasswordServer = Nothing, the getter returns Nothing even though the field started as "".
    ''' </summary>
    Public Property PasswordServer() As String
        Get
            Return Me.m_PasswordServer
        End Get
        Set(ByVal value As String)
            Me.m_PasswordServer = value
        End Set
    End Property

    Public Property EstuderServer() As String
        Get
            Return Me.m_EstuderServer
        End Get
        Set(ByVal value As String)
            Me.m_EstuderServer = value
        End Set
    End Property

    Public Property EbookServer() As String
        Get
            Return Me.m_EbookServer
        End Get
        Set(ByVal value As String)
            Me.m_EbookServer = value
        End Set
    End Property

    Public Property PasswordDatabase() As String
        Get
            Return Me.m_PasswordDatabase
        End Get
        Set(ByVal value As String)
            Me.m_PasswordDatabase = value
        End Set
    End Property

    Public Property EstuderDatabase() As String
        Get
            Return Me.m_EstuderDatabase
        End Get
        Set(ByVal value As String)
            Me.m_EstuderDatabase = value
        End Set
    End Property

    Public Property EbookDatabase() As String
        Get
            Return Me.m_EbookDatabase
        End Get
        Set(ByVal value As String)
            Me.m_EbookDatabase = value
        End Set
    End Property

    ''' <summary>
    ''' The property reads m_PassWordUser. VB identifiers ignore case, so this is the field declared
    ''' as m_PassWordUser.
    ''' </summary>
    Public Property PasswordUser() As String
        Get
            Return Me.m_PassWordUser
        End Get
        Set(ByVal value As String)
            Me.m_PassWordUser = value
        End Set
    End Property

    Public Property EstuderUser() As String
        Get
            Return Me.m_EstuderUser
        End Get
        Set(ByVal value As String)
            Me.m_EstuderUser = value
        End Set
    End Property

    Public Property EbookUser() As String
        Get
            Return Me.m_EbookUser
        End Get
        Set(ByVal value As String)
            Me.m_EbookUser = value
        End Set
    End Property

    Public Property PasswordPassword() As String
        Get
            Return Me.m_PasswordPassword
        End Get
        Set(ByVal value As String)
            Me.m_PasswordPassword = value
        End Set
    End Property

    Public Property EstuderPassword() As String
        Get
            Return Me.m_EstuderPassword
        End Get
        Set(ByVal value As String)
            Me.m_EstuderPassword = value
        End Set
    End Property

    Public Property EbookPassword() As String
        Get
            Return Me.m_EbookPassword
        End Get
        Set(ByVal value As String)
            Me.m_EbookPassword = value
        End Set
    End Property

    ''' <summary>
    ''' ConfigurationName has no FieldName entry, and the Config constants have no property.
    ''' Changing one does not affect the other.
    ''' </summary>
    Public Property ConfigurationName() As String
        Get
            Return Me.m_ConfigurationName
        End Get
        Set(ByVal value As String)
            Me.m_ConfigurationName = value
        End Set
    End Property

    ''' <summary>
    ''' A fresh record returns the field's initial value, not Date.MinValue. A test such as
    ''' CreationDate = Nothing, which compares with Date.MinValue, is therefore False until a real
    ''' date is set.
    ''' </summary>
    Public Property CreationDate() As Date
        Get
            Return Me.m_CreationDate
        End Get
        Set(ByVal value As Date)
            Me.m_CreationDate = value
        End Set
    End Property

    Public Property ImageName() As String
        Get
            Return Me.m_ImageName
        End Get
        Set(ByVal value As String)
            Me.m_ImageName = value
        End Set
    End Property

    ''' <summary>
    ''' IdSerial is an Integer with no FieldName constant, and LicenseSerial is a separate String.
    ''' Setting one never changes the other.
    ''' </summary>
    Public Property IdSerial() As Integer
        Get
            Return Me.m_IdSerial
        End Get
        Set(ByVal value As Integer)
            Me.m_IdSerial = value
        End Set
    End Property

    Public Property Comment() As String
        Get
            Return Me.m_Comment
        End Get
        Set(ByVal value As String)
            Me.m_Comment = value
        End Set
    End Property

    Public Property ProjectKey() As String
        Get
            Return Me.m_ProjectKey
        End Get
        Set(ByVal value As String)
            Me.m_ProjectKey = value
        End Set
    End Property

    ''' <summary>
    ''' LibraryCategory starts at 0 and accepts any Integer without checking it.
    ''' </summary>
    Public Property LibraryCategory() As Integer
        Get
            Return Me.m_LibraryCategory
        End Get
        Set(ByVal value As Integer)
            ' LibraryPrice is Decimal, so values such as 0.1D are stored exactly, without binary
            ' rounding.
            Me.m_LibraryCategory = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores any Decimal, so a value such as -5D is kept and returned unchanged.
    ''' </summary>
    Public Property LibraryPrice() As Decimal
        Get
            Return Me.m_LibraryPrice
        End Get
        Set(ByVal value As Decimal)
            Me.m_LibraryPrice = value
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
    ''' On a new record, a call such as Exe_Version.Trim() throws NullReferenceException because the
    ''' getter returns the uninitialized field. Check for Nothing first.
    ''' </summary>
    Public Property Exe_Version() As String
        Get
            Return Me.m_Exe_Version
        End Get
        Set(ByVal value As String)
            Me.m_Exe_Version = value
        End Set
    End Property

    ''' <summary>
    ''' LicenseObjectId and LicenseSerial are strings whose FieldName constants share their property
    ''' names, so lookups by constant line up directly.
    ''' </summary>
    Public Property LicenseObjectId() As String
        Get
            Return m_LicenceObjectId
        End Get
        Set(value As String)
            m_LicenceObjectId = value
        End Set
    End Property
    Public Property LicenseSerial() As String
        Get
            Return m_LicenseSerial
        End Get
        Set(value As String)
            m_LicenseSerial = value
        End Set
    End Property

    Public Property ProjectName() As String
        Get
            Return m_ProjectName
        End Get
        Set(value As String)
            m_ProjectName = value
        End Set
    End Property

    Public Property ProjectCode() As String
        Get
            Return m_ProjectCode
        End Get
        Set(value As String)
            m_ProjectCode = value
        End Set
    End Property

    ''' <summary>
    ''' From here on, the properties reach their fields without Me. This is the same field access as
    ''' the Me. form used above.
    ''' </summary>
    Public Property MinetraServer() As String
        Get
            Return m_MinetraServer
        End Get
        Set(value As String)
            m_MinetraServer = value
        End Set
    End Property

    Public Property MinetraUser() As String
        Get
            Return m_MinetraUser
        End Get
        Set(value As String)
            m_MinetraUser = value
        End Set
    End Property

    Public Property MinetraPassword() As String
        Get
            Return m_MinetraPassword
        End Get
        Set(value As String)
            m_MinetraPassword = value
        End Set
    End Property
    Public Property MinetraDatabase() As String
        Get
            Return m_MinetraDatabase
        End Get
        Set(value As String)
            m_MinetraDatabase = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores any Integer. Converting a Long above 2,147,483,647 with CInt throws
    ''' OverflowException before the setter runs.
    ''' </summary>
    Public Property Consecutivo() As Integer
        Get
            Return m_Consecutivo
        End Get
        Set(value As Integer)
            m_Consecutivo = value
        End Set
    End Property

End Class
End Namespace
