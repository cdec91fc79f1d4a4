Imports System.Threading
Imports Status = DORVADEX.BpViesService.ViesResultStatusEnum

' VAT number checks (J4) through BpViesService as a host uses it, and the VIES proxy's calls (J6),
' against the VIES stand-in at http://127.0.0.1:8081/checkVatService (stubs/Services). Numbers
' IT01234567890 and FR12345678901 are in its registry; MT is listed there as unavailable.
Public Class ViesTests
  ' Each message as "ID:params" and each result as "ID|text|param", as the handlers receive them.
  Private ReadOnly Messages As New List(Of String)
  ''' <summary>
  ''' Errors raised through VatCheckOnError are added here as "error|text".
  ''' </summary>
  Private ReadOnly Results As New List(Of String)
  ' CheckReturn.VatNumber as each result is raised.
  Private ReadOnly ResultNumbers As New List(Of String)
  ' Answers to the YES_NO and RETRY_UNDO questions, in order.
  Private ReadOnly Answers As New Queue(Of Boolean)

  Public Sub New()
    TestSetup.Configure()
  End Sub

  ''' <summary>
  ''' Every message is logged. Only YES_NO and RETRY_UNDO questions take an answer, dequeued in
  ''' order, so a question without a queued answer makes Dequeue throw InvalidOperationException.
  ''' </summary>
  Private Sub OnMessage(type As BpViesService.CheckMessageTypeEnum, id As Integer, text As String, params As String, ByRef ok As Boolean)
    Messages.Add(id & ":" & params)
    If type = BpViesService.CheckMessageTypeEnum.YES_NO OrElse type = BpViesService.CheckMessageTypeEnum.RETRY_UNDO Then ok = Answers.Dequeue()
  End Sub

  Private Sub OnResult(id As Integer, ByRef text As String, param As String)
    Results.Add(id & "|" & text & "|" & param)
    ' CheckReturn is shared state read as each result is raised, so it gives the number being
    ' reported. After the check, it keeps the last entry's values.
    ResultNumbers.Add(BpViesService.CheckReturn.VatNumber)
  End Sub

  Private Sub Check(numbers As String, Optional requester As String = "", Optional simulate As Status = Status.NONE,
      Optional retryAll As Boolean = False, Optional autoExclude As Boolean = True, Optional replies As Boolean() = Nothing)
    ' The lists are cleared on each call, so one test can run several checks. Answers is not
    ' cleared, but every queued reply must be consumed, as the final assertion checks.
    Messages.Clear()
    Results.Clear()
    ResultNumbers.Clear()
    For Each a In If(replies, New Boolean() {}) : Answers.Enqueue(a) : Next
    Dim vies As New BpViesService(simulate)
    AddHandler vies.VatCheckOnMessage, AddressOf OnMessage
    AddHandler vies.VatCheckOnResult, AddressOf OnResult
    AddHandler vies.VatCheckOnError, Sub(text) Results.Add("error|" & text)
    ' RetryMax:=2 matches the "1/2" and "2/2" counters expected in the retry notices.
    vies.ViesVatsCheck(numbers, requester, RetryMax:=2, RetryAfter:=0, RetryOnAllResponse:=retryAll, AutoExcludeCountry:=autoExclude)
    Assert.Empty(Answers)
  End Sub

  ' Questions and retry notices only, without the 100/109 progress messages of every entry.
  Private ReadOnly Property Asked As String()
    Get
      ' Codes 100 and 109 open and close each entry. For example, "100:IT01234567890 (2/2)" is
      ' followed by "109:".
      Return Messages.Where(Function(m) Not m.StartsWith("100:") AndAlso Not m.StartsWith("109:")).ToArray()
    End Get
  End Property

  <Fact>
  Public Sub ValidAndNotValidNumbers_NameAndAddressCleaned()
    ' Entries are separated by ";" and reported in input order: the unknown number with 3 and the
    ' registered one with 1.
    Check("IT99999999999; IT01234567890")
    Assert.Equal({"3|NON VALIDA|", "1|OK - VALIDA|"}, Results.ToArray())
    Assert.Equal({"100:IT99999999999 (1/2)", "109:", "100:IT01234567890 (2/2)", "109:"}, Messages.ToArray())
    Assert.True(BpViesService.CheckReturn.VatOk AndAlso BpViesService.CheckReturn.VatChecked)
    Assert.Equal("MOBILIFICIO L`ARTE S.R.L.", BpViesService.CheckReturn.ViesVatName)
    ' The service returns the address with a line break, as the async proxy test shows, and
    ' CheckReturn joins the lines with " - ".
    Assert.Equal("VIA ROMA 1 - 20121 MILANO MI", BpViesService.CheckReturn.ViesVatAddress)
    Assert.Equal(Date.Today, BpViesService.CheckReturn.ViesVatDate)
    ' Without a requester number, no request ID is kept.
    Assert.Equal("", BpViesService.CheckReturn.ViesVatRequestID)
  End Sub

  <Fact>
  Public Sub InputRules_EmptyEntryNumericPrefixUnknownCountry_NoServiceCall()
    ' "12345" has no letter prefix and gets 0. The empty entry between ";;" is reported as missing
    ' and also gets 0. XX is not a member state and gets 5, with XX as the parameter.
    Check("12345;;XX123")
    Assert.Equal({"0|ERR: Codice dello Stato Membro non valido.|",
                  "0|ERR: Numero di Partita I.V.A. assente.|",
                  "5|ERR: codice {0} non presente nella tabella degli stati membri.|XX"}, Results.ToArray())
    Assert.Equal({"12345", "", "XX123"}, ResultNumbers.ToArray())
    ' VatResultText holds the text with {0} already filled from the parameter.
    Assert.Equal("ERR: codice XX non presente nella tabella degli stati membri.", BpViesService.CheckReturn.VatResultText)
    Assert.True(BpViesService.CheckReturn.VatErr)
  End Sub

  <Fact>
  Public Sub MalformedNumber_ServiceFaultInvalidInput()
    ' The hyphen makes the number malformed, and the service's error text comes back as the
    ' parameter of result 2.
    Check("IT12-345")
    Assert.Equal({"2|ERR: {0}|Codice dello Stato Membro non valido oppure numero di Partita I.V.A. assente."}, Results.ToArray())
    Assert.True(BpViesService.CheckReturn.VatErr)
  End Sub

  <Fact>
  Public Sub UnavailableMemberState_AutoExcludeOnExcludesCountry_OffRetries()
    ' With auto-exclusion on, the first MT number gets MS_UNAVAILABLE and the country is then
    ' excluded, so the second number gets 6. The flags are left neither checked nor in error.
    Check("MT12345678;MT87654321")
    Assert.Equal({"2|ERR: {0}|MS_UNAVAILABLE", "6|Esclusa dalla verifica.|"}, Results.ToArray())
    Assert.False(BpViesService.CheckReturn.VatChecked OrElse BpViesService.CheckReturn.VatErr)

    ' With exclusion off and RetryOnAllResponse on, each attempt raises a 103 notice with the
    ' country and a counter, and the error is then reported once.
    Check("MT12345678", retryAll:=True, autoExclude:=False)
    Assert.Equal({"103:MT|1/2", "103:MT|2/2"}, Asked)
    Assert.Equal({"2|ERR: {0}|MS_UNAVAILABLE"}, Results.ToArray())
  End Sub

  <Fact>
  Public Sub RequesterNumber_CheckVatApprox_NewRequestIdEachCall()
    ' The requester number contains a space and the check still succeeds. With a requester, a
    ' request ID is returned.
    Check("FR12345678901", "IT 01234567890")
    Assert.Equal({"1|OK - VALIDA|"}, Results.ToArray())
    Assert.Equal("EXEMPLE SARL", BpViesService.CheckReturn.ViesVatName)
    Assert.Equal("12 RUE DE LA PAIX - 75002 PARIS", BpViesService.CheckReturn.ViesVatAddress)
    Dim first = BpViesService.CheckReturn.ViesVatRequestID
    Assert.NotEmpty(first)
    ' A second identical call must give a different request ID.
    Check("FR12345678901", "IT 01234567890")
    Assert.NotEqual(first, BpViesService.CheckReturn.ViesVatRequestID)
  End Sub

  ' Simulated service states: the real call is made (numbers unknown to the registry), then its
  ' outcome is replaced by the simulated fault.
  <Theory>
  <InlineData(Status.SERVICE_UNAVAILABLE, "101:")>
  <InlineData(Status.TIMEOUT, "105:")>
  Public Sub Simulated_RetryOnAllResponse_RetriesThenReportsFault(state As Status, prefix As String)
    ' The notice code is 101 for SERVICE_UNAVAILABLE and 105 for TIMEOUT, each counting attempts
    ' up to RetryMax.
    Check("IT99999999999", simulate:=state, retryAll:=True)
    Assert.Equal({prefix & "1/2", prefix & "2/2"}, Asked)
    Assert.Equal({"2|ERR: {0}|" & state.ToString()}, Results.ToArray())
  End Sub

  <Fact>
  Public Sub Simulated_ServiceUnavailable_NoticeAndStopsNumber()
    ' Without RetryOnAllResponse, SERVICE_UNAVAILABLE raises one 102 notice per number. The second
    ' number's result is 8, with the state name as the parameter.
    Check("IT99999999999;DE999999999", simulate:=Status.SERVICE_UNAVAILABLE)
    Assert.Equal({"102:", "102:"}, Asked)
    Assert.Equal("8|Verifica interrotta per indisponibilità del servizio: {0}|SERVICE_UNAVAILABLE", Results(1))
    Assert.Equal("Verifica interrotta per indisponibilità del servizio: SERVICE_UNAVAILABLE", BpViesService.CheckReturn.VatResultText)
  End Sub

  <Fact>
  Public Sub Simulated_Timeout_RetryAskedUntilUndo()
    ' Each TIMEOUT asks a 106 question: the first answer, True, retries, and the second, False,
    ' ends the number with result 4.
    Check("IT99999999999", simulate:=Status.TIMEOUT, replies:={True, False})
    Assert.Equal({"106:", "106:"}, Asked)
    Assert.Equal({"4|ERR: verifica non eseguita per problemi tecnici. {0}|TIMEOUT"}, Results.ToArray())
  End Sub

  <Fact>
  Public Sub Simulated_MemberStateQuestion_YesExcludes_NoStopsEachNumber()
    ' With exclusion off, the 104 question asks about IT once. Answering True excludes the
    ' country, so the second IT number gets 6 without being asked again.
    Check("IT99999999999;IT88888888888", simulate:=Status.MS_UNAVAILABLE, autoExclude:=False, replies:={True})
    Assert.Equal({"104:IT"}, Asked)
    Assert.Equal({"2|ERR: {0}|MS_UNAVAILABLE", "6|Esclusa dalla verifica.|"}, Results.ToArray())

    ' Answering False stops the current number with 9, and the next IT number asks again.
    Check("IT99999999999;IT88888888888", simulate:=Status.MS_UNAVAILABLE, autoExclude:=False, replies:={False, False})
    Assert.Equal({"104:IT", "104:IT"}, Asked)
    Dim stopped = "9|Verifica interrotta per indisponibilità del servizio di uno stato membro: {0}|IT"
    Assert.Equal({stopped, stopped}, Results.ToArray())
  End Sub

  <Fact>
  Public Sub Simulated_ServerBusy_RetriesThenAsks_RetryStartsNewRound()
    ' SERVER_BUSY retries with 107 notices up to RetryMax and then asks 108. True starts a new
    ' round of retries, and False ends with result 4.
    Check("IT99999999999", simulate:=Status.SERVER_BUSY, replies:={True, False})
    Assert.Equal({"107:1/2", "107:2/2", "108:", "107:1/2", "107:2/2", "108:"}, Asked)
    Assert.Equal({"4|ERR: verifica non eseguita per problemi tecnici. {0}|SERVER_BUSY"}, Results.ToArray())
  End Sub

  <Fact>
  Public Sub Proxy_CheckVatAndCheckVatApprox_Blocking()
    Using service As New eu.europa.ec.checkVatService
      Dim country = "de", number = "123456789", valid = False, name = "", address = ""
      ' checkVat returns the request date and fills its ByRef arguments. The country is expected
      ' back in upper case.
      Assert.Equal(Date.Today, service.checkVat(country, number, valid, name, address))
      Assert.Equal({"DE", "Beispiel Handel GmbH", "Hauptstr. 5" & vbLf & "10115 Berlin"}, {country, name, address})
      Assert.True(valid)

      Dim tName = "", tType = "", tStreet = "", tPostcode = "", tCity = "", tAddress = "", requestId = ""
      Dim m As eu.europa.ec.matchCode, specified As Boolean
      country = "IT" : number = "77777777777"
      ' checkVatApprox takes five pairs of match code and Specified flag. The same two variables
      ' serve for all five because the test reads none of them.
      service.checkVatApprox(country, number, tName, tType, tStreet, tPostcode, tCity, "FR", "12345678901", valid, tAddress,
        m, specified, m, specified, m, specified, m, specified, m, specified, requestId)
      Assert.False(valid)
      ' An invalid number comes back with no trader name.
      Assert.Null(tName)
      Assert.StartsWith("WAPI", requestId)
    End Using
  End Sub

  <Fact>
  Public Sub Proxy_CheckVatAndCheckVatApprox_AsyncCompletedEvents()
    ' Without a SynchronizationContext, the event-based async calls raise their Completed events
    ' on a thread-pool thread, so this thread can block on done.
    SynchronizationContext.SetSynchronizationContext(Nothing)
    Using service As New eu.europa.ec.checkVatService, done As New ManualResetEventSlim
      Dim vat As eu.europa.ec.checkVatCompletedEventArgs = Nothing
      Dim approx As eu.europa.ec.checkVatApproxCompletedEventArgs = Nothing
      AddHandler service.checkVatCompleted, Sub(s, e)
                                              vat = e
                                              done.Set()
                                            End Sub
      AddHandler service.checkVatApproxCompleted, Sub(s, e)
                                                    approx = e
                                                    done.Set()
                                                  End Sub
      service.checkVatAsync("IT", "01234567890", "state")
      Assert.True(done.Wait(10000))
      ' The state object passed to checkVatAsync comes back as UserState.
      Assert.Equal("state", vat.UserState)
      Assert.True(vat.valid)
      Assert.Equal("VIA ROMA 1" & vbLf & "20121 MILANO MI", vat.address)

      ' Reset makes the next Wait wait for the approx event instead of returning at once.
      done.Reset()
      service.checkVatApproxAsync("MT", "12345678", "", "", "", "", "", "IT", "01234567890")
      Assert.True(done.Wait(10000))
      ' A service error arrives in e.Error instead of being thrown by the call.
      Assert.Contains("MS_UNAVAILABLE", approx.Error.Message)
    End Using
  End Sub
End Class
