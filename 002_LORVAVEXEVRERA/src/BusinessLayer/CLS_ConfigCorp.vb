' Loads, holds and saves the connection settings for several SQL Server databases (system,
' passwords, studies, Minetra and license), plus license and project identifiers, kept in a ".sys"
' XML file. Each value is encrypted on its own with CLS_Encryption.Encrypt, and the whole XML text
' is then encrypted again with AES256 before it is written. Read parses the file into configXml
' and copies each decrypted value into a property. Save does the reverse through
' CodificaInformacion. The connection-string properties build strings from the current property
' values, and DecodificaInformacion also copies four of them into the public CONN_STRING_* fields.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Xml
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.BusinessLayer
Imports System.IO

Namespace BusinessLayer
Public Class CLS_ConfigCorp

#Region "Variables Publicas Legacy"
    ''' <summary>
    ''' DecodificaInformacion fills these from the connection-string properties at the end of each
    ''' load. They are snapshots: changing a property later does not update them until the file is
    ''' read again.
    ''' </summary>
    Public CONN_STRING_SIST As String = ""
    Public CONN_STRING_PASS As String = ""
    Public CONN_STRING_BOOK As String = ""
    Public CONN_STRING_MINETRA As String = ""
    Public CONN_STRING_LICENSE As String
    Public CONN_STRING_CFD As String
    ''' <summary>
    ''' Set once, when the instance is created, to the working directory at that moment. It is not
    ''' tied to ConfigFileName, which may point to a different folder.
    ''' </summary>
    Public PATH_STRING As String = System.Environment.CurrentDirectory

    Public CLAVE_SISTEMA As String = ""
#End Region

#Region "Variables privadas de IO"

    ''' <summary>
    ''' Holds the parsed configuration between Read and Save. SetValue can only update nodes that
    ''' already exist here, so this document must be loaded by Read or LoadXMLSchema before Save is
    ''' called.
    ''' </summary>
    Private configXml As XmlDocument = New XmlDocument

    ''' <summary>
    ''' Backing fields for the properties below. ResetDefaultValues sets all of them except
    ''' _ConfigFileName to String.Empty, so the Trim calls in the connection-string properties
    ''' always get a string rather than Nothing.
    ''' </summary>
    Private _ConfigFileName As String
    Private _Server As String
    Private _Username As String
    Private _Password As String
    Private _DbSystem As String
    Private _ServerPassword As String
    Private _UsernamePassword As String
    Private _PasswordPassword As String
    Private _DbPass As String
    Private _ServerEstuder As String
    Private _UsernameEstuder As String
    Private _PasswordEstuder As String
    Private _DbEstuder As String
    Private _LicenseServer As String
    Private _LicenseUsername As String
    Private _LicensePassword As String
    Private _DbLicense As String
    Private _DbMinetraServer As String
    Private _DbMinetraUser As String
    Private _DbMinetraPassword As String
    Private _DbMinetraDataBase As String
    Private _LicenseCode As String
    Private _ProjectCode As String
    Private _ProjectName As String
    Private _LicenseObjectId As String
    Private _LicenseSerial As String

    ''' <summary>
    ''' Plain get/set pairs with no checks. Assigning Nothing to any property used in a connection
    ''' string makes that string's getter throw a NullReferenceException when it calls Trim.
    ''' </summary>
    Public Property ConfigFileName() As String
        Get
            Return _ConfigFileName
        End Get
        Set(Value As String)
            _ConfigFileName = Value
        End Set
    End Property

    Public Property Server() As String
        Get
            Return _Server
        End Get
        Set(Value As String)
            _Server = Value
        End Set
    End Property

    Public Property Username() As String
        Get
            Return _Username
        End Get
        Set(Value As String)
            _Username = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(Value As String)
            _Password = Value
        End Set
    End Property

    Public Property DbSystem() As String
        Get
            Return _DbSystem
        End Get
        Set(Value As String)
            _DbSystem = Value
        End Set
    End Property

    Public Property ServerPassword() As String
        Get
            Return _ServerPassword
        End Get
        Set(Value As String)
            _ServerPassword = Value
        End Set
    End Property

    Public Property UsernamePassword() As String
        Get
            Return _UsernamePassword
        End Get
        Set(Value As String)
            _UsernamePassword = Value
        End Set
    End Property

    Public Property PasswordPassword() As String
        Get
            Return _PasswordPassword
        End Get
        Set(Value As String)
            _PasswordPassword = Value
        End Set
    End Property

    Public Property DbPass() As String
        Get
            Return _DbPass
        End Get
        Set(Value As String)
            _DbPass = Value
        End Set
    End Property

    Public Property ServerEstuder() As String
        Get
            Return _ServerEstuder
        End Get
        Set(Value As String)
            _ServerEstuder = Value
        End Set
    End Property

    Public Property UsernameEstuder() As String
        Get
            Return _UsernameEstuder
        End Get
        Set(Value As String)
            _UsernameEstuder = Value
        End Set
    End Property

    Public Property PasswordEstuder() As String
        Get
            Return _PasswordEstuder
        End Get
        Set(Value As String)
            _PasswordEstuder = Value
        End Set
    End Property

    Public Property DbEstuder() As String
        Get
            Return _DbEstuder
        End Get
        Set(Value As String)
            _DbEstuder = Value
        End Set
    End Property

    Public Property LicenseServer() As String
        Get
            Return _LicenseServer
        End Get
        Set(Value As String)
            _LicenseServer = Value
        End Set
    End Property

    Public Property LicenseUsername() As String
        Get
            Return _LicenseUsername
        End Get
        Set(Value As String)
            _LicenseUsername = Value
        End Set
    End Property

    Public Property LicensePassword() As String
        Get
            Return _LicensePassword
        End Get
        Set(Value As String)
            _LicensePassword = Value
        End Set
    End Property

    Public Property DbLicense() As String
        Get
            Return _DbLicense
        End Get
        Set(Value As String)
            _DbLicense = Value
        End Set
    End Property

    Public Property DbMinetraServer() As String
        Get
            Return _DbMinetraServer
        End Get
        Set(Value As String)
            _DbMinetraServer = Value
        End Set
    End Property

    Public Property DbMinetraUser() As String
        Get
            Return _DbMinetraUser
        End Get
        Set(Value As String)
            _DbMinetraUser = Value
        End Set
    End Property

    Public Property DbMinetraPassword() As String
        Get
            Return _DbMinetraPassword
        End Get
        Set(Value As String)
            _DbMinetraPassword = Value
        End Set
    End Property

    Public Property DbMinetraDataBase() As String
        Get
            Return _DbMinetraDataBase
        End Get
        Set(Value As String)
            _DbMinetraDataBase = Value
        End Set
    End Property

    Public Property LicenseCode() As String
        Get
            Return _LicenseCode
        End Get
        Set(Value As String)
            _LicenseCode = Value
        End Set
    End Property

    Public Property ProjectCode() As String
        Get
            Return _ProjectCode
        End Get
        Set(Value As String)
            _ProjectCode = Value
        End Set
    End Property

    Public Property ProjectName() As String
        Get
            Return _ProjectName
        End Get
        Set(Value As String)
            _ProjectName = Value
        End Set
    End Property

    Public Property LicenseObjectId() As String
        Get
            Return _LicenseObjectId
        End Get
        Set(Value As String)
            _LicenseObjectId = Value
        End Set
    End Property

    Public Property LicenseSerial() As String
        Get
            Return _LicenseSerial
        End Get
        Set(Value As String)
            _LicenseSerial = Value
        End Set
    End Property

#End Region

#Region "Propiedades de Cadenas de conexión de tareas"

    ''' <summary>
    ''' An empty Username selects Windows authentication. Example: Server " srv ", DbSystem "main",
    ''' Username "" gives "Persist Security Info=False; Integrated Security=True; Initial
    ''' Catalog=main; Server=srv". A non-empty Username gives a SQL login string built by SqlHelper
    ''' instead.
    ''' </summary>
    Public ReadOnly Property SystemConnectionString() As String
        Get
            If Not String.IsNullOrEmpty(Username) Then
                Return GetConnectionString(Me.Server.Trim(), Me.Username.Trim(), Me.Password.Trim(), Me.DbSystem.Trim())
            Else
                Return GetConnectionStringWinAuth(Me.Server.Trim(), Me.DbSystem.Trim())
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same rule as SystemConnectionString, applied to the password-server group. Only
    ''' UsernamePassword decides between SQL login and Windows authentication; an empty
    ''' PasswordPassword alone does not switch the mode.
    ''' </summary>
    Public ReadOnly Property PassConnectionString() As String
        Get
            If Not String.IsNullOrEmpty(UsernamePassword) Then
                Return GetConnectionString(Me.ServerPassword.Trim(), Me.UsernamePassword.Trim(), Me.PasswordPassword.Trim(), Me.DbPass.Trim())
            Else
                Return GetConnectionStringWinAuth(Me.ServerPassword.Trim(), Me.DbPass.Trim())
            End If
        End Get
    End Property

    Public ReadOnly Property EstuderConnectionString() As String
        Get
            If Not String.IsNullOrEmpty(UsernameEstuder) Then
                Return GetConnectionString(Me.ServerEstuder.Trim(), Me.UsernameEstuder.Trim(), Me.PasswordEstuder.Trim(), Me.DbEstuder.Trim())
            Else
                Return GetConnectionStringWinAuth(Me.ServerEstuder.Trim(), Me.DbEstuder.Trim())
            End If
        End Get
    End Property

    ''' <summary>
    ''' DecodificaInformacion copies this into CONN_STRING_MINETRA. VerifyExistDbMinetra tests the
    ''' same string.
    ''' </summary>
    Public ReadOnly Property DbMinetraConnectionString() As String
        Get
            If Not String.IsNullOrEmpty(DbMinetraUser) Then
                Return GetConnectionString(Me.DbMinetraServer.Trim(), Me.DbMinetraUser.Trim(), Me.DbMinetraPassword.Trim(), Me.DbMinetraDataBase.Trim())
            Else
                Return GetConnectionStringWinAuth(Me.DbMinetraServer.Trim(), Me.DbMinetraDataBase.Trim())
            End If
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other four strings, this one has no Windows-authentication branch. It always goes
    ''' through the SQL-login builder, even when LicenseUsername is empty.
    ''' </summary>
    Public ReadOnly Property LicenseConnectionString() As String
        Get
            Return GetConnectionString(Me.LicenseServer.Trim(), Me.LicenseUsername.Trim(), Me.LicensePassword.Trim(), Me.DbLicense.Trim())
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Resolves the file name against the process's current directory at construction time.
    ''' Changing the working directory later does not move the file this instance reads and writes.
    ''' </summary>
    Public Sub New()
        ConfigFileName = System.IO.Path.Combine(System.Environment.CurrentDirectory, "MinetraCorp.sys")
        ResetDefaultValues()
    End Sub

    ''' <summary>
    ''' Uses the WinForms startup folder instead of the current directory. For example, SystemName
    ''' "Corp" resolves to Corp.sys beside the executable.
    ''' </summary>
    Public Sub New(ByVal SystemName As String)
        ConfigFileName = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, SystemName & ".sys")
        ResetDefaultValues()
    End Sub

    ''' <summary>
    ''' Path.Combine joins the folder and name. For example, Path "cfg" with SystemName "Corp" gives
    ''' "cfg\Corp.sys".
    ''' </summary>
    Public Sub New(ByVal SystemName As String, ByVal Path As String)
        ConfigFileName = System.IO.Path.Combine(Path, SystemName & ".sys")
        ResetDefaultValues()
    End Sub

#Region "Métodos Propios"
    ''' <summary>
    ''' Every constructor calls this, so LoadXMLSchema on a fresh instance writes an encrypted empty
    ''' value for every key. This also keeps Trim in the connection-string properties from meeting
    ''' Nothing.
    ''' </summary>
    Private Sub ResetDefaultValues()

        Server = String.Empty
        Username = String.Empty
        Password = String.Empty
        DbSystem = String.Empty

        ServerPassword = String.Empty
        UsernamePassword = String.Empty
        PasswordPassword = String.Empty
        DbPass = String.Empty

        ServerEstuder = String.Empty
        UsernameEstuder = String.Empty
        PasswordEstuder = String.Empty
        DbEstuder = String.Empty

        DbMinetraServer = String.Empty
        DbMinetraUser = String.Empty
        DbMinetraPassword = String.Empty
        DbMinetraDataBase = String.Empty

        LicenseServer = String.Empty
        LicenseUsername = String.Empty
        LicensePassword = String.Empty
        DbLicense = String.Empty

        LicenseCode = String.Empty
        ProjectCode = String.Empty
        ProjectName = String.Empty
        LicenseObjectId = String.Empty
        LicenseSerial = String.Empty

    End Sub

    ''' <summary>
    ''' Older reader that loads the file directly as plain XML, with no whole-file AES layer. If the
    ''' file is missing, it writes the template unencrypted.
    ''' </summary>
    Private Sub Read_OLD()

        If System.IO.File.Exists(_ConfigFileName) Then

            configXml.Load(_ConfigFileName)
            DecodificaInformacion()
        Else
            'Crea un archivo nuevo
            LoadXMLSchema()
            configXml.Save(_ConfigFileName)
        End If

    End Sub

    ''' <summary>
    ''' Older writer that saves configXml as plain XML. Only the per-value encryption from
    ''' CodificaInformacion applies.
    ''' </summary>
    Private Sub Save_OLD()

        CodificaInformacion()
        configXml.Save(_ConfigFileName)

    End Sub

    ''' <summary>
    ''' A missing file is created from the template built from the current property values. In that
    ''' branch DecodificaInformacion does not run, so the CONN_STRING_* fields keep their initial
    ''' empty strings.
    ''' </summary>
    Public Sub Read()

        If System.IO.File.Exists(_ConfigFileName) Then

            Dim xmlData As String = System.IO.File.ReadAllText(_ConfigFileName)
            ' Text that passes the Base64 test is treated as the AES-encrypted form. Any other
            ' text is taken as plain XML from the older format.
            If Funciones.IsBase64String(xmlData) Then
                xmlData = CLS_Encryption.AES256_Decrypt(xmlData)
            Else
                ' A plain-XML file is migrated: it is overwritten with its encrypted form before
                ' the plain text is parsed. The file therefore changes on disk even if LoadXml
                ' below then fails.
                Dim xmlDataEncrypted = CLS_Encryption.AES256_Encrypt(xmlData)
                File.WriteAllText(_ConfigFileName, xmlDataEncrypted)
            End If
            configXml.LoadXml(xmlData)
            DecodificaInformacion()
        Else
            'Crea un archivo nuevo
            LoadXMLSchema()
            ' InnerXml serialises the template just loaded into configXml, and the whole text is
            ' then encrypted with AES256 so it matches what Read expects next time.
            Dim xmlData As String = configXml.InnerXml
            xmlData = CLS_Encryption.AES256_Encrypt(xmlData)
            System.IO.File.WriteAllText(_ConfigFileName, xmlData)
        End If

    End Sub

    ''' <summary>
    ''' CodificaInformacion writes into the nodes already in configXml. The document is then
    ''' serialised and encrypted with AES256 as a whole, so the file holds per-value encryption
    ''' inside whole-file encryption.
    ''' </summary>
    Public Sub Save()

        CodificaInformacion()
        Dim xmlData As String = configXml.InnerXml
        Dim xmlDataEncrypted As String = CLS_Encryption.AES256_Encrypt(xmlData)
        System.IO.File.WriteAllText(_ConfigFileName, xmlDataEncrypted)

    End Sub

    ''' <summary>
    ''' Builds the full document from the current property values and replaces configXml with it.
    ''' The key names here must match those used by CodificaInformacion and DecodificaInformacion. A
    ''' key left out of this template is skipped by SetValue on save and read back as an empty
    ''' string on load.
    ''' </summary>
    Public Sub LoadXMLSchema()

        Dim XmlTemplate As New Text.StringBuilder

        XmlTemplate.Append("<?xml version=""1.0"" encoding=""utf-8"" ?>")
        XmlTemplate.Append("<configuration>")
        XmlTemplate.Append("<configSections>")
        XmlTemplate.Append("<section name=""General"" type=""System.Configuration.DictionarySectionHandler"" />")
        XmlTemplate.Append("</configSections>")
        XmlTemplate.Append("<appSettings>")
        ' Each value is encrypted on its own before it goes into the attribute. A CR/LF is
        ' appended after each add element; the {0} placeholder receives vbCrLf.
        XmlTemplate.AppendFormat("<add key=""Server"" value=""" & EncriptaDatos(Server) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""Username"" value=""" & EncriptaDatos(Username) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""Password"" value=""" & EncriptaDatos(Password) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""ServerPassword"" value=""" & EncriptaDatos(ServerPassword) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""UsernamePassword"" value=""" & EncriptaDatos(UsernamePassword) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""PasswordPassword"" value=""" & EncriptaDatos(PasswordPassword) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""ServerEstuder"" value=""" & EncriptaDatos(ServerEstuder) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""UsernameEstuder"" value=""" & EncriptaDatos(UsernameEstuder) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""PasswordEstuder"" value=""" & EncriptaDatos(PasswordEstuder) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""DbSystem"" value=""" & EncriptaDatos(DbSystem) & """ />{0}", vbCrLf)
        ' The stored key name differs from the property name: DbPass is kept under "DbPassword",
        ' and the DbMinetra properties under "Minetra..." keys.
        XmlTemplate.AppendFormat("<add key=""DbPassword"" value=""" & EncriptaDatos(DbPass) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""DbEstuder"" value=""" & EncriptaDatos(DbEstuder) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""LicenseCode"" value=""" & EncriptaDatos(LicenseCode) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""ProjectCode"" value=""" & EncriptaDatos(ProjectCode) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""ProjectName"" value=""" & EncriptaDatos(ProjectName) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""LicenseObjectId"" value=""" & EncriptaDatos(LicenseObjectId) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""LicenseSerial"" value=""" & EncriptaDatos(LicenseSerial) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""MinetraServer"" value=""" & EncriptaDatos(DbMinetraServer) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""MinetraUser"" value=""" & EncriptaDatos(DbMinetraUser) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""MinetraPassword"" value=""" & EncriptaDatos(DbMinetraPassword) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""MinetraDatabase"" value=""" & EncriptaDatos(DbMinetraDataBase) & """ />{0}", vbCrLf)
        XmlTemplate.Append("</appSettings>")
        ' This section reuses the key names Server, Username and Password from appSettings. Only
        ' the section path given to GetValue and SetValue tells the two groups apart.
        XmlTemplate.Append("<LicenseSettings>")
        XmlTemplate.AppendFormat("<add key=""Server"" value=""" & EncriptaDatos(LicenseServer) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""Username"" value=""" & EncriptaDatos(LicenseUsername) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""Password"" value=""" & EncriptaDatos(LicensePassword) & """ />{0}", vbCrLf)
        XmlTemplate.AppendFormat("<add key=""DbLicense"" value=""" & EncriptaDatos(DbLicense) & """ />{0}", vbCrLf)
        XmlTemplate.Append("</LicenseSettings>")
        XmlTemplate.Append("</configuration>")

        ' LoadXml replaces any document already held, so any nodes from an earlier Read are
        ' discarded.
        configXml.LoadXml(XmlTemplate.ToString)

    End Sub

    ''' <summary>
    ''' Returns the raw, still-encrypted attribute text. Predeterminado is returned only when no add
    ''' element with that key exists under the section.
    ''' </summary>
    Private Function GetValue(ByVal Seccion As String, ByVal Clave As String, ByVal Predeterminado As String) As String

        ' The path is relative to the document root, so Seccion must begin with "configuration".
        ' Example: "configuration/appSettings" and "DbPassword" select
        ' configuration/appSettings/add[@key="DbPassword"]. If several elements share a key,
        ' SelectSingleNode returns the first one.
        Dim XmlNode As XmlNode = configXml.SelectSingleNode(Seccion & "/add[@key=""" & Clave & """]")

        If XmlNode IsNot Nothing Then
            Return XmlNode.Attributes("value").InnerText
        Else
            Return Predeterminado
        End If

    End Function

    ''' <summary>
    ''' Only updates existing elements and never creates one. A key that is absent from configXml is
    ''' silently left out of the saved file.
    ''' </summary>
    Private Sub SetValue(ByVal Seccion As String, ByVal Clave As String, ByVal Valor As String)

        Dim XmlNode As XmlNode = configXml.SelectSingleNode(Seccion & "/add[@key=""" & Clave & """]")

        ' Missing keys are skipped without error, so a save over an incomplete document does not
        ' fail. It simply leaves those values out.
        If XmlNode IsNot Nothing Then
            XmlNode.Attributes("value").InnerText = Valor
        End If

    End Sub

    ''' <summary>
    ''' CLS_Reflection.CopyPropertyValues produces the returned instance from this one. What it
    ''' copies is decided there.
    ''' </summary>
    Public Function Copy() As CLS_ConfigCorp

        Return CLS_Reflection.CopyPropertyValues(Me)

    End Function

    ''' <summary>
    ''' Writes every property back through EncriptaDatos, using the same keys as LoadXMLSchema.
    ''' DbPass is stored under "DbPassword", and the DbMinetra properties under the "Minetra" keys.
    ''' </summary>
    Private Sub CodificaInformacion()

        SetValue("configuration/appSettings", "Server", EncriptaDatos(Server))
        SetValue("configuration/appSettings", "Username", EncriptaDatos(Username))
        SetValue("configuration/appSettings", "Password", EncriptaDatos(Password))
        SetValue("configuration/appSettings", "DbSystem", EncriptaDatos(DbSystem))

        SetValue("configuration/appSettings", "ServerPassword", EncriptaDatos(ServerPassword))
        SetValue("configuration/appSettings", "UsernamePassword", EncriptaDatos(UsernamePassword))
        SetValue("configuration/appSettings", "PasswordPassword", EncriptaDatos(PasswordPassword))
        SetValue("configuration/appSettings", "DbPassword", EncriptaDatos(DbPass))

        SetValue("configuration/appSettings", "ServerEstuder", EncriptaDatos(ServerEstuder))
        SetValue("configuration/appSettings", "UsernameEstuder", EncriptaDatos(UsernameEstuder))
        SetValue("configuration/appSettings", "PasswordEstuder", EncriptaDatos(PasswordEstuder))
        SetValue("configuration/appSettings", "DbEstuder", EncriptaDatos(DbEstuder))

        SetValue("configuration/appSettings", "MinetraServer", EncriptaDatos(DbMinetraServer))
        SetValue("configuration/appSettings", "MinetraUser", EncriptaDatos(DbMinetraUser))
        SetValue("configuration/appSettings", "MinetraPassword", EncriptaDatos(DbMinetraPassword))
        SetValue("configuration/appSettings", "MinetraDatabase", EncriptaDatos(DbMinetraDataBase))

        SetValue("configuration/appSettings", "LicenseCode", EncriptaDatos(LicenseCode))
        SetValue("configuration/appSettings", "ProjectCode", EncriptaDatos(ProjectCode))
        SetValue("configuration/appSettings", "ProjectName", EncriptaDatos(ProjectName))
        SetValue("configuration/appSettings", "LicenseObjectId", EncriptaDatos(LicenseObjectId))
        SetValue("configuration/appSettings", "LicenseSerial", EncriptaDatos(LicenseSerial))

        ' The license connection values go to the LicenseSettings section under reused key names,
        ' not to appSettings.
        SetValue("configuration/LicenseSettings", "Server", EncriptaDatos(LicenseServer))
        SetValue("configuration/LicenseSettings", "Username", EncriptaDatos(LicenseUsername))
        SetValue("configuration/LicenseSettings", "Password", EncriptaDatos(LicensePassword))
        SetValue("configuration/LicenseSettings", "DbLicense", EncriptaDatos(DbLicense))

    End Sub

    ''' <summary>
    ''' Reads each key, decrypts it and assigns the matching property. A missing key gives "" and
    ''' goes through decryption; if decryption fails, the property also ends up as "". After all
    ''' properties are set, the connection strings are rebuilt into the public fields.
    ''' </summary>
    Private Sub DecodificaInformacion()

        Dim value As String

        'Conexión con el Servidor Global
        value = GetValue("configuration/appSettings", "Server", "")
        ' A value that cannot be decrypted becomes "", so a damaged Username silently switches
        ' SystemConnectionString to Windows authentication.
        value = DesencriptaDatos(value)
        Server = value

        value = GetValue("configuration/appSettings", "Username", "")
        value = DesencriptaDatos(value)
        Username = value

        value = GetValue("configuration/appSettings", "Password", "")
        value = DesencriptaDatos(value)
        Password = value

        value = GetValue("configuration/appSettings", "DbSystem", "")
        value = DesencriptaDatos(value)
        DbSystem = value

        'Conexión con el Servidor de Passwords
        value = GetValue("configuration/appSettings", "ServerPassword", "")
        value = DesencriptaDatos(value)
        ServerPassword = value

        value = GetValue("configuration/appSettings", "UsernamePassword", "")
        value = DesencriptaDatos(value)
        UsernamePassword = value

        value = GetValue("configuration/appSettings", "PasswordPassword", "")
        value = DesencriptaDatos(value)
        PasswordPassword = value

        value = GetValue("configuration/appSettings", "DbPassword", "")
        value = DesencriptaDatos(value)
        DbPass = value

        'Conexión con el Servidor de Estudios
        value = GetValue("configuration/appSettings", "ServerEstuder", "")
        value = DesencriptaDatos(value)
        ServerEstuder = value

        value = GetValue("configuration/appSettings", "UsernameEstuder", "")
        value = DesencriptaDatos(value)
        UsernameEstuder = value

        value = GetValue("configuration/appSettings", "PasswordEstuder", "")
        value = DesencriptaDatos(value)
        PasswordEstuder = value

        value = GetValue("configuration/appSettings", "DbEstuder", "")
        value = DesencriptaDatos(value)
        DbEstuder = value

        'Licencia y Proyecto de trabajo
        value = GetValue("configuration/appSettings", "LicenseCode", "")
        value = DesencriptaDatos(value)
        LicenseCode = value

        value = GetValue("configuration/appSettings", "ProjectCode", "")
        value = DesencriptaDatos(value)
        ProjectCode = value

        value = GetValue("configuration/appSettings", "ProjectName", "")
        value = DesencriptaDatos(value)
        ProjectName = value

        value = GetValue("configuration/appSettings", "LicenseObjectId", "")
        value = DesencriptaDatos(value)
        LicenseObjectId = value

        value = GetValue("configuration/appSettings", "LicenseSerial", "")
        value = DesencriptaDatos(value)
        LicenseSerial = value

        'Conexión con el Servidor del Licenciamiento
        value = GetValue("configuration/appSettings", "MinetraServer", "")
        value = DesencriptaDatos(value)
        DbMinetraServer = value

        value = GetValue("configuration/appSettings", "MinetraUser", "")
        value = DesencriptaDatos(value)
        DbMinetraUser = value

        value = GetValue("configuration/appSettings", "MinetraPassword", "")
        value = DesencriptaDatos(value)
        DbMinetraPassword = value


        value = GetValue("configuration/appSettings", "MinetraDatabase", "")
        value = DesencriptaDatos(value)
        DbMinetraDataBase = value

        'Conexión con el Servidor de Licencias
        value = GetValue("configuration/LicenseSettings", "Server", "")
        ' These four values come from LicenseSettings. Reading the same key names from appSettings
        ' would return the system-server values instead.
        value = DesencriptaDatos(value)
        LicenseServer = value

        value = GetValue("configuration/LicenseSettings", "Username", "")
        value = DesencriptaDatos(value)
        LicenseUsername = value

        value = GetValue("configuration/LicenseSettings", "Password", "")
        value = DesencriptaDatos(value)
        LicensePassword = value

        value = GetValue("configuration/LicenseSettings", "DbLicense", "")
        value = DesencriptaDatos(value)
        DbLicense = value

        ' This has to run after all properties are loaded, because each connection-string getter
        ' reads several of them. Only these four fields are refreshed; LicenseConnectionString is
        ' not copied into a field.
        CONN_STRING_SIST = SystemConnectionString
        CONN_STRING_PASS = PassConnectionString
        CONN_STRING_BOOK = EstuderConnectionString
        CONN_STRING_MINETRA = DbMinetraConnectionString

    End Sub

    ''' <summary>
    ''' The inner, per-value layer of encryption, applied to each attribute value before the whole
    ''' document is AES-encrypted.
    ''' </summary>
    <Obsolete("Esta función está obsoleta")>
    Private Function EncriptaDatos(ByVal Datos As String) As String

        Return CLS_Encryption.Encrypt(Datos)

    End Function

    ''' <summary>
    ''' Any exception from Decrypt is turned into "". The caller therefore cannot tell a missing or
    ''' damaged value from a value that was saved empty.
    ''' </summary>
    <Obsolete("Esta función está obsoleta")>
    Private Function DesencriptaDatos(ByVal DatosEncriptados As String) As String
        ' An empty input from GetValue's default also passes through here. Whatever Decrypt
        ' returns, or "" if it throws, is what the property receives.
        Try
            Return CLS_Encryption.Decrypt(DatosEncriptados)
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Example: "srv", "sa", "x", "main" gives "server=srv;uid=sa;pwd=x;database=main". A value
    ''' that holds ';', '=' or quotes is quoted.
    ''' </summary>
    Private Shared Function GetConnectionString(ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal DataBase As String)
        Return SqlHelper.SqlLoginConnectionString(Server, UserName, Password, DataBase)
    End Function

    ''' <summary>
    ''' Builds an integrated-security string with Persist Security Info off. The values go in
    ''' unquoted, in the order catalog, then server.
    ''' </summary>
    Private Shared Function GetConnectionStringWinAuth(ByVal Server As String, ByVal DataBase As String)
        Return String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", DataBase, Server)
    End Function

    ''' <summary>
    ''' Verifica que puedan conectarse a las bases de datos de passwords, ebook y estuder
    ''' </summary>
    ''' <returns>Regresa True al verificar la conectividad a las bases de datos, si no puede verificar la conexión se lanza un error</returns>
    Public Function VerifyConnectionToDatabases() As Boolean

        ' Checks the system, password and studies databases in that order and stops at the first
        ' failure. The Minetra and license databases are not checked here.
        Try
            If Not SqlHelper.VerifyDatabaseConnection(Me.SystemConnectionString) Then
                Throw New Exception("No fue posible conectarse a la base de datos de ebook.")
            End If

            If Not SqlHelper.VerifyDatabaseConnection(Me.PassConnectionString) Then
                Throw New Exception("No fue posible conectarse a la base de datos de passwords.")
            End If

            If Not SqlHelper.VerifyDatabaseConnection(Me.EstuderConnectionString) Then
                Throw New Exception("No fue posible conectarse a la base de datos de estuder.")
            End If

            ' Reached only when all three checks pass. A failure never returns False: it always
            ' ends in the Catch block, which throws.
            Return True
        Catch ex As Exception
            ' Any failure, whether from the checks above or from SqlHelper itself, is written to
            ' the console and rethrown as a new Exception. Only the message text, with this prefix
            ' added, is carried into it.
            Dim errorMessage = String.Format("CLS_Config99.VerifyConnectionToDatabases: {0}", ex.Message)
            Console.WriteLine(errorMessage)
            Throw New Exception(errorMessage)
        End Try

    End Function

    ''' <summary>
    ''' Passes 30 as the timeout argument to the overload below.
    ''' </summary>
    Public Function VerifyExistDbMinetra() As Boolean

        Return VerifyExistDbMinetra(30)

    End Function

    ''' <summary>
    ''' Tests only DbMinetraConnectionString and returns SqlHelper's result directly. Unlike
    ''' VerifyConnectionToDatabases, this method neither wraps nor logs any exception.
    ''' </summary>
    Public Function VerifyExistDbMinetra(ByVal TimeOut As Integer) As Boolean

        Return SqlHelper.VerifyDatabaseConnection(DbMinetraConnectionString, TimeOut)

    End Function
#End Region

End Class
End Namespace
