Option Strict On
Option Explicit On

Imports System.Runtime.Serialization
Imports System.ServiceModel

' Message contracts of IExchangeService: each request body is the element <Op> and each reply
' body the element <Op>Response holding <Op>Result, all in http://tempuri.org/ (SOAP 1.1).
Namespace GARRITIX_Exchange

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ImportXMLToSendRequest
        ''' <summary>
        ''' With IsWrapped false no extra wrapper is added, so this member is itself the SOAP body
        ''' element. Name gives it the operation's name, and Order 0 makes it the first and only
        ''' body part.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="Exchange_ImportXMLToSend", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ImportXMLToSendRequestBody
        ''' <summary>
        ''' Leaves Body Nothing; the caller assigns it before the message is used.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        ''' <summary>
        ''' Keeps the reference it is given, so changes made later to that body object still show in
        ''' the message.
        ''' </summary>
        Public Sub New(ByVal Body As Exchange_ImportXMLToSendRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ImportXMLToSendRequestBody
        ''' <summary>
        ''' As the only member without Order, token is written before all ordered members.
        ''' EmitDefaultValue false drops it from the XML when it is Nothing, instead of writing a
        ''' nil element.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public token As String
        ''' <summary>
        ''' The serializer writes the bytes as base64 text. A Nothing array is left out, while an
        ''' empty array is still written as an empty element.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public input_bytes() As Byte
        ''' <summary>
        ''' Order 2 puts the file name after the bytes, whatever the field order in the class.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public filename As String
        ''' <summary>
        ''' Without EmitDefaultValue false the flag is written even when False; with it, False,
        ''' being the Boolean default, would vanish from the request.
        ''' </summary>
        <DataMemberAttribute(Order:=3)>  _
        Public please_validate As Boolean
        ''' <summary>
        ''' Every member starts at its default: Nothing for token, bytes and name, and False for the
        ''' flag.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        ''' <summary>
        ''' Assigns each argument straight to its field, so the byte array is shared with the
        ''' caller, not copied.
        ''' </summary>
        Public Sub New(ByVal token As String, ByVal input_bytes() As Byte, ByVal filename As String, ByVal please_validate As Boolean)
            MyBase.New
            Me.token = token
            Me.input_bytes = input_bytes
            Me.filename = filename
            Me.please_validate = please_validate
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ImportXMLToSendResponse
        ''' <summary>
        ''' The reply element's name is the operation name with "Response" added, the same pattern
        ''' every reply in this namespace follows.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="Exchange_ImportXMLToSendResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ImportXMLToSendResponseBody
        Public Sub New()
            MyBase.New
        End Sub
        ''' <summary>
        ''' Like the request form, this stores the reply body by reference.
        ''' </summary>
        Public Sub New(ByVal Body As Exchange_ImportXMLToSendResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ImportXMLToSendResponseBody
        ''' <summary>
        ''' A single ExchangeState for the one file sent. A Nothing result is not written, and a
        ''' reply without the element leaves this field Nothing after reading, so callers check it
        ''' before use.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Exchange_ImportXMLToSendResult As ExchangeState
        Public Sub New()
            MyBase.New
        End Sub
        ''' <summary>
        ''' Used to build a reply with its result already set.
        ''' </summary>
        Public Sub New(ByVal Exchange_ImportXMLToSendResult As ExchangeState)
            MyBase.New
            Me.Exchange_ImportXMLToSendResult = Exchange_ImportXMLToSendResult
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ImportZipXMLPackToSendRequest
        ''' <summary>
        ''' The archive form of the XML import: one request carries a whole zip in place of a single
        ''' file and its name.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="Exchange_ImportZipXMLPackToSend", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ImportZipXMLPackToSendRequestBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ImportZipXMLPackToSendRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ImportZipXMLPackToSendRequestBody
        ''' <summary>
        ''' token keeps first place here too, being the body's only unordered member.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public token As String
        ''' <summary>
        ''' zip_bytes takes Order 1. This body has no filename member, so nothing follows the
        ''' archive except the flag.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public zip_bytes() As Byte
        ''' <summary>
        ''' The flag moves up to Order 2 here because there is no file name. It is always written,
        ''' False included.
        ''' </summary>
        <DataMemberAttribute(Order:=2)>  _
        Public please_validate As Boolean
        ''' <summary>
        ''' All three members start at their defaults, so please_validate reads False until it is
        ''' set.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        ''' <summary>
        ''' The argument order matches the written element order: token, archive, flag.
        ''' </summary>
        Public Sub New(ByVal token As String, ByVal zip_bytes() As Byte, ByVal please_validate As Boolean)
            MyBase.New
            Me.token = token
            Me.zip_bytes = zip_bytes
            Me.please_validate = please_validate
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ImportZipXMLPackToSendResponse
        ''' <summary>
        ''' Same unwrapped pattern as the request: this member is the SOAP body element of the
        ''' reply.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="Exchange_ImportZipXMLPackToSendResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ImportZipXMLPackToSendResponseBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ImportZipXMLPackToSendResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ImportZipXMLPackToSendResponseBody
        ''' <summary>
        ''' The archive reply is an array of ExchangeState rather than one value. A Nothing array is
        ''' left out, and an empty array is written as an empty element.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Exchange_ImportZipXMLPackToSendResult As ExchangeState()
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Exchange_ImportZipXMLPackToSendResult As ExchangeState())
            MyBase.New
            Me.Exchange_ImportZipXMLPackToSendResult = Exchange_ImportZipXMLPackToSendResult
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ImportPDFToConvertRequest
        ''' <summary>
        ''' The PDF conversion request reuses the XML import's shape: the same four members in the
        ''' same orders, with only the element names different.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="Exchange_ImportPDFToConvert", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ImportPDFToConvertRequestBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ImportPDFToConvertRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ImportPDFToConvertRequestBody
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public token As String
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public input_bytes() As Byte
        ''' <summary>
        ''' filename sits at Order 2, between the bytes and the flag, just as in the XML import
        ''' body.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public filename As String
        ''' <summary>
        ''' As in the XML import, the validation flag has no EmitDefaultValue setting, so a False
        ''' value still reaches the service.
        ''' </summary>
        <DataMemberAttribute(Order:=3)>  _
        Public please_validate As Boolean
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal token As String, ByVal input_bytes() As Byte, ByVal filename As String, ByVal please_validate As Boolean)
            MyBase.New
            Me.token = token
            Me.input_bytes = input_bytes
            Me.filename = filename
            Me.please_validate = please_validate
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ImportPDFToConvertResponse
        ''' <summary>
        ''' The reply element is named after the operation plus "Response" and holds one conversion
        ''' result.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="Exchange_ImportPDFToConvertResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ImportPDFToConvertResponseBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ImportPDFToConvertResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ImportPDFToConvertResponseBody
        ''' <summary>
        ''' One ExchangeState for the single PDF sent, omitted from the XML when Nothing.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Exchange_ImportPDFToConvertResult As ExchangeState
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Exchange_ImportPDFToConvertResult As ExchangeState)
            MyBase.New
            Me.Exchange_ImportPDFToConvertResult = Exchange_ImportPDFToConvertResult
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ImportZipPDFToConvertRequest
        ''' <summary>
        ''' Archive form of PDF conversion: token, zip bytes and flag, the same members as the zip
        ''' XML import.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="Exchange_ImportZipPDFToConvert", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ImportZipPDFToConvertRequestBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ImportZipPDFToConvertRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ImportZipPDFToConvertRequestBody
        ''' <summary>
        ''' token again leads as the only member with no Order.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public token As String
        ''' <summary>
        ''' The archive is written as base64 text after the token.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public zip_bytes() As Byte
        ''' <summary>
        ''' Written in every request, since its default False would otherwise be dropped.
        ''' </summary>
        <DataMemberAttribute(Order:=2)>  _
        Public please_validate As Boolean
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal token As String, ByVal zip_bytes() As Byte, ByVal please_validate As Boolean)
            MyBase.New
            Me.token = token
            Me.zip_bytes = zip_bytes
            Me.please_validate = please_validate
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ImportZipPDFToConvertResponse
        <MessageBodyMemberAttribute(Name:="Exchange_ImportZipPDFToConvertResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ImportZipPDFToConvertResponseBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ImportZipPDFToConvertResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ImportZipPDFToConvertResponseBody
        ''' <summary>
        ''' As with the other archive operations, the reply holds an array of ExchangeState.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Exchange_ImportZipPDFToConvertResult As ExchangeState()
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Exchange_ImportZipPDFToConvertResult As ExchangeState())
            MyBase.New
            Me.Exchange_ImportZipPDFToConvertResult = Exchange_ImportZipPDFToConvertResult
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ImportPDFToCollectorRequest
        ''' <summary>
        ''' Collector request for a single PDF: instead of a validation flag it carries a collector
        ''' key after the file name.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="Exchange_ImportPDFToCollector", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ImportPDFToCollectorRequestBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ImportPDFToCollectorRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ImportPDFToCollectorRequestBody
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public token As String
        ''' <summary>
        ''' The PDF bytes go out as base64 at Order 1, after the token and before the name.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public input_bytes() As Byte
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public filename As String
        ''' <summary>
        ''' Unlike the Boolean flags, collector_key has EmitDefaultValue false. A Nothing key is
        ''' left out of the request entirely rather than sent as an empty value.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public collector_key As String
        Public Sub New()
            MyBase.New
        End Sub
        ''' <summary>
        ''' Arguments come in written order: token, bytes, name, key.
        ''' </summary>
        Public Sub New(ByVal token As String, ByVal input_bytes() As Byte, ByVal filename As String, ByVal collector_key As String)
            MyBase.New
            Me.token = token
            Me.input_bytes = input_bytes
            Me.filename = filename
            Me.collector_key = collector_key
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ImportPDFToCollectorResponse
        <MessageBodyMemberAttribute(Name:="Exchange_ImportPDFToCollectorResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ImportPDFToCollectorResponseBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ImportPDFToCollectorResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ImportPDFToCollectorResponseBody
        ''' <summary>
        ''' One result for the one PDF; it stays Nothing when the reply lacks it.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Exchange_ImportPDFToCollectorResult As ExchangeState
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Exchange_ImportPDFToCollectorResult As ExchangeState)
            MyBase.New
            Me.Exchange_ImportPDFToCollectorResult = Exchange_ImportPDFToCollectorResult
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ImportZipPDFToCollectorRequest
        ''' <summary>
        ''' Archive form of the collector request: no file name, just the zip and the key.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="Exchange_ImportZipPDFToCollector", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ImportZipPDFToCollectorRequestBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ImportZipPDFToCollectorRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ImportZipPDFToCollectorRequestBody
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public token As String
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public zip_bytes() As Byte
        ''' <summary>
        ''' The key takes Order 2 here because there is no file name before it, and it is omitted
        ''' when Nothing.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public collector_key As String
        Public Sub New()
            MyBase.New
        End Sub
        ''' <summary>
        ''' Arguments follow the written order: token, archive, key.
        ''' </summary>
        Public Sub New(ByVal token As String, ByVal zip_bytes() As Byte, ByVal collector_key As String)
            MyBase.New
            Me.token = token
            Me.zip_bytes = zip_bytes
            Me.collector_key = collector_key
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ImportZipPDFToCollectorResponse
        <MessageBodyMemberAttribute(Name:="Exchange_ImportZipPDFToCollectorResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ImportZipPDFToCollectorResponseBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ImportZipPDFToCollectorResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ImportZipPDFToCollectorResponseBody
        ''' <summary>
        ''' An array of ExchangeState, like every archive reply in this namespace.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Exchange_ImportZipPDFToCollectorResult As ExchangeState()
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Exchange_ImportZipPDFToCollectorResult As ExchangeState())
            MyBase.New
            Me.Exchange_ImportZipPDFToCollectorResult = Exchange_ImportZipPDFToCollectorResult
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ImportZipOnlyToConserveRequest
        ''' <summary>
        ''' Archive-only request with neither a validation flag nor a collector key; its Boolean
        ''' member is is_pasv.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="Exchange_ImportZipOnlyToConserve", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ImportZipOnlyToConserveRequestBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ImportZipOnlyToConserveRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ImportZipOnlyToConserveRequestBody
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public token As String
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public zip_bytes() As Byte
        ''' <summary>
        ''' is_pasv has no EmitDefaultValue setting, so it is written whether True or False, the
        ''' same way please_validate is.
        ''' </summary>
        <DataMemberAttribute(Order:=2)>  _
        Public is_pasv As Boolean
        Public Sub New()
            MyBase.New
        End Sub
        ''' <summary>
        ''' The byte array and token are stored by reference; the Boolean is copied as a value.
        ''' </summary>
        Public Sub New(ByVal token As String, ByVal zip_bytes() As Byte, ByVal is_pasv As Boolean)
            MyBase.New
            Me.token = token
            Me.zip_bytes = zip_bytes
            Me.is_pasv = is_pasv
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ImportZipOnlyToConserveResponse
        <MessageBodyMemberAttribute(Name:="Exchange_ImportZipOnlyToConserveResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ImportZipOnlyToConserveResponseBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ImportZipOnlyToConserveResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ImportZipOnlyToConserveResponseBody
        ''' <summary>
        ''' Reply for the archive-only import: an array of ExchangeState, omitted when Nothing.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Exchange_ImportZipOnlyToConserveResult As ExchangeState()
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Exchange_ImportZipOnlyToConserveResult As ExchangeState())
            MyBase.New
            Me.Exchange_ImportZipOnlyToConserveResult = Exchange_ImportZipOnlyToConserveResult
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ValidateXMLRequest
        ''' <summary>
        ''' Validation requests differ from the imports: they identify the caller with client_id
        ''' rather than token and carry no flag.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="Exchange_ValidateXML", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ValidateXMLRequestBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ValidateXMLRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ValidateXMLRequestBody
        ''' <summary>
        ''' client_id is the only unordered member, so it comes first. A Nothing client_id is
        ''' dropped from the XML.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public client_id As String
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public input_bytes() As Byte
        ''' <summary>
        ''' The file name follows the bytes at Order 2 and is omitted when Nothing.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public filename As String
        Public Sub New()
            MyBase.New
        End Sub
        ''' <summary>
        ''' Arguments come in written order: client ID, bytes, file name.
        ''' </summary>
        Public Sub New(ByVal client_id As String, ByVal input_bytes() As Byte, ByVal filename As String)
            MyBase.New
            Me.client_id = client_id
            Me.input_bytes = input_bytes
            Me.filename = filename
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ValidateXMLResponse
        <MessageBodyMemberAttribute(Name:="Exchange_ValidateXMLResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ValidateXMLResponseBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ValidateXMLResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ValidateXMLResponseBody
        ''' <summary>
        ''' A single validation result for the one XML file, Nothing if the reply leaves it out.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Exchange_ValidateXMLResult As ExchangeState
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Exchange_ValidateXMLResult As ExchangeState)
            MyBase.New
            Me.Exchange_ValidateXMLResult = Exchange_ValidateXMLResult
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ValidateZipXMLPackRequest
        ''' <summary>
        ''' Archive validation: client ID and zip bytes only, with no file name and no flag.
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="Exchange_ValidateZipXMLPack", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ValidateZipXMLPackRequestBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ValidateZipXMLPackRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ValidateZipXMLPackRequestBody
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public client_id As String
        ''' <summary>
        ''' Order 1 places the archive after client_id, which has no Order.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public zip_bytes() As Byte
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal client_id As String, ByVal zip_bytes() As Byte)
            MyBase.New
            Me.client_id = client_id
            Me.zip_bytes = zip_bytes
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class Exchange_ValidateZipXMLPackResponse
        ''' <summary>
        ''' The last reply pair, its element named as the operation plus "Response".
        ''' </summary>
        <MessageBodyMemberAttribute(Name:="Exchange_ValidateZipXMLPackResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As Exchange_ValidateZipXMLPackResponseBody
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ByVal Body As Exchange_ValidateZipXMLPackResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Exchange_ValidateZipXMLPackResponseBody
        ''' <summary>
        ''' Returns an array of ExchangeState like the other archive replies; a missing element
        ''' leaves it Nothing.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Exchange_ValidateZipXMLPackResult As ExchangeState()
        Public Sub New()
            MyBase.New
        End Sub
        ''' <summary>
        ''' Builds the reply with the array as given, by reference.
        ''' </summary>
        Public Sub New(ByVal Exchange_ValidateZipXMLPackResult As ExchangeState())
            MyBase.New
            Me.Exchange_ValidateZipXMLPackResult = Exchange_ValidateZipXMLPackResult
        End Sub
    End Class
End Namespace
