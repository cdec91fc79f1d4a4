' Stands in for the exchange intermediary's web service (the IExchangeService that
' GARRITIX_Exchange.ExchangeServiceClient calls): SOAP 1.1 over HTTPS at
' https://localhost:8443/ExchangeService.svc, namespace http://tempuri.org/, dispatched on the
' SOAPAction header. It validates e-invoice XML, checks PDFs by their signature and keeps the
' imported files in <dataDir>/exchange/<folder>/. An empty token or client id is refused.
Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports System.Xml.Linq
Imports Microsoft.AspNetCore.Builder
Imports Microsoft.AspNetCore.Hosting
Imports Microsoft.AspNetCore.Http
Imports Microsoft.Extensions.DependencyInjection
Imports Microsoft.Extensions.Hosting
Imports Microsoft.Extensions.Logging

Public Module ExchangeService
    Private ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly Tns As XNamespace = "http://tempuri.org/"
    Private ReadOnly Operations As String() = {"Exchange_ImportXMLToSend", "Exchange_ImportZipXMLPackToSend",
        "Exchange_ImportPDFToConvert", "Exchange_ImportZipPDFToConvert", "Exchange_ImportPDFToCollector",
        "Exchange_ImportZipPDFToCollector", "Exchange_ImportZipOnlyToConserve", "Exchange_ValidateXML",
        "Exchange_ValidateZipXMLPack"}
    Private exchangeDir As String

    ' The service's ExchangeState: Filename, Message, ErrorCode, IsErrorExchange.
    Private Class State
        Public Filename, Message, ErrorCode As String
        Public IsError As Boolean
    End Class

    Public Sub Start(dataDir As String)
        exchangeDir = Path.Combine(dataDir, "exchange")
        Dim builder = WebApplication.CreateBuilder()
        builder.Logging.ClearProviders()
        ' No console lifetime: it would take SIGTERM over, and the host program would not end on it.
        builder.Services.AddSingleton(Of IHostLifetime, NoLifetime)()
        builder.WebHost.ConfigureKestrel(
            Sub(k) k.ListenLocalhost(8443, Sub(l) l.UseHttps(Path.Combine(dataDir, "localhost.pfx"), "dorvadex")))
        Dim app = builder.Build()
        app.MapPost("/ExchangeService.svc", Function(ctx As HttpContext) HandleAsync(ctx))
        app.StartAsync().Wait()
    End Sub

    Private Class NoLifetime
        Implements IHostLifetime
        Public Function WaitForStartAsync(t As Threading.CancellationToken) As Task Implements IHostLifetime.WaitForStartAsync
            Return Task.CompletedTask
        End Function
        Public Function StopAsync(t As Threading.CancellationToken) As Task Implements IHostLifetime.StopAsync
            Return Task.CompletedTask
        End Function
    End Class

    Private Async Function HandleAsync(ctx As HttpContext) As Task
        Dim reply As XElement
        ctx.Response.ContentType = "text/xml; charset=utf-8"
        Try
            Dim action = ctx.Request.Headers("SOAPAction").ToString().Trim(""""c)
            Dim op = action.Substring(action.LastIndexOf("/"c) + 1)
            Dim doc = Await XDocument.LoadAsync(ctx.Request.Body, LoadOptions.None, ctx.RequestAborted)
            Dim req = doc.Root.Element(Soap + "Body")?.Elements().FirstOrDefault()
            If action <> "http://tempuri.org/IExchangeService/" & op OrElse Not Operations.Contains(op) Then
                Throw New InvalidOperationException("Azione SOAP sconosciuta: " & action)
            End If
            If req Is Nothing OrElse req.Name <> Tns + op Then Throw New InvalidOperationException("Il corpo non contiene " & op)
            Dim states = Run(op, req)
            Dim result = New XElement(Tns + (op & "Result"))
            If op.Contains("Zip") Then
                result.Add(states.Select(Function(s) StateXml(s, New XElement(Tns + "ExchangeState"))))
            Else
                StateXml(states(0), result)
            End If
            reply = New XElement(Tns + (op & "Response"), result)
        Catch ex As Exception
            ctx.Response.StatusCode = 500
            reply = New XElement(Soap + "Fault", New XElement("faultcode", "s:Client"), New XElement("faultstring", ex.Message))
        End Try
        Dim envelope = New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "s", Soap.NamespaceName),
                                    New XElement(Soap + "Body", reply))
        Await ctx.Response.WriteAsync(envelope.ToString(SaveOptions.DisableFormatting))
    End Function

    Private Function StateXml(s As State, e As XElement) As XElement
        If s.Filename IsNot Nothing Then e.Add(New XElement(Tns + "Filename", s.Filename))
        If s.Message IsNot Nothing Then e.Add(New XElement(Tns + "Message", s.Message))
        If s.ErrorCode IsNot Nothing Then e.Add(New XElement(Tns + "ErrorCode", s.ErrorCode))
        e.Add(New XElement(Tns + "IsErrorExchange", If(s.IsError, "true", "false")))
        Return e
    End Function

    Private Function Arg(req As XElement, name As String) As String
        Return CStr(req.Element(Tns + name))
    End Function

    Private Function Fail(name As String, code As String, message As String) As State
        Return New State With {.Filename = name, .ErrorCode = code, .Message = message, .IsError = True}
    End Function

    ' One state for a single file, one per entry for a zip.
    Private Function Run(op As String, req As XElement) As List(Of State)
        Dim key = Arg(req, If(op.StartsWith("Exchange_Validate"), "client_id", "token"))
        If String.IsNullOrEmpty(key) Then
            Return New List(Of State) From {Fail(Arg(req, "filename"), "10", "Token o client id mancante: richiesta rifiutata")}
        End If
        Dim files As New List(Of KeyValuePair(Of String, Byte()))
        If op.Contains("Zip") Then
            Try
                Using zip As New ZipArchive(New MemoryStream(Convert.FromBase64String(If(Arg(req, "zip_bytes"), ""))))
                    For Each entry In zip.Entries.Where(Function(z) z.Name <> "")
                        Using s = entry.Open(), m As New MemoryStream()
                            s.CopyTo(m)
                            files.Add(New KeyValuePair(Of String, Byte())(entry.FullName, m.ToArray()))
                        End Using
                    Next
                End Using
            Catch ex As InvalidDataException
                Return New List(Of State) From {Fail(Nothing, "11", "Archivio zip non valido: " & ex.Message)}
            End Try
        Else
            files.Add(New KeyValuePair(Of String, Byte())(Arg(req, "filename"), Convert.FromBase64String(If(Arg(req, "input_bytes"), ""))))
        End If
        Return files.Select(Function(f) Work(op, req, f.Key, f.Value)).ToList()
    End Function

    Private Function Work(op As String, req As XElement, name As String, data As Byte()) As State
        Dim check As State
        Select Case op
            Case "Exchange_ValidateXML", "Exchange_ValidateZipXMLPack"
                Return CheckXml(name, data)
            Case "Exchange_ImportXMLToSend", "Exchange_ImportZipXMLPackToSend"
                check = If(Arg(req, "please_validate") = "true", CheckXml(name, data), New State())
                Return If(check.IsError, check, Keep("send", name, data))
            Case "Exchange_ImportPDFToConvert", "Exchange_ImportZipPDFToConvert"
                check = CheckPdf(name, data)
                Return If(check.IsError, check, Keep("convert", name, data))
            Case "Exchange_ImportPDFToCollector", "Exchange_ImportZipPDFToCollector"
                Dim collector = Path.GetFileName(If(Arg(req, "collector_key"), ""))
                If collector = "" Then Return Fail(name, "12", "Chiave del collettore mancante")
                check = CheckPdf(name, data)
                Return If(check.IsError, check, Keep(Path.Combine("collector", collector), name, data))
            Case Else ' Exchange_ImportZipOnlyToConserve: passive (received) or active documents
                Return Keep(Path.Combine("conserve", If(Arg(req, "is_pasv") = "true", "passive", "active")), name, data)
        End Select
    End Function

    ' Well-formed, root FatturaElettronica (any namespace) with a header and a body.
    Private Function CheckXml(name As String, data As Byte()) As State
        Dim root As XElement
        Try
            root = XDocument.Load(New MemoryStream(data)).Root
        Catch ex As XmlException
            Return Fail(name, "1", "XML non ben formato: " & ex.Message)
        End Try
        If root.Name.LocalName <> "FatturaElettronica" Then
            Return Fail(name, "2", "Elemento radice " & root.Name.LocalName & " invece di FatturaElettronica")
        End If
        For Each part In {"FatturaElettronicaHeader", "FatturaElettronicaBody"}
            If Not root.Elements().Any(Function(e) e.Name.LocalName = part) Then Return Fail(name, "3", "Elemento " & part & " mancante")
        Next
        Return New State With {.Filename = name, .Message = "XML valido"}
    End Function

    Private Function CheckPdf(name As String, data As Byte()) As State
        If data.Length >= 5 AndAlso Text.Encoding.ASCII.GetString(data, 0, 5) = "%PDF-" Then Return New State()
        Return Fail(name, "4", "Il file non è un PDF")
    End Function

    Private Function Keep(folder As String, name As String, data As Byte()) As State
        Dim file = Path.GetFileName(If(name, ""))
        If file = "" Then Return Fail(name, "5", "Nome del file mancante")
        Dim dir = Path.Combine(exchangeDir, folder)
        Directory.CreateDirectory(dir)
        IO.File.WriteAllBytes(Path.Combine(dir, file), data)
        Return New State With {.Filename = file, .Message = "Importato in " & folder}
    End Function
End Module
