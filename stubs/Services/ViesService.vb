' Stands in for the EU's VIES checkVatService (SOAP 1.1, operations checkVat and checkVatApprox),
' which can't be reached here. Numbers are looked up in vies-registry.txt, shipped beside the
' program: an unknown number is not valid, malformed input gives the fault INVALID_INPUT and a
' member state that the file lists as unavailable gives MS_UNAVAILABLE.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

Public Module ViesService
    Private ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly Ns As XNamespace = "urn:ec.europa.eu:taxud:vies:services:checkVat:types"
    Private ReadOnly Traders As New Dictionary(Of String, String())
    Private Unavailable As String() = {}

    Public Sub Start(dataDir As String)
        For Each line In File.ReadAllLines(Path.Combine(AppContext.BaseDirectory, "vies-registry.txt"))
            If line.StartsWith("unavailable:") Then
                Unavailable = line.Substring(12).ToUpper().Split(","c).Select(Function(s) s.Trim()).ToArray()
            ElseIf line.Trim() <> "" AndAlso Not line.StartsWith("#") Then
                Dim f = line.Split("|"c)
                Traders(f(0) & f(1)) = f
            End If
        Next
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:8081/")
        listener.Start()
        Dim t As New Threading.Thread(Sub()
                                          Do
                                              Answer(listener.GetContext())
                                          Loop
                                      End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    ' One SOAP request: the reply element, or a fault whose faultstring is the error's message.
    Private Sub Answer(ctx As HttpListenerContext)
        Dim body As XElement, status = 200
        Try
            If ctx.Request.Url.AbsolutePath <> "/checkVatService" Then Throw New Exception("No service at " & ctx.Request.Url.AbsolutePath)
            body = Check(XDocument.Load(ctx.Request.InputStream).Root.Element(Soap + "Body").Elements().First())
        Catch ex As Exception
            status = 500
            body = New XElement(Soap + "Fault", New XElement("faultcode", "soap:Server"), New XElement("faultstring", ex.Message))
        End Try
        Dim envelope As New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Soap), New XElement(Soap + "Body", body))
        Dim bytes = Encoding.UTF8.GetBytes(envelope.ToString(SaveOptions.DisableFormatting))
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = "text/xml; charset=utf-8"
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    ' checkVat answers countryCode, vatNumber, requestDate, valid, name, address; checkVatApprox
    ' the same with traderName and traderAddress, and a new requestIdentifier each call.
    Private Function Check(op As XElement) As XElement
        Dim approx = op.Name = Ns + "checkVatApprox"
        If Not approx AndAlso op.Name <> Ns + "checkVat" Then Throw New Exception("Unknown operation " & op.Name.ToString())
        Dim country = If(op.Element(Ns + "countryCode")?.Value, "").Trim().ToUpper()
        Dim number = If(op.Element(Ns + "vatNumber")?.Value, "").Trim()
        If Not Regex.IsMatch(country, "^[A-Z]{2}$") OrElse Not Regex.IsMatch(number, "^[0-9A-Za-z+*.]+$") Then Throw New Exception("INVALID_INPUT")
        If Unavailable.Contains(country) Then Throw New Exception("MS_UNAVAILABLE")

        Dim trader As String() = Nothing
        Dim valid = Traders.TryGetValue(country & number, trader)
        Dim reply As New XElement(Ns + (op.Name.LocalName & "Response"),
            New XElement(Ns + "countryCode", country), New XElement(Ns + "vatNumber", number),
            New XElement(Ns + "requestDate", Date.Today.ToString("yyyy-MM-dd")), New XElement(Ns + "valid", If(valid, "true", "false")))
        If valid Then
            reply.Add(New XElement(Ns + If(approx, "traderName", "name"), trader(2)),
                      New XElement(Ns + If(approx, "traderAddress", "address"), String.Join(vbLf, trader.Skip(3))))
        End If
        If approx Then reply.Add(New XElement(Ns + "requestIdentifier", "WAPI" & Guid.NewGuid().ToString("N").Substring(0, 12).ToUpper()))
        Return reply
    End Function
End Module
