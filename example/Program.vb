''' <summary>
''' The library's example: does the host's part (session, applied configuration bits, the answers
''' to the VAT check's questions) and runs one job per command, printing what it says.
''' </summary>
Module Program
  ''' <summary>
  ''' Declared WithEvents so the three subs with Handles clauses get the service's events. It is
  ''' assigned only in the "vies" case and stays Nothing otherwise.
  ''' </summary>
  Private WithEvents m_Vies As BpViesService

  ''' <summary>
  ''' The command is args(0). With no arguments the empty string is used, which falls to the usage
  ''' case and returns 2; every listed command returns 0 once its job ends.
  ''' </summary>
  Function Main(ByVal args As String()) As Integer
    App.Session = 1
    Select Case If(args.Length > 0, args(0), "")
      Case "config"
        Dim oForm As New frmSwConfig
        ' Storing the applied bits in App.AppBits means later reads of that property return them
        ' without reading the stored configuration again.
        AddHandler oForm.SwConfigApplyBits, Sub(sBits As String)
                                              App.AppBits = sBits
                                              Console.WriteLine("SwConfigApplyBits: " & sBits)
                                            End Sub
        Application.Run(oForm)
      Case "vies"
        m_Vies = New BpViesService()
        m_Vies.ViesVatsCheck(args(1), If(args.Length > 2, args(2), ""), RetryAfter:=1)
      Case "validate"
        Console.WriteLine("FE_XmlValidate: " & BpEngine4.FE_XmlValidate(CInt(args(1)), args(2), False, False))
      Case "validate-file"
        Dim sRes As String = BpEngine4.FE_XmlValidateContent(args(1))
        ' An empty string from FE_XmlValidateContent is printed as "valid"; any other text is
        ' printed as returned.
        Console.WriteLine("FE_XmlValidateContent: " & If(sRes = "", "valid", sRes))
      Case "onbuilt"
        BpEngine4.FE_XmlOnBuilt(CInt(args(1)))
        ' Prints any popups FE_XmlOnBuilt left open. MessageForm adds its Label as control 0, so
        ' Controls(0).Text is the message and the form title is its kind.
        For Each oForm As Form In Application.OpenForms
          If oForm.Controls.Count > 0 Then Console.WriteLine(oForm.Text & ": " & oForm.Controls(0).Text)
        Next
        Console.WriteLine("FE_XmlOnBuilt: done")
      Case Else
        Console.WriteLine("usage: config | vies NUMBERS [REQUESTER] | validate SESSION DOCS | validate-file PATH | onbuilt DOC")
        Return 2
    End Select
    Return 0
  End Function

  ''' <summary>
  ''' MessageText is a format string filled from MessageParams split on "|": text "{0} of {1}" with
  ''' params "3|5" prints "3 of 5". Only YES_NO and RETRY_UNDO prompt; "s" in any case sets
  ''' MessageDialogOk True and any other answer sets it False.
  ''' </summary>
  Private Sub m_Vies_VatCheckOnMessage(ByVal MessageType As BpViesService.CheckMessageTypeEnum, ByVal MessageID As Integer, ByVal MessageText As String, ByVal MessageParams As String, ByRef MessageDialogOk As Boolean) Handles m_Vies.VatCheckOnMessage
    If String.IsNullOrEmpty(MessageText) Then Return
    Console.WriteLine("VatCheckOnMessage " & MessageType.ToString() & " " & MessageID & ": " & String.Format(MessageText, MessageParams.Split("|"c)))
    If MessageType = BpViesService.CheckMessageTypeEnum.YES_NO OrElse MessageType = BpViesService.CheckMessageTypeEnum.RETRY_UNDO Then
      Console.Write("(s/n) ")
      MessageDialogOk = (LCase(Console.ReadLine()) = "s")
    End If
  End Sub

  ''' <summary>
  ''' Only "{0}" is replaced by ResultParam. Name and address from the shared CheckReturn are added
  ''' only when VatOk is True, and the request ID only when it is not empty.
  ''' </summary>
  Private Sub m_Vies_VatCheckOnResult(ByVal ResultID As Integer, ByRef ResultText As String, ByVal ResultParam As String) Handles m_Vies.VatCheckOnResult
    Console.WriteLine("VatCheckOnResult " & ResultID & ": " & Replace(ResultText, "{0}", ResultParam) &
                      If(BpViesService.CheckReturn.VatOk, " | " & BpViesService.CheckReturn.ViesVatName & " | " & BpViesService.CheckReturn.ViesVatAddress, "") &
                      If(BpViesService.CheckReturn.ViesVatRequestID <> "", " | " & BpViesService.CheckReturn.ViesVatRequestID, ""))
  End Sub

  Private Sub m_Vies_VatCheckOnError(ByVal ErrorText As String) Handles m_Vies.VatCheckOnError
    Console.WriteLine("VatCheckOnError: " & ErrorText)
  End Sub
End Module
