' Wraps two interchangeable licensing web-service references behind one class and uses
' ActiveService to choose between them. LicenseServiceActive probes the first reference and then
' the second, and stores whichever one answered. Apart from HelloWorld and LicenseServiceActive,
' every method that contacts a service switches on that stored value; at the default value 0 no
' request is made. Each request builds a fresh client inside Using, attaches a SOAP header
' carrying EncryptedUser and EncryptedPass, and applies Proxy when one is set. It then makes one
' call and maps the reply into the local entity types, while many methods log failures to the
' console and rethrow them with a method label.
Imports LicenseCore.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer
    ''' <summary>
    ''' The only per-instance state is the chosen service and the optional proxy. No client object
    ''' outlives a single call, so a change to Proxy or ActiveService takes effect on the next
    ''' request.
    ''' </summary>
    Public Class CLS_LicenseServiceProxy

        ''' <summary>
        ''' Selects which generated service reference the switching methods use. At value 0 no
        ''' Select Case branch matches, so those methods make no request; values 1 and 2 select the
        ''' first and second reference.
        ''' </summary>
        Public Enum eActiveService
            Ninguno = 0
            Minetra_Com_Mx = 1
            Minetra_Mx = 2
        End Enum

        ''' <summary>
        ''' Built once per instance by decrypting an embedded AES-256 value and re-encrypting it
        ''' with CLS_Encryption.Encrypt. Every client sends the re-encrypted text, not the decrypted
        ''' value, as the SOAP header's UserName.
        ''' </summary>
        Private EncryptedUser As String = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("1gDNeexae/cAKiKakE3Oig=="))
        ''' <summary>
        ''' Built the same way as EncryptedUser and sent as the header's Password on every request.
        ''' </summary>
        Private EncryptedPass As String = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("gU9A+teqrlsawkYqHSRP7Q=="))
        ''' <summary>
        ''' Starts at 0 (Ninguno) because it is never initialised. It changes only through the
        ''' ActiveService setter, which LicenseServiceActive calls after a successful probe.
        ''' </summary>
        Private m_ActiveService As eActiveService


        ''' <summary>
        ''' A caller that already knows which service to use can set this directly and skip the
        ''' probe in LicenseServiceActive.
        ''' </summary>
        Public Property ActiveService() As eActiveService
            Get
                Return m_ActiveService
            End Get
            Set(ByVal value As eActiveService)
                m_ActiveService = value
            End Set
        End Property
        ''' <summary>
        ''' Nothing means each client keeps its own default proxy handling. When set, the same
        ''' WebProxy instance is assigned to every client created afterwards.
        ''' </summary>
        Private _Proxy As Net.WebProxy
        Public Property Proxy() As Net.WebProxy
            Get
                Return _Proxy
            End Get
            Set(ByVal value As Net.WebProxy)
                _Proxy = value
            End Set
        End Property
        ''' <summary>
        ''' Tries both services in a fixed order without consulting ActiveService. Any exception
        ''' from the first is swallowed before the second is tried. It returns the first reply
        ''' obtained without an exception, even an empty one, and returns the initial empty string
        ''' when both throw. Example: first service unreachable, second answers "OK", result "OK".
        ''' </summary>
        Public Function HelloWorld() As String
            Dim sResult As String = ""
            Try
                ' Any failure here, including building the client, falls into the empty Catch
                ' below so control moves on to the second reference.
                Using _proxyService As New MinetraLicenseService.Service
                    With _proxyService
                        ' The header has to be attached before the call. Every method repeats this
                        ' setup because each client is new and carries nothing over from earlier
                        ' calls.
                        .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                        ' Skipped when Proxy is Nothing, leaving the client's default proxy
                        ' handling in effect.
                        If Proxy IsNot Nothing Then
                            .Proxy = Proxy
                        End If
                        sResult = .HelloWorld
                        Return sResult
                    End With
                End Using
            Catch ex As Exception

            End Try

            ' Reached only when the first attempt threw, because a reply from the first service
            ' ends the method at its Return.
            Try
                Using _proxyService As New MinetraMxLicenseService.Service
                    With _proxyService
                        .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                        If Proxy IsNot Nothing Then
                            .Proxy = Proxy
                        End If
                        sResult = .HelloWorld
                        Return sResult
                    End With
                End Using
            Catch ex As Exception

            End Try

            ' Reached only when both attempts threw.
            Return sResult
        End Function
        ''' <summary>
        ''' No return type is declared, so the result is an Object holding whatever the service's
        ''' GetLicenseOwner returns.
        ''' </summary>
        Public Function GetLicenseOwner(ByVal LicenseId As Integer)
            Dim oResult = Nothing
            Try
                ' With ActiveService at 0 neither branch runs, and the method reaches the final
                ' Return with oResult still Nothing, without any request.
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                ' The reply is returned as it arrives; unlike GetLicense, nothing
                                ' is mapped into a local entity.
                                oResult = .GetLicenseOwner(LicenseId)
                                Return oResult
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                oResult = .GetLicenseOwner(LicenseId)
                                Return oResult
                            End With
                        End Using
                End Select
            Catch ex As Exception
                ' Failures are printed and rethrown as a new Exception whose message puts a method
                ' label before the original message. Only the message text carries over to the new
                ' exception.
                Dim sError As String = String.Format("CLS_LicenseService.GetLicenseOwner: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
            Return oResult
        End Function
        ''' <summary>
        ''' Converts the local project entity into the active service's own project type and hands
        ''' it to the Object overload. Renamed fields: IdSerial to LicenseId, Exe_Version to
        ''' ProductVersion, ProjectKey to ProjectCode, LicenseSerial to SerialKey, and
        ''' EstuderDatabase to EstuderDatabsase. CreationDate and the Library fields are not sent.
        ''' </summary>
        Function CreateProject(ByVal ProjectInfo As CLS_ProjectInfo) As Integer
            Try

                ' A null argument throws before any request. The Catch then adds its label, so the
                ' caller sees "CLS_Project.CreateProject: No recibi los parametros ...".
                If ProjectInfo IsNot Nothing Then
                    Select Case ActiveService
                        Case eActiveService.Minetra_Com_Mx
                            ' Built inside each branch because each service reference has its own
                            ' generated CLS_ProjectInfo type. The object must match the reference
                            ' that the Object overload will pick for the same ActiveService.
                            Dim oProjectInfo As New MinetraLicenseService.CLS_ProjectInfo With {
                                .ClientId = ProjectInfo.ClientId,
                                .Comment = ProjectInfo.Comment,
                                .ConfigurationName = ProjectInfo.ConfigurationName,
                                .EbookDatabase = ProjectInfo.EbookDatabase,
                                .EbookPassword = ProjectInfo.EbookPassword,
                                .EbookServer = ProjectInfo.EbookServer,
                                .EbookUser = ProjectInfo.EbookUser,
                                .EstuderDatabsase = ProjectInfo.EstuderDatabase,
                                .EstuderPassword = ProjectInfo.EstuderPassword,
                                .EstuderServer = ProjectInfo.EstuderServer,
                                .EstuderUser = ProjectInfo.EstuderUser,
                                .Id = ProjectInfo.Id,
                                .LicenseId = ProjectInfo.IdSerial,
                                .LicenseObjectId = ProjectInfo.LicenseObjectId,
                                .PasswordDatabase = ProjectInfo.PasswordDatabase,
                                .PasswordPassword = ProjectInfo.PasswordPassword,
                                .PasswordServer = ProjectInfo.PasswordServer,
                                .PasswordUser = ProjectInfo.PasswordUser,
                                .ProductVersion = ProjectInfo.Exe_Version,
                                .ProjectCode = ProjectInfo.ProjectKey,
                                .SerialKey = ProjectInfo.LicenseSerial
                            }


                            ' The argument's static type is the service's class, not the local
                            ' CLS_ProjectInfo, so overload resolution picks CreateProject(Object)
                            ' and this method does not call itself. Errors from that call already
                            ' carry a label and get a second one here, e.g.
                            ' "CLS_Project.CreateProject: CLS_LicenseService.CreateProject:
                            ' <message>".
                            Return CreateProject(oProjectInfo)
                        Case eActiveService.Minetra_Mx
                            Dim oProjectInfo As New MinetraMxLicenseService.CLS_ProjectInfo With {
                                .ClientId = ProjectInfo.ClientId,
                                .Comment = ProjectInfo.Comment,
                                .ConfigurationName = ProjectInfo.ConfigurationName,
                                .EbookDatabase = ProjectInfo.EbookDatabase,
                                .EbookPassword = ProjectInfo.EbookPassword,
                                .EbookServer = ProjectInfo.EbookServer,
                                .EbookUser = ProjectInfo.EbookUser,
                                .EstuderDatabsase = ProjectInfo.EstuderDatabase,
                                .EstuderPassword = ProjectInfo.EstuderPassword,
                                .EstuderServer = ProjectInfo.EstuderServer,
                                .EstuderUser = ProjectInfo.EstuderUser,
                                .Id = ProjectInfo.Id,
                                .LicenseId = ProjectInfo.IdSerial,
                                .LicenseObjectId = ProjectInfo.LicenseObjectId,
                                .PasswordDatabase = ProjectInfo.PasswordDatabase,
                                .PasswordPassword = ProjectInfo.PasswordPassword,
                                .PasswordServer = ProjectInfo.PasswordServer,
                                .PasswordUser = ProjectInfo.PasswordUser,
                                .ProductVersion = ProjectInfo.Exe_Version,
                                .ProjectCode = ProjectInfo.ProjectKey,
                                .SerialKey = ProjectInfo.LicenseSerial
                            }


                            ' Same hand-off for the second reference. Its project type is separate
                            ' from the first branch's, which is why the mapping is written out
                            ' again.
                            Return CreateProject(oProjectInfo)
                    End Select
                Else
                    Throw New Exception("No recibi los parametros necesarios para ejecutar la funcion")
                End If
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_Project.CreateProject: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try

        End Function
        ''' <summary>
        ''' Takes a project object already converted to a service type. The Object argument is
        ''' narrowed to the active reference's parameter type at the call. Passing the other
        ''' reference's project type therefore fails at run time and surfaces through the Catch.
        ''' Returns the service's integer result.
        ''' </summary>
        Function CreateProject(ByVal ProjectInfo As Object) As Integer
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                ' Returning from inside Using still disposes the client before
                                ' control leaves the method.
                                Return .CreateProject(ProjectInfo)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .CreateProject(ProjectInfo)
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.CreateProject: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function
        ''' <summary>
        ''' Forwards the project id and version string unchanged and returns the service's Boolean
        ''' answer.
        ''' </summary>
        Function UpdateProjectVersion(ByVal ProjectId As Integer, ByVal ProductVersion As String) As Boolean
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .UpdateProjectVersion(ProjectId, ProductVersion)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .UpdateProjectVersion(ProjectId, ProductVersion)
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.CreateProject: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function
        ''' <summary>
        ''' Fetches every project registered under a serial key and maps each one through
        ''' GetProject(Object). An empty reply skips the mapping and reaches the final Return with
        ''' Nothing. Callers therefore get Nothing, not an empty list, both when there are no
        ''' projects and when ActiveService is 0.
        ''' </summary>
        Public Function GetProjects(ByVal SerialKey As String) As List(Of CLS_ProjectInfo)
            Dim oResult As List(Of CLS_ProjectInfo) = Nothing
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                ' ToList turns the service's array into a list for the emptiness
                                ' test and the loop that follow.
                                Dim lsProject As List(Of MinetraLicenseService.CLS_ProjectInfo) = .GetProjects(SerialKey).ToList
                                ' Count > 0 is what sends an empty reply to the final Return with
                                ' Nothing instead of an empty list.
                                If lsProject IsNot Nothing AndAlso lsProject.Count > 0 Then
                                    Dim lsResult As New List(Of CLS_ProjectInfo)
                                    For Each oProject As MinetraLicenseService.CLS_ProjectInfo In lsProject
                                        ' GetProject(Object) reads the service object's properties
                                        ' by name, so one mapper serves the item types of both
                                        ' references.
                                        lsResult.Add(GetProject(oProject))
                                    Next
                                    oResult = lsResult
                                    Return oResult
                                End If
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Dim lsProject As List(Of MinetraMxLicenseService.CLS_ProjectInfo) = .GetProjects(SerialKey).ToList
                                If lsProject IsNot Nothing AndAlso lsProject.Count > 0 Then
                                    Dim lsResult As New List(Of CLS_ProjectInfo)
                                    For Each oProject As MinetraMxLicenseService.CLS_ProjectInfo In lsProject
                                        lsResult.Add(GetProject(oProject))
                                    Next
                                    oResult = lsResult
                                    Return oResult
                                End If
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.CreateProject: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
            Return oResult
        End Function
        ''' <summary>
        ''' Maps a project object from either service reference into the local CLS_ProjectInfo,
        ''' returning Nothing for a null input. Because the parameter is Object, each property is
        ''' read by late binding at run time, and a missing member name throws
        ''' MissingMemberException. This is the reverse of CreateProject's mapping plus CreationDate
        ''' and the Library fields, which CreateProject does not send.
        ''' </summary>
        Function GetProject(ByVal sProject As Object) As CLS_ProjectInfo
            Dim oResult As CLS_ProjectInfo = Nothing
            If sProject IsNot Nothing Then
                oResult = New CLS_ProjectInfo With {
                    .ClientId = sProject.ClientId,
                    .Comment = sProject.Comment,
                    .ConfigurationName = sProject.ConfigurationName,
                    .CreationDate = sProject.CreationDate,
                    .EbookDatabase = sProject.EbookDatabase,
                    .EbookPassword = sProject.EbookPassword,
                    .EbookServer = sProject.EbookServer,
                    .EbookUser = sProject.EbookUser,
                    .EstuderDatabase = sProject.EstuderDatabsase,
                    .EstuderPassword = sProject.EstuderPassword,
                    .EstuderServer = sProject.EstuderServer,
                    .EstuderUser = sProject.EstuderUser,
                    .Exe_Version = sProject.ProductVersion,
                    .Id = sProject.Id,
                    .IdSerial = sProject.LicenseId,
                    .LibraryCategory = sProject.LibraryCategory,
                    .LibraryName = sProject.LibraryName,
                    .LibraryPrice = sProject.LibraryPrice,
                    .LicenseObjectId = sProject.LicenseObjectId,
                    .LicenseSerial = sProject.SerialKey,
                    .PasswordDatabase = sProject.PasswordDatabase,
                    .PasswordPassword = sProject.PasswordPassword,
                    .PasswordServer = sProject.PasswordServer,
                    .PasswordUser = sProject.PasswordUser,
                    .ProjectKey = sProject.ProjectCode
                }
            End If
            Return oResult
        End Function
        ''' <summary>
        ''' Private late-bound mapper for license objects from either reference, used by
        ''' GetLicense(String). HasNeverBeenUsed is copied into Initial, and the other properties
        ''' keep their names. A null input yields Nothing.
        ''' </summary>
        Private Function GetLicense(ByVal sLicense As Object) As CLS_LicenseInfo
            Dim oResult As CLS_LicenseInfo = Nothing
            If sLicense IsNot Nothing Then
                oResult = New CLS_LicenseInfo With {
                    .ClientId = sLicense.ClientId,
                    .Comment = sLicense.Comment,
                    .CreationDate = sLicense.CreationDate,
                    .Email = sLicense.Email,
                    .ExpirationDate = sLicense.ExpirationDate,
                    .Id = sLicense.Id,
                    .Initial = sLicense.HasNeverBeenUsed,
                    .IsLibrary = sLicense.IsLibrary,
                    .IsMaster = sLicense.IsMaster,
                    .LibraryName = sLicense.LibraryName,
                    .LicenseKey = sLicense.LicenseKey,
                    .LicenseType = sLicense.LicenseType,
                    .MaximumProjects = sLicense.MaximumProjects,
                    .MaximumUsers = sLicense.MaximumUsers,
                    .SecretAnswer = sLicense.SecretAnswer,
                    .SecretQuestion = sLicense.SecretQuestion,
                    .SecurityCode = sLicense.SecurityCode,
                    .SerialKey = sLicense.SerialKey,
                    .Status = sLicense.Status,
                    .VerificationDate = sLicense.VerificationDate,
                    .ClientType = sLicense.ClientType
                }
            End If
            Return oResult
        End Function

        ''' <summary>
        ''' Fetches a license by serial key from the active service and converts it with the private
        ''' Object overload. Returns Nothing when ActiveService is 0 or when the service replies
        ''' with Nothing.
        ''' </summary>
        Function GetLicense(ByVal SerialKey As String) As CLS_LicenseInfo
            Dim oResult As CLS_LicenseInfo = Nothing
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                ' The leading dot calls the client's GetLicense. The outer,
                                ' unqualified GetLicense resolves to this class's private mapper
                                ' because its argument is the service's license type, not a
                                ' String.
                                oResult = GetLicense(.GetLicense(SerialKey))
                                Return oResult
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                oResult = GetLicense(.GetLicense(SerialKey))
                                Return oResult
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.GetLicense: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
            Return oResult
        End Function

        ''' <summary>
        ''' Passes the serial key through and returns the service's Boolean verdict without any
        ''' local check.
        ''' </summary>
        Function CanCreateNewProject(ByVal SerialKey As String) As Boolean
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .CanCreateNewProject(SerialKey)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .CanCreateNewProject(SerialKey)
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.CanCreateNewProject: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function
        ''' <summary>
        ''' Returns the service's text for the serial key. ValidateLicense treats a null or empty
        ''' string as success and any other text as an error message to throw.
        ''' </summary>
        Public Function VerifyLicenseExpiration(ByVal SerialKey As String) As String
            Dim sResult As String = Nothing
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                sResult = .VerifyLicenseExpiration(SerialKey)
                                Return sResult
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                sResult = .VerifyLicenseExpiration(SerialKey)
                                Return sResult
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.VerifyLicenseExpiration: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
            Return sResult
        End Function
        ''' <summary>
        ''' Chooses the service and stores the choice in ActiveService. A non-empty HelloWorld reply
        ''' from the first reference selects value 1. An empty reply or an exception moves on to the
        ''' second reference, where a non-empty reply selects value 2. If neither answers,
        ''' ActiveService stays unchanged and the function ends without a Return, yielding the enum
        ''' default 0. Call this, or set ActiveService, before the switching methods.
        ''' </summary>
        Public Function LicenseServiceActive() As eActiveService
            Try
                Using _proxyService As New MinetraLicenseService.Service
                    With _proxyService
                        .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                        If Proxy IsNot Nothing Then
                            .Proxy = Proxy
                        End If
                        ' Only emptiness is tested; the reply's content is not inspected.
                        If Not String.IsNullOrEmpty(.HelloWorld) Then
                            ' Set through the property, so later calls on this instance go to the
                            ' first reference.
                            ActiveService = eActiveService.Minetra_Com_Mx
                            Return ActiveService
                        End If
                    End With
                End Using
            Catch ex As Exception

            End Try
            ' Runs after the first probe threw or replied with an empty string.
            Try
                Using _proxyService As New MinetraMxLicenseService.Service
                    With _proxyService
                        .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                        If Proxy IsNot Nothing Then
                            .Proxy = Proxy
                        End If
                        If Not String.IsNullOrEmpty(.HelloWorld) Then
                            ActiveService = eActiveService.Minetra_Mx
                            Return ActiveService
                        End If
                    End With
                End Using
            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' Checks inputs locally before any request: a LicenseId of 0 or less, an empty
        ''' SecurityCode, or an empty Email each throw. The Catch below labels these messages too.
        ''' Example: LicenseId 0 fails with "CLS_LicenseService.SaveSecurityInfo: No ha especificado
        ''' el id de la licencia.". SecretQuestion and SecretAnswer are sent as given, even when
        ''' empty.
        ''' </summary>
        Function SaveSecurityInfo(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String) As Boolean
            Try
                If LicenseId <= 0 Then
                    Throw New Exception("No ha especificado el id de la licencia.")
                End If
                If String.IsNullOrEmpty(SecurityCode) Then
                    Throw New Exception("No ha especificado el codigo de seguridad.")
                End If
                If String.IsNullOrEmpty(Email) Then
                    Throw New Exception("No ha especificado el correo electrónico para recuperar el código de seguridad.")
                End If
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .SaveSecurityInfo(LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .SaveSecurityInfo(LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer)
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.SaveSecurityInfo: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function
        ''' <summary>
        ''' Forwards the license id and returns the service's Boolean; unlike SaveSecurityInfo,
        ''' nothing is checked locally.
        ''' </summary>
        Public Function RecoverSecurityCode(ByVal LicenseId As Integer) As Boolean
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .RecoverSecurityCode(LicenseId)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .RecoverSecurityCode(LicenseId)
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.RecoverSecurityCode: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function

        ''' <summary>
        ''' Requests the database server details from the active service and builds a local
        ''' connection description. The server, user name and password arrive encrypted, and each is
        ''' passed through CLS_Encryption.Decrypt. The database type is fixed to SQL, and the
        ''' program and section names are constants. A Nothing reply throws at the first field read,
        ''' and the Catch wraps it.
        ''' </summary>
        Public Function GetMinetraConnectionInfo() As CLS_DatabaseConnectionInfo
            Dim oResult As CLS_DatabaseConnectionInfo = Nothing
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Dim oServer As MinetraLicenseService.CLS_ServerInfo = .GetMinetraConnectionInfo
                                ' If Decrypt throws on any value, the Catch labels and rethrows it
                                ' the same way as a service error.
                                oResult = New CLS_DatabaseConnectionInfo With {
                                    .Server = CLS_Encryption.Decrypt(oServer.Server),
                                    .UserName = CLS_Encryption.Decrypt(oServer.UserName),
                                    .Password = CLS_Encryption.Decrypt(oServer.Password),
                                    .DatabaseType = CLS_DatabaseConnectionInfo.eDatabaseType.SQL,
                                    .ProgramName = "Minetra",
                                    .ProgramSectionName = "LicenseService"
                                }
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Dim oServer As MinetraMxLicenseService.CLS_ServerInfo = .GetMinetraConnectionInfo
                                oResult = New CLS_DatabaseConnectionInfo With {
                                    .Server = CLS_Encryption.Decrypt(oServer.Server),
                                    .UserName = CLS_Encryption.Decrypt(oServer.UserName),
                                    .Password = CLS_Encryption.Decrypt(oServer.Password),
                                    .DatabaseType = CLS_DatabaseConnectionInfo.eDatabaseType.SQL,
                                    .ProgramName = "Minetra",
                                    .ProgramSectionName = "LicenseService"
                                }

                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.GetMinetraConnectionInfo: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
            Return oResult
        End Function
        ''' <summary>
        ''' Calls the service's GetDatabaseUse for the project and returns its integer.
        ''' DeleteProject(CLS_ProjectInfo) reads a result of zero or less as the condition for
        ''' dropping the project's three databases.
        ''' </summary>
        Public Function GetProjectDatabaseUse(ByVal ProjectId As Integer) As Integer
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .GetDatabaseUse(ProjectId)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .GetDatabaseUse(ProjectId)
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.GetProjectDatabaseUse: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function
        ''' <summary>
        ''' Removes only the project record on the server. The project's databases are handled by
        ''' the CLS_ProjectInfo overload, which calls this method as its last step.
        ''' </summary>
        Function DeleteProject(ByVal ProjectId As Integer) As Boolean
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .DeleteProject(ProjectId)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .DeleteProject(ProjectId)
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.DeleteProject: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function
        ''' <summary>
        ''' Loads one project by id and maps it through GetProject(Object). Returns Nothing when the
        ''' service replies with Nothing or when ActiveService is 0.
        ''' </summary>
        Function GetProject(ByVal ProjectId As Integer) As CLS_ProjectInfo
            Dim oResult As CLS_ProjectInfo = Nothing
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                ' Only this method sets Timeout on its client; every other call
                                ' keeps the client's default.
                                .Timeout = 300
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                ' GetProject(Object) turns a Nothing reply into Nothing rather
                                ' than throwing.
                                oResult = GetProject(.GetProject(ProjectId))
                                Return oResult
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                .Timeout = 300
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                oResult = GetProject(.GetProject(ProjectId))
                                Return oResult
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.GetProject: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
            Return oResult
        End Function
        ''' <summary>
        ''' Looks up a project by serial key and project code through the service's
        ''' GetProjectByCode. The reply is mapped the same way as in the id lookup, without changing
        ''' Timeout.
        ''' </summary>
        Function GetProject(ByVal SerialKey As String, ByVal ProjectCode As String) As CLS_ProjectInfo
            Dim oResult As CLS_ProjectInfo = Nothing
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                oResult = GetProject(.GetProjectByCode(SerialKey, ProjectCode))
                                Return oResult
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                oResult = GetProject(.GetProjectByCode(SerialKey, ProjectCode))
                                Return oResult
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.DeleteProject: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
            Return oResult
        End Function

        ''' <summary>
        ''' Returns True or throws; it never returns False. A null argument throws "No ha
        ''' especificado la información de la licencia.". Otherwise the service's
        ''' VerifyLicenseExpiration is called, and any non-empty reply becomes the exception
        ''' message. Errors raised inside VerifyLicenseExpiration arrive with that method's label.
        ''' </summary>
        Public Function ValidateLicense(ByVal LicenseInfo As CLS_LicenseInfo) As Boolean
            If LicenseInfo IsNot Nothing Then
                ' Checked before VerifyLicenseExpiration, so a license already marked Expired
                ' throws without any request.
                If LicenseInfo.Status = CLS_LicenseInfo.eStatus.Expired Then
                    Throw New Exception("La licencia especificada ya está expirada.")
                End If
                Dim ErrorsResult As String = VerifyLicenseExpiration(LicenseInfo.SerialKey)
                If Not String.IsNullOrEmpty(ErrorsResult) Then
                    Throw New Exception(ErrorsResult)
                Else
                    Return True
                End If
            End If
            Throw New Exception("No ha especificado la información de la licencia.")
        End Function
        ''' <summary>
        ''' Removes a project and, when no other use is reported, its databases. A null project or
        ''' an Id of 0 or less returns False with no request. Otherwise GetProjectDatabaseUse is
        ''' called first. At zero or less, the Password, Estuder and Ebook databases are each
        ''' dropped using that database's own server, user and password. The project record is
        ''' deleted last.
        ''' </summary>
        Public Function DeleteProject(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Try
                If ProjectInfo IsNot Nothing AndAlso ProjectInfo.Id > 0 Then
                    Dim sDatabasePassword As String = ProjectInfo.PasswordDatabase
                    Dim sDatabaseEstuder As String = ProjectInfo.EstuderDatabase
                    Dim sDatabaseEbook As String = ProjectInfo.EbookDatabase
                    Dim iUseDatabase As Integer = GetProjectDatabaseUse(ProjectInfo.Id)
                    ' A failed lookup above stops the deletion before any database is dropped.
                    ' Any positive value keeps them, and only the project record is removed.
                    If iUseDatabase <= 0 Then
                        ' Each drop has its own Try with an empty Catch, so an exception from one
                        ' drop stops neither the remaining drops nor the record deletion.
                        Try
                            SqlHelper.DropDatabase(ProjectInfo.PasswordServer, ProjectInfo.PasswordUser, ProjectInfo.PasswordPassword, ProjectInfo.PasswordDatabase)
                        Catch ex As Exception

                        End Try
                        Try
                            SqlHelper.DropDatabase(ProjectInfo.EstuderServer, ProjectInfo.EstuderUser, ProjectInfo.EstuderPassword, ProjectInfo.EstuderDatabase)
                        Catch ex As Exception

                        End Try
                        Try
                            SqlHelper.DropDatabase(ProjectInfo.EbookServer, ProjectInfo.EbookUser, ProjectInfo.EbookPassword, ProjectInfo.EbookDatabase)
                        Catch ex As Exception

                        End Try
                    End If
                    ' Runs whether or not the drops succeeded, and its Boolean result is not read.
                    ' True below therefore means only that no exception escaped.
                    DeleteProject(ProjectInfo.Id)
                    Return True
                Else
                    Return False
                End If


            Catch ex As Exception
                Dim sError As String = String.Format("CLS_Project.DeleteProject: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try

        End Function
        ''' <summary>
        ''' Forwards the project id and program name and returns the service's Long. Without a Try
        ''' block, service exceptions reach the caller as thrown and nothing is written to the
        ''' console.
        ''' </summary>
        Function RegisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramName As String) As Long
            Select Case ActiveService
                Case eActiveService.Minetra_Com_Mx
                    Using _proxyService As New MinetraLicenseService.Service
                        With _proxyService
                            .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                            If Proxy IsNot Nothing Then
                                .Proxy = Proxy
                            End If
                            Return .RegisterSatellite(ProjectId, ProgramName)
                        End With
                    End Using
                Case eActiveService.Minetra_Mx
                    Using _proxyService As New MinetraMxLicenseService.Service
                        With _proxyService
                            .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                            If Proxy IsNot Nothing Then
                                .Proxy = Proxy
                            End If
                            Return .RegisterSatellite(ProjectId, ProgramName)
                        End With
                    End Using
            End Select
        End Function
        ''' <summary>
        ''' Counterpart of RegisterSatellite for removal, returning the service's Boolean. It also
        ''' has no Try, so failures propagate as thrown.
        ''' </summary>
        Function UnregisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramName As String) As Boolean
            Select Case ActiveService
                Case eActiveService.Minetra_Com_Mx
                    Using _proxyService As New MinetraLicenseService.Service
                        With _proxyService
                            .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                            If Proxy IsNot Nothing Then
                                .Proxy = Proxy
                            End If
                            Return .UnregisterSatellite(ProjectId, ProgramName)
                        End With
                    End Using
                Case eActiveService.Minetra_Mx
                    Using _proxyService As New MinetraMxLicenseService.Service
                        With _proxyService
                            .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                            If Proxy IsNot Nothing Then
                                .Proxy = Proxy
                            End If
                            Return .UnregisterSatellite(ProjectId, ProgramName)
                        End With
                    End Using
            End Select
        End Function
        ''' <summary>
        ''' Fetches one satellite serial key and copies five of its fields into the local type;
        ''' unlike GetProjectSerialKey, SaleCode and SaleQuantity are not copied. With no Try, a
        ''' Nothing reply makes the field reads throw NullReferenceException straight to the caller.
        ''' Returns Nothing when ActiveService is 0.
        ''' </summary>
        Function GetSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As CLS_SatelliteSerialKeyInfo
            Dim oResult As CLS_SatelliteSerialKeyInfo = Nothing
            Select Case ActiveService
                Case eActiveService.Minetra_Com_Mx
                    Using _proxyService As New MinetraLicenseService.Service
                        With _proxyService
                            .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                            If Proxy IsNot Nothing Then
                                .Proxy = Proxy
                            End If
                            Dim oKey As MinetraLicenseService.CLS_SatelliteSerialKeyInfo = .GetSatelliteSerialKey(ProgramCode, SerialKey)
                            oResult = New CLS_SatelliteSerialKeyInfo With {
                                .CreationDate = oKey.CreationDate,
                                .ExpirationDate = oKey.ExpirationDate,
                                .IsActive = oKey.IsActive,
                                .ProgramCode = oKey.ProgramCode,
                                .SerialKey = oKey.SerialKey
                            }
                        End With
                    End Using
                Case eActiveService.Minetra_Mx
                    Using _proxyService As New MinetraMxLicenseService.Service
                        With _proxyService
                            .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                            If Proxy IsNot Nothing Then
                                .Proxy = Proxy
                            End If
                            Dim oKey As MinetraMxLicenseService.CLS_SatelliteSerialKeyInfo = .GetSatelliteSerialKey(ProgramCode, SerialKey)
                            oResult = New CLS_SatelliteSerialKeyInfo With {
                                .CreationDate = oKey.CreationDate,
                                .ExpirationDate = oKey.ExpirationDate,
                                .IsActive = oKey.IsActive,
                                .ProgramCode = oKey.ProgramCode,
                                .SerialKey = oKey.SerialKey
                            }
                        End With
                    End Using
            End Select
            Return oResult
        End Function
        ''' <summary>
        ''' Returns the service's string answer for the program name and serial key unchanged.
        ''' </summary>
        Function SatelliteSerialIsValidForRegister(ByVal ProgramName As String, ByVal SerialKey As String) As String
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .SatelliteSerialIsValidForRegister(ProgramName, SerialKey)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .SatelliteSerialIsValidForRegister(ProgramName, SerialKey)
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.SatelliteSerialIsValidForRegister: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function
        ''' <summary>
        ''' Registers a serial key for a program on a project and returns the service's Boolean.
        ''' bResult stays False and is returned only when ActiveService is 0.
        ''' </summary>
        Public Function RegisterSatelliteSerialKey(ByVal ProjectId As Integer, ByVal ProgramName As String, ByVal SerialKey As String) As Boolean
            Dim bResult As Boolean = False
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .RegisterSatelliteSerialKey(ProjectId, ProgramName, SerialKey)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .RegisterSatelliteSerialKey(ProjectId, ProgramName, SerialKey)
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.RegisterSatelliteSerialKey: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
            Return bResult
        End Function
        ''' <summary>
        ''' Lists a project's satellite serial keys, keeping each key's sale code and quantity. A
        ''' null or empty reply yields an empty list rather than Nothing, unlike GetProjects.
        ''' Nothing comes back only when ActiveService is 0. There is no Try, so service exceptions
        ''' propagate as thrown.
        ''' </summary>
        Public Function GetProjectSerialKey(ByVal ProjectId As Integer) As List(Of CLS_SatelliteSerialKeyInfo)
            Dim oResult As List(Of CLS_SatelliteSerialKeyInfo) = Nothing
            Select Case ActiveService
                Case eActiveService.Minetra_Com_Mx
                    Using _proxyService As New MinetraLicenseService.Service
                        With _proxyService
                            .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                            If Proxy IsNot Nothing Then
                                .Proxy = Proxy
                            End If
                            Dim lsKey As MinetraLicenseService.CLS_SatelliteSerialKeyInfo() = .GetProjectSerialKey(ProjectId)
                            Dim lsResult As New List(Of CLS_SatelliteSerialKeyInfo)
                            ' Guards the loop against a Nothing array; the empty list created
                            ' above is still returned in that case.
                            If lsKey IsNot Nothing AndAlso lsKey.Length > 0 Then
                                For Each oKey As MinetraLicenseService.CLS_SatelliteSerialKeyInfo In lsKey
                                    lsResult.Add(
                                        New CLS_SatelliteSerialKeyInfo With {
                                            .CreationDate = oKey.CreationDate,
                                            .ExpirationDate = oKey.ExpirationDate,
                                            .IsActive = oKey.IsActive,
                                            .ProgramCode = oKey.ProgramCode,
                                            .SerialKey = oKey.SerialKey,
                                            .SaleCode = oKey.SaleCode,
                                            .SaleQuantity = oKey.SaleQuantity
                                        }
                                    )
                                Next
                            End If
                            ' Assigned even when the reply was empty, so callers can iterate
                            ' without a null check whenever a service is selected.
                            oResult = lsResult
                        End With
                    End Using
                Case eActiveService.Minetra_Mx
                    Using _proxyService As New MinetraMxLicenseService.Service
                        With _proxyService
                            .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                            If Proxy IsNot Nothing Then
                                .Proxy = Proxy
                            End If
                            Dim lsKey As MinetraMxLicenseService.CLS_SatelliteSerialKeyInfo() = .GetProjectSerialKey(ProjectId)
                            Dim lsResult As New List(Of CLS_SatelliteSerialKeyInfo)
                            If lsKey IsNot Nothing AndAlso lsKey.Length > 0 Then
                                For Each oKey As MinetraMxLicenseService.CLS_SatelliteSerialKeyInfo In lsKey
                                    lsResult.Add(
                                        New CLS_SatelliteSerialKeyInfo With {
                                            .CreationDate = oKey.CreationDate,
                                            .ExpirationDate = oKey.ExpirationDate,
                                            .IsActive = oKey.IsActive,
                                            .ProgramCode = oKey.ProgramCode,
                                            .SerialKey = oKey.SerialKey,
                                            .SaleCode = oKey.SaleCode,
                                            .SaleQuantity = oKey.SaleQuantity
                                        }
                                    )
                                Next
                            End If
                            oResult = lsResult
                        End With
                    End Using
            End Select
            Return oResult
        End Function
        ''' <summary>
        ''' Lists training satellites from the active service and copies six fields of each into the
        ''' local type. Null or empty replies give an empty list, and ActiveService 0 gives Nothing.
        ''' Exceptions propagate without console output.
        ''' </summary>
        Public Function GetTrainingSatellites() As List(Of CLS_TrainingSatelliteInfo)
            Dim oResult As List(Of CLS_TrainingSatelliteInfo) = Nothing
            Select Case ActiveService
                Case eActiveService.Minetra_Com_Mx
                    Using _proxyService As New MinetraLicenseService.Service
                        With _proxyService
                            .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                            If Proxy IsNot Nothing Then
                                .Proxy = Proxy
                            End If
                            ' The generated satellite type is separate from
                            ' CLS_TrainingSatelliteInfo, which is why each element is copied field
                            ' by field below.
                            Dim lsSatellites As MinetraLicenseService.CLS_SatelliteInfo() = .GetTrainingSatellites()
                            Dim lsResult As New List(Of CLS_TrainingSatelliteInfo)
                            If lsSatellites IsNot Nothing AndAlso lsSatellites.Length > 0 Then
                                For Each oSatellite As MinetraLicenseService.CLS_SatelliteInfo In lsSatellites
                                    lsResult.Add(
                                        New CLS_TrainingSatelliteInfo With {
                                            .CreationDate = oSatellite.CreationDate,
                                            .Description = oSatellite.Description,
                                            .ProgramCode = oSatellite.ProgramCode,
                                            .TrainingProject = oSatellite.TrainingProject,
                                            .TrainingProjectVersion = oSatellite.TrainingProjectVersion,
                                            .UrlTrainingVideo = oSatellite.UrlTrainingVideo
                                        }
                                    )
                                Next
                            End If
                            oResult = lsResult
                        End With
                    End Using
                Case eActiveService.Minetra_Mx
                    Using _proxyService As New MinetraMxLicenseService.Service
                        With _proxyService
                            .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                            If Proxy IsNot Nothing Then
                                .Proxy = Proxy
                            End If
                            Dim lsSatellites As MinetraMxLicenseService.CLS_SatelliteInfo() = .GetTrainingSatellites()
                            Dim lsResult As New List(Of CLS_TrainingSatelliteInfo)
                            If lsSatellites IsNot Nothing AndAlso lsSatellites.Length > 0 Then
                                For Each oSatellite As MinetraMxLicenseService.CLS_SatelliteInfo In lsSatellites
                                    lsResult.Add(
                                        New CLS_TrainingSatelliteInfo With {
                                            .CreationDate = oSatellite.CreationDate,
                                            .Description = oSatellite.Description,
                                            .ProgramCode = oSatellite.ProgramCode,
                                            .TrainingProject = oSatellite.TrainingProject,
                                            .TrainingProjectVersion = oSatellite.TrainingProjectVersion,
                                            .UrlTrainingVideo = oSatellite.UrlTrainingVideo
                                        }
                                    )
                                Next
                            End If
                            oResult = lsResult
                        End With
                    End Using
            End Select
            Return oResult
        End Function
        ''' <summary>
        ''' Forwards TrainingProjectId and the serial key to the service's CreateTrainingProject and
        ''' returns the integer it sends back. Exceptions propagate without a label.
        ''' </summary>
        Public Function CreateTrainingProject(ByVal TrainingProjectId As Integer, ByVal SerialKey As String) As Integer
            Select Case ActiveService
                Case eActiveService.Minetra_Com_Mx
                    Using _proxyService As New MinetraLicenseService.Service
                        With _proxyService
                            .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                            If Proxy IsNot Nothing Then
                                .Proxy = Proxy
                            End If
                            Return .CreateTrainingProject(TrainingProjectId, SerialKey)
                        End With
                    End Using
                Case eActiveService.Minetra_Mx
                    Using _proxyService As New MinetraMxLicenseService.Service
                        With _proxyService
                            .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                            If Proxy IsNot Nothing Then
                                .Proxy = Proxy
                            End If
                            Return .CreateTrainingProject(TrainingProjectId, SerialKey)
                        End With
                    End Using
            End Select
        End Function
        ''' <summary>
        ''' At value 1, forwards the RFC string to the first service's ExistsRFC and returns its
        ''' integer. Failures are logged and rethrown with the method label.
        ''' </summary>
        Function ExistsRFC(ByVal RFC As String) As Integer
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return .ExistsRFC(RFC)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return 0
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.ExistsRFC: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
        End Function
        ''' <summary>
        ''' At value 1, converts the first service's array reply for the RFC into a List(Of String).
        ''' Failures are labelled and rethrown like the other wrapped methods.
        ''' </summary>
        Function ListasRFC(ByVal RFC As String) As List(Of String)
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using _proxyService As New MinetraLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                ' ToList copies the array into a new list, so adding or removing
                                ' items does not touch the reply array.
                                Return .ListasRFC(RFC).ToList
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using _proxyService As New MinetraMxLicenseService.Service
                            With _proxyService
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd() With {.UserName = EncryptedUser, .Password = EncryptedPass}
                                If Proxy IsNot Nothing Then
                                    .Proxy = Proxy
                                End If
                                Return Nothing
                            End With
                        End Using
                End Select
            Catch ex As Exception
                Dim sError As String = String.Format("CLS_LicenseService.ListasRFC: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
            ' Reached with Nothing when ActiveService is 0.
            Return Nothing
        End Function
    End Class
End Namespace
