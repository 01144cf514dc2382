' Holds the connection settings for a system database, a password database, an estuder database
' and a license database, keeps them in a ".sys" file and rebuilds the SQL Server connection
' strings whenever a setting changes. Every system, password or estuder credential setter calls
' SetConectionStrings, which builds the system string first and then fills the password and
' estuder credentials from the system ones when their server is blank or was copied before. Read
' loads the file, decrypting the whole text when it is Base64 and otherwise re-writing it
' encrypted, and DecodificaInformacion then decrypts each value and rebuilds all strings. Save
' writes the current fields into the loaded XML and encrypts the file, so Read or LoadXMLSchema
' must have built configXml first, because SetValue only changes nodes that already exist.
Imports System.IO
Imports System.Xml
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer
Public Class CLS_Config99

    ''' <summary>
    ''' Public fields set when an instance is created. Only CONN_STRING_SIST and CONN_STRING_PASS
    ''' change after that, at the end of each SetConectionStrings call; nothing else in this class
    ''' assigns the others.
    ''' </summary>
    Public CONN_STRING_SIST As String = CLS_Encryption.AES256_Decrypt("")
    Public CONN_STRING_PASS As String = ""
    Public CONN_STRING_BOOK As String = CLS_Encryption.AES256_Decrypt("")
    Public CONN_STRING_LICENSE As String = CLS_Encryption.AES256_Decrypt("")
    Public CONN_STRING_CFD As String = CLS_Encryption.AES256_Decrypt("DxfAu+qnVZpifQyd7zTPDVJa/EVisoTG9aqSIp9al79S6CWTegFkEBQcV0l9q6RB9QIkLZher2HcW6CLu2e+AA==")
    Public PATH_STRING As String = Environment.CurrentDirectory
    Public CLAVE_SISTEMA As String = ""

    ''' <summary>
    ''' The in-memory configuration document. Read and LoadXMLSchema replace its contents,
    ''' CodificaInformacion edits it through SetValue, and DecodificaInformacion reads it through
    ''' GetValue.
    ''' </summary>
    Private configXml As New XmlDocument
    Private _configFileName As String

    ''' <summary>
    ''' System database credentials. An empty login selects integrated security instead of a SQL
    ''' login.
    ''' </summary>
    Private _server As String
    Private _login As String
    Private _password As String

    ''' <summary>
    ''' Password database credentials. SetConectionStrings overwrites them with the system
    ''' credentials while _passwordFromSystem is set or this server is blank.
    ''' </summary>
    Private _serverPassword As String
    Private _loginPassword As String
    Private _passwordPassword As String

    ''' <summary>
    ''' Estuder database credentials, copied from the system ones by the same rule as the password
    ''' credentials.
    ''' </summary>
    Private _serverEstuder As String
    Private _loginEstuder As String
    Private _passwordEstuder As String

    ' True while the password or estuder login is the system login, copied because it had no server of its own.
    Private _passwordFromSystem As Boolean
    Private _estuderFromSystem As Boolean

    ''' <summary>
    ''' Database names. Only the Db setters and SetConectionStrings put them into connection
    ''' strings.
    ''' </summary>
    Private _dbSystem As String
    Private _dbPass As String
    Private _dbEstuder As String

    ''' <summary>
    ''' Cached connection strings. The credential setters, the Db setters and DecodificaInformacion
    ''' rebuild them, and any later rebuild replaces a string assigned directly through its
    ''' property.
    ''' </summary>
    Private _SystemConnectionString As String
    Private _EstuderConnectionString As String
    Private _PassConnectionString As String

    ''' <summary>
    ''' License credentials. ClearProperties gives them starting values, and the license string is
    ''' rebuilt whenever any one of these four fields changes.
    ''' </summary>
    Private _LicenseServer As String
    Private _LicenseLogin As String
    Private _LicensePassword As String

    Private _dbLicense As String
    Private _LicenseCode As String
    Private _ProjectCode As String
    Private _ProjectName As String
    Private _LicenseObjectId As String
    Private _LicenseSerial As String

    Private _LicenseConnectionString As String

    ''' <summary>
    ''' Setting the system server rebuilds all three strings. For example, with ServerPassword
    ''' blank, Server = "srv1" makes _serverPassword "srv1" and sets _passwordFromSystem, so a later
    ''' Server = "srv2" also moves the password database to srv2.
    ''' </summary>
    Public Property Server As String
        Get
            Return _server
        End Get
        Set(value As String)
            _server = value
            SetConectionStrings()
        End Set
    End Property

    Public Property Username As String
        Get
            Return _login
        End Get
        Set(value As String)
            _login = value
            SetConectionStrings()
        End Set
    End Property

    Public Property Password As String
        Get
            Return _password
        End Get
        Set(value As String)
            _password = value
            SetConectionStrings()
        End Set
    End Property

    ''' <summary>
    ''' Each password setter clears _passwordFromSystem, but SetConectionStrings copies again while
    ''' _serverPassword is blank. Setting UsernamePassword = "u" before any ServerPassword therefore
    ''' replaces "u" with the system login, so set ServerPassword first.
    ''' </summary>
    Public Property ServerPassword As String

        Get
            Return _serverPassword
        End Get
        Set(value As String)
            _serverPassword = value
            _passwordFromSystem = False
            SetConectionStrings()
        End Set
    End Property

    Public Property UsernamePassword As String

        Get
            Return _loginPassword
        End Get
        Set(value As String)
            _loginPassword = value
            _passwordFromSystem = False
            SetConectionStrings()
        End Set
    End Property

    Public Property PasswordPassword As String
        Get
            Return _passwordPassword
        End Get
        Set(value As String)
            _passwordPassword = value
            _passwordFromSystem = False
            SetConectionStrings()
        End Set
    End Property

    ''' <summary>
    ''' Follows the same rule as the password setters: set ServerEstuder before UsernameEstuder or
    ''' PasswordEstuder, or a blank estuder server makes the next rebuild copy the system
    ''' credentials over them.
    ''' </summary>
    Public Property ServerEstuder() As String
        Get
            Return _serverEstuder
        End Get
        Set(ByVal value As String)
            _serverEstuder = value
            _estuderFromSystem = False
            SetConectionStrings()
        End Set
    End Property

    Public Property UsernameEstuder() As String
        Get
            Return _loginEstuder
        End Get
        Set(ByVal value As String)
            _loginEstuder = value
            _estuderFromSystem = False
            SetConectionStrings()
        End Set
    End Property

    Public Property PasswordEstuder() As String
        Get
            Return _passwordEstuder
        End Get
        Set(ByVal value As String)
            _passwordEstuder = value
            _estuderFromSystem = False
            SetConectionStrings()
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds only the system string and leaves CONN_STRING_SIST alone until the next
    ''' SetConectionStrings. Example: with server "srv1", an empty login and DbSystem "ebook", the
    ''' result is "Persist Security Info=False; Integrated Security=True; Initial Catalog=ebook;
    ''' Server=srv1".
    ''' </summary>
    Public Property DbSystem As String
        Get
            Return _dbSystem
        End Get
        Set(value As String)
            _dbSystem = value

            If Not String.IsNullOrEmpty(_login) Then
                _SystemConnectionString = SqlHelper.SqlLoginConnectionString(_server.Trim(), _login.Trim(), _password.Trim(), _dbSystem.Trim())
            Else
                _SystemConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", _dbSystem.Trim(), _server.Trim())
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds from whatever password credentials are held at the time, including copied system
    ''' ones. It does not run the copy rule itself, so set the server and login first.
    ''' </summary>
    Public Property DbPass As String
        Get
            Return _dbPass
        End Get
        Set(value As String)
            _dbPass = value

            If Not String.IsNullOrEmpty(_loginPassword) Then
                _PassConnectionString = SqlHelper.SqlLoginConnectionString(_serverPassword.Trim(), _loginPassword.Trim(), _passwordPassword.Trim(), _dbPass.Trim())
            Else
                _PassConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", _dbPass.Trim(), _serverPassword.Trim())
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like DbPass, it uses the estuder credentials as they stand and does not refresh them from
    ''' the system ones.
    ''' </summary>
    Public Property DbEstuder() As String
        Get
            Return _dbEstuder
        End Get
        Set(ByVal value As String)
            _dbEstuder = value

            If Not String.IsNullOrEmpty(_loginEstuder) Then
                _EstuderConnectionString = SqlHelper.SqlLoginConnectionString(_serverEstuder.Trim(), _loginEstuder.Trim(), _passwordEstuder.Trim(), _dbEstuder.Trim())
            Else
                _EstuderConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", _dbEstuder.Trim(), _serverEstuder.Trim())
            End If
        End Set
    End Property

    ''' <summary>
    ''' The license and project values are only stored in and loaded from appSettings. They play no
    ''' part in any connection string.
    ''' </summary>
    Public Property LicenseCode() As String
        Get
            Return _LicenseCode
        End Get
        Set(ByVal value As String)
            _LicenseCode = value
        End Set
    End Property

    Public Property ProjectCode() As String
        Get
            Return _ProjectCode
        End Get
        Set(ByVal value As String)
            _ProjectCode = value
        End Set
    End Property

    Public Property ProjectName() As String
        Get
            Return _ProjectName
        End Get
        Set(ByVal value As String)
            _ProjectName = value
        End Set
    End Property

    Public Property LicenseObjectId() As String
        Get
            Return _LicenseObjectId
        End Get
        Set(ByVal value As String)
            _LicenseObjectId = value
        End Set
    End Property

    Public Property LicenseSerial() As String
        Get
            Return _LicenseSerial
        End Get
        Set(ByVal value As String)
            _LicenseSerial = value
        End Set
    End Property

    ''' <summary>
    ''' A direct assignment lasts only until the next credential setter, DbSystem or Read rebuilds
    ''' the string, and it does not update CONN_STRING_SIST.
    ''' </summary>
    Public Property SystemConnectionString() As String
        Get
            Return _SystemConnectionString
        End Get
        Set(ByVal value As String)
            _SystemConnectionString = value
        End Set
    End Property

    Public Property PassConnectionString() As String
        Get
            Return _PassConnectionString
        End Get
        Set(ByVal value As String)
            _PassConnectionString = value
        End Set
    End Property

    Public Property EstuderConnectionString() As String
        Get
            Return _EstuderConnectionString
        End Get
        Set(ByVal value As String)
            _EstuderConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' The license string always uses a SQL login and never falls back to integrated security. Each
    ''' rebuild combines the new value with the other three license fields as they currently stand.
    ''' </summary>
    Public Property LicenseServer() As String
        Get
            Return _LicenseServer
        End Get
        Set(ByVal value As String)
            _LicenseServer = value
            _LicenseConnectionString = SqlHelper.SqlLoginConnectionString(_LicenseServer.Trim(), _LicenseLogin.Trim(), _LicensePassword.Trim(), _dbLicense.Trim())
        End Set
    End Property

    Public Property LicenseUsername As String
        Get
            Return _LicenseLogin
        End Get
        Set(value As String)
            _LicenseLogin = value
            _LicenseConnectionString = SqlHelper.SqlLoginConnectionString(_LicenseServer.Trim(), _LicenseLogin.Trim(), _LicensePassword.Trim(), _dbLicense.Trim())
        End Set
    End Property

    Public Property LicensePassword As String
        Get
            Return _LicensePassword
        End Get
        Set(value As String)
            _LicensePassword = value
            _LicenseConnectionString = SqlHelper.SqlLoginConnectionString(_LicenseServer.Trim(), _LicenseLogin.Trim(), _LicensePassword.Trim(), _dbLicense.Trim())
        End Set
    End Property

    Public Property DbLicense() As String
        Get
            Return _dbLicense
        End Get
        Set(ByVal value As String)
            _dbLicense = value
            _LicenseConnectionString = SqlHelper.SqlLoginConnectionString(_LicenseServer.Trim(), _LicenseLogin.Trim(), _LicensePassword.Trim(), _dbLicense.Trim())
        End Set
    End Property

    ''' <summary>
    ''' Changes only through the four license setters and DecodificaInformacion. ClearProperties
    ''' empties it, so it stays empty after construction until one of those runs.
    ''' </summary>
    Public ReadOnly Property LicenseConnectionString() As String
        Get
            Return _LicenseConnectionString
        End Get
    End Property

    ''' <summary>
    ''' Changing this after construction sends the next Read or Save to the new path.
    ''' </summary>
    Public Property ConfigFileName As String
        Get
            Return _configFileName
        End Get
        Set(value As String)
            _configFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the current working directory with a fixed file name. After ClearProperties all
    ''' connection strings are empty until a setter or Read runs.
    ''' </summary>
    Public Sub New()
        _configFileName = IO.Path.Combine(Environment.CurrentDirectory, "Espirit.sys")
        ClearProperties()
    End Sub

    ''' <summary>
    ''' Puts the file in the application's startup directory, named after SystemName plus ".sys".
    ''' </summary>
    Public Sub New(SystemName As String)
        _configFileName = IO.Path.Combine(Application.StartupPath, SystemName & ".sys")
        ClearProperties()
    End Sub

    Public Sub New(SystemName As String, Path As String)
        ' The adjusted path is joined to the file name without adding a separator here, so any
        ' separator must already be in what Funciones.mod_path_ returns.
        Path = Funciones.mod_path_(Path)
        _configFileName = Path & SystemName & ".sys"
        ClearProperties()
    End Sub

    ''' <summary>
    ''' Resets every stored value but builds no connection strings, and it leaves
    ''' _passwordFromSystem and _estuderFromSystem unchanged.
    ''' </summary>
    Private Sub ClearProperties()
        _server = ""
        _login = ""
        _password = ""

        _serverPassword = ""
        _loginPassword = ""
        _passwordPassword = ""

        _serverEstuder = ""
        _loginEstuder = ""
        _passwordEstuder = ""

        _dbSystem = ""
        _dbPass = ""
        _dbEstuder = ""

        _SystemConnectionString = ""
        _EstuderConnectionString = ""
        _PassConnectionString = ""

        ' The license credentials start from values decrypted from built-in constants. A file that
        ' Read creates before any license setter runs stores these starting values.
        _LicenseServer = CLS_Encryption.AES256_Decrypt("FEkblJOEoAtbxLzLpaXID8z2D6hzC3dlaqK1SyJ5tJY=")
        _LicenseLogin = CLS_Encryption.AES256_Decrypt("")
        _LicensePassword = CLS_Encryption.AES256_Decrypt("")
        _dbLicense = CLS_Encryption.AES256_Decrypt("")
        _LicenseConnectionString = ""


        _LicenseCode = ""
        _ProjectCode = ""
        _ProjectName = ""
        _LicenseObjectId = ""
        _LicenseSerial = ""
    End Sub

    ''' <summary>
    ''' The order matters: the system string first, then the password copy and string, then the
    ''' estuder copy and string, and finally the legacy fields. Each copy must come before the
    ''' string that uses it.
    ''' </summary>
    Private Sub SetConectionStrings()
        If Not String.IsNullOrEmpty(_login) Then
            _SystemConnectionString = SqlHelper.SqlLoginConnectionString(_server.Trim(), _login.Trim(), _password.Trim(), _dbSystem.Trim())
        Else
            _SystemConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", _dbSystem.Trim(), _server.Trim())
        End If

        ' Copied values are trimmed, and a blank system value becomes "". Once set, the flag keeps
        ' later system changes flowing through, and only a password setter or
        ' DecodificaInformacion clears it.
        If _passwordFromSystem OrElse String.IsNullOrWhiteSpace(_serverPassword) Then
            _passwordFromSystem = True
            _serverPassword = If(String.IsNullOrWhiteSpace(_server), "", _server.Trim())
            _loginPassword = If(String.IsNullOrWhiteSpace(_login), "", _login.Trim())
            _passwordPassword = If(String.IsNullOrWhiteSpace(_password), "", _password.Trim())
        End If

        ' A non-empty login selects SQL authentication; an empty one produces an
        ' integrated-security string for the password database.
        If Not String.IsNullOrEmpty(_loginPassword) Then
            _PassConnectionString = SqlHelper.SqlLoginConnectionString(_serverPassword.Trim(), _loginPassword.Trim(), _passwordPassword.Trim(), _dbPass.Trim())
        Else
            _PassConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", _dbPass.Trim(), _serverPassword.Trim())
        End If

        ' Uses the same copy rule as the password block, driven by _estuderFromSystem and a blank
        ' _serverEstuder.
        If _estuderFromSystem OrElse String.IsNullOrWhiteSpace(_serverEstuder) Then
            _estuderFromSystem = True
            _serverEstuder = If(String.IsNullOrWhiteSpace(_server), "", _server.Trim())
            _loginEstuder = If(String.IsNullOrWhiteSpace(_login), "", _login.Trim())
            _passwordEstuder = If(String.IsNullOrWhiteSpace(_password), "", _password.Trim())
        End If

        If Not String.IsNullOrEmpty(_loginEstuder) Then
            _EstuderConnectionString = SqlHelper.SqlLoginConnectionString(_serverEstuder.Trim(), _loginEstuder.Trim(), _passwordEstuder.Trim(), _dbEstuder.Trim())
        Else
            _EstuderConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", _dbEstuder.Trim(), _serverEstuder.Trim())
        End If
        ' The legacy fields read by the data classes hold the same strings.
        CONN_STRING_SIST = _SystemConnectionString : CONN_STRING_PASS = _PassConnectionString
    End Sub

    ''' <summary>
    ''' Reads the file as plain XML. When the file is missing, it builds the schema from the current
    ''' fields and saves it unencrypted.
    ''' </summary>
    Private Sub Read_OLD()
        If File.Exists(_configFileName) Then
            configXml.Load(_configFileName)
            DecodificaInformacion()
        Else
            LoadXMLSchema()
            configXml.Save(_configFileName)
        End If
    End Sub

    ''' <summary>
    ''' Writes the current fields into the loaded document and saves it as plain XML without
    ''' whole-file encryption.
    ''' </summary>
    Private Sub Save_OLD()
        CodificaInformacion()
        configXml.Save(_configFileName)
    End Sub

    Public Sub Read()
        If File.Exists(_configFileName) Then
            ' On a missing file this branch is skipped, and the fields and connection strings keep
            ' the values they already had.
            Dim xml As String = File.ReadAllText(_configFileName)

            'Si lo leído viene encriptado se desencripta; si es XML sin encriptar, se encripta el archivo
            If Funciones.IsBase64String(xml) Then
                xml = CLS_Encryption.AES256_Decrypt(xml)
            Else
                Dim xmlEncrypt = CLS_Encryption.AES256_Encrypt(xml)
                File.WriteAllText(_configFileName, xmlEncrypt)
            End If

            configXml.LoadXml(xml)
            DecodificaInformacion()
        Else
            ' The new document holds the current field values, each encrypted by EncriptaDatos,
            ' and the whole text is encrypted again before it is written. The fields are not read
            ' back.
            LoadXMLSchema()
            'Se encripta el xml al crear el archivo de Espirit
            Dim xmlInfo As String = configXml.InnerXml()
            xmlInfo = CLS_Encryption.AES256_Encrypt(xmlInfo)
            File.WriteAllText(_configFileName, xmlInfo)
        End If
    End Sub

    Public Sub Save()
        ' Keys missing from the loaded document are silently not saved, because SetValue skips
        ' absent nodes.
        CodificaInformacion()
        'Se encripta el xml al generar el archivo de Espirit
        Dim xmlInfo As String = configXml.InnerXml()
        Dim xmlFileInfo = CLS_Encryption.AES256_Encrypt(xmlInfo)
        File.WriteAllText(_configFileName, xmlFileInfo)

    End Sub

    ''' <summary>
    ''' Builds a complete document from the current field values and replaces configXml. Each value
    ''' is encrypted by EncriptaDatos and placed into the text by concatenation, while the {0} in
    ''' each format receives a line break.
    ''' </summary>
    Public Sub LoadXMLSchema()
        Dim configBuilder As New Text.StringBuilder

        configBuilder.Append("<?xml version=""1.0"" encoding=""utf-8"" ?>")
        configBuilder.Append("<configuration>")
        configBuilder.Append("<configSections>")
        configBuilder.Append("<section name=""General"" type=""System.Configuration.DictionarySectionHandler"" />")
        configBuilder.Append("</configSections>")
        configBuilder.Append("<appSettings>")
        configBuilder.AppendFormat("<add key=""Server"" value=""" & EncriptaDatos(_server) & """ />{0}", vbNewLine)
        configBuilder.AppendFormat("<add key=""Username"" value=""" & EncriptaDatos(_login) & """ />{0}", vbNewLine)
        configBuilder.AppendFormat("<add key=""Password"" value=""" & EncriptaDatos(_password) & """ />{0}", vbNewLine)

        configBuilder.AppendFormat("<add key=""ServerPassword"" value=""" & EncriptaDatos(_serverPassword) & """ />{0}", vbNewLine)
        configBuilder.AppendFormat("<add key=""UsernamePassword"" value=""" & EncriptaDatos(_loginPassword) & """ />{0}", vbNewLine)
        configBuilder.AppendFormat("<add key=""PasswordPassword"" value=""" & EncriptaDatos(_passwordPassword) & """ />{0}", vbNewLine)

        configBuilder.AppendFormat("<add key=""ServerEstuder"" value=""" & EncriptaDatos(_serverEstuder) & """ />{0}", vbNewLine)
        configBuilder.AppendFormat("<add key=""UsernameEstuder"" value=""" & EncriptaDatos(_loginEstuder) & """ />{0}", vbNewLine)
        configBuilder.AppendFormat("<add key=""PasswordEstuder"" value=""" & EncriptaDatos(_passwordEstuder) & """ />{0}", vbNewLine)

        configBuilder.AppendFormat("<add key=""DbSystem"" value=""" & EncriptaDatos(_dbSystem) & """ />{0}", vbNewLine)
        configBuilder.AppendFormat("<add key=""DbPassword"" value=""" & EncriptaDatos(_dbPass) & """ />{0}", vbNewLine)
        configBuilder.AppendFormat("<add key=""DbEstuder"" value=""" & EncriptaDatos(_dbEstuder) & """ />{0}", vbNewLine)

        configBuilder.AppendFormat("<add key=""LicenseCode"" value=""" & EncriptaDatos(_LicenseCode) & """ />{0}", vbNewLine)
        configBuilder.AppendFormat("<add key=""ProjectCode"" value=""" & EncriptaDatos(_ProjectCode) & """ />{0}", vbNewLine)
        configBuilder.AppendFormat("<add key=""ProjectName"" value=""" & EncriptaDatos(_ProjectName) & """ />{0}", vbNewLine)
        configBuilder.AppendFormat("<add key=""LicenseObjectId"" value=""" & EncriptaDatos(_LicenseObjectId) & """ />{0}", vbNewLine)
        configBuilder.AppendFormat("<add key=""LicenseSerial"" value=""" & EncriptaDatos(_LicenseSerial) & """ />{0}", vbNewLine)
        configBuilder.Append("</appSettings>")
        ' The Server, Username and Password keys appear again here. GetValue and SetValue tell
        ' them apart from the appSettings keys by the section path.
        configBuilder.Append("<LicenseSettings>")
        configBuilder.AppendFormat("<add key=""Server"" value=""" & EncriptaDatos(_LicenseServer) & """ />{0}", vbNewLine)
        configBuilder.AppendFormat("<add key=""Username"" value=""" & EncriptaDatos(_LicenseLogin) & """ />{0}", vbNewLine)
        configBuilder.AppendFormat("<add key=""Password"" value=""" & EncriptaDatos(_LicensePassword) & """ />{0}", vbNewLine)

        configBuilder.AppendFormat("<add key=""DbLicense"" value=""" & EncriptaDatos(_dbLicense) & """ />{0}", vbNewLine)

        configBuilder.Append("</LicenseSettings>")
        configBuilder.Append("</configuration>")

        configXml.LoadXml(configBuilder.ToString())
    End Sub

    Private Function GetValue(Seccion As String, Clave As String, Predeterminado As String) As String
        Dim nodo As XmlNode
        nodo = configXml.SelectSingleNode(Seccion & "/" & "add[@key=""" & Clave & """]")
        If nodo IsNot Nothing Then
            Return nodo.Attributes("value").InnerText
        Else
            Return Predeterminado
        End If
    End Function

    ''' <summary>
    ''' Does nothing when the key is absent, so it can change existing settings but never add new
    ''' ones.
    ''' </summary>
    Private Sub SetValue(Seccion As String, Clave As String, Valor As String)
        Dim nodo As XmlNode
        nodo = configXml.SelectSingleNode(Seccion & "/" & "add[@key=""" & Clave & """]")
        If nodo IsNot Nothing Then
            nodo.Attributes("value").InnerText = Valor
        End If
    End Sub

    ''' <summary>
    ''' Builds the copy with CLS_Reflection.CopyPropertyValues over this instance and casts the
    ''' result back to CLS_Config99.
    ''' </summary>
    Public Function Copy() As CLS_Config99
        Return DirectCast(CLS_Reflection.CopyPropertyValues(Me), CLS_Config99)
    End Function

    ''' <summary>
    ''' Writes each field, encrypted, under the keys LoadXMLSchema creates. _dbPass is stored under
    ''' "DbPassword".
    ''' </summary>
    Private Sub CodificaInformacion()

        SetValue("configuration/appSettings", "Server", EncriptaDatos(_server))
        SetValue("configuration/appSettings", "Username", EncriptaDatos(_login))
        SetValue("configuration/appSettings", "Password", EncriptaDatos(_password))

        SetValue("configuration/appSettings", "ServerPassword", EncriptaDatos(_serverPassword))
        SetValue("configuration/appSettings", "UsernamePassword", EncriptaDatos(_loginPassword))
        SetValue("configuration/appSettings", "PasswordPassword", EncriptaDatos(_passwordPassword))

        SetValue("configuration/appSettings", "ServerEstuder", EncriptaDatos(_serverEstuder))
        SetValue("configuration/appSettings", "UsernameEstuder", EncriptaDatos(_loginEstuder))
        SetValue("configuration/appSettings", "PasswordEstuder", EncriptaDatos(_passwordEstuder))

        SetValue("configuration/appSettings", "DbSystem", EncriptaDatos(_dbSystem))
        SetValue("configuration/appSettings", "DbPassword", EncriptaDatos(_dbPass))
        SetValue("configuration/appSettings", "DbEstuder", EncriptaDatos(_dbEstuder))

        SetValue("configuration/appSettings", "LicenseCode", EncriptaDatos(_LicenseCode))
        SetValue("configuration/appSettings", "ProjectCode", EncriptaDatos(_ProjectCode))
        SetValue("configuration/appSettings", "ProjectName", EncriptaDatos(_ProjectName))
        SetValue("configuration/appSettings", "LicenseObjectId", EncriptaDatos(_LicenseObjectId))
        SetValue("configuration/appSettings", "LicenseSerial", EncriptaDatos(_LicenseSerial))

        SetValue("configuration/LicenseSettings", "Server", EncriptaDatos(_LicenseServer))
        SetValue("configuration/LicenseSettings", "Username", EncriptaDatos(_LicenseLogin))
        SetValue("configuration/LicenseSettings", "Password", EncriptaDatos(_LicensePassword))

        SetValue("configuration/LicenseSettings", "DbLicense", EncriptaDatos(_dbLicense))
    End Sub

    ''' <summary>
    ''' Missing keys read as the default before decryption, so an older file without newer keys
    ''' still loads.
    ''' </summary>
    Private Sub DecodificaInformacion()
        Dim value As String
        value = GetValue("configuration/appSettings", "Server", "")
        value = DesencriptaDatos(value)
        _server = value

        value = GetValue("configuration/appSettings", "Username", "")
        value = DesencriptaDatos(value)
        _login = value

        value = GetValue("configuration/appSettings", "Password", "")
        value = DesencriptaDatos(value)
        _password = value

        value = GetValue("configuration/appSettings", "ServerPassword", "")
        value = DesencriptaDatos(value)
        _serverPassword = value

        value = GetValue("configuration/appSettings", "UsernamePassword", "")
        value = DesencriptaDatos(value)
        _loginPassword = value

        value = GetValue("configuration/appSettings", "PasswordPassword", "")
        value = DesencriptaDatos(value)
        _passwordPassword = value

        value = GetValue("configuration/appSettings", "ServerEstuder", "")
        value = DesencriptaDatos(value)
        _serverEstuder = value

        value = GetValue("configuration/appSettings", "UsernameEstuder", "")
        value = DesencriptaDatos(value)
        _loginEstuder = value

        value = GetValue("configuration/appSettings", "PasswordEstuder", "")
        value = DesencriptaDatos(value)
        _passwordEstuder = value

        value = GetValue("configuration/appSettings", "DbSystem", "")
        value = DesencriptaDatos(value)
        _dbSystem = value

        value = GetValue("configuration/appSettings", "DbPassword", "")
        value = DesencriptaDatos(value)
        _dbPass = value

        value = GetValue("configuration/appSettings", "DbEstuder", "")
        value = DesencriptaDatos(value)
        _dbEstuder = value

        value = GetValue("configuration/appSettings", "LicenseCode", "")
        value = DesencriptaDatos(value)
        _LicenseCode = value

        value = GetValue("configuration/appSettings", "ProjectCode", "")
        value = DesencriptaDatos(value)
        _ProjectCode = value

        value = GetValue("configuration/appSettings", "ProjectName", "")
        value = DesencriptaDatos(value)
        _ProjectName = value

        value = GetValue("configuration/appSettings", "LicenseObjectId", "")
        value = DesencriptaDatos(value)
        _LicenseObjectId = value

        value = GetValue("configuration/appSettings", "LicenseSerial", "")
        value = DesencriptaDatos(value)
        _LicenseSerial = value

        ' Clearing both flags first keeps the stored password and estuder credentials as read.
        ' Only a blank stored server makes SetConectionStrings copy the system credentials over
        ' them.
        _passwordFromSystem = False : _estuderFromSystem = False
        SetConectionStrings()

        ' The license fields are read after the other strings are rebuilt and assigned straight to
        ' their fields. The single rebuild at the end avoids four partial ones through the
        ' setters.
        value = GetValue("configuration/LicenseSettings", "Server", "")
        value = DesencriptaDatos(value)
        _LicenseServer = value

        value = GetValue("configuration/LicenseSettings", "Username", "")
        value = DesencriptaDatos(value)
        _LicenseLogin = value

        value = GetValue("configuration/LicenseSettings", "Password", "")
        value = DesencriptaDatos(value)
        _LicensePassword = value

        value = GetValue("configuration/LicenseSettings", "DbLicense", "")
        value = DesencriptaDatos(value)
        _dbLicense = value

        _LicenseConnectionString = SqlHelper.SqlLoginConnectionString(_LicenseServer.Trim(), _LicenseLogin.Trim(), _LicensePassword.Trim(), _dbLicense.Trim())

    End Sub

    ''' <summary>
    ''' Encrypts one value at a time with CLS_Encryption.Encrypt, separately from the AES256
    ''' encryption of the whole file.
    ''' </summary>
    <Obsolete("Esta función está obsoleta")>
    Private Function EncriptaDatos(Datos As String) As String
        Return CLS_Encryption.Encrypt(Datos)
    End Function

    <Obsolete("Esta función está obsoleta")>
    Private Function DesencriptaDatos(DatosEncriptados As String) As String
        Dim result As String
        Try
            result = CLS_Encryption.Decrypt(DatosEncriptados)
        Catch ex As Exception
            result = ""
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Verifica los datos de conexión a las bases de datos.
    ''' </summary>
    ''' <returns></returns>
    Public Function VerifyConnectionToDatabases() As Boolean
        ' Checks the system, password and estuder strings in that order and stops at the first
        ' failure. It returns True or throws, and never returns False.
        Try
            If Not SqlHelper.VerifyDatabaseConnection(SystemConnectionString) Then Throw New Exception("No fue posible conectarse a la base de datos de ebook.")
            If Not SqlHelper.VerifyDatabaseConnection(PassConnectionString) Then Throw New Exception("No fue posible conectarse a la base de datos de passwords.")
            If Not SqlHelper.VerifyDatabaseConnection(EstuderConnectionString) Then Throw New Exception("No fue posible conectarse a la base de datos de estuder.")
            Return True
        Catch ex As Exception
            Dim errMsg = String.Format("CLS_Config99.VerifyConnectionToDatabases: {0}", ex.Message)
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Function

End Class
End Namespace
