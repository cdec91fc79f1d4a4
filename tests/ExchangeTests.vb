Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports System.ServiceModel
Imports System.Text
Imports DORVADEX.GARRITIX_Exchange

' E-invoice validation (J1 FE_XmlValidate, J2 FE_XmlValidateContent) and the exchange proxy's calls
' (J5, blocking forms) against the exchange stand-in at https://localhost:8443/ExchangeService.svc,
' which keeps imported files in .run/exchange/<folder>/. Bit 95 is set here and dropped after.
<Collection("AppBits")>
Public Class ExchangeTests
  Implements IDisposable

  Private Const Good As String = "<?xml version=""1.0"" encoding=""UTF-8""?><p:FatturaElettronica versione=""FPR12"" xmlns:p=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2""><FatturaElettronicaHeader/><FatturaElettronicaBody/></p:FatturaElettronica>"
  Private Const Headless As String = "<FatturaElettronica><FatturaElettronicaBody/></FatturaElettronica>"
  ''' <summary>
  ''' The settings key holding the service address; ExchangeUrl reads and writes it so a test can
  ''' point the client elsewhere.
  ''' </summary>
  Private Const UrlSetting As String = "WnEngine4_GARRITIX_Exchange_ExchangeService"
  ''' <summary>
  ''' A new instance per test gives each test its own suffix, so file names and the Kept checks
  ''' don't collide with other tests or earlier runs.
  ''' </summary>
  Private ReadOnly Unique As String = Guid.NewGuid().ToString("N").Substring(0, 8)

  ''' <summary>
  ''' The AppBits collection keeps these tests from running in parallel with others that change the
  ''' same bits.
  ''' </summary>
  Public Sub New()
    TestSetup.Configure()
    ' 94 zeros, a 1 and two zeros make 97 characters, the same length the other test classes use.
    App.AppBits = New String("0"c, 94) & "1" & "00"
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    App.AppBits = Nothing ' read again from the stored configuration when next asked for
  End Sub

  Private Shared Property ExchangeUrl As String
    Get
      ' Read at call time, so Client() picks up an address the theory has just swapped in.
      Return TestSetup.Settings(UrlSetting)
    End Get
    Set(value As String)
      TestSetup.Settings(UrlSetting) = value
    End Set
  End Property

  Private Function NewDoc(xml As String) As Integer
    Using c = Connect("BpData")
      Dim cmd As New SqlCommand("Insert Into [FepaDoc] (DocFileName, DocFileXML) Values (@n, @x)", c)
      cmd.Parameters.AddWithValue("@n", "IT01234567890_" & Unique & ".xml")
      cmd.Parameters.AddWithValue("@x", xml)
      cmd.ExecuteNonQuery()
      ' The newest DocUniq is taken as the id of the row just inserted.
      Return CInt(New SqlCommand("Select Max(DocUniq) From [FepaDoc]", c).ExecuteScalar())
    End Using
  End Function

  ' The stored outcome as "ValidSession|ValidResult".
  Private Shared Function Outcome(doc As Integer) As String
    Using c = Connect("BpData")
      Dim cmd As New SqlCommand("Select ValidSession, ValidResult From [FepaDoc] Where DocUniq = @d", c)
      cmd.Parameters.AddWithValue("@d", doc)
      Using rd = cmd.ExecuteReader()
        rd.Read()
        ' DBNull.ToString gives "", so an accepted document reads as "3|" with nothing after the
        ' bar.
        Return rd(0).ToString() & "|" & rd(1).ToString()
      End Using
    End Using
  End Function

  Private Shared Function Client() As ExchangeServiceClient
    Dim b As New BasicHttpBinding()
    ' Transport security requires https, which is why the http address in the theory fails to
    ' open.
    b.Security.Mode = BasicHttpSecurityMode.Transport
    Return New ExchangeServiceClient(b, New EndpointAddress(ExchangeUrl))
  End Function

  ' A zip of (name, content) pairs.
  Private Shared Function Zip(ParamArray files As String()) As Byte()
    Using m As New MemoryStream()
      ' leaveOpen True keeps the MemoryStream usable after the archive is disposed; disposing it
      ' first writes the zip's central directory, without which ToArray would return an incomplete
      ' zip.
      Using z As New ZipArchive(m, ZipArchiveMode.Create, True)
        ' Arguments come in name/content pairs, so an odd count would fail on files(i + 1).
        For i As Integer = 0 To files.Length - 1 Step 2
          Using s = z.CreateEntry(files(i)).Open()
            Dim b = Encoding.UTF8.GetBytes(files(i + 1))
            s.Write(b, 0, b.Length)
          End Using
        Next
      End Using
      Return m.ToArray()
    End Using
  End Function

  ' Whether the stand-in kept the file in .run/exchange/<folder>/ (TestSetup makes the repository root current).
  Private Shared Function Kept(folder As String, name As String) As Boolean
    Return File.Exists(Path.Combine(".run", "exchange", folder, name))
  End Function

  Private Shared Function States(list As ExchangeState()) As String()
    ' An empty ErrorCode leaves nothing between the bars, so an accepted file reads as
    ' "a.xml||False".
    Return list.Select(Function(s) s.Filename & "|" & s.ErrorCode & "|" & s.IsErrorExchange).ToArray()
  End Function

  <Fact>
  Public Sub Validate_GoodAndBad_OneRejectedWithItsReasonStored()
    Dim ok As Integer = NewDoc(Good), bad As Integer = NewDoc(Headless)
    Assert.Equal(1, BpEngine4.FE_XmlValidate(3, ok & ";" & bad, False, False))
    Assert.Equal("3|", Outcome(ok))
    Assert.Equal("3|Elemento FatturaElettronicaHeader mancante", Outcome(bad))
  End Sub

  <Fact>
  Public Sub Validate_AllGood_ZeroAndEmptyTextStored()
    Dim a As Integer = NewDoc(Good), b As Integer = NewDoc(Good)
    Assert.Equal(0, BpEngine4.FE_XmlValidate(4, a & ";" & b, False, False))
    Assert.Equal({"4|", "4|"}, {Outcome(a), Outcome(b)})
  End Sub

  ' Unreachable, and an http address that the client, set for transport security, fails to open.
  <Theory>
  <InlineData("https://localhost:1/ExchangeService.svc")>
  <InlineData("http://localhost:8443/ExchangeService.svc")>
  Public Sub Validate_ServiceUnreachableOrNotOpened_MinusOneStored(address As String)
    Dim doc As Integer = NewDoc(Good)
    Dim file As String = Path.Combine(Path.GetTempPath(), "ok_" & Unique & ".xml")
    IO.File.WriteAllText(file, Good)
    Dim url As String = ExchangeUrl
    ExchangeUrl = address
    Try
      Assert.Equal(-1, BpEngine4.FE_XmlValidate(5, doc.ToString(), False, False))
      ' Content validation also fails, and only a non-empty message is required, not its wording.
      Assert.NotEqual("", BpEngine4.FE_XmlValidateContent(file))
    Finally
      ' The real address is restored even if an assertion fails, since the setting is shared with
      ' later tests.
      ExchangeUrl = url
    End Try
    Assert.Equal("5|-1", Outcome(doc))
  End Sub

  <Fact>
  Public Sub ValidateContent_GoodFileEmpty_BadFileReason()
    Dim ok As String = Path.Combine(Path.GetTempPath(), "ok_" & Unique & ".xml")
    Dim bad As String = Path.Combine(Path.GetTempPath(), "bad_" & Unique & ".xml")
    File.WriteAllText(ok, Good)
    ' The root element is never closed, so parsing fails before any content check.
    File.WriteAllText(bad, "<FatturaElettronica><FatturaElettronicaHeader/>")
    Assert.Equal("", BpEngine4.FE_XmlValidateContent(ok))
    Assert.StartsWith("XML non ben formato: ", BpEngine4.FE_XmlValidateContent(bad))
  End Sub

  <Fact>
  Public Sub ValidateXML_EmptyClientIdRefused()
    Using c = Client()
      Dim s = c.Exchange_ValidateXML("", Encoding.UTF8.GetBytes(Good), "a.xml")
      ' The empty client id gives error code 10, flagged as an exchange error.
      Assert.Equal({"a.xml|10|True"}, States({s}))
    End Using
  End Sub

  <Fact>
  Public Sub ValidateZipXMLPack_OneStatePerEntry()
    Using c = Client()
      Dim s = c.Exchange_ValidateZipXMLPack("client", Zip("a.xml", Good, "dir/b.xml", "<Fattura/>"))
      ' Entry names keep their folder path; the entry with the wrong root fails with code 2.
      Assert.Equal({"a.xml||False", "dir/b.xml|2|True"}, States(s))
      Assert.Equal("Elemento radice Fattura invece di FatturaElettronica", s(1).Message)
    End Using
  End Sub

  <Fact>
  Public Sub ImportXMLToSend_KeptOrRefusedByValidation()
    Using c = Client()
      Assert.False(c.Exchange_ImportXMLToSend("token", Encoding.UTF8.GetBytes(Good), "ok" & Unique & ".xml", True).IsErrorExchange)
      Assert.True(c.Exchange_ImportXMLToSend("token", Encoding.UTF8.GetBytes(Headless), "no" & Unique & ".xml", True).IsErrorExchange)
    End Using
    Assert.True(Kept("send", "ok" & Unique & ".xml"))
    ' The headless file was refused by validation, so it never reached the send folder.
    Assert.False(Kept("send", "no" & Unique & ".xml"))
  End Sub

  <Fact>
  Public Sub ImportZipXMLPackToSend_UnvalidatedEntriesKept()
    Using c = Client()
      Dim s = c.Exchange_ImportZipXMLPackToSend("token", Zip("a" & Unique & ".xml", Good, "b" & Unique & ".xml", "<x/>"), False)
      ' With False as the last argument neither entry is checked, so even "<x/>" is accepted and
      ' stored.
      Assert.Equal({"a" & Unique & ".xml||False", "b" & Unique & ".xml||False"}, States(s))
    End Using
    Assert.True(Kept("send", "b" & Unique & ".xml"))
  End Sub

  <Fact>
  Public Sub ImportPDFToConvert_NotAPdfRefused()
    Using c = Client()
      Dim s = c.Exchange_ImportPDFToConvert("token", Encoding.ASCII.GetBytes("PK not a pdf"), "x" & Unique & ".pdf", False)
      ' Bytes starting "PK" are refused with code 4 and not stored.
      Assert.Equal({"x" & Unique & ".pdf|4|True"}, States({s}))
    End Using
    Assert.False(Kept("convert", "x" & Unique & ".pdf"))
  End Sub

  <Fact>
  Public Sub ImportZipPDFToConvert_PdfEntriesKept()
    Using c = Client()
      Dim s = c.Exchange_ImportZipPDFToConvert("token", Zip("p" & Unique & ".pdf", "%PDF-1.4", "q.txt", "text"), False)
      ' Entries are judged one by one: the "%PDF-" entry is kept while the text file gets code 4.
      Assert.Equal({"p" & Unique & ".pdf||False", "q.txt|4|True"}, States(s))
    End Using
    Assert.True(Kept("convert", "p" & Unique & ".pdf"))
  End Sub

  <Fact>
  Public Sub ImportPDFToCollector_KeptUnderItsKey()
    Using c = Client()
      Assert.False(c.Exchange_ImportPDFToCollector("token", Encoding.ASCII.GetBytes("%PDF-1.7"), "c" & Unique & ".pdf", "acquisti").IsErrorExchange)
    End Using
    ' The collector key "acquisti" becomes a subfolder under collector.
    Assert.True(Kept("collector/acquisti", "c" & Unique & ".pdf"))
  End Sub

  <Fact>
  Public Sub ImportZipPDFToCollector_EmptyTokenRefused()
    Using c = Client()
      ' With an empty token the pack is refused as a whole: one state, no file name, code 10.
      Assert.Equal({"|10|True"}, States(c.Exchange_ImportZipPDFToCollector("", Zip("d.pdf", "%PDF-1.4"), "acquisti")))
    End Using
  End Sub

  <Fact>
  Public Sub ImportZipOnlyToConserve_PassiveKept()
    Using c = Client()
      Dim s = c.Exchange_ImportZipOnlyToConserve("token", Zip("e" & Unique & ".xml", Good), True)
      Assert.Equal({"e" & Unique & ".xml||False"}, States(s))
    End Using
    ' The conserved entry lands in conserve/passive.
    Assert.True(Kept("conserve/passive", "e" & Unique & ".xml"))
  End Sub
End Class
