' Declares the client-side WCF service contract for a remote exchange service that offers nine
' operations: importing a single XML, a zipped XML pack, a PDF or zipped PDFs, importing a zip
' only, and validating XML or a zipped XML pack. Each operation appears twice, once as a blocking
' call and once returning a Task, and both members of a pair carry the same Action and
' ReplyAction, so they map to one wire operation. Every call takes a single request message object
' and returns its matching response type, so all inputs and outputs travel inside those message
' classes rather than as separate arguments. Option Strict Off permits implicit narrowing
' conversions throughout the file.
Option Strict Off
Option Explicit On

Imports System.CodeDom.Compiler
Imports System.ServiceModel

Namespace GARRITIX_Exchange
    
    ''' <summary>
    ''' ConfigurationName is the contract name that endpoint configuration must reference, so
    ''' renaming it here without also changing the config breaks endpoint lookup at channel
    ''' creation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="GARRITIX_Exchange.IExchangeService")>  _
    Public Interface IExchangeService
        
        ''' <summary>
        ''' The service dispatches on the Action header and the client matches replies by
        ''' ReplyAction, so these strings must stay identical to the server's contract or calls fail
        ''' with an action mismatch.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ImportXMLToSend", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ImportXMLToSendResponse")>  _
        Function Exchange_ImportXMLToSend(ByVal request As Exchange_ImportXMLToSendRequest) As Exchange_ImportXMLToSendResponse
        
        ''' <summary>
        ''' Shares its Action with the blocking method above; WCF treats the pair as one operation,
        ''' and the returned Task completes with the same response type or faults with the exception
        ''' the blocking call would have thrown.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ImportXMLToSend", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ImportXMLToSendResponse")>  _
        Function Exchange_ImportXMLToSendAsync(ByVal request As Exchange_ImportXMLToSendRequest) As System.Threading.Tasks.Task(Of Exchange_ImportXMLToSendResponse)
        
        ''' <summary>
        ''' Zipped counterpart of Exchange_ImportXMLToSend; the request message carries the pack
        ''' rather than a single document.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ImportZipXMLPackToSend", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ImportZipXMLPackToSendResponse")>  _
        Function Exchange_ImportZipXMLPackToSend(ByVal request As Exchange_ImportZipXMLPackToSendRequest) As Exchange_ImportZipXMLPackToSendResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ImportZipXMLPackToSend", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ImportZipXMLPackToSendResponse")>  _
        Function Exchange_ImportZipXMLPackToSendAsync(ByVal request As Exchange_ImportZipXMLPackToSendRequest) As System.Threading.Tasks.Task(Of Exchange_ImportZipXMLPackToSendResponse)
        
        ''' <summary>
        ''' The PDF import operations differ from each other only by their target in the name and by
        ''' their distinct request and response message types.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ImportPDFToConvert", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ImportPDFToConvertResponse")>  _
        Function Exchange_ImportPDFToConvert(ByVal request As Exchange_ImportPDFToConvertRequest) As Exchange_ImportPDFToConvertResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ImportPDFToConvert", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ImportPDFToConvertResponse")>  _
        Function Exchange_ImportPDFToConvertAsync(ByVal request As Exchange_ImportPDFToConvertRequest) As System.Threading.Tasks.Task(Of Exchange_ImportPDFToConvertResponse)
        
        ''' <summary>
        ''' Zipped variant of the PDF convert import, again a sync and Task pair on one Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ImportZipPDFToConvert", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ImportZipPDFToConvertResponse")>  _
        Function Exchange_ImportZipPDFToConvert(ByVal request As Exchange_ImportZipPDFToConvertRequest) As Exchange_ImportZipPDFToConvertResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ImportZipPDFToConvert", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ImportZipPDFToConvertResponse")>  _
        Function Exchange_ImportZipPDFToConvertAsync(ByVal request As Exchange_ImportZipPDFToConvertRequest) As System.Threading.Tasks.Task(Of Exchange_ImportZipPDFToConvertResponse)
        
        ''' <summary>
        ''' Sync and Task pair sharing one Action for the collector import of a single PDF.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ImportPDFToCollector", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ImportPDFToCollectorResponse")>  _
        Function Exchange_ImportPDFToCollector(ByVal request As Exchange_ImportPDFToCollectorRequest) As Exchange_ImportPDFToCollectorResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ImportPDFToCollector", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ImportPDFToCollectorResponse")>  _
        Function Exchange_ImportPDFToCollectorAsync(ByVal request As Exchange_ImportPDFToCollectorRequest) As System.Threading.Tasks.Task(Of Exchange_ImportPDFToCollectorResponse)
        
        ''' <summary>
        ''' Zipped variant of the collector import, with the same sync and Task pairing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ImportZipPDFToCollector", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ImportZipPDFToCollectorResponse")>  _
        Function Exchange_ImportZipPDFToCollector(ByVal request As Exchange_ImportZipPDFToCollectorRequest) As Exchange_ImportZipPDFToCollectorResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ImportZipPDFToCollector", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ImportZipPDFToCollectorResponse")>  _
        Function Exchange_ImportZipPDFToCollectorAsync(ByVal request As Exchange_ImportZipPDFToCollectorRequest) As System.Threading.Tasks.Task(Of Exchange_ImportZipPDFToCollectorResponse)
        
        ''' <summary>
        ''' The only import whose name carries no XML or PDF payload kind; like every other
        ''' operation here it takes exactly one request object.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ImportZipOnlyToConserve", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ImportZipOnlyToConserveResponse")>  _
        Function Exchange_ImportZipOnlyToConserve(ByVal request As Exchange_ImportZipOnlyToConserveRequest) As Exchange_ImportZipOnlyToConserveResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ImportZipOnlyToConserve", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ImportZipOnlyToConserveResponse")>  _
        Function Exchange_ImportZipOnlyToConserveAsync(ByVal request As Exchange_ImportZipOnlyToConserveRequest) As System.Threading.Tasks.Task(Of Exchange_ImportZipOnlyToConserveResponse)
        
        ''' <summary>
        ''' The validation operations use their own request and response messages; the contract
        ''' itself does not tie them to the import calls, so any required ordering lives outside
        ''' this interface.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ValidateXML", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ValidateXMLResponse")>  _
        Function Exchange_ValidateXML(ByVal request As Exchange_ValidateXMLRequest) As Exchange_ValidateXMLResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ValidateXML", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ValidateXMLResponse")>  _
        Function Exchange_ValidateXMLAsync(ByVal request As Exchange_ValidateXMLRequest) As System.Threading.Tasks.Task(Of Exchange_ValidateXMLResponse)
        
        ''' <summary>
        ''' Zipped counterpart of Exchange_ValidateXML, paired with a Task variant under the same
        ''' Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ValidateZipXMLPack", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ValidateZipXMLPackResponse")>  _
        Function Exchange_ValidateZipXMLPack(ByVal request As Exchange_ValidateZipXMLPackRequest) As Exchange_ValidateZipXMLPackResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IExchangeService/Exchange_ValidateZipXMLPack", ReplyAction:="http://tempuri.org/IExchangeService/Exchange_ValidateZipXMLPackResponse")>  _
        Function Exchange_ValidateZipXMLPackAsync(ByVal request As Exchange_ValidateZipXMLPackRequest) As System.Threading.Tasks.Task(Of Exchange_ValidateZipXMLPackResponse)
    End Interface
    
End Namespace
