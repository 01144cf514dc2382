' Client proxy for a SOAP web service that checks, registers and looks up program serial keys,
' with the header, data and event types it uses. Each remote operation has a blocking form that
' calls Invoke and casts the first reply element. It also has asynchronous overloads that call
' InvokeAsync with a cached completion callback, which wraps the outcome in an operation-specific
' event-args object and raises an event. Every operation except HelloWorld sends the AuthHeader
' held in AuthHeaderValue as a SOAP header, so that property should be set before those calls. The
' endpoint is read from application settings, and the shadowing Url and UseDefaultCredentials
' properties share a flag that decides whether leaving a local-host endpoint also turns default
' credentials off.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MinetraLicencias
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for HelloWorldAsync, created on first use and reused by later calls;
        ''' the other OperationCompleted fields below follow the same pattern for their own
        ''' operations.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backing store for the authentication header; it stays Nothing until a caller assigns
        ''' AuthHeaderValue.
        ''' </summary>
        Private authHeaderValueField As AuthHeader
        
        Private ProgramSerialKeyIsValidForRegisterOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegisterProgramSerialKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProgramSerialKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProgramSerialKeyByPcMacOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has set UseDefaultCredentials or the endpoint was not local at
        ''' construction; while False, the Url setter may switch default credentials off when the
        ''' endpoint moves away from the local host.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Assigns through the shadowing Url setter; MyBase.Url is still Nothing at this point,
            ' so the setter's check on the old value is False and credentials are left untouched.
            Me.Url = Global.LicenseCore.My.MySettings.Default.LicenseCore_MinetraLicencias_Service
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowing setter, which sets the explicit flag to True, so
                ' the next line must come after it to mark the choice as automatic; in the other
                ' order the flag would stay True and a later Url change would never turn default
                ' credentials off.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For an endpoint that is not local at construction, later Url changes never alter
                ' default credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Sent as a SOAP header on every operation marked SoapHeader("AuthHeaderValue"); the
        ''' attribute finds this member by its name, so renaming the property breaks the header
        ''' binding.
        ''' </summary>
        Public Property AuthHeaderValue() As AuthHeader
            Get
                Return Me.authHeaderValueField
            End Get
            Set
                Me.authHeaderValueField = value
            End Set
        End Property
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are dropped only when all three hold: the current endpoint
                ' is local, the caller never set credentials, and the new endpoint is not local.
                ' Example: moving from the local host on port 8080 to a remote host turns them
                ' off, while moving from port 8080 to port 9090 on the local host leaves them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Any assignment, even of the current value, marks credentials as explicit, so
                ' later Url changes no longer touch them.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        Public Event ProgramSerialKeyIsValidForRegisterCompleted As ProgramSerialKeyIsValidForRegisterCompletedEventHandler
        
        Public Event RegisterProgramSerialKeyCompleted As RegisterProgramSerialKeyCompletedEventHandler
        
        Public Event GetProgramSerialKeyCompleted As GetProgramSerialKeyCompletedEventHandler
        
        Public Event GetProgramSerialKeyByPcMacCompleted As GetProgramSerialKeyByPcMacCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' Invoke serializes the call by the method's SOAP attributes and blocks until the
            ' reply arrives, so a SOAP fault or transport failure surfaces as an exception here.
            ' The upper bound of -1 builds the zero-length argument array that this parameterless
            ' operation needs.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' Element 0 holds the operation's return value; the cast yields Nothing when the reply
            ' carries no value.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HelloWorldAsync()
            ' Overload without user state; the completion event then reports Nothing as UserState.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' The callback is bound lazily and kept, so repeated async calls share one delegate
            ' instead of creating a new one each time.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' InvokeAsync returns at once; when the call ends, the base class passes an
            ' InvokeCompletedEventArgs to the stored callback.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the hidden backing field Visual Basic creates for the
            ' event; checking it skips building event args when no handler is attached, in which
            ' case the outcome is dropped.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' Results, Error, Cancelled and UserState are copied into the typed args, so the
                ' handler reads the reply through their Result property.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The SoapHeader attribute makes this operation send AuthHeaderValue with the request; the
        ''' other two key lookups and the registration call carry the same attribute.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ProgramSerialKeyIsValidForRegister", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProgramSerialKeyIsValidForRegister(ByVal ProgramCode As String, ByVal ProgramSerialKey As String) As String
            ' Arguments follow the web method's parameter order, program code then serial key; the
            ' string reply is passed through as the service sent it, with no parsing here.
            Dim results() As Object = Me.Invoke("ProgramSerialKeyIsValidForRegister", New Object() {ProgramCode, ProgramSerialKey})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ProgramSerialKeyIsValidForRegisterAsync(ByVal ProgramCode As String, ByVal ProgramSerialKey As String)
            Me.ProgramSerialKeyIsValidForRegisterAsync(ProgramCode, ProgramSerialKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same cached-callback and InvokeAsync pattern as HelloWorldAsync, with both key arguments
        ''' packed in the same order as the blocking call.
        ''' </summary>
        Public Overloads Sub ProgramSerialKeyIsValidForRegisterAsync(ByVal ProgramCode As String, ByVal ProgramSerialKey As String, ByVal userState As Object)
            If (Me.ProgramSerialKeyIsValidForRegisterOperationCompleted Is Nothing) Then
                Me.ProgramSerialKeyIsValidForRegisterOperationCompleted = AddressOf Me.OnProgramSerialKeyIsValidForRegisterOperationCompleted
            End If
            Me.InvokeAsync("ProgramSerialKeyIsValidForRegister", New Object() {ProgramCode, ProgramSerialKey}, Me.ProgramSerialKeyIsValidForRegisterOperationCompleted, userState)
        End Sub
        
        Private Sub OnProgramSerialKeyIsValidForRegisterOperationCompleted(ByVal arg As Object)
            ' Raises the event only when at least one handler is attached, as in the HelloWorld
            ' handler.
            If (Not (Me.ProgramSerialKeyIsValidForRegisterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProgramSerialKeyIsValidForRegisterCompleted(Me, New ProgramSerialKeyIsValidForRegisterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterProgramSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterProgramSerialKey(ByVal ProgramSerialKeyInfo As CLS_ProgramSerialKey_Info) As String
            ' The whole CLS_ProgramSerialKey_Info object is serialized into the request body,
            ' including CreationDate and IsActive even when the caller left them at their
            ' defaults.
            Dim results() As Object = Me.Invoke("RegisterProgramSerialKey", New Object() {ProgramSerialKeyInfo})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RegisterProgramSerialKeyAsync(ByVal ProgramSerialKeyInfo As CLS_ProgramSerialKey_Info)
            Me.RegisterProgramSerialKeyAsync(ProgramSerialKeyInfo, Nothing)
        End Sub
        
        Public Overloads Sub RegisterProgramSerialKeyAsync(ByVal ProgramSerialKeyInfo As CLS_ProgramSerialKey_Info, ByVal userState As Object)
            If (Me.RegisterProgramSerialKeyOperationCompleted Is Nothing) Then
                Me.RegisterProgramSerialKeyOperationCompleted = AddressOf Me.OnRegisterProgramSerialKeyOperationCompleted
            End If
            ' The info object is the only argument, and the reply is a string delivered through
            ' RegisterProgramSerialKeyCompletedEventArgs.Result.
            Me.InvokeAsync("RegisterProgramSerialKey", New Object() {ProgramSerialKeyInfo}, Me.RegisterProgramSerialKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterProgramSerialKeyOperationCompleted(ByVal arg As Object)
            ' Same event-field check as the other completion handlers; without a subscriber the
            ' registration reply is not surfaced.
            If (Not (Me.RegisterProgramSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterProgramSerialKeyCompleted(Me, New RegisterProgramSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProgramSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProgramSerialKey(ByVal License As String, ByVal ProgramCode As String, ByVal ProgramSerialKey As String) As CLS_ProgramSerialKey_Info
            ' Three strings are sent in the order license, program code, serial key. The reply is
            ' deserialized into a CLS_ProgramSerialKey_Info, or Nothing when the service returns
            ' no object.
            Dim results() As Object = Me.Invoke("GetProgramSerialKey", New Object() {License, ProgramCode, ProgramSerialKey})
            Return CType(results(0),CLS_ProgramSerialKey_Info)
        End Function
        
        Public Overloads Sub GetProgramSerialKeyAsync(ByVal License As String, ByVal ProgramCode As String, ByVal ProgramSerialKey As String)
            Me.GetProgramSerialKeyAsync(License, ProgramCode, ProgramSerialKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Packs the three lookup strings in the same order as the blocking GetProgramSerialKey
        ''' call.
        ''' </summary>
        Public Overloads Sub GetProgramSerialKeyAsync(ByVal License As String, ByVal ProgramCode As String, ByVal ProgramSerialKey As String, ByVal userState As Object)
            If (Me.GetProgramSerialKeyOperationCompleted Is Nothing) Then
                Me.GetProgramSerialKeyOperationCompleted = AddressOf Me.OnGetProgramSerialKeyOperationCompleted
            End If
            Me.InvokeAsync("GetProgramSerialKey", New Object() {License, ProgramCode, ProgramSerialKey}, Me.GetProgramSerialKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProgramSerialKeyOperationCompleted(ByVal arg As Object)
            ' Raises GetProgramSerialKeyCompleted only when a handler is attached.
            If (Not (Me.GetProgramSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProgramSerialKeyCompleted(Me, New GetProgramSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProgramSerialKeyByPcMac", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProgramSerialKeyByPcMac(ByVal License As String, ByVal ProgramCode As String, ByVal PcMac As String) As CLS_ProgramSerialKey_Info
            ' Same shape as GetProgramSerialKey, with the PcMac value taking the place of the
            ' serial key as the third lookup argument.
            Dim results() As Object = Me.Invoke("GetProgramSerialKeyByPcMac", New Object() {License, ProgramCode, PcMac})
            Return CType(results(0),CLS_ProgramSerialKey_Info)
        End Function
        
        Public Overloads Sub GetProgramSerialKeyByPcMacAsync(ByVal License As String, ByVal ProgramCode As String, ByVal PcMac As String)
            Me.GetProgramSerialKeyByPcMacAsync(License, ProgramCode, PcMac, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of the PcMac lookup; the record arrives through
        ''' GetProgramSerialKeyByPcMacCompletedEventArgs.Result.
        ''' </summary>
        Public Overloads Sub GetProgramSerialKeyByPcMacAsync(ByVal License As String, ByVal ProgramCode As String, ByVal PcMac As String, ByVal userState As Object)
            If (Me.GetProgramSerialKeyByPcMacOperationCompleted Is Nothing) Then
                Me.GetProgramSerialKeyByPcMacOperationCompleted = AddressOf Me.OnGetProgramSerialKeyByPcMacOperationCompleted
            End If
            Me.InvokeAsync("GetProgramSerialKeyByPcMac", New Object() {License, ProgramCode, PcMac}, Me.GetProgramSerialKeyByPcMacOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProgramSerialKeyByPcMacOperationCompleted(ByVal arg As Object)
            ' Raises GetProgramSerialKeyByPcMacCompleted only when a handler is attached.
            If (Not (Me.GetProgramSerialKeyByPcMacCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProgramSerialKeyByPcMacCompleted(Me, New GetProgramSerialKeyByPcMacCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending asynchronous call started with this same userState object, so
        ''' callers that may cancel should pass a distinct state object per call. If the completion
        ''' event is raised for it, Cancelled is True and reading Result throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats an endpoint as local when it is an absolute URI whose host equals localhost in
        ''' any letter case and whose port is 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing, or the shared empty string instance, counts as not local; this is what
            ' makes the constructor's first Url assignment, made while the base URL is unset,
            ' return False.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Any other string that is not an absolute URI makes the Uri constructor throw, and
            ' that exception propagates out of the Url setter or the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Example: localhost on port 8080 returns True; the same host on default HTTP port 80
            ' returns False, as does port 8080 on any other host name.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Partial Public Class AuthHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' User name and password are serialized as child elements of the AuthHeader header element
        ''' in the service's namespace.
        ''' </summary>
        Private usernameField As String
        
        Private passwordField As String
        
        ''' <summary>
        ''' Collects any XML attributes on the header element that match no property, so they are
        ''' kept on read and written back on send.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        Public Property Username() As String
            Get
                Return Me.usernameField
            End Get
            Set
                Me.usernameField = value
            End Set
        End Property
        
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_ProgramSerialKey_Info
        
        ''' <summary>
        ''' Record exchanged in both directions: sent whole by RegisterProgramSerialKey and returned
        ''' by both lookup operations. Its properties are plain storage with no validation.
        ''' </summary>
        Private licenseField As String
        
        Private programCodeField As String
        
        Private programSerialKeyField As String
        
        Private pcMacField As String
        
        ''' <summary>
        ''' Date is a value type, so an unset creation date is serialized as the type's default
        ''' instead of being omitted; IsActive likewise defaults to False.
        ''' </summary>
        Private creationDateField As Date
        
        Private isActiveField As Boolean
        
        Public Property License() As String
            Get
                Return Me.licenseField
            End Get
            Set
                Me.licenseField = value
            End Set
        End Property
        
        Public Property ProgramCode() As String
            Get
                Return Me.programCodeField
            End Get
            Set
                Me.programCodeField = value
            End Set
        End Property
        
        Public Property ProgramSerialKey() As String
            Get
                Return Me.programSerialKeyField
            End Get
            Set
                Me.programSerialKeyField = value
            End Set
        End Property
        
        Public Property PcMac() As String
            Get
                Return Me.pcMacField
            End Get
            Set
                Me.pcMacField = value
            End Set
        End Property
        
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        Public Property IsActive() As Boolean
            Get
                Return Me.isActiveField
            End Get
            Set
                Me.isActiveField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw reply array from the call, where element 0 is the HelloWorld return value; each
        ''' typed event-args class below stores its reply the same way.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly builds these args, from the fields of
        ''' InvokeCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed or was cancelled, so a handler should check Error or
                ' Cancelled first; only a successful call reaches the cast.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ProgramSerialKeyIsValidForRegisterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Reply array from ProgramSerialKeyIsValidForRegister; element 0 holds the string answer.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Same guard as HelloWorldCompletedEventArgs.Result: an error or cancellation
                ' raises here instead of returning a value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class RegisterProgramSerialKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Reply array from RegisterProgramSerialKey; element 0 holds the string answer.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws for a failed or cancelled registration before the string is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetProgramSerialKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Reply array from GetProgramSerialKey; element 0 holds the deserialized record.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_ProgramSerialKey_Info
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the deserialized record, or Nothing when the service sent none.
                Return CType(Me.results(0),CLS_ProgramSerialKey_Info)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetProgramSerialKeyByPcMacCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Reply array from GetProgramSerialKeyByPcMac; element 0 holds the deserialized record.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_ProgramSerialKey_Info
            Get
                ' Throws for a failed or cancelled lookup; otherwise the record, or Nothing, is
                ' returned.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CLS_ProgramSerialKey_Info)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for HelloWorldCompleted, where sender is the Service proxy that raised the
    ''' event; the four delegates below have the same shape for their own events.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    
    ''' <summary>
    ''' Signature for handlers of ProgramSerialKeyIsValidForRegisterCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ProgramSerialKeyIsValidForRegisterCompletedEventHandler(ByVal sender As Object, ByVal e As ProgramSerialKeyIsValidForRegisterCompletedEventArgs)
    
    ''' <summary>
    ''' Signature for handlers of RegisterProgramSerialKeyCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub RegisterProgramSerialKeyCompletedEventHandler(ByVal sender As Object, ByVal e As RegisterProgramSerialKeyCompletedEventArgs)
    
    ''' <summary>
    ''' Signature for handlers of GetProgramSerialKeyCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetProgramSerialKeyCompletedEventHandler(ByVal sender As Object, ByVal e As GetProgramSerialKeyCompletedEventArgs)
    
    ''' <summary>
    ''' Signature for handlers of GetProgramSerialKeyByPcMacCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetProgramSerialKeyByPcMacCompletedEventHandler(ByVal sender As Object, ByVal e As GetProgramSerialKeyByPcMacCompletedEventArgs)
End Namespace
