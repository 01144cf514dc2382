' Holds one dbBitacora row as typed properties. FieldName gives the column name behind each
' property, and eType lists the type codes that are written to and filtered on in that table.
' CLS_Bitacora fills these objects in GetBitacora(DataRow) and writes eType values through
' PushBitacora.
Namespace EntityObjects
    Public Class CLS_BitacoraInfo

#Region " Fields "
        Private m_Id As Integer
        Private m_UserId As Integer
        Private m_CreationDate As Date
        ''' <summary>
        ''' GetBitacora(DataRow) assigns the stored integer directly, so a code outside eType is
        ''' kept as it is.
        ''' </summary>
        Private m_LogType As eType
        Private m_Message As String
        Private m_Station As String
#End Region 'Fields

#Region " Properties "
        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal Value As Integer)
                m_Id = Value
            End Set
        End Property

        Public Property UserId() As Integer
            Get
                Return m_UserId
            End Get
            Set(ByVal Value As Integer)
                m_UserId = Value
            End Set
        End Property

        Public Property CreationDate() As Date
            Get
                Return m_CreationDate
            End Get
            Set(ByVal Value As Date)
                m_CreationDate = Value
            End Set
        End Property

        Public Property LogType() As eType
            Get
                Return m_LogType
            End Get
            Set(ByVal Value As eType)
                m_LogType = Value
            End Set
        End Property

        Public Property Message() As String
            Get
                Return m_Message
            End Get
            Set(ByVal Value As String)
                m_Message = Value
            End Set
        End Property

        Public Property Station() As String
            Get
                Return m_Station
            End Get
            Set(ByVal Value As String)
                m_Station = Value
            End Set
        End Property
#End Region 'Properties

#Region " Field Names "
        ''' <summary>
        ''' These names match the literal column strings CLS_Bitacora reads. DataRow lookups ignore
        ''' case, so FhaBita also finds FHABITA.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "Id"
            Public Const UserId As String = "UserBita"
            Public Const CreationDate As String = "FhaBita"
            Public Const LogType As String = "TipoBita"
            Public Const Message As String = "DescBita"
            Public Const Station As String = "NetBita"
        End Class
#End Region

        ''' <summary>
        ''' Values are stored as integers in tipobita, so renumbering a member changes how existing
        ''' rows are read and filtered. Every member is below 100, so GetSimpleReport includes all
        ''' of them; Satellites tags the license expiration notices.
        ''' </summary>
        Public Enum eType
            Login = 1
            Logout = 2
            EnterMenuOption = 3
            ExitMenuOption = 4
            SystemConfiguration = 5
            Process = 6
            GeneralError = 7
            FirmaDeDocumento = 8
            ClickABoton = 9
            Execute = 10
            Backup = 11
            Satellites = 12
            Chk_Version = 13
        End Enum

    End Class
End Namespace
