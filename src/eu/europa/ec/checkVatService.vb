' Wraps the remote checkVat SOAP binding as a client proxy derived from SoapHttpClientProtocol,
' exposing two operations, checkVat and checkVatApprox, each as a blocking call plus an
' event-based asynchronous pair. Blocking calls send their inputs through Invoke and copy the
' returned object array back into the ByRef arguments, with element 0 holding the request date.
' Asynchronous calls pass the same inputs to InvokeAsync with a lazily created callback that
' raises a Completed event. That event carries an args object which reads the same array positions
' and rethrows any error or cancellation when a property is read. The constructor and the Url and
' UseDefaultCredentials properties share one flag recording whether default credentials were
' switched on automatically for a localhost endpoint, so they can be switched off again when the
' URL moves elsewhere.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace eu.europa.ec
    
    ''' <summary>
    ''' The binding name and namespace must match the service description, because outgoing SOAP
    ''' messages are qualified with this namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="checkVatBinding", [Namespace]:="urn:ec.europa.eu:taxud:vies:services:checkVat")>  _
    Public Class checkVatService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the callback for async checkVat calls; it is created on the first call and reused,
        ''' so every pending call shares one delegate.
        ''' </summary>
        Private checkVatOperationCompleted As System.Threading.SendOrPostCallback
        
        Private checkVatApproxOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor itself enabled default credentials for a local endpoint;
        ''' any explicit assignment through UseDefaultCredentials, or a non-local starting URL, sets
        ''' it True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.WnEngine4_eu_europa_ec_checkVatService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that moving from an auto-configured local endpoint to a
        ''' non-local one also drops the automatically enabled credentials; for example, changing
        ''' from localhost:8080 to a remote host turns UseDefaultCredentials off unless the caller
        ''' had set it explicitly.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the explicit flag is not set, which
                    ' keeps this automatic reset distinguishable from a caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property marks the credentials as explicit, so later Url
        ''' changes will no longer reset them.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event checkVatCompleted As checkVatCompletedEventHandler
        
        Public Event checkVatApproxCompleted As checkVatApproxCompletedEventHandler
        
        ''' <summary>
        ''' Document-literal wrapped call that sends only countryCode and vatNumber; the other ByRef
        ''' parameters are outputs, and name and address may come back as Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="urn:ec.europa.eu:taxud:vies:services:checkVat:types", ResponseNamespace:="urn:ec.europa.eu:taxud:vies:services:checkVat:types", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkVat(ByRef countryCode As String, ByRef vatNumber As String, ByRef valid As Boolean, <System.Xml.Serialization.XmlElement(IsNullable:=true)> ByRef name As String, <System.Xml.Serialization.XmlElement(IsNullable:=true)> ByRef address As String) As <System.Xml.Serialization.XmlElementAttribute("requestDate", DataType:="date")> System.DateTime
            ' Invoke returns the return value at index 0 and then the output parameters in
            ' declaration order, so indices 1 to 5 map to countryCode, vatNumber, valid, name and
            ' address; reordering the parameters would misassign them.
            Dim results() As Object = Me.Invoke("checkVat", New Object() {countryCode, vatNumber})
            countryCode = CType(results(1),String)
            vatNumber = CType(results(2),String)
            valid = CType(results(3),Boolean)
            name = CType(results(4),String)
            address = CType(results(5),String)
            ' The request date is serialized as an xs:date, so only its date part is meaningful
            ' and the time of day carries no information.
            Return CType(results(0),System.DateTime)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as userState, so completion handlers cannot
        ''' tell concurrent calls apart by state.
        ''' </summary>
        Public Overloads Sub checkVatAsync(ByVal countryCode As String, ByVal vatNumber As String)
            Me.checkVatAsync(countryCode, vatNumber, Nothing)
        End Sub
        
        ''' <summary>
        ''' InvokeAsync returns immediately, and the outcome arrives only through
        ''' OncheckVatOperationCompleted and the checkVatCompleted event.
        ''' </summary>
        Public Overloads Sub checkVatAsync(ByVal countryCode As String, ByVal vatNumber As String, ByVal userState As Object)
            If (Me.checkVatOperationCompleted Is Nothing) Then
                Me.checkVatOperationCompleted = AddressOf Me.OncheckVatOperationCompleted
            End If
            Me.InvokeAsync("checkVat", New Object() {countryCode, vatNumber}, Me.checkVatOperationCompleted, userState)
        End Sub
        
        Private Sub OncheckVatOperationCompleted(ByVal arg As Object)
            ' Tests the compiler-provided backing field of the event; when no handler is attached,
            ' the result, including any error, is dropped without notice.
            If (Not (Me.checkVatCompletedEvent) Is Nothing) Then
                ' The callback argument is always the InvokeCompletedEventArgs supplied by
                ' InvokeAsync, which carries the raw result array in the same layout as the
                ' blocking call.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent checkVatCompleted(Me, New checkVatCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="urn:ec.europa.eu:taxud:vies:services:checkVat:types", ResponseNamespace:="urn:ec.europa.eu:taxud:vies:services:checkVat:types", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkVatApprox(ByRef countryCode As String, ByRef vatNumber As String, ByRef traderName As String, ByRef traderCompanyType As String, ByRef traderStreet As String, ByRef traderPostcode As String, ByRef traderCity As String, ByVal requesterCountryCode As String, ByVal requesterVatNumber As String, ByRef valid As Boolean, ByRef traderAddress As String, ByRef traderNameMatch As matchCode, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef traderNameMatchSpecified As Boolean, ByRef traderCompanyTypeMatch As matchCode, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef traderCompanyTypeMatchSpecified As Boolean, ByRef traderStreetMatch As matchCode, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef traderStreetMatchSpecified As Boolean, ByRef traderPostcodeMatch As matchCode, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef traderPostcodeMatchSpecified As Boolean, ByRef traderCityMatch As matchCode, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef traderCityMatchSpecified As Boolean, ByRef requestIdentifier As String) As <System.Xml.Serialization.XmlElementAttribute("requestDate", DataType:="date")> System.DateTime
            ' Sends nine inputs, namely the seven ByRef trader fields and the two ByVal requester
            ' fields; the remaining ByRef parameters are outputs only, and their incoming values
            ' are ignored.
            Dim results() As Object = Me.Invoke("checkVatApprox", New Object() {countryCode, vatNumber, traderName, traderCompanyType, traderStreet, traderPostcode, traderCity, requesterCountryCode, requesterVatNumber})
            countryCode = CType(results(1),String)
            vatNumber = CType(results(2),String)
            traderName = CType(results(3),String)
            traderCompanyType = CType(results(4),String)
            traderStreet = CType(results(5),String)
            traderPostcode = CType(results(6),String)
            traderCity = CType(results(7),String)
            ' The result layout is 8 for valid, 9 for the address, then pairs of match value and
            ' Specified flag at 10 to 19, and 20 for the request identifier.
            valid = CType(results(8),Boolean)
            traderAddress = CType(results(9),String)
            ' Read a match value only when its Specified flag is True; when the element is absent
            ' the value holds the enum default, Item1, rather than a real answer.
            traderNameMatch = CType(results(10),matchCode)
            traderNameMatchSpecified = CType(results(11),Boolean)
            traderCompanyTypeMatch = CType(results(12),matchCode)
            traderCompanyTypeMatchSpecified = CType(results(13),Boolean)
            traderStreetMatch = CType(results(14),matchCode)
            traderStreetMatchSpecified = CType(results(15),Boolean)
            traderPostcodeMatch = CType(results(16),matchCode)
            traderPostcodeMatchSpecified = CType(results(17),Boolean)
            traderCityMatch = CType(results(18),matchCode)
            traderCityMatchSpecified = CType(results(19),Boolean)
            requestIdentifier = CType(results(20),String)
            Return CType(results(0),System.DateTime)
        End Function
        
        ''' <summary>
        ''' Same inputs as the blocking checkVatApprox, with userState set to Nothing.
        ''' </summary>
        Public Overloads Sub checkVatApproxAsync(ByVal countryCode As String, ByVal vatNumber As String, ByVal traderName As String, ByVal traderCompanyType As String, ByVal traderStreet As String, ByVal traderPostcode As String, ByVal traderCity As String, ByVal requesterCountryCode As String, ByVal requesterVatNumber As String)
            Me.checkVatApproxAsync(countryCode, vatNumber, traderName, traderCompanyType, traderStreet, traderPostcode, traderCity, requesterCountryCode, requesterVatNumber, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts checkVatApprox asynchronously, reusing one lazily created callback delegate for
        ''' all calls.
        ''' </summary>
        Public Overloads Sub checkVatApproxAsync(ByVal countryCode As String, ByVal vatNumber As String, ByVal traderName As String, ByVal traderCompanyType As String, ByVal traderStreet As String, ByVal traderPostcode As String, ByVal traderCity As String, ByVal requesterCountryCode As String, ByVal requesterVatNumber As String, ByVal userState As Object)
            If (Me.checkVatApproxOperationCompleted Is Nothing) Then
                Me.checkVatApproxOperationCompleted = AddressOf Me.OncheckVatApproxOperationCompleted
            End If
            Me.InvokeAsync("checkVatApprox", New Object() {countryCode, vatNumber, traderName, traderCompanyType, traderStreet, traderPostcode, traderCity, requesterCountryCode, requesterVatNumber}, Me.checkVatApproxOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' As with checkVat, a missing handler means the completed result is discarded.
        ''' </summary>
        Private Sub OncheckVatApproxOperationCompleted(ByVal arg As Object)
            If (Not (Me.checkVatApproxCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent checkVatApproxCompleted(Me, New checkVatApproxCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending call that was started with this userState; its handler then sees
        ''' Cancelled set, and reading any result property throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw, and the exception
            ' propagates out of the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Keeps the raw result array of an async checkVat call and exposes it by position.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class checkVatCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Each getter first calls RaiseExceptionIfNecessary, which throws if the call failed or
        ''' was cancelled, so reading Result after a fault raises an exception instead of returning
        ''' a default date.
        ''' </summary>
        Public ReadOnly Property Result() As System.DateTime
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.DateTime)
            End Get
        End Property
        
        ''' <summary>
        ''' Properties from countryCode to address use indices 1 to 5, mirroring the ByRef outputs
        ''' of the blocking checkVat.
        ''' </summary>
        Public ReadOnly Property countryCode() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        Public ReadOnly Property vatNumber() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
        
        Public ReadOnly Property valid() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(3),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property name() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(4),String)
            End Get
        End Property
        
        Public ReadOnly Property address() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(5),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for checkVatCompleted; sender is the proxy instance that raised the event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub checkVatCompletedEventHandler(ByVal sender As Object, ByVal e As checkVatCompletedEventArgs)
    
    ''' <summary>
    ''' Positional view of the 21-element checkVatApprox result array, using the same indices as the
    ''' blocking method.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class checkVatApproxCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.DateTime
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.DateTime)
            End Get
        End Property
        
        Public ReadOnly Property countryCode() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        Public ReadOnly Property vatNumber() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
        
        Public ReadOnly Property traderName() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(3),String)
            End Get
        End Property
        
        Public ReadOnly Property traderCompanyType() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(4),String)
            End Get
        End Property
        
        Public ReadOnly Property traderStreet() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(5),String)
            End Get
        End Property
        
        Public ReadOnly Property traderPostcode() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(6),String)
            End Get
        End Property
        
        Public ReadOnly Property traderCity() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(7),String)
            End Get
        End Property
        
        Public ReadOnly Property valid() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(8),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property traderAddress() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(9),String)
            End Get
        End Property
        
        ''' <summary>
        ''' Each match value is followed by its Specified flag at the next index, and the value is
        ''' meaningful only when that flag reads True.
        ''' </summary>
        Public ReadOnly Property traderNameMatch() As matchCode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(10),matchCode)
            End Get
        End Property
        
        Public ReadOnly Property traderNameMatchSpecified() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(11),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property traderCompanyTypeMatch() As matchCode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(12),matchCode)
            End Get
        End Property
        
        Public ReadOnly Property traderCompanyTypeMatchSpecified() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(13),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property traderStreetMatch() As matchCode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(14),matchCode)
            End Get
        End Property
        
        Public ReadOnly Property traderStreetMatchSpecified() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(15),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property traderPostcodeMatch() As matchCode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(16),matchCode)
            End Get
        End Property
        
        Public ReadOnly Property traderPostcodeMatchSpecified() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(17),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property traderCityMatch() As matchCode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(18),matchCode)
            End Get
        End Property
        
        Public ReadOnly Property traderCityMatchSpecified() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(19),Boolean)
            End Get
        End Property
        
        ''' <summary>
        ''' Index 20 is the last element of the array; a shorter array here would throw on access.
        ''' </summary>
        Public ReadOnly Property requestIdentifier() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(20),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub checkVatApproxCompletedEventHandler(ByVal sender As Object, ByVal e As checkVatApproxCompletedEventArgs)
    
    ''' <summary>
    ''' The XmlEnum names map the wire values "1", "2" and "3" to the members, but the members' own
    ''' numeric values are 0, 1 and 2; for example a wire "2" becomes Item2, whose integer value is
    ''' 1, so never convert between them numerically.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ec.europa.eu:taxud:vies:services:checkVat:types")>  _
    Public Enum matchCode
        
        <System.Xml.Serialization.XmlEnumAttribute("1")>  _
        Item1
        
        <System.Xml.Serialization.XmlEnumAttribute("2")>  _
        Item2
        
        <System.Xml.Serialization.XmlEnumAttribute("3")>  _
        Item3
    End Enum
    
End Namespace
