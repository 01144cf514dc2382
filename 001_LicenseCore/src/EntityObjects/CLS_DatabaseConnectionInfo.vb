Namespace EntityObjects
    ''' <summary>
    ''' Connection settings for one program and section. String fields start as "".
    ''' </summary>
    Public Class CLS_DatabaseConnectionInfo
#Region " Fields "
        ''' <summary>
        ''' Key mapped to num_doc; 0 until assigned.
        ''' </summary>
        Private m_Id As Integer
        Private m_ProgramName As String = ""
        Private m_ProgramSectionName As String = ""
        ''' <summary>
        ''' Defaults to SQL, the only member, whose value is 0.
        ''' </summary>
        Private m_DatabaseType As eDatabaseType
        Private m_Server As String = ""
        Private m_Database As String = ""
        Private m_UserName As String = ""
        ''' <summary>
        ''' Kept as the plain string assigned; this class neither checks nor transforms it.
        ''' </summary>
        Private m_Password As String = ""
#End Region

#Region " Properties "
        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal Value As Integer)
                m_Id = Value
            End Set
        End Property

        ''' <summary>
        ''' ProgramName and ProgramSectionName together pick out which settings this object
        ''' describes; neither is trimmed or case-folded here.
        ''' </summary>
        Public Property ProgramName() As String
            Get
                Return m_ProgramName
            End Get

            Set(ByVal Value As String)
                ' Setters here store whatever they receive; assigning Nothing replaces the ""
                ' start value and the getter then returns Nothing.
                m_ProgramName = Value
            End Set
        End Property

        Public Property ProgramSectionName() As String
            Get
                Return m_ProgramSectionName
            End Get

            Set(ByVal Value As String)
                m_ProgramSectionName = Value
            End Set
        End Property

        Public Property DatabaseType() As eDatabaseType
            Get
                Return m_DatabaseType
            End Get

            Set(ByVal Value As eDatabaseType)
                ' Accepts any eDatabaseType value unchecked, including an integer cast that
                ' matches no member; SQL stays the value only until this is assigned.
                m_DatabaseType = Value
            End Set
        End Property

        Public Property Server() As String
            Get
                Return m_Server
            End Get

            Set(ByVal Value As String)
                ' Server and Database are stored as separate strings; this class does not combine
                ' them into a connection string.
                m_Server = Value
            End Set
        End Property

        Public Property Database() As String
            Get
                Return m_Database
            End Get

            Set(ByVal Value As String)
                m_Database = Value
            End Set
        End Property

        Public Property UserName() As String
            Get
                Return m_UserName
            End Get

            Set(ByVal Value As String)
                m_UserName = Value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return m_Password
            End Get

            Set(ByVal Value As String)
                m_Password = Value
            End Set
        End Property

#End Region 'Properties

#Region " Field Names "
        ''' <summary>
        ''' Column names for each property; Id maps to num_doc.
        ''' </summary>
        Public Class FieldName
            ''' <summary>
            ''' Every constant except Id carries an e prefix; as Consts their values are compiled
            ''' into calling assemblies, so a renamed column reaches callers only after they are
            ''' rebuilt.
            ''' </summary>
            Public Const Id As String = "num_doc"
            Public Const ProgramName As String = "eProgramName"
            Public Const ProgramSectionName As String = "eProgramSectionName"
            Public Const DatabaseType As String = "eDatabaseType"
            Public Const Server As String = "eServer"
            Public Const Database As String = "eDatabase"
            Public Const UserName As String = "eUserName"
            Public Const Password As String = "ePassword"
        End Class
#End Region

#Region " enum eDatabaseType "
        ''' <summary>
        ''' SQL is the only database type, so every instance holds it.
        ''' </summary>
        Public Enum eDatabaseType
            ''' <summary>
            ''' Implicit value 0, matching the default of m_DatabaseType; adding a member before SQL
            ''' would renumber it and change what an unset field means.
            ''' </summary>
            SQL
        End Enum
#End Region 'enum eDatabaseType

    End Class
End Namespace
