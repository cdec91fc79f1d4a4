''' <summary>
''' Checks a semicolon-separated list of EU VAT numbers against the VIES web service, one number at
''' a time, and reports progress, questions and outcomes through events. ViesVatsCheck sets the run
''' options, splits off each number's two-letter country prefix and screens it, then passes known
''' countries to ViesVatCheckOne. ViesVatCheckOne calls the service, sorts failures by the text of
''' the exception, and retries, asks the host or excludes the country. Each outcome goes into the
''' Shared CheckReturn fields, so there is one result for the whole process and a handler must read
''' it inside VatCheckOnResult, before the next number overwrites it. The country exclusion list
''' persists across the numbers of one run and is cleared at the start of the next.
''' </summary>
Public Class BpViesService

    ''' <summary>
    ''' Every field is Shared, so all instances and callers see the same single result, which holds
    ''' only the most recently checked number.
    ''' </summary>
    Public Structure CheckReturn
        Public Shared VatNumber As String = ""

        Public Shared VatChecked As Boolean = False
        Public Shared VatOk As Boolean = False
        Public Shared VatErr As Boolean = False
        Public Shared VatResultText As String = ""

        ''' <summary>
        ''' Date.MinValue means that no date came back from the service for the current number.
        ''' </summary>
        Public Shared ViesVatDate As Date = Date.MinValue
        Public Shared ViesVatName As String = ""
        Public Shared ViesVatAddress As String = ""
        Public Shared ViesVatRequestID As String = ""
    End Structure

#Region "Enums"
    ''' <summary>
    ''' The names double as search keys: a fault message is matched by substring against these names
    ''' in upper case, and NONE means no recognised fault.
    ''' </summary>
    Public Enum ViesResultStatusEnum
        NONE
        SERVICE_UNAVAILABLE
        MS_UNAVAILABLE
        TIMEOUT
        SERVER_BUSY
        INVALID_INPUT
    End Enum

    ''' <summary>
    ''' WAIT carries progress text, OK is a notice, and YES_NO and RETRY_UNDO are questions whose
    ''' answer comes back through MessageDialogOk.
    ''' </summary>
    Public Enum CheckMessageTypeEnum
        WAIT
        YES_NO
        RETRY_UNDO
        OK
        ERR
    End Enum

#End Region

#Region "Events"
    Public Event VatCheckOnError(ErrorText As String)
    ''' <summary>
    ''' MessageText is a template whose {0} and {1} are filled from MessageParams. For the question
    ''' types, the handler's value of MessageDialogOk is read back. For WAIT and OK a literal True
    ''' is passed, so any change is discarded.
    ''' </summary>
    Public Event VatCheckOnMessage(MessageType As CheckMessageTypeEnum, MessageID As Integer, MessageText As String, MessageParams As String, ByRef MessageDialogOk As Boolean)
    ''' <summary>
    ''' ResultID is 1 valid, 2 error text, 3 not valid, 4 technical failure, 5 unknown country, 6
    ''' excluded country, 8 service unavailable, 9 member state refused, or 0 for an empty number or
    ''' a numeric prefix. The handler may rewrite ResultText. Any {0} still left in it is then
    ''' replaced with ResultParam.
    ''' </summary>
    Public Event VatCheckOnResult(ResultID As Integer, ByRef ResultText As String, ResultParam As String)
#End Region


    ''' <summary>
    ''' Any value other than NONE replaces every service exception message with the enum name, so
    ''' the retry and exclusion paths can be driven without a real fault.
    ''' </summary>
    Private m_SimulateViesResultStatus As BpViesService.ViesResultStatusEnum = ViesResultStatusEnum.NONE

    'Servizio del VIES
    Private m_ViesService As eu.europa.ec.checkVatService = Nothing
    ''' <summary>
    ''' Filled from the first two characters of the requester number. When no requester number is
    ''' given, it keeps its earlier value.
    ''' </summary>
    Private m_RequesterCountry As String = ""
    Private m_RequesterVatNumber As String = ""

    ''' <summary>
    ''' After ViesVatsCheck this string is wrapped in commas, so a lookup for ",IT," matches only a
    ''' whole code.
    ''' </summary>
    Private m_StatesList As String = "AT,BE,BG,CY,DK,EE,FI,FR,DE,GB,EL,IE,IT,LV,LT,LU,MT,NL,PL,PT,CZ,RO,SK,SI,ES,SE,HR,HU,EU"

    Private m_RetryMax As Integer = 5
    ''' <summary>
    ''' Milliseconds: ViesVatsCheck sets it to 1000 times RetryAfter seconds, so the default of 5
    ''' gives 5000.
    ''' </summary>
    Private m_RetryDelay As Integer = 5000
    Private m_RetryOnAllResponse As Boolean = False
    Private m_AutoExcludeCountry As Boolean = True
    ''' <summary>
    ''' Built up during a run as self-delimited ",XX," entries, for example ",FR,,DE,". A country
    ''' added twice is harmless because the lookup only tests for containment.
    ''' </summary>
    Private m_CountriesExclude As String = ""


    Public Sub New()
        m_ViesService = Nothing
    End Sub
    ''' <summary>
    ''' This constructor is for testing, so that every call acts as if the service failed with the
    ''' given status.
    ''' </summary>
    Public Sub New(SimulateViesResultStatus As ViesResultStatusEnum)
        m_ViesService = Nothing
        m_SimulateViesResultStatus = SimulateViesResultStatus
    End Sub


    ''' <summary>
    ''' Options are stored in fields that ViesVatCheckOne reads. StatesList is comma-separated
    ''' without spaces, and RetryAfter is in seconds. Ends by disposing the service proxy, so each
    ''' call runs on a fresh proxy.
    ''' </summary>
    Public Sub ViesVatsCheck(VatNumbers As String, RequesterVatNumber As String, Optional StatesList As String = "AT,BE,BG,CY,DK,EE,FI,FR,DE,GB,EL,IE,IT,LV,LT,LU,MT,NL,PL,PT,CZ,RO,SK,SI,ES,SE,HR,HU,EU", Optional RetryMax As Integer = 5, Optional RetryAfter As Integer = 5, Optional RetryOnAllResponse As Boolean = False, Optional AutoExcludeCountry As Boolean = True)

        Dim isOk As Boolean = True

        '---------------------------------------------------------
        m_RequesterVatNumber = RequesterVatNumber
        m_StatesList = StatesList
        m_RetryMax = RetryMax
        m_RetryDelay = 1000 * RetryAfter
        m_RetryOnAllResponse = RetryOnAllResponse
        m_AutoExcludeCountry = AutoExcludeCountry
        m_CountriesExclude = ""
        '---------------------------------------------------------
        m_StatesList = "," & m_StatesList & ","
        '---------------------------------------------------------
        If Not String.IsNullOrEmpty(RequesterVatNumber) Then
            ' For example "IT01234567890" gives country "IT" and number "01234567890". A
            ' two-character input leaves the number empty, which makes ViesVatCheckOne use the
            ' plain check.
            m_RequesterCountry = Left(RequesterVatNumber, 2).ToUpper
            m_RequesterVatNumber = Mid(RequesterVatNumber, 3).Trim
        End If
        '---------------------------------------------------------
        Try
            ' Any proxy left over is disposed and replaced. If creating it throws, the error is
            ' raised and no number is processed.
            If m_ViesService IsNot Nothing Then
                m_ViesService.Dispose()
                m_ViesService = Nothing
            End If
            m_ViesService = New eu.europa.ec.checkVatService
        Catch ex As Exception
            RaiseEvent VatCheckOnError(ex.Message)
            isOk = False
        End Try

        If isOk Then
            '---------------------------------------------------------
            Dim actionText As String = ""
            Dim inputText As String = ""
            Dim errStateComment As String = ""

            Dim errState As Integer = 0
            Dim errMessage As String = ""

            Dim stateCode As String = ""
            Dim stateVatNumber As String = ""

            ' Empty segments count too, so "IT1;;FR2;" gives nVats 4 and the progress shows "1/4",
            ' "2/4" and so on.
            Dim nVats As Integer = VatNumbers.Split(";").Length
            Dim aVat As Integer = 0
            '---------------------------------------------------------
            For Each vatNumber As String In VatNumbers.Split(";")

                ' Lets the host UI process its events between numbers, because the whole run is
                ' synchronous.
                System.Windows.Forms.Application.DoEvents()

                errState = 0
                errMessage = ""
                errStateComment = ""

                ' The Shared result is cleared before each number, so no values carry over from
                ' the previous number.
                CheckReturn.VatNumber = ""
                CheckReturn.ViesVatDate = Date.MinValue
                CheckReturn.VatChecked = False
                CheckReturn.VatOk = False
                CheckReturn.VatErr = False
                CheckReturn.VatResultText = ""
                CheckReturn.ViesVatName = ""
                CheckReturn.ViesVatAddress = ""
                CheckReturn.ViesVatRequestID = ""

                aVat += 1
                vatNumber = vatNumber.Trim
                If Not String.IsNullOrEmpty(vatNumber) Then
                    CheckReturn.VatNumber = vatNumber
                    inputText = vatNumber & " (" & aVat.ToString & "/" & nVats.ToString & ")"
                    actionText = "Verifica {0}"

                    RaiseEvent VatCheckOnMessage(CheckMessageTypeEnum.WAIT, 100, actionText, inputText, True)

                    stateCode = Left(vatNumber, 2).ToUpper
                    stateVatNumber = Mid(vatNumber, 3).Trim

                    ' A numeric prefix such as "0123…" cannot be a country code. It is reported
                    ' with ResultID 0 and a fixed error text.
                    If Not IsNumeric(stateCode) Then

                        'aggiungo i caratteri "," per fare in modo che non picchi male su situazioni il tipo : PD,PT.... altrimenti se escludo PT, perchè non vado su PD, che però contiene "PT". 
                        If m_CountriesExclude.Contains("," & stateCode & ",") Then
                            errState = 6
                            errMessage = ""
                            errStateComment = "Esclusa dalla verifica."

                            CheckReturn.VatOk = False
                            CheckReturn.VatChecked = False
                            CheckReturn.VatErr = False

                        Else

                            If m_StatesList.Contains("," & stateCode & ",") Then
                                ' ViesVatCheckOne fills CheckReturn and raises its own
                                ' VatCheckOnResult, and it leaves errStateComment empty, so the
                                ' result block below is skipped for this number.
                                Call ViesVatCheckOne(stateCode, stateVatNumber)

                            Else
                                ' A prefix missing from the list, such as "XX", is reported with
                                ' the code as the {0} parameter.
                                errState = 5
                                errMessage = stateCode
                                errStateComment = "ERR: codice {0} non presente nella tabella degli stati membri."

                                CheckReturn.VatOk = False
                                CheckReturn.VatChecked = False
                                CheckReturn.VatErr = True
                            End If

                        End If

                    Else
                        errMessage = ""
                        errStateComment = "ERR: Codice dello Stato Membro non valido."

                        CheckReturn.VatOk = False
                        CheckReturn.VatChecked = False
                        CheckReturn.VatErr = True
                    End If

                Else
                    errMessage = ""
                    errStateComment = "ERR: Numero di Partita I.V.A. assente."

                    CheckReturn.VatOk = False
                    CheckReturn.VatChecked = False
                    CheckReturn.VatErr = True
                End If


                System.Windows.Forms.Application.DoEvents()

                inputText = ""
                actionText = ""
                ' Message 109, with empty text, follows every number, including empty ones, and
                ' marks the end of its progress.
                RaiseEvent VatCheckOnMessage(CheckMessageTypeEnum.WAIT, 109, actionText, inputText, True)

                If Not String.IsNullOrEmpty(errStateComment) Then
                    CheckReturn.VatResultText = errStateComment

                    ' The template is passed first so the handler can replace it. Placeholder
                    ' substitution happens only afterwards.
                    RaiseEvent VatCheckOnResult(errState, CheckReturn.VatResultText, errMessage)

                    If CheckReturn.VatResultText.Contains("{") Then
                        CheckReturn.VatResultText = Replace(CheckReturn.VatResultText, "{0}", errMessage)
                    End If
                End If

            Next
            '---------------------------------------------------------
        End If

        '---------------------------------------------------------
        If m_ViesService IsNot Nothing Then
            m_ViesService.Dispose()
            m_ViesService = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Loops until an outcome is final, restarting only for a retry. Then it maps the outcome to a
    ''' result code and text in CheckReturn and raises VatCheckOnResult.
    ''' </summary>
    Private Sub ViesVatCheckOne(VatCountry As String, VatNumber As String)

        Dim isOk As Boolean = False
        Dim errState As Integer = 0
        Dim errMessage As String = ""

        ' With a requester number, the approximate check is used and returns a request identifier.
        ' Without one, the plain check is used.
        Dim resultApprox As Boolean = (Not String.IsNullOrEmpty(m_RequesterVatNumber))
        Dim resultBool As Boolean = False
        Dim nRetry As Integer = 0

        Dim exception_message As String = ""
        Dim viesResultStatusText As String = ""
        Dim viesResultStatus As ViesResultStatusEnum = ViesResultStatusEnum.NONE
        Dim actionText As String = ""
        Dim inputText As String = ""

        Do
            System.Windows.Forms.Application.DoEvents()

            ' isOk is set back to True each time round, so every Exit Do below that does not set
            ' it leaves the check counted as completed.
            isOk = True
            errState = 0
            exception_message = ""
            viesResultStatus = ViesResultStatusEnum.NONE

            ' Each attempt starts from empty result fields, so a failed attempt leaves nothing
            ' behind from an earlier one.
            CheckReturn.ViesVatDate = Date.MinValue
            CheckReturn.VatChecked = False
            CheckReturn.VatOk = False
            CheckReturn.VatErr = False
            CheckReturn.VatResultText = ""
            CheckReturn.ViesVatName = ""
            CheckReturn.ViesVatAddress = ""
            CheckReturn.ViesVatRequestID = ""


            Try
                If resultApprox Then
                    Dim traderName As String = ""
                    Dim traderCompanyType As String = ""
                    Dim traderStreet As String = ""
                    Dim traderPostcode As String = ""
                    Dim traderCity As String = ""
                    Dim traderAddress As String = ""

                    Dim nameMatchSpecified As Boolean
                    Dim companyTypeMatchSpecified As Boolean
                    Dim streetMatchSpecified As Boolean
                    Dim postcodeMatchSpecified As Boolean
                    Dim cityMatchSpecified As Boolean

                    Dim nameMatch = 0 '0-NOT_PROCESSED, 1-INVALID, 2-VALID, 3-NOT_AVAILABLE
                    Dim companyTypeMatch = 0
                    Dim streetMatch = 0
                    Dim postcodeMatch = 0
                    Dim cityMatch = 0

                    ' The trader fields are sent empty, so only the returned validity flag, date,
                    ' name, address and request identifier are used. The match outputs are not
                    ' read.
                    CheckReturn.ViesVatDate = m_ViesService.checkVatApprox(VatCountry, VatNumber, traderName, traderCompanyType, traderStreet, traderPostcode, traderCity, m_RequesterCountry, m_RequesterVatNumber, resultBool, traderAddress, nameMatch, nameMatchSpecified, companyTypeMatch, companyTypeMatchSpecified, streetMatch, streetMatchSpecified, postcodeMatch, postcodeMatchSpecified, cityMatch, cityMatchSpecified, CheckReturn.ViesVatRequestID)

                    ' The service can return Nothing for name or address, and the later text
                    ' cleanup needs strings.
                    CheckReturn.ViesVatName = IIf(traderName IsNot Nothing, traderName, "")
                    CheckReturn.ViesVatAddress = IIf(traderAddress IsNot Nothing, traderAddress, "")

                Else
                    CheckReturn.ViesVatDate = m_ViesService.checkVat(VatCountry, VatNumber, resultBool, CheckReturn.ViesVatName, CheckReturn.ViesVatAddress)

                    CheckReturn.ViesVatName = IIf(CheckReturn.ViesVatName IsNot Nothing, CheckReturn.ViesVatName, "")
                    CheckReturn.ViesVatAddress = IIf(CheckReturn.ViesVatAddress IsNot Nothing, CheckReturn.ViesVatAddress, "")
                End If


            Catch ex As Exception
                ' The inner exception text is appended because the fault keyword may appear only
                ' there.
                exception_message = ex.Message
                If ex.InnerException IsNot Nothing Then
                    If ex.InnerException.Message <> "" Then
                        exception_message &= " " & ex.InnerException.Message
                    End If
                End If
            End Try

            '------------------------------------------------------------------------------------------------
            If m_SimulateViesResultStatus <> ViesResultStatusEnum.NONE Then
                exception_message = m_SimulateViesResultStatus.ToString
            End If
            '------------------------------------------------------------------------------------------------

            If Not String.IsNullOrEmpty(exception_message) Then

                ' Matching is by substring in upper case and in this order, so the first keyword
                ' found decides the status. Text with none of the keywords stays NONE.
                viesResultStatusText = exception_message.ToUpper

                If viesResultStatusText.Contains("SERVICE_UNAVAILABLE") Then
                    viesResultStatus = ViesResultStatusEnum.SERVICE_UNAVAILABLE

                ElseIf viesResultStatusText.Contains("MS_UNAVAILABLE") Then
                    viesResultStatus = ViesResultStatusEnum.MS_UNAVAILABLE

                ElseIf viesResultStatusText.Contains("TIMEOUT") Then
                    viesResultStatus = ViesResultStatusEnum.TIMEOUT

                ElseIf viesResultStatusText.Contains("SERVER_BUSY") Then
                    viesResultStatus = ViesResultStatusEnum.SERVER_BUSY

                ElseIf viesResultStatusText.Contains("INVALID_INPUT") Then
                    viesResultStatus = ViesResultStatusEnum.INVALID_INPUT
                End If

            End If
            '-----------------------------------------------------------------------------------------------------




            Select Case viesResultStatus

                ' Counted as completed with an error: after the loop, resultBool is False and the
                ' message is set, so it ends as ResultID 2 with this text.
                Case ViesResultStatusEnum.INVALID_INPUT
                    exception_message = "Codice dello Stato Membro non valido oppure numero di Partita I.V.A. assente."
                    isOk = True
                    Exit Do


                Case ViesResultStatusEnum.SERVICE_UNAVAILABLE

                    ' With retry enabled, the delay and retry repeat up to m_RetryMax times. After
                    ' the last one the loop exits with isOk True, which yields ResultID 2 with the
                    ' fault text.
                    If m_RetryOnAllResponse Then
                        If nRetry >= m_RetryMax Then
                            Exit Do
                        Else
                            nRetry += 1
                            inputText = nRetry.ToString & "/" & m_RetryMax.ToString
                            actionText = "SERVIZIO NON DISPONIBILE: riprovo {0}"
                            RaiseEvent VatCheckOnMessage(CheckMessageTypeEnum.WAIT, 101, actionText, inputText, True)
                            BpEngine1.Delay(m_RetryDelay)
                        End If
                    Else
                        inputText = ""
                        actionText = "Il servizio WEB del VIES non è al momento disponibile, è possibile che esistano disfunzioni sulla rete, riprovare in un secondo momento."
                        ' Without retry, the host is told once and the number ends with ResultID
                        ' 8. VatResultText is already set, so the technical-failure branch after
                        ' the loop leaves it alone.
                        RaiseEvent VatCheckOnMessage(CheckMessageTypeEnum.OK, 102, actionText, inputText, True)

                        errState = 8
                        errMessage = exception_message

                        CheckReturn.VatOk = False
                        CheckReturn.VatChecked = False
                        CheckReturn.VatErr = True
                        CheckReturn.VatResultText = "Verifica interrotta per indisponibilità del servizio: {0}"
                        isOk = False
                        Exit Do
                    End If


                Case ViesResultStatusEnum.MS_UNAVAILABLE

                    ' Auto-exclusion ends this number as ResultID 2 with the fault text. Every
                    ' later number of the same country becomes ResultID 6 without a call.
                    If m_AutoExcludeCountry Then
                        isOk = True
                        m_CountriesExclude &= "," & VatCountry & ","
                        Exit Do
                    Else

                        If m_RetryOnAllResponse Then
                            If nRetry >= m_RetryMax Then
                                Exit Do
                            Else
                                nRetry += 1
                                inputText = VatCountry & "|" & nRetry.ToString & "/" & m_RetryMax.ToString
                                actionText = "SERVIZIO STATO {0} NON DISPONIBILE: riprovo {1}"
                                RaiseEvent VatCheckOnMessage(CheckMessageTypeEnum.WAIT, 103, actionText, inputText, True)
                                BpEngine1.Delay(m_RetryDelay)
                            End If
                        Else
                            inputText = VatCountry
                            actionText = "Il servizio dello Stato Membro ({0}) non è al momento disponibile.||Continuo escludendo le Partite I.V.A. che iniziano con {0}?||Rispondendo NO la verifica per le Partite I.V.A. ""{0}"" verrà interrotta."
                            ' The answer comes back in isOk. Answering no sets ResultID 9 for this
                            ' number but does not exclude the country, so its next number calls
                            ' the service and asks again.
                            RaiseEvent VatCheckOnMessage(CheckMessageTypeEnum.YES_NO, 104, actionText, inputText, isOk)

                            If isOk Then
                                m_CountriesExclude &= "," & VatCountry & ","
                                Exit Do
                            Else
                                errState = 9
                                errMessage = VatCountry

                                CheckReturn.VatOk = False
                                CheckReturn.VatChecked = False
                                CheckReturn.VatErr = True
                                CheckReturn.VatResultText = "Verifica interrotta per indisponibilità del servizio di uno stato membro: {0}"
                                Exit Do
                            End If
                        End If

                    End If


                Case ViesResultStatusEnum.TIMEOUT

                    ' Same bounded retry as SERVICE_UNAVAILABLE, with the delay between attempts.
                    If m_RetryOnAllResponse Then
                        If nRetry >= m_RetryMax Then
                            Exit Do
                        Else
                            nRetry += 1
                            inputText = nRetry.ToString & "/" & m_RetryMax.ToString
                            actionText = "TIMEOUT DEL SERVER: riprovo {0}"
                            RaiseEvent VatCheckOnMessage(CheckMessageTypeEnum.WAIT, 105, actionText, inputText, True)
                            BpEngine1.Delay(m_RetryDelay)
                        End If
                    Else
                        inputText = ""
                        actionText = "Il servizio WEB del VIES non ha risposto in tempo utile alla richiesta, è probabile che in questo momento non sia disponibile oppure che esistano disfunzioni sulla rete."
                        ' Choosing retry repeats the call immediately, with no delay and no
                        ' counter, for as long as the host keeps choosing it. Choosing undo leaves
                        ' VatResultText empty, which gives ResultID 4.
                        RaiseEvent VatCheckOnMessage(CheckMessageTypeEnum.RETRY_UNDO, 106, actionText, inputText, isOk)
                        If Not isOk Then
                            Exit Do
                        End If
                    End If


                ' Busy responses are always retried, whatever m_RetryOnAllResponse says. With
                ' RetryMax 5 there are five delayed retries before the host is asked. Choosing
                ' retry resets the count for another five.
                Case ViesResultStatusEnum.SERVER_BUSY

                    If nRetry < m_RetryMax Then
                        nRetry += 1
                        inputText = nRetry.ToString & "/" & m_RetryMax.ToString
                        actionText = "SERVER OCCUPATO: riprovo {0}"
                        RaiseEvent VatCheckOnMessage(CheckMessageTypeEnum.WAIT, 107, actionText, inputText, True)
                        BpEngine1.Delay(m_RetryDelay)
                    Else
                        inputText = ""
                        actionText = "Il servizio WEB del VIES segnala di essere troppo occupato per processare la richiesta. E' probabile che in questo momento la quantità di connessioni/richieste sia eccessiva."
                        RaiseEvent VatCheckOnMessage(CheckMessageTypeEnum.RETRY_UNDO, 108, actionText, inputText, isOk)
                        If Not isOk Then
                            Exit Do
                        Else
                            nRetry = 0
                        End If
                    End If


                ' Reached on success (NONE with no message) and on any exception text that matches
                ' none of the keywords. In the second case the text becomes ResultID 2.
                Case Else
                    Exit Do

            End Select
        Loop
        '------------------------------------------------------------------------------------------------


        If isOk Then
            If resultBool Then
                errState = 1
                errMessage = ""

                CheckReturn.VatResultText = "OK - VALIDA"
                CheckReturn.VatOk = True
                CheckReturn.VatChecked = True
                CheckReturn.VatErr = False
            Else
                If Not String.IsNullOrEmpty(exception_message) Then
                    errState = 2
                    errMessage = exception_message

                    CheckReturn.VatResultText = "ERR: {0}"

                    CheckReturn.VatOk = False
                    CheckReturn.VatChecked = False
                    CheckReturn.VatErr = True
                Else
                    errState = 3
                    errMessage = ""

                    CheckReturn.VatResultText = "NON VALIDA"
                    CheckReturn.VatOk = False
                    CheckReturn.VatChecked = True
                    CheckReturn.VatErr = False
                End If
            End If
        Else
            If String.IsNullOrEmpty(CheckReturn.VatResultText) Then
                errState = 4
                errMessage = exception_message

                CheckReturn.VatResultText = "ERR: verifica non eseguita per problemi tecnici. {0}"

                CheckReturn.VatOk = False
                CheckReturn.VatChecked = False
                CheckReturn.VatErr = True
            End If
        End If


        ' Every path above sets a non-zero code, so the result event is raised for each number
        ' checked. Apostrophes become backticks and the text is cut to 2000 characters before the
        ' handler sees it.
        If errState <> 0 Then
            Call BpEngine1.TrimAllByRef(CheckReturn.VatResultText)
            CheckReturn.VatResultText = Replace(CheckReturn.VatResultText, "'", "`")
            CheckReturn.VatResultText = Left(CheckReturn.VatResultText, 2000)

            RaiseEvent VatCheckOnResult(errState, CheckReturn.VatResultText, errMessage)

            If CheckReturn.VatResultText.Contains("{") Then
                CheckReturn.VatResultText = Replace(CheckReturn.VatResultText, "{0}", errMessage)
            End If
        End If


        ' Name and address are cleaned only for a confirmed valid number. Line feeds become a
        ' space in the name and " - " in the address, and each is cut to 1024 characters.
        If CheckReturn.VatChecked AndAlso CheckReturn.VatOk AndAlso Not CheckReturn.VatErr Then
            Call BpEngine1.TrimAllByRef(CheckReturn.ViesVatName)
            Call BpEngine1.TrimAllByRef(CheckReturn.ViesVatAddress)

            CheckReturn.ViesVatName = Replace(CheckReturn.ViesVatName, "'", "`")
            CheckReturn.ViesVatName = Replace(CheckReturn.ViesVatName, vbLf, " ")
            CheckReturn.ViesVatName = Left(CheckReturn.ViesVatName, 1024).Trim

            CheckReturn.ViesVatAddress = Replace(CheckReturn.ViesVatAddress, "'", "`")
            CheckReturn.ViesVatAddress = Replace(CheckReturn.ViesVatAddress, vbLf, " - ")
            CheckReturn.ViesVatAddress = Left(CheckReturn.ViesVatAddress, 1024).Trim
        End If

    End Sub

End Class
