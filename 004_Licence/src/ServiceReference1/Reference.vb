Namespace ServiceReference1

    ''' <summary>
    ''' The Action URIs are the SOAP actions the service dispatches on, so each must stay identical
    ''' to the server's operation. ReplyAction "*" accepts a reply with any action, unchecked.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     Global.System.ServiceModel.ServiceContractAttribute(ConfigurationName:="ServiceReference1.LicenceSoap")> _
    Public Interface LicenceSoap

        ''' <summary>
        ''' Register is a synchronous request-reply call: the caller blocks until the reply arrives
        ''' or the binding's send timeout elapses. Its request and reply are message contracts, so
        ''' the types below, not these parameter names, decide the body XML.
        ''' </summary>
        <Global.System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Register", ReplyAction:="*")> _
        Function Register(ByVal request As RegisterRequest) As RegisterResponse

        ''' <summary>
        ''' Check follows the same pattern as Register with its own Action. Renaming this method
        ''' does no harm to dispatch, but editing the Action string stops the service from matching
        ''' the message.
        ''' </summary>
        <Global.System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Check", ReplyAction:="*")> _
        Function Check(ByVal request As CheckRequest) As CheckResponse

        ''' <summary>
        ''' Provision has the same one-string-in, one-string-out shape. A change to its messages
        ''' must be made in ProvisionRequest, ProvisionRequestBody, ProvisionResponse and
        ''' ProvisionResponseBody together, or the two sides disagree.
        ''' </summary>
        <Global.System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Provision", ReplyAction:="*")> _
        Function Provision(ByVal request As ProvisionRequest) As ProvisionResponse

        ''' <summary>
        ''' Certificate has the same request and reply layout as the other operations; only the
        ''' element names and the Action differ.
        ''' </summary>
        <Global.System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Certificate", ReplyAction:="*")> _
        Function Certificate(ByVal request As CertificateRequest) As CertificateResponse

        ''' <summary>
        ''' Every operation in this contract carries a single string each way, so any structure
        ''' inside that string is left entirely to caller and service.
        ''' </summary>
        <Global.System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/List", ReplyAction:="*")> _
        Function List(ByVal request As ListRequest) As ListResponse
    End Interface

    ''' <summary>
    ''' IsWrapped False adds no wrapper element around Body, so the element named by Body's
    ''' MessageBodyMember becomes the whole SOAP body. DebuggerStepThrough makes the debugger step
    ''' over these members, and EditorBrowsable Advanced hides the type from default IntelliSense
    ''' lists.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class RegisterRequest

        ''' <summary>
        ''' Name overrides the field name. Register("abc") therefore sends a body element named
        ''' Register in the contract namespace, holding one child req with the text abc. That
        ''' element plays the part of the operation wrapper the service expects.
        ''' </summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="Register", [Namespace]:="http://tempuri.org/", Order:=0)> _
        Public Body As RegisterRequestBody

        ''' <summary>
        ''' Leaves Body Nothing; the caller must assign a body before sending, as the string
        ''' overload of Register does.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Stores the given body reference as is, with no copy, so later changes to that object
        ''' before the call still reach the message.
        ''' </summary>
        Public Sub New(ByVal Body As RegisterRequestBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    ''' <summary>
    ''' Element names come from the namespace and the field name, so renaming req or changing the
    ''' namespace changes the wire format the service expects.
    ''' </summary>
    <Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class RegisterRequestBody

        ''' <summary>
        ''' EmitDefaultValue False drops a req of Nothing from the message instead of sending a nil
        ''' element, so the service sees the value as missing. An empty string is still sent.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public req As String

        ''' <summary>
        ''' DataContractSerializer creates instances without running constructors when it reads, so
        ''' this constructor serves only code that builds requests, such as the string Register
        ''' overload. It leaves req Nothing, which the serializer then omits.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Passing Nothing here has the same effect as the parameterless constructor: no req
        ''' element is written.
        ''' </summary>
        Public Sub New(ByVal req As String)
            MyBase.New()
            Me.req = req
        End Sub
    End Class

    ''' <summary>
    ''' Unwrapped message contract: Body is the whole SOAP body, and its element must be named
    ''' "RegisterResponse" in the tempuri.org namespace. If the reply lacks that element, Body stays
    ''' Nothing.
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class RegisterResponse

        ''' <summary>
        ''' Order 0 with a single member fixes this as the only body part. A further member would
        ''' need its own Order and a matching server schema.
        ''' </summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="RegisterResponse", [Namespace]:="http://tempuri.org/", Order:=0)> _
        Public Body As RegisterResponseBody

        ''' <summary>
        ''' Leaves Body Nothing; on the client, instances normally come from deserialising the reply
        ''' rather than from this constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Lets code build a reply object directly, without a service round trip.
        ''' </summary>
        Public Sub New(ByVal Body As RegisterResponseBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    ''' <summary>
    ''' The namespace qualifies the child elements read into this class. A RegisterResult child in a
    ''' different namespace is not matched, and the field stays Nothing.
    ''' </summary>
    <Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class RegisterResponseBody

        ''' <summary>
        ''' With the reply
        ''' &lt;RegisterResponse&gt;&lt;RegisterResult&gt;ok&lt;/RegisterResult&gt;&lt;/RegisterResponse&gt;
        ''' this field reads "ok". An empty element gives an empty string, and a missing one leaves
        ''' Nothing.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public RegisterResult As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Sets the result directly, for a reply built by hand.
        ''' </summary>
        Public Sub New(ByVal RegisterResult As String)
            MyBase.New()
            Me.RegisterResult = RegisterResult
        End Sub
    End Class

    ''' <summary>
    ''' CheckRequest repeats RegisterRequest's layout: one unwrapped body part, serialised with
    ''' DataContractSerializer.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class CheckRequest

        ''' <summary>
        ''' "Check" must match the service's request element; the class name can change freely, this
        ''' Name cannot.
        ''' </summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="Check", [Namespace]:="http://tempuri.org/", Order:=0)> _
        Public Body As CheckRequestBody

        ''' <summary>
        ''' Leaves Body Nothing until the caller assigns one, as the string Check overload does
        ''' before sending.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As CheckRequestBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    ''' <summary>
    ''' The attributes are listed in a different order than on the other body classes. Attribute
    ''' order has no effect, so only their arguments matter.
    ''' </summary>
    <Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Class CheckRequestBody

        ''' <summary>
        ''' Same rule as RegisterRequestBody.req: Nothing is omitted, and an empty string is sent as
        ''' an empty element.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public req As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal req As String)
            MyBase.New()
            Me.req = req
        End Sub
    End Class

    ''' <summary>
    ''' CheckResponse reads the body element named CheckResponse. A reply with a differently named
    ''' body element leaves Body Nothing, and the string Check overload then throws.
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Class CheckResponse

        ''' <summary>
        ''' Name and namespace together must equal the reply element the service sends for Check.
        ''' </summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckResponse", [Namespace]:="http://tempuri.org/", Order:=0)> _
        Public Body As CheckResponseBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As CheckResponseBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    ''' <summary>
    ''' CheckResult is the only member, so there is no ordering between members to keep in step with
    ''' the service.
    ''' </summary>
    <Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class CheckResponseBody

        ''' <summary>
        ''' A missing element gives Nothing, and a present but empty one gives an empty string.
        ''' Callers of Check that test only for empty text miss the first case.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public CheckResult As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal CheckResult As String)
            MyBase.New()
            Me.CheckResult = CheckResult
        End Sub
    End Class

    ''' <summary>
    ''' ProvisionRequest has the same unwrapped single-part layout as RegisterRequest, with
    ''' Provision as the body element name.
    ''' </summary>
    <Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class ProvisionRequest

        ''' <summary>
        ''' Changing this Name to anything other than Provision sends a body element the service
        ''' does not recognise for this Action.
        ''' </summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="Provision", [Namespace]:="http://tempuri.org/", Order:=0)> _
        Public Body As ProvisionRequestBody

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Stores the given body without copying it.
        ''' </summary>
        Public Sub New(ByVal Body As ProvisionRequestBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    ''' <summary>
    ''' Uses the same DataContract namespace as every other body class here, so req inside Provision
    ''' is qualified just like req inside Register.
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/"), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class ProvisionRequestBody

        ''' <summary>
        ''' A req of Nothing is left out of the Provision element entirely.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public req As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal req As String)
            MyBase.New()
            Me.req = req
        End Sub
    End Class

    ''' <summary>
    ''' The reply side of Provision. Body is filled only when the reply body element is named
    ''' ProvisionResponse in the contract namespace.
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class ProvisionResponse

        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="ProvisionResponse", [Namespace]:="http://tempuri.org/", Order:=0)> _
        Public Body As ProvisionResponseBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As ProvisionResponseBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    <Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class ProvisionResponseBody

        ''' <summary>
        ''' A reply without a ProvisionResult element deserialises to Nothing, so callers of
        ''' Provision must expect Nothing as well as empty text.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public ProvisionResult As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal ProvisionResult As String)
            MyBase.New()
            Me.ProvisionResult = ProvisionResult
        End Sub
    End Class

    ''' <summary>
    ''' CertificateRequest follows the same layout, with a body element named Certificate.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Class CertificateRequest

        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="Certificate", [Namespace]:="http://tempuri.org/", Order:=0)> _
        Public Body As CertificateRequestBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As CertificateRequestBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    <Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class CertificateRequestBody

        ''' <summary>
        ''' As with the other req fields, Nothing is omitted and an empty string is sent.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public req As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal req As String)
            MyBase.New()
            Me.req = req
        End Sub
    End Class

    ''' <summary>
    ''' CertificateResponse reads a body element named CertificateResponse into Body.
    ''' </summary>
    <Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Class CertificateResponse

        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="CertificateResponse", [Namespace]:="http://tempuri.org/", Order:=0)> _
        Public Body As CertificateResponseBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As CertificateResponseBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    <Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class CertificateResponseBody

        ''' <summary>
        ''' The string Certificate overload returns this text unchanged; any encoding of data inside
        ''' it is left to the caller.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public CertificateResult As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal CertificateResult As String)
            MyBase.New()
            Me.CertificateResult = CertificateResult
        End Sub
    End Class

    ''' <summary>
    ''' ListRequest follows the same layout, with a body element named List.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class ListRequest

        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="List", [Namespace]:="http://tempuri.org/", Order:=0)> _
        Public Body As ListRequestBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As ListRequestBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    <Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Class ListRequestBody

        ''' <summary>
        ''' As with the other req fields, a value of Nothing produces no req element in the List
        ''' body.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public req As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal req As String)
            MyBase.New()
            Me.req = req
        End Sub
    End Class

    <Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class ListResponse

        ''' <summary>
        ''' Must match the element name the service uses for its List reply, or Body stays Nothing.
        ''' </summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="ListResponse", [Namespace]:="http://tempuri.org/", Order:=0)> _
        Public Body As ListResponseBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As ListResponseBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    <Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class ListResponseBody

        ''' <summary>
        ''' The whole listing arrives in this one string. The serializer reads it as plain text, so
        ''' any markup the service placed inside arrives as escaped characters, not as child
        ''' elements.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public ListResult As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal ListResult As String)
            MyBase.New()
            Me.ListResult = ListResult
        End Sub
    End Class

    ''' <summary>
    ''' ClientBase opens the channel on the first call. After a communication failure the client
    ''' becomes Faulted and every later call throws, so a new instance is needed. Close or Abort
    ''' each instance when done.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class LicenceSoapClient
        Inherits Global.System.ServiceModel.ClientBase(Of LicenceSoap)
        Implements LicenceSoap

        ''' <summary>
        ''' Reads the endpoint from configuration by the contract name
        ''' "ServiceReference1.LicenceSoap". Throws InvalidOperationException if configuration holds
        ''' no endpoint, or more than one, for that contract.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Selects one named endpoint, which is needed when several are configured for this
        ''' contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            ' The name must match the name attribute of a configured client endpoint; an unknown
            ' name throws InvalidOperationException.
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' remoteAddress replaces only the address; binding and behaviours still come from the
        ''' named endpoint configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Same as the string overload, but an EndpointAddress can also carry an identity and
        ''' address headers along with the URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As Global.System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Uses no configuration file at all; binding and address are taken as given.
        ''' </summary>
        Public Sub New(ByVal binding As Global.System.ServiceModel.Channels.Binding, ByVal remoteAddress As Global.System.ServiceModel.EndpointAddress)
            ' Suits code that builds the binding itself, for example to set timeouts or message
            ' size limits for each instance.
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' The interface member is implemented under this longer name and hidden from default
        ''' IntelliSense, leaving the name Register on the class for the string overload.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function ServiceReference1_LicenceSoap_Register(ByVal request As RegisterRequest) As RegisterResponse Implements LicenceSoap.Register
            ' A SOAP fault from the service surfaces here as FaultException; transport failures
            ' surface as CommunicationException or TimeoutException.
            Return MyBase.Channel.Register(request)
        End Function

        ''' <summary>
        ''' Wraps the text in a request, sends it and returns the reply text. Relies on the reply
        ''' carrying a body: with none, retVal.Body is Nothing and reading the result throws
        ''' NullReferenceException.
        ''' </summary>
        Public Function Register(ByVal req As String) As String
            ' A fresh request and body are built on each call, so repeated calls share no message
            ' objects.
            Dim inValue As RegisterRequest = New RegisterRequest()
            inValue.Body = New RegisterRequestBody()
            inValue.Body.req = req
            ' The cast is needed because the interface member is implemented under another name; a
            ' plain Register call here would resolve back to this string overload.
            Dim retVal As RegisterResponse = CType(Me, LicenceSoap).Register(inValue)
            ' Returns Nothing when the reply body has no RegisterResult element, and an empty
            ' string when that element is empty.
            Return retVal.Body.RegisterResult
        End Function

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function ServiceReference1_LicenceSoap_Check(ByVal request As CheckRequest) As CheckResponse Implements LicenceSoap.Check
            ' Channel is the proxy ClientBase creates for LicenceSoap. This method passes the
            ' message through unchanged, so every fault or timeout comes from that channel.
            Return MyBase.Channel.Check(request)
        End Function

        ''' <summary>
        ''' Same wrapping as Register, with the same reliance on a reply body being present.
        ''' </summary>
        Public Function Check(ByVal req As String) As String
            ' Same three steps as Register: build the request, set req, then send through the
            ' interface.
            Dim inValue As CheckRequest = New CheckRequest()
            inValue.Body = New CheckRequestBody()
            inValue.Body.req = req
            ' Casting to LicenceSoap routes the call to ServiceReference1_LicenceSoap_Check, not
            ' back to this overload.
            Dim retVal As CheckResponse = CType(Me, LicenceSoap).Check(inValue)
            ' Throws NullReferenceException if the reply had no CheckResponse element, because
            ' Body is then Nothing.
            Return retVal.Body.CheckResult
        End Function

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function ServiceReference1_LicenceSoap_Provision(ByVal request As ProvisionRequest) As ProvisionResponse Implements LicenceSoap.Provision
            ' Passes the message straight to the channel, like the other interface
            ' implementations.
            Return MyBase.Channel.Provision(request)
        End Function

        ''' <summary>
        ''' Same wrapping as Register; a reply body without ProvisionResult returns Nothing here.
        ''' </summary>
        Public Function Provision(ByVal req As String) As String
            ' Builds a new request for each call; the req text goes in unchanged.
            Dim inValue As ProvisionRequest = New ProvisionRequest()
            inValue.Body = New ProvisionRequestBody()
            inValue.Body.req = req
            ' Dispatches through the interface to ServiceReference1_LicenceSoap_Provision.
            Dim retVal As ProvisionResponse = CType(Me, LicenceSoap).Provision(inValue)
            ' For a reply <ProvisionResponse/> with no child element, Body is set but
            ' ProvisionResult is Nothing, so Nothing is returned rather than an exception being
            ' thrown.
            Return retVal.Body.ProvisionResult
        End Function

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function ServiceReference1_LicenceSoap_Certificate(ByVal request As CertificateRequest) As CertificateResponse Implements LicenceSoap.Certificate
            ' Passes the message straight to the channel without inspecting it.
            Return MyBase.Channel.Certificate(request)
        End Function

        ''' <summary>
        ''' Same wrapping as Register; a reply body without CertificateResult returns Nothing here.
        ''' </summary>
        Public Function Certificate(ByVal req As String) As String
            ' Builds a new request for each call; the req text goes in unchanged.
            Dim inValue As CertificateRequest = New CertificateRequest()
            inValue.Body = New CertificateRequestBody()
            inValue.Body.req = req
            ' Dispatches through the interface to ServiceReference1_LicenceSoap_Certificate.
            Dim retVal As CertificateResponse = CType(Me, LicenceSoap).Certificate(inValue)
            ' Throws NullReferenceException only when Body itself is Nothing; a missing
            ' CertificateResult just returns Nothing.
            Return retVal.Body.CertificateResult
        End Function

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function ServiceReference1_LicenceSoap_List(ByVal request As ListRequest) As ListResponse Implements LicenceSoap.List
            ' Passes the message straight to the channel without inspecting it.
            Return MyBase.Channel.List(request)
        End Function

        ''' <summary>
        ''' Same wrapping as Register. The listing comes back as one string, and this call does no
        ''' parsing.
        ''' </summary>
        Public Function List(ByVal req As String) As String
            ' Builds a new request for each call; the req text goes in unchanged.
            Dim inValue As ListRequest = New ListRequest()
            inValue.Body = New ListRequestBody()
            inValue.Body.req = req
            ' Dispatches through the interface to ServiceReference1_LicenceSoap_List.
            Dim retVal As ListResponse = CType(Me, LicenceSoap).List(inValue)
            ' Returns Nothing when ListResult is absent, and an empty string when it is present
            ' but empty.
            Return retVal.Body.ListResult
        End Function
    End Class

End Namespace
