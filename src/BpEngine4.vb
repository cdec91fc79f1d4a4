' Sends invoice XML documents to a remote exchange service for validation and, after an invoice
' XML is built, adds a PDF courtesy copy and stored attachments to it. FE_XmlValidate and
' FE_XmlValidateContent each set up a BasicHttpBinding from environment timeouts, open a service
' client, call Exchange_ValidateXML and release the client through FE_ExchangeClient_close.
' FE_XmlOnBuilt drives the enrichment by loading the document's report ID and attachment IDs into
' shared fields. FE_ReportBuild renders the report to PDF and FE_AttachsBuild reads stored files,
' and both save each attachment and append an Allegati block to m_FeAttachmentTags.
' FE_AttachmentTag_filexml_replace then writes those blocks into the saved XML, so it must run
' last.
Imports System.Data.SqlClient
Imports System.IO
Imports System.ServiceModel
Imports System.Text

Imports C1.C1Preview.Export
Imports C1.C1Report
Imports System.Xml

Public Class BpEngine4
#Region " GARRITIX FE Class - Members "
  ''' <summary>
  ''' Declared WithEvents so m_FeReport_InitializeParametersDialog receives its parameter requests;
  ''' it is created in FE_ReportBuild, then disposed and cleared there after the export.
  ''' </summary>
  Private Shared WithEvents m_FeReport As C1Report = Nothing
  ''' <summary>
  ''' Holds the document being enriched; FE_XmlOnBuilt sets it and every build step reads it, so
  ''' each call overwrites the previous document's state.
  ''' </summary>
  Private Shared m_FeDocUniq As Integer = 0
  Private Shared m_FeRptID As String = ""
  Private Shared m_FeRptName As String = ""
  ''' <summary>
  ''' Pipe-separated values where slot 0 is the document number and later slots come from the report
  ''' script; FE_RptQueryQuotedReplace and the parameters handler read them by index.
  ''' </summary>
  Private Shared m_FeRptParams As String = ""
  Private Shared m_FeRptHasBrackedParameters As Boolean = False
  ''' <summary>
  ''' Comma-separated attachment IDs that FE_AttachsBuild inserts verbatim into an IN clause.
  ''' </summary>
  Private Shared m_FeAttachIDs As String = ""
  ''' <summary>
  ''' Collects the Allegati blocks from the report and attachment steps; it is reset at the start of
  ''' FE_XmlOnBuilt.
  ''' </summary>
  Private Shared m_FeAttachmentTags As String = ""
#End Region '/ GARRITIX FE Class - Members

#Region " GARRITIX FE Class - Methods - Verifica e validazione"
  ''' <summary>
  ''' Returns 0 when the AppFepaValidate setting disables validation or when all documents pass. It
  ''' returns -2 without an Internet connection, -3 when the service bit is off, -1 when reading or
  ''' the service call throws, and otherwise the number of rejected documents. Each negative outcome
  ''' is recorded through uspFepaXML_validated with the code as text; the disabled case records
  ''' nothing.
  ''' </summary>
  Public Shared Function FE_XmlValidate(ByVal piSession As Integer, ByVal psDocsList As String, ByVal pbFeedback As Boolean, ByVal pbNotify As Boolean) As Integer
    'Ritorna 0 se tutto procede senza errori, <0 se ci sono errori, >0 se ci sono errori nel batch dei file da validare
    Dim iCount As Integer = 0
    Dim iErrCount As Integer = 0
    Dim sError As String = ""
    Dim dt As DataTable = Nothing
    Dim bRes As Boolean

    'Verifica autorizzazioni e prerequisiti
    bRes = CBool(DbRead(Nothing, "dbo.[uspEnvironRead]", "", AppConvertAsEnum.AppConvert_Auto, New Object() {"AppFepaValidate"}))
    If bRes Then
      bRes = IsInternetConnected()
      If Not bRes Then
        iErrCount = -2
        DbExecute(Nothing, "dbo.[uspFepaXML_validated]", New Object() {piSession, psDocsList, "-2", pbNotify})
      End If
    End If
    If bRes Then
      ' Character 95 of App.AppBits enables the electronic invoice services; any other value stops
      ' here with code -3.
      bRes = Mid(App.AppBits, 95, 1) = "1"
      If Not bRes Then
        iErrCount = -3
        DbExecute(Nothing, "dbo.[uspFepaXML_validated]", New Object() {piSession, psDocsList, "-3", pbNotify})
      End If
    End If

    If bRes Then
      Dim bFepaTestMode As Boolean = False
      Dim iFepaOpenTimeout As Integer = CInt(DbRead(Nothing, "dbo.[uspEnvironRead]", "", AppConvertAsEnum.AppConvert_Int, New Object() {"AppFepaOpenTimeout"}))
      Dim iFepaCloseTimeout As Integer = CInt(DbRead(Nothing, "dbo.[uspEnvironRead]", "", AppConvertAsEnum.AppConvert_Int, New Object() {"AppFepaCloseTimeout"}))
      Dim iFepaSendTimeout As Integer = CInt(DbRead(Nothing, "dbo.[uspEnvironRead]", "", AppConvertAsEnum.AppConvert_Int, New Object() {"AppFepaSendTimeout"}))
      Dim iFepaReceiveTimeout As Integer = CInt(DbRead(Nothing, "dbo.[uspEnvironRead]", "", AppConvertAsEnum.AppConvert_Int, New Object() {"AppFepaReceiveTimeout"}))
      Dim sNomeFile As String = ""
      Dim sXml As String = ""
      Dim iIdDocumento As Integer = 0
      Dim sApiKey As String = ""
      Dim oBasicHttpBinding As BasicHttpBinding = Nothing
      Dim oEndpointAddress As EndpointAddress = Nothing
      Dim oExchangeState As GARRITIX_Exchange.ExchangeState = Nothing
      Dim oExchangeServiceClient As GARRITIX_Exchange.ExchangeServiceClient = Nothing
      Dim byteXml() As Byte = Nothing
      Dim oReader As SqlDataReader = Nothing

      If bFepaTestMode Then
        ' Url del servizio di esempio utilizzabile solo per prove
        oEndpointAddress = New System.ServiceModel.EndpointAddress("https://fatturazione-demo.youdox.it/api/ExchangeService.svc")
        ' Api key per prove
        sApiKey = "YOUR_TEST_API_KEY"
      Else
        ' Url del servizio per ambiente di produzione
        oEndpointAddress = New System.ServiceModel.EndpointAddress(My.Settings.WnEngine4_GARRITIX_Exchange_ExchangeService)
        ' Api key per produzione
        sApiKey = "YOUR_PRODUCTION_API_KEY"
      End If

      ' Assicurato valori di timeout non inferiori a 1 minuto
      iFepaOpenTimeout = IIf(iFepaOpenTimeout < 1, 5, iFepaOpenTimeout)
      iFepaCloseTimeout = IIf(iFepaCloseTimeout < 1, 5, iFepaCloseTimeout)
      iFepaSendTimeout = IIf(iFepaSendTimeout < 1, 10, iFepaSendTimeout)
      iFepaReceiveTimeout = IIf(iFepaReceiveTimeout < 1, 10, iFepaReceiveTimeout)

      ' Imposto nuovo binding
      oBasicHttpBinding = New BasicHttpBinding()
      oBasicHttpBinding.Name = "FepaService"
      ' The values are in minutes. A setting of 0 or less has already become 5 for open and close
      ' and 10 for send and receive, so AppFepaSendTimeout 0 gives a 10-minute SendTimeout, while
      ' 3 stays 3 minutes.
      oBasicHttpBinding.OpenTimeout = System.TimeSpan.FromMinutes(iFepaOpenTimeout)
      oBasicHttpBinding.CloseTimeout = System.TimeSpan.FromMinutes(iFepaCloseTimeout)
      oBasicHttpBinding.SendTimeout = System.TimeSpan.FromMinutes(iFepaSendTimeout)
      oBasicHttpBinding.ReceiveTimeout = System.TimeSpan.FromMinutes(iFepaReceiveTimeout)
      ' Raised to the maximum so large XML payloads and responses are not refused by the binding's
      ' default 64 KB limit; in buffered mode MaxBufferSize must equal MaxReceivedMessageSize.
      oBasicHttpBinding.MaxBufferSize = Int32.MaxValue
      oBasicHttpBinding.MaxBufferPoolSize = Int32.MaxValue
      oBasicHttpBinding.MaxReceivedMessageSize = Int32.MaxValue
      ' Transport security makes the channel require an https endpoint address.
      oBasicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport

      'Preparazione tabella dei file errati
      dt = New DataTable
      ' Holds one row per rejected document; DocUniq is stored as text and RowID numbers rows
      ' automatically, which keeps them in arrival order for the error string built below.
      With dt.Columns
        .Add("DocUniq", GetType(String))
        .Add("Message", GetType(String))
        With .Add("RowID", GetType(Integer))
          .AutoIncrement = True
        End With
      End With

      Try

        ' The client is opened once and reused for every document in the batch; Finally closes or
        ' aborts it.
        oExchangeServiceClient = New GARRITIX_Exchange.ExchangeServiceClient(oBasicHttpBinding, oEndpointAddress)
        oExchangeServiceClient.Open()

        ' Elabora la lista dei file XML
        If DbReaderOpen(oReader, "dbo.[uspFepaXML_validate]", True, New Object() {psDocsList}) Then
          ' uspFepaXML_validate returns the documents named in psDocsList, and iCount counts every
          ' row read, whether rejected or not.
          While oReader.Read
            iCount += 1
            With oReader
              ' Acquisizione variabili di elaborazione
              iIdDocumento = CvInt(.Item("DocUniq"))
              sNomeFile = CvStr(.Item("DocFileName"), False)
              sXml = CvStr(.Item("DocFileXML"), False)

              ' Trasformazione in array di Byte
              byteXml = System.Text.Encoding.UTF8.GetBytes(sXml)

              If pbFeedback Then ShowMessageWAIT_box("Verifica " & sNomeFile)
              ' The XML text is sent as UTF-8 bytes together with its file name. A rejection from
              ' the service is recorded in dt and the loop moves on, while a thrown exception ends
              ' the whole batch through Catch.
              oExchangeState = oExchangeServiceClient.Exchange_ValidateXML(sApiKey, byteXml, sNomeFile)
              If oExchangeState.IsErrorExchange Then
                iErrCount += 1
                sError = oExchangeState.Message
                Dim oNewRow As DataRow = dt.NewRow
                With oNewRow
                  .Item("DocUniq") = iIdDocumento.ToString
                  .Item("Message") = sError
                  dt.Rows.Add(oNewRow)
                End With
              End If
            End With
          End While
        End If

      Catch ex As System.Exception
        ' Any exception, including a failure to open the client, discards the partial results:
        ' both counts become -1 below and the batch is recorded with code -1.
        bRes = False
        sError = ex.Message
      Finally
        If pbFeedback Then ShowMessageWAIT_box()
        DbReaderClose(oReader)
        If oExchangeServiceClient IsNot Nothing Then
          FE_ExchangeClient_close(oExchangeServiceClient)
          oExchangeServiceClient = Nothing
        End If
      End Try

      'Feedback sulla base dati
      If Not bRes Then
        iCount = -1
        iErrCount = -1
        DbExecute(Nothing, "dbo.[uspFepaXML_validated]", New Object() {piSession, psDocsList, "-1", pbNotify})
      End If
    End If

    '... file in errore
    If bRes Then
      ' Results are written only when at least one document was read; an empty batch returns 0
      ' without calling uspFepaXML_validated.
      If iCount > 0 Then
        Dim sErrors As String = ""
        If iErrCount > 0 Then
          ' Errors are flattened into one string: each row is prefixed by Chr(6), the document
          ' number and message are joined by Chr(5), and Mid(…, 2) drops the leading row
          ' separator. For documents 12 and 15 this gives 12, Chr(5), msgA, Chr(6), 15, Chr(5),
          ' msgB.
          Dim sColumnSeparator As String = Chr(5)
          Dim sRowSeparator As String = Chr(6)
          Dim sb As New Text.StringBuilder
          For Each oRow As DataRow In dt.Rows
            sb.Append(sRowSeparator)
            With oRow
              sb.Append(.Item("DocUniq"))
              sb.Append(sColumnSeparator)
              sb.Append(.Item("Message"))
            End With
          Next
          sErrors = sb.ToString
          sErrors = Mid(sErrors, 2)
          sb.Clear()
        End If
        ' With no rejections an empty error string is passed for the batch.
        DbExecute(Nothing, "dbo.[uspFepaXML_validated]", New Object() {piSession, psDocsList, sErrors, pbNotify})
      End If
    End If

    If dt IsNot Nothing Then
      dt.Clear()
      dt.Dispose()
    End If
    Return iErrCount
  End Function

  ''' <summary>
  ''' Validates a single XML file on disk and returns an empty string when it passes. Otherwise it
  ''' returns the service's rejection message, an exception message, or a fixed message when there
  ''' is no connection or the service bit at position 95 of App.AppBits is off.
  ''' </summary>
  Public Shared Function FE_XmlValidateContent(ByVal psFile As String) As String
    Dim bRes As Boolean = IsInternetConnected()
    Dim sRes As String = ""

    If bRes Then
      bRes = Mid(App.AppBits, 95, 1) = "1"
      If Not bRes Then
        sRes = "I servizi telematici per le fatture elettroniche non sono attivi."
      End If
    Else
      sRes = "Connessione Internet assente."
    End If

    If bRes Then
      Dim bFepaTestMode As Boolean = False
      Dim iFepaOpenTimeout As Integer = CInt(DbRead(Nothing, "dbo.[uspEnvironRead]", "", AppConvertAsEnum.AppConvert_Int, New Object() {"AppFepaOpenTimeout"}))
      Dim iFepaCloseTimeout As Integer = CInt(DbRead(Nothing, "dbo.[uspEnvironRead]", "", AppConvertAsEnum.AppConvert_Int, New Object() {"AppFepaCloseTimeout"}))
      Dim iFepaSendTimeout As Integer = CInt(DbRead(Nothing, "dbo.[uspEnvironRead]", "", AppConvertAsEnum.AppConvert_Int, New Object() {"AppFepaSendTimeout"}))
      Dim iFepaReceiveTimeout As Integer = CInt(DbRead(Nothing, "dbo.[uspEnvironRead]", "", AppConvertAsEnum.AppConvert_Int, New Object() {"AppFepaReceiveTimeout"}))
      Dim sApiKey As String = ""
      Dim oBasicHttpBinding As BasicHttpBinding = Nothing
      Dim oEndpointAddress As EndpointAddress = Nothing
      Dim oExchangeState As GARRITIX_Exchange.ExchangeState = Nothing
      Dim oExchangeServiceClient As GARRITIX_Exchange.ExchangeServiceClient = Nothing
      Dim oFileContent As Byte() = Nothing
      Dim sFileName As String = ""

      If bFepaTestMode Then
        ' Url del servizio di esempio utilizzabile solo per prove
        oEndpointAddress = New System.ServiceModel.EndpointAddress("https://fatturazione-demo.youdox.it/api/ExchangeService.svc")
        ' Api key per prove
        sApiKey = "YOUR_TEST_API_KEY"
      Else
        ' Url del servizio per ambiente di produzione
        oEndpointAddress = New System.ServiceModel.EndpointAddress(My.Settings.WnEngine4_GARRITIX_Exchange_ExchangeService)
        ' Api key per produzione
        sApiKey = "YOUR_PRODUCTION_API_KEY"
      End If

      ' Assicurato valori di timeout non inferiori a 1 minuto
      iFepaOpenTimeout = IIf(iFepaOpenTimeout < 1, 5, iFepaOpenTimeout)
      iFepaCloseTimeout = IIf(iFepaCloseTimeout < 1, 5, iFepaCloseTimeout)
      iFepaSendTimeout = IIf(iFepaSendTimeout < 1, 10, iFepaSendTimeout)
      iFepaReceiveTimeout = IIf(iFepaReceiveTimeout < 1, 10, iFepaReceiveTimeout)

      ' Imposto nuovo binding
      oBasicHttpBinding = New BasicHttpBinding()
      oBasicHttpBinding.Name = "FepaService"
      oBasicHttpBinding.OpenTimeout = System.TimeSpan.FromMinutes(iFepaOpenTimeout)
      oBasicHttpBinding.CloseTimeout = System.TimeSpan.FromMinutes(iFepaCloseTimeout)
      oBasicHttpBinding.SendTimeout = System.TimeSpan.FromMinutes(iFepaSendTimeout)
      oBasicHttpBinding.ReceiveTimeout = System.TimeSpan.FromMinutes(iFepaReceiveTimeout)
      oBasicHttpBinding.MaxBufferSize = Int32.MaxValue
      oBasicHttpBinding.MaxBufferPoolSize = Int32.MaxValue
      oBasicHttpBinding.MaxReceivedMessageSize = Int32.MaxValue
      oBasicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport

      Try

        oExchangeServiceClient = New GARRITIX_Exchange.ExchangeServiceClient(oBasicHttpBinding, oEndpointAddress)
        oExchangeServiceClient.Open()

        ' Acquisizione contenuto del file
        oFileContent = FileReadBytes(psFile)
        sFileName = FileNameToken(psFile, AppFileNameTokenEnum.AppFileNameToken_FileName)

        ' The file bytes are sent as read, with no re-encoding, and only the file name part of
        ' psFile is passed as the name.
        oExchangeState = oExchangeServiceClient.Exchange_ValidateXML(sApiKey, oFileContent, sFileName)
        If oExchangeState.IsErrorExchange Then
          sRes = oExchangeState.Message
        End If

      Catch ex As System.Exception
        bRes = False
        sRes = ex.Message
      Finally
        If oExchangeServiceClient IsNot Nothing Then
          FE_ExchangeClient_close(oExchangeServiceClient)
          oExchangeServiceClient = Nothing
        End If
      End Try
    End If

    Return sRes
  End Function

  ''' <summary>
  ''' A client that failed to open (Created on Mono, Faulted on .NET) or faulted in the call throws
  ''' on Close, so only an open one is closed and a faulted one is aborted.
  ''' </summary>
  Private Shared Sub FE_ExchangeClient_close(ByVal poClient As GARRITIX_Exchange.ExchangeServiceClient)
    If poClient.State = CommunicationState.Opened Then
      poClient.Close()
    ElseIf poClient.State = CommunicationState.Faulted Then
      poClient.Abort()
    End If
  End Sub
#End Region

#Region " GARRITIX FE Class - Methods - Creazione XML "
  ''' <summary>
  ''' Reads a built document's report and attachment settings, then runs the steps in a fixed order:
  ''' FE_ReportBuild and FE_AttachsBuild both append to m_FeAttachmentTags before
  ''' FE_AttachmentTag_filexml_replace writes the blocks into the XML.
  ''' </summary>
  Public Shared Sub FE_XmlOnBuilt(ByVal piDocUniq As Integer)
    Dim oReader As SqlDataReader = Nothing

    m_FeDocUniq = piDocUniq
    ' Resetting these keeps blocks from a previous document out of this one; m_FeRptParams is
    ' rebuilt in FE_ReportBuild.
    m_FeRptID = "" : m_FeRptName = "" : m_FeAttachIDs = "" : m_FeAttachmentTags = ""
    If DbReaderOpen(oReader, "dbo.[uspFepaDoc_xml_OnBuilt]", False, New Object() {1, m_FeDocUniq}) Then
      With oReader
        ' When the procedure returns several rows, the last row's values are the ones kept.
        Do While oReader.Read
          m_FeRptID = CvStr(.Item("RptID"), False)
          m_FeRptName = CvStr(.Item("RptName"), False)
          m_FeAttachIDs = CvStr(.Item("AttachIDs"), False)
        Loop
      End With
    End If
    DbReaderClose(oReader)

    ' An empty report ID skips the courtesy copy and an empty ID list skips stored attachments;
    ' when both are empty the XML is left unchanged.
    If Not String.IsNullOrEmpty(m_FeRptID) Then
      ShowMessageWAIT_popup("Generazione copia di cortesia per fattura elettronica ...")
      FE_ReportBuild()
    End If

    If Not String.IsNullOrEmpty(m_FeAttachIDs) Then
      ShowMessageWAIT_popup("Acquisizione allegati da documento per fattura elettronica ...")
      FE_AttachsBuild()
    End If

    If Not String.IsNullOrEmpty(m_FeAttachmentTags) Then FE_AttachmentTag_filexml_replace()

    ShowMessageWAIT_popup("")
  End Sub

  ''' <summary>
  ''' Copies each stored attachment listed in m_FeAttachIDs to the document, numbering them 1, 2 and
  ''' so on in read order after the courtesy copy saved as number 0. The return value reflects only
  ''' the last insert, and is True when no row matches.
  ''' </summary>
  Private Shared Function FE_AttachsBuild() As Boolean
    Dim bRes As Boolean = True
    Dim iNr As Integer = 0
    Dim sNomeAttachment As String = ""
    Dim sDescrizioneAttachment As String = ""
    Dim sAttachment As String = ""
    Dim oReader As SqlDataReader = Nothing

    If DbReaderOpen(oReader, "Select FileName, AttachDes, ItemBytes From dbo.[Attach] Where AttachID In(" & m_FeAttachIDs & ")", False, New Object() {}) Then
      Do While oReader.Read
        iNr += 1
        ' A failed read or Base64 conversion shows the error and still saves the row and appends a
        ' block, with an empty Attachment text.
        Try
          sNomeAttachment = oReader.Item("FileName")
          sDescrizioneAttachment = oReader.Item("AttachDes")
          sAttachment = Convert.ToBase64String(CType(oReader.Item("ItemBytes"), Byte()))
        Catch ex As Exception
          sAttachment = ""
          ShowErrorPopup(ex.Message)
        End Try
        bRes = DbExecute(Nothing, "dbo.[uspFepaDocAth_insert]", New Object() {m_FeDocUniq, iNr, sNomeAttachment, sDescrizioneAttachment, sAttachment})
        FE_AttachmentTag_append(sNomeAttachment, sDescrizioneAttachment, sAttachment)
      Loop
    End If
    DbReaderClose(oReader)

    Return bRes
  End Function

  ''' <summary>
  ''' Builds one Allegati block per attachment. The format is the upper-cased text after the last
  ''' dot, so "scan.v2.pdf" gives PDF and a name without a dot gives an empty format. The Base64
  ''' body needs no escaping because all its characters are valid in XML text.
  ''' </summary>
  Private Shared Sub FE_AttachmentTag_append(ByVal sNomeAttachment As String, ByVal sDescrizioneAttachment As String, ByVal sAttachment As String)
    Dim sFormatoAttachment As String = ""

    If sNomeAttachment.Contains(".") Then sFormatoAttachment = UCase(Mid(sNomeAttachment, InStrRev(sNomeAttachment, ".") + 1))

    ' The texts are escaped, so a name or description holding "&" or "<" keeps the XML well formed.
    m_FeAttachmentTags &= vbNewLine & "<Allegati>" & vbNewLine &
                          "<NomeAttachment>" & System.Security.SecurityElement.Escape(sNomeAttachment) & "</NomeAttachment>" & vbNewLine &
                          "<FormatoAttachment>" & System.Security.SecurityElement.Escape(sFormatoAttachment) & "</FormatoAttachment>" & vbNewLine &
                          "<DescrizioneAttachment>" & System.Security.SecurityElement.Escape(sDescrizioneAttachment) & "</DescrizioneAttachment>" & vbNewLine &
                          "<Attachment>" & sAttachment & "</Attachment>" & vbNewLine &
                          "</Allegati>"
  End Sub

  ''' <summary>
  ''' Reloads the saved XML and inserts the collected blocks just before the closing
  ''' FatturaElettronicaBody tag. Replace changes every occurrence, so an XML with several bodies
  ''' gets the blocks in each one. When the stored XML is empty, nothing is saved.
  ''' </summary>
  Private Shared Sub FE_AttachmentTag_filexml_replace()
    Dim sXml As String = ""

    sXml = CStr(DbRead(Nothing, "dbo.[uspFepaDoc_xml]", "", AppConvertAsEnum.AppConvert_Text, New Object() {1, m_FeDocUniq}))
    If Not String.IsNullOrEmpty(sXml) Then
      Dim sAttachmentTags As String = m_FeAttachmentTags & vbNewLine & "</FatturaElettronicaBody>"
      sXml = Replace(sXml, "</FatturaElettronicaBody>", sAttachmentTags)
      DbExecute(Nothing, "dbo.[uspFepaDoc_xml_save]", New Object() {m_FeDocUniq, sXml})
    End If
  End Sub

  ''' <summary>
  ''' Loads the report definition for m_FeRptID, builds its parameter string, points it at the
  ''' report database, resolves placeholders in its query, exports it to PDF in memory and saves
  ''' that as attachment number 0. Each stage runs only if the previous one succeeded; a failure
  ''' shows an alert and returns False.
  ''' </summary>
  Private Shared Function FE_ReportBuild() As Boolean
    Dim bRes As Boolean = False
    Dim sRptName As String = ""
    Dim sRptSource As String = ""
    Dim sRptScript As String = ""
    Dim oReader As SqlDataReader = Nothing
    Dim oAttach As Byte() = Nothing

    bRes = DbReaderOpen(oReader, "Select RptName, RptSource, RptScript From [BpDataSystem].dbo.[SystemReports] Where RptID = '" & Replace(m_FeRptID, "'", "''") & "'", False, New Object() {})
    If bRes Then
      oReader.Read()
      sRptName = CvStr(oReader.Item("RptName"), False)
      sRptSource = CvStr(oReader.Item("RptSource"), False)
      sRptScript = CvStr(oReader.Item("RptScript"), False)
    End If
    DbReaderClose(oReader)

    If bRes Then
      ' The document number is always slot 0. Each script line that starts with @1 and holds =
      ' adds the trimmed text after the first =, with quotes removed; document 42 with the line
      ' @10 = "ABC" gives 42|ABC followed by ten empty slots.
      m_FeRptParams = m_FeDocUniq.ToString()
      TrimAllByRef(sRptScript)
      If Not String.IsNullOrEmpty(sRptScript) Then
        ' Splitting on CR and LF separately leaves empty entries between CRLF pairs; these are
        ' skipped because they do not start with @1.
        For Each sRow As String In sRptScript.Split(vbNewLine.ToCharArray)
          If sRow.StartsWith("@1") AndAlso sRow.Contains("=") Then
            sRow = sRow.Replace("""", "")
            m_FeRptParams &= "|" & sRow.Split("="c)(1).Trim()
          End If
        Next
      End If
      m_FeRptParams &= "||||||||||"
    End If

    If bRes Then
      Try
        Dim xmlRpt As New XmlDocument
        ' The definition is stored as XML text and loaded under its report name, and the document
        ' name is set to the report ID.
        xmlRpt.LoadXml(sRptSource)
        m_FeReport = New C1Report()

        With m_FeReport
          .Load(xmlRpt, sRptName)
          .Document.DocumentName = m_FeRptID
        End With

        FE_RptConnectionStringSet()

      Catch ex As Exception
        bRes = False
        ShowMessageALERT_popup(ex.Message)
      End Try
    End If

    If bRes Then
      Try
        Dim sCode As String = ""

        sCode = m_FeReport.DataSource.RecordSource
        TrimAllByRef(sCode)
        If Not String.IsNullOrEmpty(sCode) Then
          ' [@n] placeholders are left for the parameters handler, while (n) placeholders are
          ' replaced directly in the query text before it runs.
          m_FeRptHasBrackedParameters = FE_RptQueryBrackedContains(sCode)
          If FE_RptQueryQuotedContains(sCode) Then
            FE_RptQueryQuotedReplace(sCode)
            m_FeReport.DataSource.RecordSource = sCode
          End If
        End If
      Catch ex As Exception
        bRes = False
        ShowMessageALERT_popup(ex.Message)
      End Try
    End If

    If bRes Then
      Try
        Dim oExp As PdfExporter = Nothing

        oExp = New PdfExporter()
        With oExp
          .Document = m_FeReport
          .ShowOptions = False
          .EmbedTrueTypeFonts = True
          .Preview = False
          ' If the export provider cannot write to a stream, oAttach stays Nothing and the step
          ' returns False.
          If .ExportProvider.CanExportToStream Then
            Dim oStrm As New System.IO.MemoryStream()
            .Export(oStrm)
            oAttach = oStrm.ToArray()
          End If
        End With
        oExp = Nothing
        bRes = (oAttach IsNot Nothing)
      Catch ex As Exception
        bRes = False
        ShowMessageALERT_popup(ex.Message)
      Finally
        ' The report is disposed whether or not the export succeeded, so m_FeReport is Nothing
        ' once this step has run.
        m_FeReport.Dispose()
        m_FeReport = Nothing
      End Try

      If bRes Then
        Dim sAttach As String = Convert.ToBase64String(oAttach)
        ' The PDF is saved as attachment 0 under the report name from the OnBuilt read, but the
        ' XML block names it after the report ID with a .pdf extension, so its format is PDF.
        bRes = DbExecute(Nothing, "dbo.[uspFepaDocAth_insert]", New Object() {m_FeDocUniq, 0, m_FeRptName, "Copia di cortesia", sAttach})
        FE_AttachmentTag_append(m_FeRptID & ".pdf", "Copia di cortesia", sAttach)
      End If
    End If

    Return bRes
  End Function

  ''' <summary>
  ''' Puts the SQLOLEDB provider in front of the report database's connection string and applies it
  ''' to the main data source and to every field's subreport. An error shows an alert and is not
  ''' passed on, so FE_ReportBuild continues.
  ''' </summary>
  Private Shared Sub FE_RptConnectionStringSet()
    Dim sAppDbms As String = CStr(AppInfoGet(AppInfoEnum.AppInfo_SQLDatabaseRepor, AppConvertAsEnum.AppConvert_Text, ""))
    Dim sCnStr As String

    'Preparazione
    sCnStr = "Provider=SQLOLEDB.1;" & DbConnString(sAppDbms)

    'Impostazione
    Try
      m_FeReport.DataSource.ConnectionString = sCnStr
      For Each oField As Field In m_FeReport.Fields
        If oField.Subreport IsNot Nothing Then oField.Subreport.DataSource.ConnectionString = sCnStr
      Next
    Catch ex As System.Exception
      ShowMessageALERT_popup(ex.Message)
    End Try
  End Sub

  Private Shared Function FE_RptQueryBrackedContains(ByVal psText As String) As Boolean
    Dim bRes As Boolean = False
    Dim sNum As String = ""
    Dim sSource As String = ""

    For i As Integer = 0 To 31
      sNum = i.ToString
      sSource = "[@" & sNum & "]"
      If InStr(psText, sSource) Then
        bRes = True
        Exit For
      End If
    Next

    Return bRes
  End Function

  ''' <summary>
  ''' Runs the same scan for (0) to (31); the closing parenthesis keeps (1) from matching inside
  ''' (10).
  ''' </summary>
  Private Shared Function FE_RptQueryQuotedContains(ByVal psText As String) As Boolean
    Dim bRes As Boolean = False
    Dim sSource As String = ""
    Dim sNum As String = ""

    For i As Integer = 0 To 31
      sNum = i.ToString
      sSource = "(" & sNum & ")"
      If InStr(psText, sSource) Then
        bRes = True
        Exit For
      End If
    Next

    Return bRes
  End Function

  ''' <summary>
  ''' Named placeholders are replaced case-insensitively, then (0) to (31) take the matching slot of
  ''' m_FeRptParams. With 42|ABC||||||||||, (0) becomes 42 and (1) becomes ABC, and an index past
  ''' the last slot, such as (20), becomes empty through the caught exception.
  ''' </summary>
  Private Shared Sub FE_RptQueryQuotedReplace(ByRef psText As String)
    Dim sSource As String = ""
    Dim sValue As String = ""

    psText = Replace(psText, "(Session)", App.Session.ToString(), Compare:=CompareMethod.Text)
    psText = Replace(psText, "(ReportID)", m_FeRptID, Compare:=CompareMethod.Text)
    psText = Replace(psText, "(ReportDes)", "", Compare:=CompareMethod.Text)
    psText = Replace(psText, "(ReportFile)", "", Compare:=CompareMethod.Text)
    psText = Replace(psText, "(ReportName)", "", Compare:=CompareMethod.Text)
    For i As Integer = 0 To 31
      Try
        sValue = m_FeRptParams.Split(Chr(124))(i)
      Catch ex As System.Exception
        sValue = ""
      End Try
      sSource = "(" & i.ToString() & ")"
      psText = Replace(psText, sSource, sValue)
    Next
  End Sub

  Private Shared Sub m_FeReport_InitializeParametersDialog(sender As Object, e As DialogEventArgs) Handles m_FeReport.InitializeParametersDialog
    Dim sName As String = ""
    Dim sValue As String = ""
    Dim iSubseq As Integer = 0

    If m_FeRptHasBrackedParameters Then
      sName = ""
      sValue = ""
      iSubseq = 0
      For Each oParam As ReportParameter In e.Parameters
        With oParam
          sName = .Name
          If sName.StartsWith("@") Then
            Select Case sName.ToLower()
              Case "@Session".ToLower() : .Value = App.Session.ToString()
              Case "@ReportID".ToLower() : .Value = m_FeRptID
              Case "@ReportDes".ToLower() : .Value = ""
              Case "@ReportFile".ToLower() : .Value = ""
              Case "@ReportName".ToLower() : .Value = ""
              Case Else
                Try
                  ' A name such as @Foo that is not numeric throws here, and the alert shows the
                  ' parameter name.
                  iSubseq = Mid(sName, 2)
                  Try
                    sValue = m_FeRptParams.Split(Chr(124))(iSubseq)
                  Catch ex As System.Exception
                    sValue = ""
                  End Try
                  ' String parameters take the raw slot text; parameters of other types get CvInt
                  ' of it.
                  If .Type Is GetType(String) Then
                    .Value = sValue
                  Else
                    .Value = CvInt(sValue)
                  End If
                Catch ex As Exception
                  ShowMessageALERT_popup(ex.Message, ", Parametro: ", sName, ", Valore: ", sValue)
                End Try
            End Select
          End If
        End With
      Next
      e.ShowDialog = False 'Impedisce l'apertura del dialog - Lasciare!
    End If
  End Sub

#End Region '/ GARRITIX FE Class - Methods - Creazione XML

End Class
'/ GARRITIX Custom Class
