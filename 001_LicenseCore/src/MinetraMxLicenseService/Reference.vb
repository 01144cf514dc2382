Option Strict Off
Option Explicit On

' SOAP 1.1 client (document/literal, wrapped, namespace http://tempuri.org/) of the MinetraMxLicenseService licence
' web service, written from the calls CLS_LicenseServiceProxy makes. Only those operations are here.
Namespace MinetraMxLicenseService

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Calls the SoapHttpClientProtocol constructor first, so the client is fully set up before
        ''' its Url is assigned from settings.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Url is copied from the LicenseCore_MinetraMxLicenseService_Service setting once,
            ' here. Assigning Url later redirects only this instance, and a changed setting
            ' affects only instances built afterwards.
            Me.Url = Global.LicenseCore.My.MySettings.Default.LicenseCore_MinetraMxLicenseService_Service
        End Sub

        ''' <summary>Credentials header sent with every operation.</summary>
        Public Property AuthSoapHdValue() As AuthSoapHd

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' Invoke looks up this method's SOAP metadata by the name string, so the string has to
            ' match the Visual Basic method name. It blocks until the reply arrives; SOAP faults
            ' surface as SoapException and transport failures as WebException, both thrown
            ' straight to the caller.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object() {})
            ' results holds the unwrapped return values, with the operation's result at index 0.
            ' CType to String leaves a Nothing result as Nothing.
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' With wrapped parameters each argument becomes a child element named after its parameter,
        ''' so renaming SerialKey renames the element on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicense(ByVal SerialKey As String) As CLS_LicenseInfo
            ' The serializer pairs array entries with the method's parameters by position, not by
            ' variable name, so the array order must follow the parameter list.
            Dim results() As Object = Me.Invoke("GetLicense", New Object() {SerialKey})
            ' The reply is deserialized into a new CLS_LicenseInfo. CType only casts, so a Nothing
            ' result reaches the caller as Nothing.
            Return CType(results(0),CLS_LicenseInfo)
        End Function

        ''' <summary>
        ''' The result is declared As Object, so its runtime type depends on how the reply element
        ''' is typed, and callers must test it before use.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicenseOwner", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicenseOwner(ByVal LicenseId As Integer) As Object
            Dim results() As Object = Me.Invoke("GetLicenseOwner", New Object() {LicenseId})
            ' CType to Object is a no-op; the value passes through exactly as deserialized.
            Return CType(results(0),Object)
        End Function

        ''' <summary>
        ''' The whole CLS_ProjectInfo is serialized into the request, each public property as an
        ''' element of the same name. Nothing strings are left out, while value types such as Id and
        ''' CreationDate are always written, even at their defaults.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateProject(ByVal ProjectInfo As CLS_ProjectInfo) As Integer
            Dim results() As Object = Me.Invoke("CreateProject", New Object() {ProjectInfo})
            ' Converting a Nothing Object to Integer yields 0 in Visual Basic, so an empty result
            ' slot gives 0 here rather than an exception.
            Return CType(results(0),Integer)
        End Function

        ''' <summary>
        ''' ProjectId and ProductVersion are sent as two sibling elements, in that order, inside the
        ''' UpdateProjectVersion request element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateProjectVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateProjectVersion(ByVal ProjectId As Integer, ByVal ProductVersion As String) As Boolean
            Dim results() As Object = Me.Invoke("UpdateProjectVersion", New Object() {ProjectId, ProductVersion})
            ' A Nothing slot converts to False, so a missing value looks exactly like a False
            ' reply to the caller.
            Return CType(results(0),Boolean)
        End Function

        ''' <summary>
        ''' The reply's repeated elements are deserialized into a CLS_ProjectInfo array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjects(ByVal SerialKey As String) As CLS_ProjectInfo()
            Dim results() As Object = Me.Invoke("GetProjects", New Object() {SerialKey})
            ' The cast builds no array. When the slot holds Nothing the caller gets Nothing, not
            ' an empty array, and must check before enumerating.
            Return CType(results(0),CLS_ProjectInfo())
        End Function

        ''' <summary>
        ''' Sends only the serial key; the Boolean answer comes back as the single wrapped result
        ''' and follows the same False-on-Nothing conversion.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CanCreateNewProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CanCreateNewProject(ByVal SerialKey As String) As Boolean
            Dim results() As Object = Me.Invoke("CanCreateNewProject", New Object() {SerialKey})
            Return CType(results(0),Boolean)
        End Function

        ''' <summary>
        ''' The answer is a String and reaches the caller unchanged; this client neither inspects
        ''' nor interprets its text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerifyLicenseExpiration", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerifyLicenseExpiration(ByVal SerialKey As String) As String
            Dim results() As Object = Me.Invoke("VerifyLicenseExpiration", New Object() {SerialKey})
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' Takes five arguments, one Integer id followed by four strings, each sent under its own
        ''' parameter name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveSecurityInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveSecurityInfo(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String) As Boolean
            ' Because pairing is positional, swapping two strings in this array would send each
            ' value under the other's element name, for example the Email value under
            ' SecretQuestion.
            Dim results() As Object = Me.Invoke("SaveSecurityInfo", New Object() {LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer})
            Return CType(results(0),Boolean)
        End Function

        ''' <summary>
        ''' Takes the licence id as an Integer, serialized as xs:int, and returns a Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecoverSecurityCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecoverSecurityCode(ByVal LicenseId As Integer) As Boolean
            Dim results() As Object = Me.Invoke("RecoverSecurityCode", New Object() {LicenseId})
            Return CType(results(0),Boolean)
        End Function

        ''' <summary>
        ''' Takes no arguments, so the request element is empty and the AuthSoapHd header is the
        ''' only data sent with it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMinetraConnectionInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMinetraConnectionInfo() As CLS_ServerInfo
            Dim results() As Object = Me.Invoke("GetMinetraConnectionInfo", New Object() {})
            ' The reply becomes a CLS_ServerInfo holding the Server, UserName and Password
            ' strings.
            Return CType(results(0),CLS_ServerInfo)
        End Function

        ''' <summary>
        ''' Returns an Integer; as with CreateProject, an empty slot converts to 0.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDatabaseUse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDatabaseUse(ByVal ProjectId As Integer) As Integer
            Dim results() As Object = Me.Invoke("GetDatabaseUse", New Object() {ProjectId})
            Return CType(results(0),Integer)
        End Function

        ''' <summary>
        ''' Only ProjectId is sent, so the service must identify the project from that number alone.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteProject(ByVal ProjectId As Integer) As Boolean
            Dim results() As Object = Me.Invoke("DeleteProject", New Object() {ProjectId})
            Return CType(results(0),Boolean)
        End Function

        ''' <summary>
        ''' Looks up a single project by Integer id and deserializes it into a new CLS_ProjectInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProject(ByVal ProjectId As Integer) As CLS_ProjectInfo
            Dim results() As Object = Me.Invoke("GetProject", New Object() {ProjectId})
            Return CType(results(0),CLS_ProjectInfo)
        End Function

        ''' <summary>
        ''' Both keys are strings, sent as SerialKey then ProjectCode; passing them in the other
        ''' order would swap their elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectByCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjectByCode(ByVal SerialKey As String, ByVal ProjectCode As String) As CLS_ProjectInfo
            Dim results() As Object = Me.Invoke("GetProjectByCode", New Object() {SerialKey, ProjectCode})
            Return CType(results(0),CLS_ProjectInfo)
        End Function

        ''' <summary>
        ''' ProjectId is Decimal here, so it is written as xs:decimal, while the project operations
        ''' above send an Integer ProjectId as xs:int.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramName As String) As Long
            Dim results() As Object = Me.Invoke("RegisterSatellite", New Object() {ProjectId, ProgramName})
            ' The result is a Long; a Nothing slot converts to 0.
            Return CType(results(0),Long)
        End Function

        ''' <summary>
        ''' Takes the same Decimal ProjectId and ProgramName pair as RegisterSatellite and is
        ''' answered with a Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UnregisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UnregisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramName As String) As Boolean
            Dim results() As Object = Me.Invoke("UnregisterSatellite", New Object() {ProjectId, ProgramName})
            Return CType(results(0),Boolean)
        End Function

        ''' <summary>
        ''' Parameter order is ProgramCode then SerialKey, the reverse of the string order in
        ''' GetProjectByCode; the array order below mirrors it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As CLS_SatelliteSerialKeyInfo
            Dim results() As Object = Me.Invoke("GetSatelliteSerialKey", New Object() {ProgramCode, SerialKey})
            Return CType(results(0),CLS_SatelliteSerialKeyInfo)
        End Function

        ''' <summary>
        ''' Takes ProgramName then SerialKey and returns the reply text as a String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SatelliteSerialIsValidForRegister", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SatelliteSerialIsValidForRegister(ByVal ProgramName As String, ByVal SerialKey As String) As String
            Dim results() As Object = Me.Invoke("SatelliteSerialIsValidForRegister", New Object() {ProgramName, SerialKey})
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' Takes three arguments: an Integer ProjectId, then ProgramName and SerialKey as strings.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterSatelliteSerialKey(ByVal ProjectId As Integer, ByVal ProgramName As String, ByVal SerialKey As String) As Boolean
            Dim results() As Object = Me.Invoke("RegisterSatelliteSerialKey", New Object() {ProjectId, ProgramName, SerialKey})
            Return CType(results(0),Boolean)
        End Function

        ''' <summary>
        ''' Returns the CLS_SatelliteSerialKeyInfo entries the reply holds for ProjectId, as an
        ''' array that may be Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjectSerialKey(ByVal ProjectId As Integer) As CLS_SatelliteSerialKeyInfo()
            Dim results() As Object = Me.Invoke("GetProjectSerialKey", New Object() {ProjectId})
            Return CType(results(0),CLS_SatelliteSerialKeyInfo())
        End Function

        ''' <summary>
        ''' Takes no arguments and returns a CLS_SatelliteInfo array, cast without copying.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTrainingSatellites", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTrainingSatellites() As CLS_SatelliteInfo()
            Dim results() As Object = Me.Invoke("GetTrainingSatellites", New Object() {})
            Return CType(results(0),CLS_SatelliteInfo())
        End Function

        ''' <summary>
        ''' TrainingProjectId and SerialKey are sent in that order; the Integer result converts to 0
        ''' if the slot is Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateTrainingProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateTrainingProject(ByVal TrainingProjectId As Integer, ByVal SerialKey As String) As Integer
            Dim results() As Object = Me.Invoke("CreateTrainingProject", New Object() {TrainingProjectId, SerialKey})
            Return CType(results(0),Integer)
        End Function
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Partial Public Class AuthSoapHd
        Inherits System.Web.Services.Protocols.SoapHeader
        Public Property UserName As String
        ''' <summary>
        ''' Sent as element text alongside UserName in the same header.
        ''' </summary>
        Public Property Password As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_LicenseInfo
        ''' <summary>
        ''' Each property maps to an XML element of the same name. A property whose element is
        ''' absent from the reply keeps its default, so Id reads 0, strings read Nothing and
        ''' Booleans read False.
        ''' </summary>
        Public Property Id As Integer
        Public Property SerialKey As String
        Public Property ClientId As Integer
        ''' <summary>
        ''' Date properties are non-nullable. An absent element leaves Date.MinValue, and in a
        ''' request they are always written.
        ''' </summary>
        Public Property CreationDate As Date
        Public Property ExpirationDate As Date
        Public Property MaximumProjects As Integer
        Public Property MaximumUsers As Integer
        Public Property Status As Integer
        Public Property VerificationDate As Date
        Public Property LicenseType As Integer
        Public Property LicenseKey As String
        Public Property HasNeverBeenUsed As Boolean
        Public Property SecurityCode As String
        Public Property Email As String
        Public Property SecretQuestion As String
        Public Property SecretAnswer As String
        Public Property IsLibrary As Boolean
        Public Property LibraryName As String
        Public Property Comment As String
        Public Property IsMaster As Boolean
        Public Property ClientType As Integer
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_ProjectInfo
        ''' <summary>
        ''' Element names equal property names, including EstuderDatabsase. Renaming any property
        ''' therefore changes which reply element binds to it and what the service receives.
        ''' </summary>
        Public Property Id As Integer
        Public Property ClientId As Integer
        Public Property LicenseId As Integer
        Public Property ProjectCode As String
        Public Property SerialKey As String
        Public Property ConfigurationName As String
        Public Property Comment As String
        Public Property CreationDate As Date
        Public Property ProductVersion As String
        Public Property LicenseObjectId As String
        Public Property EbookServer As String
        Public Property EbookDatabase As String
        Public Property EbookUser As String
        Public Property EbookPassword As String
        Public Property EstuderServer As String
        Public Property EstuderDatabsase As String
        Public Property EstuderUser As String
        Public Property EstuderPassword As String
        Public Property PasswordServer As String
        Public Property PasswordDatabase As String
        Public Property PasswordUser As String
        Public Property PasswordPassword As String
        ''' <summary>
        ''' LibraryCategory is an Integer and LibraryPrice a Decimal, written as xs:int and
        ''' xs:decimal.
        ''' </summary>
        Public Property LibraryCategory As Integer
        Public Property LibraryName As String
        Public Property LibraryPrice As Decimal
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_ServerInfo
        ''' <summary>
        ''' Server, UserName and Password are independent strings; any of them is Nothing when its
        ''' element is missing.
        ''' </summary>
        Public Property Server As String
        Public Property UserName As String
        Public Property Password As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_SatelliteSerialKeyInfo
        ''' <summary>
        ''' ProgramCode and SerialKey are strings. IsActive and both Date fields always hold a value
        ''' after deserialization, taking their defaults when the reply omits them.
        ''' </summary>
        Public Property ProgramCode As String
        Public Property SerialKey As String
        Public Property CreationDate As Date
        Public Property IsActive As Boolean
        Public Property ExpirationDate As Date
        Public Property SaleCode As String
        ''' <summary>
        ''' SaleQuantity is a Double, mapped to xs:double, so fractional quantities survive the
        ''' round trip.
        ''' </summary>
        Public Property SaleQuantity As Double
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_SatelliteInfo
        ''' <summary>
        ''' Returned by GetTrainingSatellites; TrainingProject is an Integer and
        ''' TrainingProjectVersion a String, both taken from the reply as they are.
        ''' </summary>
        Public Property ProgramCode As String
        Public Property Description As String
        Public Property CreationDate As Date
        Public Property TrainingProject As Integer
        Public Property TrainingProjectVersion As String
        Public Property UrlTrainingVideo As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_ProjectTellMeInfo
    End Class
End Namespace
