' Wraps a remote exchange service behind one client class, so callers can submit single XML or PDF
' files or zip archives, or ask for XML validation, with plain arguments instead of message
' objects. Each operation comes as four members: a contract method that hands a ready request
' message straight to the channel, a flat-argument method that builds the request body and returns
' only the result, and the Task-returning twins of both. Every flat-argument method routes through
' the contract method, so all traffic meets at the inherited Channel, which all calls on one
' instance share. Binding and address are fixed by whichever constructor built the instance,
' before any call.
Namespace GARRITIX_Exchange

    ''' <summary>
    ''' Gets its channel plumbing from ClientBase and fulfils the service contract by forwarding
    ''' each contract member to the channel that ClientBase supplies. DebuggerStepThrough makes the
    ''' debugger step over these members, so stepping from caller code skips the forwarding layers.
    ''' One instance owns one channel, and the channel opens on the first call if it is not opened
    ''' first. Once a communication failure faults it, further calls on the same instance throw, and
    ''' a new instance must be created.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ExchangeServiceClient
        Inherits System.ServiceModel.ClientBase(Of DORVADEX.GARRITIX_Exchange.IExchangeService)
        Implements DORVADEX.GARRITIX_Exchange.IExchangeService

        ''' <summary>
        ''' Takes the endpoint from configuration without naming it. This resolves only when the
        ''' client configuration holds exactly one endpoint for this contract; with none, or with
        ''' two or more, ClientBase throws InvalidOperationException instead of picking one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Picks the configured client endpoint whose name matches the argument and takes both
        ''' binding and address from it. An unknown name makes ClientBase throw rather than fall
        ''' back to a default.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Keeps the binding and behaviors of the named configured endpoint but sends to the given
        ''' address string. For example, the same endpoint name with another server's address keeps
        ''' the configured timeouts and security settings and only changes where messages go.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Same as the string form, but the EndpointAddress object can also carry an identity or
        ''' address headers along with the URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Reads nothing from configuration: the caller builds the binding and address in code, so
        ''' this is the constructor to use when no config file entry exists for the contract.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Contract member for the XML send: passes the caller's full request message to the
        ''' channel unchanged and returns the full response. The Advanced editor state hides it from
        ''' IntelliSense so the flat overload shows first; it stays public for callers that already
        ''' hold a request object.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ImportXMLToSend(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ImportXMLToSendRequest) As DORVADEX.GARRITIX_Exchange.Exchange_ImportXMLToSendResponse Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ImportXMLToSend
            Return MyBase.Channel.Exchange_ImportXMLToSend(request)
        End Function

        ''' <summary>
        ''' Flat overload: wraps token, bytes, filename and the validation flag into a request body,
        ''' makes a blocking call and returns just the single ExchangeState from the reply. No
        ''' argument is checked here for Nothing or emptiness, so an empty array or missing token
        ''' reaches the service as is and any rejection comes back from it.
        ''' </summary>
        Public Function Exchange_ImportXMLToSend(ByVal token As String, ByVal input_bytes() As Byte, ByVal filename As String, ByVal please_validate As Boolean) As DORVADEX.GARRITIX_Exchange.ExchangeState
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ImportXMLToSendRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ImportXMLToSendRequest()
            ' A new body is attached before any field is set, so the four assignments below always
            ' land on an object this method created.
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ImportXMLToSendRequestBody()
            inValue.Body.token = token
            inValue.Body.input_bytes = input_bytes
            inValue.Body.filename = filename
            inValue.Body.please_validate = please_validate
            ' Casting Me to the interface dispatches to the contract member above, so the flat
            ' call takes exactly the path, and meets exactly the failures, of passing the message
            ' directly. A service fault or transport error is thrown here and the next line never
            ' runs.
            Dim retVal As DORVADEX.GARRITIX_Exchange.Exchange_ImportXMLToSendResponse = CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ImportXMLToSend(inValue)
            ' Unwraps the result from the reply; if the reply's Body is Nothing, this read throws
            ' NullReferenceException instead of returning Nothing.
            Return retVal.Body.Exchange_ImportXMLToSendResult
        End Function

        ''' <summary>
        ''' Task-returning contract member: the channel starts the call and the task completes with
        ''' the whole response message, from which the caller reads Exchange_ImportXMLToSendResult
        ''' in Body.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ImportXMLToSendAsync(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ImportXMLToSendRequest) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ImportXMLToSendResponse) Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ImportXMLToSendAsync
            Return MyBase.Channel.Exchange_ImportXMLToSendAsync(request)
        End Function

        ''' <summary>
        ''' Unlike the blocking overload, this returns the whole response message, not the
        ''' ExchangeState, so the caller unwraps Body after awaiting. The request is built
        ''' synchronously before the call starts, so reassigning the caller's variables afterwards
        ''' does not change what is sent.
        ''' </summary>
        Public Function Exchange_ImportXMLToSendAsync(ByVal token As String, ByVal input_bytes() As Byte, ByVal filename As String, ByVal please_validate As Boolean) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ImportXMLToSendResponse)
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ImportXMLToSendRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ImportXMLToSendRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ImportXMLToSendRequestBody()
            inValue.Body.token = token
            inValue.Body.input_bytes = input_bytes
            inValue.Body.filename = filename
            inValue.Body.please_validate = please_validate
            ' The task from the contract member is returned untouched, with no wrapping or
            ' continuation; a failure in the call reaches the caller through that task or from
            ' this call.
            Return CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ImportXMLToSendAsync(inValue)
        End Function

        ''' <summary>
        ''' Contract member for sending a zip of XML files; like every request-message member here,
        ''' it is hidden from IntelliSense and forwards without touching the message.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ImportZipXMLPackToSend(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipXMLPackToSendRequest) As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipXMLPackToSendResponse Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ImportZipXMLPackToSend
            Return MyBase.Channel.Exchange_ImportZipXMLPackToSend(request)
        End Function

        ''' <summary>
        ''' Sends one archive and returns an array of ExchangeState instead of a single state. There
        ''' is no filename argument, only token, archive bytes and the validation flag. The array
        ''' comes back as received, with no check for Nothing or length, so callers must test it
        ''' before indexing.
        ''' </summary>
        Public Function Exchange_ImportZipXMLPackToSend(ByVal token As String, ByVal zip_bytes() As Byte, ByVal please_validate As Boolean) As DORVADEX.GARRITIX_Exchange.ExchangeState()
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipXMLPackToSendRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipXMLPackToSendRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipXMLPackToSendRequestBody()
            inValue.Body.token = token
            inValue.Body.zip_bytes = zip_bytes
            inValue.Body.please_validate = please_validate
            ' Goes through the interface member so that any handling added there also covers this
            ' overload.
            Dim retVal As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipXMLPackToSendResponse = CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ImportZipXMLPackToSend(inValue)
            Return retVal.Body.Exchange_ImportZipXMLPackToSendResult
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ImportZipXMLPackToSendAsync(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipXMLPackToSendRequest) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ImportZipXMLPackToSendResponse) Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ImportZipXMLPackToSendAsync
            Return MyBase.Channel.Exchange_ImportZipXMLPackToSendAsync(request)
        End Function

        ''' <summary>
        ''' Task twin of the zip XML send; the caller awaits the response and reads the
        ''' ExchangeState array from Exchange_ImportZipXMLPackToSendResult in Body.
        ''' </summary>
        Public Function Exchange_ImportZipXMLPackToSendAsync(ByVal token As String, ByVal zip_bytes() As Byte, ByVal please_validate As Boolean) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ImportZipXMLPackToSendResponse)
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipXMLPackToSendRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipXMLPackToSendRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipXMLPackToSendRequestBody()
            inValue.Body.token = token
            inValue.Body.zip_bytes = zip_bytes
            inValue.Body.please_validate = please_validate
            ' No result is unwrapped here; that is left to whoever awaits the task.
            Return CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ImportZipXMLPackToSendAsync(inValue)
        End Function

        ''' <summary>
        ''' Contract member for the PDF conversion import; the request message must already carry
        ''' its body, since nothing here creates one.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ImportPDFToConvert(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToConvertRequest) As DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToConvertResponse Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ImportPDFToConvert
            Return MyBase.Channel.Exchange_ImportPDFToConvert(request)
        End Function

        ''' <summary>
        ''' Same argument shape as the XML send (token, bytes, filename, flag) but sent to the PDF
        ''' conversion operation, returning one ExchangeState. Swapping this call for the XML one
        ''' changes only the operation invoked, not how arguments are packed.
        ''' </summary>
        Public Function Exchange_ImportPDFToConvert(ByVal token As String, ByVal input_bytes() As Byte, ByVal filename As String, ByVal please_validate As Boolean) As DORVADEX.GARRITIX_Exchange.ExchangeState
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToConvertRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToConvertRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToConvertRequestBody()
            inValue.Body.token = token
            inValue.Body.input_bytes = input_bytes
            inValue.Body.filename = filename
            inValue.Body.please_validate = please_validate
            ' A fault or transport error from the conversion call is thrown here, before the
            ' result line runs.
            Dim retVal As DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToConvertResponse = CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ImportPDFToConvert(inValue)
            Return retVal.Body.Exchange_ImportPDFToConvertResult
        End Function

        ''' <summary>
        ''' Task-returning contract member for the PDF conversion, forwarding the message unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ImportPDFToConvertAsync(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToConvertRequest) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToConvertResponse) Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ImportPDFToConvertAsync
            Return MyBase.Channel.Exchange_ImportPDFToConvertAsync(request)
        End Function

        ''' <summary>
        ''' Builds the same body as the blocking PDF overload; the task yields the whole response,
        ''' and the ExchangeState sits in Exchange_ImportPDFToConvertResult.
        ''' </summary>
        Public Function Exchange_ImportPDFToConvertAsync(ByVal token As String, ByVal input_bytes() As Byte, ByVal filename As String, ByVal please_validate As Boolean) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToConvertResponse)
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToConvertRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToConvertRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToConvertRequestBody()
            inValue.Body.token = token
            inValue.Body.input_bytes = input_bytes
            inValue.Body.filename = filename
            inValue.Body.please_validate = please_validate
            Return CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ImportPDFToConvertAsync(inValue)
        End Function

        ''' <summary>
        ''' Contract member for converting a zip of PDFs, forwarding the request message as given.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ImportZipPDFToConvert(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToConvertRequest) As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToConvertResponse Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ImportZipPDFToConvert
            Return MyBase.Channel.Exchange_ImportZipPDFToConvert(request)
        End Function

        ''' <summary>
        ''' Archive version of the PDF conversion: token, zip bytes and validation flag go out, no
        ''' filename, and an array of ExchangeState comes back unchecked.
        ''' </summary>
        Public Function Exchange_ImportZipPDFToConvert(ByVal token As String, ByVal zip_bytes() As Byte, ByVal please_validate As Boolean) As DORVADEX.GARRITIX_Exchange.ExchangeState()
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToConvertRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToConvertRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToConvertRequestBody()
            inValue.Body.token = token
            inValue.Body.zip_bytes = zip_bytes
            inValue.Body.please_validate = please_validate
            Dim retVal As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToConvertResponse = CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ImportZipPDFToConvert(inValue)
            ' Returns the result array itself; it is not copied or filtered here.
            Return retVal.Body.Exchange_ImportZipPDFToConvertResult
        End Function

        ''' <summary>
        ''' Task-returning contract member for the zip PDF conversion.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ImportZipPDFToConvertAsync(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToConvertRequest) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToConvertResponse) Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ImportZipPDFToConvertAsync
            Return MyBase.Channel.Exchange_ImportZipPDFToConvertAsync(request)
        End Function

        ''' <summary>
        ''' Fills the same three body fields as the blocking overload and hands back the channel's
        ''' task without awaiting it.
        ''' </summary>
        Public Function Exchange_ImportZipPDFToConvertAsync(ByVal token As String, ByVal zip_bytes() As Byte, ByVal please_validate As Boolean) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToConvertResponse)
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToConvertRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToConvertRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToConvertRequestBody()
            inValue.Body.token = token
            inValue.Body.zip_bytes = zip_bytes
            inValue.Body.please_validate = please_validate
            Return CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ImportZipPDFToConvertAsync(inValue)
        End Function

        ''' <summary>
        ''' Contract member for the PDF collector import, passing the message straight to the
        ''' channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ImportPDFToCollector(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToCollectorRequest) As DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToCollectorResponse Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ImportPDFToCollector
            Return MyBase.Channel.Exchange_ImportPDFToCollector(request)
        End Function

        ''' <summary>
        ''' Swaps the validation flag for collector_key, a string passed through unchanged; this
        ''' operation has no please_validate field at all. The result is one ExchangeState unwrapped
        ''' from the reply body.
        ''' </summary>
        Public Function Exchange_ImportPDFToCollector(ByVal token As String, ByVal input_bytes() As Byte, ByVal filename As String, ByVal collector_key As String) As DORVADEX.GARRITIX_Exchange.ExchangeState
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToCollectorRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToCollectorRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToCollectorRequestBody()
            inValue.Body.token = token
            inValue.Body.input_bytes = input_bytes
            inValue.Body.filename = filename
            ' collector_key is set as given; a Nothing or empty key is not caught here and reaches
            ' the service as is.
            inValue.Body.collector_key = collector_key
            Dim retVal As DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToCollectorResponse = CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ImportPDFToCollector(inValue)
            Return retVal.Body.Exchange_ImportPDFToCollectorResult
        End Function

        ''' <summary>
        ''' Task-returning contract member for the PDF collector import.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ImportPDFToCollectorAsync(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToCollectorRequest) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToCollectorResponse) Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ImportPDFToCollectorAsync
            Return MyBase.Channel.Exchange_ImportPDFToCollectorAsync(request)
        End Function

        ''' <summary>
        ''' Builds the same token, bytes, filename and collector_key body as the blocking overload;
        ''' the caller awaits the full response.
        ''' </summary>
        Public Function Exchange_ImportPDFToCollectorAsync(ByVal token As String, ByVal input_bytes() As Byte, ByVal filename As String, ByVal collector_key As String) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToCollectorResponse)
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToCollectorRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToCollectorRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ImportPDFToCollectorRequestBody()
            inValue.Body.token = token
            inValue.Body.input_bytes = input_bytes
            inValue.Body.filename = filename
            inValue.Body.collector_key = collector_key
            Return CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ImportPDFToCollectorAsync(inValue)
        End Function

        ''' <summary>
        ''' Contract member for the zip collector import, forwarding the request message unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ImportZipPDFToCollector(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToCollectorRequest) As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToCollectorResponse Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ImportZipPDFToCollector
            Return MyBase.Channel.Exchange_ImportZipPDFToCollector(request)
        End Function

        ''' <summary>
        ''' Sends an archive with token and collector_key, with neither filename nor validation
        ''' flag, and returns an array of ExchangeState unwrapped from the reply.
        ''' </summary>
        Public Function Exchange_ImportZipPDFToCollector(ByVal token As String, ByVal zip_bytes() As Byte, ByVal collector_key As String) As DORVADEX.GARRITIX_Exchange.ExchangeState()
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToCollectorRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToCollectorRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToCollectorRequestBody()
            inValue.Body.token = token
            inValue.Body.zip_bytes = zip_bytes
            inValue.Body.collector_key = collector_key
            Dim retVal As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToCollectorResponse = CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ImportZipPDFToCollector(inValue)
            Return retVal.Body.Exchange_ImportZipPDFToCollectorResult
        End Function

        ''' <summary>
        ''' Task-returning contract member for the zip collector import.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ImportZipPDFToCollectorAsync(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToCollectorRequest) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToCollectorResponse) Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ImportZipPDFToCollectorAsync
            Return MyBase.Channel.Exchange_ImportZipPDFToCollectorAsync(request)
        End Function

        ''' <summary>
        ''' Same three fields as the blocking overload; the ExchangeState array is read later from
        ''' Exchange_ImportZipPDFToCollectorResult in the response Body.
        ''' </summary>
        Public Function Exchange_ImportZipPDFToCollectorAsync(ByVal token As String, ByVal zip_bytes() As Byte, ByVal collector_key As String) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToCollectorResponse)
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToCollectorRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToCollectorRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipPDFToCollectorRequestBody()
            inValue.Body.token = token
            inValue.Body.zip_bytes = zip_bytes
            inValue.Body.collector_key = collector_key
            Return CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ImportZipPDFToCollectorAsync(inValue)
        End Function

        ''' <summary>
        ''' Contract member for the zip-only conserve operation, forwarding the request message as
        ''' given.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ImportZipOnlyToConserve(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipOnlyToConserveRequest) As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipOnlyToConserveResponse Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ImportZipOnlyToConserve
            Return MyBase.Channel.Exchange_ImportZipOnlyToConserve(request)
        End Function

        ''' <summary>
        ''' Takes is_pasv, a Boolean sent as is, in place of any validation flag or collector key,
        ''' and no filename. Like the other zip operations it returns an array of ExchangeState with
        ''' no check on its contents.
        ''' </summary>
        Public Function Exchange_ImportZipOnlyToConserve(ByVal token As String, ByVal zip_bytes() As Byte, ByVal is_pasv As Boolean) As DORVADEX.GARRITIX_Exchange.ExchangeState()
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipOnlyToConserveRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipOnlyToConserveRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipOnlyToConserveRequestBody()
            inValue.Body.token = token
            inValue.Body.zip_bytes = zip_bytes
            inValue.Body.is_pasv = is_pasv
            ' A failure during the conserve call is thrown here, so the result is never read from
            ' a missing reply.
            Dim retVal As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipOnlyToConserveResponse = CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ImportZipOnlyToConserve(inValue)
            Return retVal.Body.Exchange_ImportZipOnlyToConserveResult
        End Function

        ''' <summary>
        ''' Task-returning contract member for the conserve operation.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ImportZipOnlyToConserveAsync(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipOnlyToConserveRequest) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ImportZipOnlyToConserveResponse) Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ImportZipOnlyToConserveAsync
            Return MyBase.Channel.Exchange_ImportZipOnlyToConserveAsync(request)
        End Function

        ''' <summary>
        ''' Packs token, archive bytes and is_pasv the same way as the blocking overload and returns
        ''' the channel's task unawaited.
        ''' </summary>
        Public Function Exchange_ImportZipOnlyToConserveAsync(ByVal token As String, ByVal zip_bytes() As Byte, ByVal is_pasv As Boolean) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ImportZipOnlyToConserveResponse)
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ImportZipOnlyToConserveRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipOnlyToConserveRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ImportZipOnlyToConserveRequestBody()
            inValue.Body.token = token
            inValue.Body.zip_bytes = zip_bytes
            inValue.Body.is_pasv = is_pasv
            Return CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ImportZipOnlyToConserveAsync(inValue)
        End Function

        ''' <summary>
        ''' Contract member for validating a single XML file, forwarding the request message
        ''' unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ValidateXML(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ValidateXMLRequest) As DORVADEX.GARRITIX_Exchange.Exchange_ValidateXMLResponse Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ValidateXML
            Return MyBase.Channel.Exchange_ValidateXML(request)
        End Function

        ''' <summary>
        ''' Identifies the caller with client_id rather than the token that every import operation
        ''' above sends; with bytes and filename it forms the whole body, and one ExchangeState
        ''' comes back. Callers switching from an import to this check must supply a client_id, not
        ''' reuse the token.
        ''' </summary>
        Public Function Exchange_ValidateXML(ByVal client_id As String, ByVal input_bytes() As Byte, ByVal filename As String) As DORVADEX.GARRITIX_Exchange.ExchangeState
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ValidateXMLRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ValidateXMLRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ValidateXMLRequestBody()
            inValue.Body.client_id = client_id
            inValue.Body.input_bytes = input_bytes
            inValue.Body.filename = filename
            Dim retVal As DORVADEX.GARRITIX_Exchange.Exchange_ValidateXMLResponse = CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ValidateXML(inValue)
            ' Reading Body throws NullReferenceException if the reply has none, as in the other
            ' blocking overloads.
            Return retVal.Body.Exchange_ValidateXMLResult
        End Function

        ''' <summary>
        ''' Task-returning contract member for XML validation.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ValidateXMLAsync(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ValidateXMLRequest) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ValidateXMLResponse) Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ValidateXMLAsync
            Return MyBase.Channel.Exchange_ValidateXMLAsync(request)
        End Function

        ''' <summary>
        ''' Builds the client_id, bytes and filename body and returns the task; the validation state
        ''' is read from Exchange_ValidateXMLResult after awaiting.
        ''' </summary>
        Public Function Exchange_ValidateXMLAsync(ByVal client_id As String, ByVal input_bytes() As Byte, ByVal filename As String) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ValidateXMLResponse)
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ValidateXMLRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ValidateXMLRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ValidateXMLRequestBody()
            inValue.Body.client_id = client_id
            inValue.Body.input_bytes = input_bytes
            inValue.Body.filename = filename
            Return CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ValidateXMLAsync(inValue)
        End Function

        ''' <summary>
        ''' Contract member for validating a zip of XML files, forwarding the message as given.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ValidateZipXMLPack(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ValidateZipXMLPackRequest) As DORVADEX.GARRITIX_Exchange.Exchange_ValidateZipXMLPackResponse Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ValidateZipXMLPack
            Return MyBase.Channel.Exchange_ValidateZipXMLPack(request)
        End Function

        ''' <summary>
        ''' The smallest body of all: only client_id and archive bytes, with no flag, filename or
        ''' key. Returns an array of ExchangeState, passed back unchecked.
        ''' </summary>
        Public Function Exchange_ValidateZipXMLPack(ByVal client_id As String, ByVal zip_bytes() As Byte) As DORVADEX.GARRITIX_Exchange.ExchangeState()
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ValidateZipXMLPackRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ValidateZipXMLPackRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ValidateZipXMLPackRequestBody()
            inValue.Body.client_id = client_id
            inValue.Body.zip_bytes = zip_bytes
            Dim retVal As DORVADEX.GARRITIX_Exchange.Exchange_ValidateZipXMLPackResponse = CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ValidateZipXMLPack(inValue)
            Return retVal.Body.Exchange_ValidateZipXMLPackResult
        End Function

        ''' <summary>
        ''' Task-returning contract member for zip XML validation.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Exchange_ValidateZipXMLPackAsync(ByVal request As DORVADEX.GARRITIX_Exchange.Exchange_ValidateZipXMLPackRequest) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ValidateZipXMLPackResponse) Implements DORVADEX.GARRITIX_Exchange.IExchangeService.Exchange_ValidateZipXMLPackAsync
            Return MyBase.Channel.Exchange_ValidateZipXMLPackAsync(request)
        End Function

        ''' <summary>
        ''' Last Task-returning overload; as with the others, the caller awaits the full response
        ''' and reads Exchange_ValidateZipXMLPackResult from its Body.
        ''' </summary>
        Public Function Exchange_ValidateZipXMLPackAsync(ByVal client_id As String, ByVal zip_bytes() As Byte) As System.Threading.Tasks.Task(Of DORVADEX.GARRITIX_Exchange.Exchange_ValidateZipXMLPackResponse)
            Dim inValue As DORVADEX.GARRITIX_Exchange.Exchange_ValidateZipXMLPackRequest = New DORVADEX.GARRITIX_Exchange.Exchange_ValidateZipXMLPackRequest()
            inValue.Body = New DORVADEX.GARRITIX_Exchange.Exchange_ValidateZipXMLPackRequestBody()
            inValue.Body.client_id = client_id
            inValue.Body.zip_bytes = zip_bytes
            Return CType(Me,DORVADEX.GARRITIX_Exchange.IExchangeService).Exchange_ValidateZipXMLPackAsync(inValue)
        End Function
    End Class
End Namespace
