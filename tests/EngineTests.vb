''' <summary>
''' Checks that content validation stops with its Italian message while AppBits leaves e-invoice
''' services off.
''' </summary>
Public Class EngineTests

  <Fact>
  Public Sub ValidateContentStopsWhileEInvoiceServicesAreOff()
    App.AppBits = "1" & StrDup(96, "0"c)
    Assert.Equal("I servizi telematici per le fatture elettroniche non sono attivi.", BpEngine4.FE_XmlValidateContent("fattura.xml"))
  End Sub

End Class
