Imports System.Data.SqlClient
Imports System.Text

' J3: BpEngine4.FE_XmlOnBuilt, the courtesy copy and the stored attachments of a built e-invoice.
Public Class OnBuiltTests
  ''' <summary>
  ''' Each test instance calls Configure; its m_Done guard means only the first call sets the
  ''' working directory and the connection settings.
  ''' </summary>
  Public Sub New()
    TestSetup.Configure()
  End Sub

  ''' <summary>
  ''' A minimal invoice: an empty header and a body holding only DatiGenerali. Every Allegati
  ''' element found later was therefore added by FE_XmlOnBuilt, and the closing body tag marks where
  ''' those elements must end.
  ''' </summary>
  Private Const BodyXml As String = "<FatturaElettronica><FatturaElettronicaHeader/><FatturaElettronicaBody><DatiGenerali/></FatturaElettronicaBody></FatturaElettronica>"

  ' A new document with the report and the attachments given (name, content).
  Private Shared Function NewDoc(rptID As String, ParamArray attachs As String()) As Integer
    Using c = Connect("BpData")
      Dim cmd As New SqlCommand("Insert Into [FepaDoc] (DocFileName, DocFileXML, RptID) Values (@n, @x, @r)", c)
      ' The five hex characters taken from a new GUID make each file name differ between tests and
      ' runs under the same prefix.
      cmd.Parameters.AddWithValue("@n", "IT01234567890_" & Guid.NewGuid().ToString("N").Substring(0, 5) & ".xml")
      cmd.Parameters.AddWithValue("@x", BodyXml)
      ' AddWithValue with Nothing would leave @r without a value, so a missing report ID is sent
      ' as DBNull, which stores NULL.
      cmd.Parameters.AddWithValue("@r", If(CObj(rptID), DBNull.Value))
      cmd.ExecuteNonQuery()
      ' Max(DocUniq) is taken as the new row's key. This holds only while nothing else inserts
      ' into FepaDoc between the two statements; TestSetup disables test parallelization.
      Dim doc As Integer = CInt(New SqlCommand("Select Max(DocUniq) From [FepaDoc]", c).ExecuteScalar())
      ' Step 2 walks the pairs. For example, ("scan.final.pdf", "%PDF-scan", "note", "plain text")
      ' gives i = 0 and i = 2, which makes two rows.
      For i As Integer = 0 To attachs.Length - 1 Step 2
        cmd = New SqlCommand("Insert Into [Attach] (DocUniq, FileName, AttachDes, ItemBytes) Values (@d, @n, @s, @b)", c)
        cmd.Parameters.AddWithValue("@d", doc)
        cmd.Parameters.AddWithValue("@n", attachs(i))
        cmd.Parameters.AddWithValue("@s", "Allegato " & attachs(i))
        ' Content is stored as UTF-8 bytes, the same encoding B64 uses, so the expected Content
        ' column can be built from the original text.
        cmd.Parameters.AddWithValue("@b", Encoding.UTF8.GetBytes(attachs(i + 1)))
        cmd.ExecuteNonQuery()
      Next
      Return doc
    End Using
  End Function

  ' The stored rows as "Nr|FileName|Description|Content".
  Private Shared Function Rows(doc As Integer) As List(Of String)
    Dim res As New List(Of String)
    Using c = Connect("BpData")
      ' Ordering by Nr puts the courtesy copy (Nr 0) first when it exists, followed by the
      ' attachments from Nr 1.
      Dim cmd As New SqlCommand("Select Nr, FileName, Description, Content From [FepaDocAth] Where DocUniq = @d Order By Nr", c)
      cmd.Parameters.AddWithValue("@d", doc)
      Using rd = cmd.ExecuteReader()
        Do While rd.Read()
          res.Add(rd(0).ToString() & "|" & rd(1).ToString() & "|" & rd(2).ToString() & "|" & rd(3).ToString())
        Loop
      End Using
    End Using
    Return res
  End Function

  Private Shared Function StoredXml(doc As Integer) As String
    Using c = Connect("BpData")
      Dim cmd As New SqlCommand("Select DocFileXML From [FepaDoc] Where DocUniq = @d", c)
      cmd.Parameters.AddWithValue("@d", doc)
      Return CStr(cmd.ExecuteScalar())
    End Using
  End Function

  ''' <summary>
  ''' B64 takes the Base64 of the UTF-8 bytes, matching how NewDoc stores content. For example, "b"
  ''' gives "Yg==".
  ''' </summary>
  Private Shared Function B64(s As String) As String
    Return Convert.ToBase64String(Encoding.UTF8.GetBytes(s))
  End Function

  <Fact>
  Public Sub ReportAndAttachments_StoredAndPutBeforeBodyEnd()
    ' The session is read while the courtesy copy is built, and the copy is expected to show it as
    ' "Sessione: 7".
    App.Session = 7
    Dim doc As Integer = NewDoc("FE_CORTESIA", "scan.final.pdf", "%PDF-scan", "note", "plain text")

    BpEngine4.FE_XmlOnBuilt(doc)

    Dim r = Rows(doc)
    ' Three rows are expected: the generated courtesy copy at Nr 0, then the two attachments in
    ' insertion order at Nr 1 and Nr 2.
    Assert.Equal(3, r.Count)
    Dim row0 = r(0).Split("|"c)
    Assert.Equal({"0", "CopiaCortesia", "Copia di cortesia"}, row0.Take(3).ToArray())
    ' Code page 28591 (ISO-8859-1) maps each byte to one character. This turns the binary PDF into
    ' a string that StartsWith and Contains can search without any decoding loss.
    Dim pdf As String = Encoding.GetEncoding(28591).GetString(Convert.FromBase64String(row0(3)))
    Assert.StartsWith("%PDF", pdf)
    ' The report's record source got (0), (Session) and [@1] from the script.
    Assert.Contains("Copia di cortesia della fattura elettronica", pdf)
    Assert.Contains("Documento: " & doc, pdf)
    Assert.Contains("Sessione: 7", pdf)
    Assert.Equal("1|scan.final.pdf|Allegato scan.final.pdf|" & B64("%PDF-scan"), r(1))
    Assert.Equal("2|note|Allegato note|" & B64("plain text"), r(2))

    Dim x As String = StoredXml(doc)
    ' The format is expected from the last extension: "scan.final.pdf" gives PDF and "note" gives
    ' an empty format. The courtesy copy is named after the report ID plus ".pdf", with
    ' NomeAttachment and FormatoAttachment on consecutive lines.
    Dim p0 = x.IndexOf("<NomeAttachment>FE_CORTESIA.pdf</NomeAttachment>" & vbNewLine & "<FormatoAttachment>PDF</FormatoAttachment>")
    Dim p1 = x.IndexOf("<NomeAttachment>scan.final.pdf</NomeAttachment>" & vbNewLine & "<FormatoAttachment>PDF</FormatoAttachment>")
    Dim p2 = x.IndexOf("<NomeAttachment>note</NomeAttachment>" & vbNewLine & "<FormatoAttachment></FormatoAttachment>")
    ' 0 < p0 also fails when a tag is missing, since IndexOf returns -1. The chain requires the
    ' courtesy copy first, then the attachments in Nr order, all before the body's closing tag.
    ' Passing x as the message shows the XML when the assertion fails.
    Assert.True(0 < p0 AndAlso p0 < p1 AndAlso p1 < p2 AndAlso p2 < x.IndexOf("</FatturaElettronicaBody>"), x)
    ' The Base64 written into the XML must equal the courtesy copy's stored Content.
    Assert.Contains("<Attachment>" & row0(3) & "</Attachment>", x)
    Dim d As New Xml.XmlDocument()
    d.LoadXml(x)
    ' LoadXml proves the rewritten XML is well formed. The XPath then counts only Allegati
    ' elements directly under the body.
    Assert.Equal(3, d.SelectNodes("/FatturaElettronica/FatturaElettronicaBody/Allegati").Count)
  End Sub

  <Fact>
  Public Sub AttachmentsOnly_AfterAnotherDocument_NoCourtesyCopyNorItsTags_TextsEscaped()
    ' A document with a report and an attachment is built first, so the next document is checked
    ' for any courtesy copy carried over from it.
    BpEngine4.FE_XmlOnBuilt(NewDoc("FE_CORTESIA", "c.txt", "c"))
    ' The file name holds & and <, which must be escaped for the stored XML to load.
    Dim doc As Integer = NewDoc(Nothing, "R&D <1>.xml", "<a/>")

    BpEngine4.FE_XmlOnBuilt(doc)

    ' No Nr 0 row is expected: without a report, only the attachment is stored, and it is still
    ' numbered from 1.
    Assert.Equal({"1|R&D <1>.xml|Allegato R&D <1>.xml|" & B64("<a/>")}, Rows(doc).ToArray())
    Dim d As New Xml.XmlDocument()
    ' LoadXml throws if & or < were written unescaped, and InnerText returns the unescaped text
    ' for comparison.
    d.LoadXml(StoredXml(doc))
    Dim tags = d.SelectNodes("/FatturaElettronica/FatturaElettronicaBody/Allegati")
    Assert.Equal(1, tags.Count)
    Assert.Equal({"R&D <1>.xml", "XML", "Allegato R&D <1>.xml"}, {tags(0)("NomeAttachment").InnerText, tags(0)("FormatoAttachment").InnerText, tags(0)("DescrizioneAttachment").InnerText})
  End Sub

  <Fact>
  Public Sub FailingRecordSource_AlertsAndStoresAttachmentsOnly()
    Using c = Connect("BpDataSystem")
      ' Deleting first keeps a single TEST_FAIL row across reruns. The record source names
      ' NoSuchTable, which is where the test expects building the report to fail.
      Dim cmd As New SqlCommand("Delete From [SystemReports] Where RptID = @i; Insert Into [SystemReports] (RptID, RptName, RptSource, RptScript) Values (@i, @n, @s, '')", c)
      cmd.Parameters.AddWithValue("@i", "TEST_FAIL")
      cmd.Parameters.AddWithValue("@n", "Broken")
      cmd.Parameters.AddWithValue("@s", "<Reports><Report Name=""Broken""><DataSource RecordSource=""Select X From [BpData].dbo.[NoSuchTable] Where DocUniq = (0)"" /></Report></Reports>")
      cmd.ExecuteNonQuery()
    End Using
    Dim doc As Integer = NewDoc("TEST_FAIL", "b.pdf", "b")

    BpEngine4.FE_XmlOnBuilt(doc)

    ' FE_XmlOnBuilt returns while the alert titled "Attenzione" is still open. The test finds it
    ' among the open forms by the error text in its first control and closes it.
    Dim alerts = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Text = "Attenzione" AndAlso f.Controls(0).Text.Contains("NoSuchTable")).ToList()
    Assert.NotEmpty(alerts)
    alerts.ForEach(Sub(f) f.Close())
    ' Only the courtesy copy is lost: the attachment is still stored at Nr 1.
    Assert.Equal({"1|b.pdf|Allegato b.pdf|" & B64("b")}, Rows(doc).ToArray())
    ' Splitting on "<Allegati>" yields one piece more than the number of occurrences, so one tag
    ' gives two pieces.
    Assert.Equal(1, StoredXml(doc).Split({"<Allegati>"}, StringSplitOptions.None).Length - 1)
  End Sub
End Class
