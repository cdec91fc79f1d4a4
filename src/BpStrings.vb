''' <summary>
''' String helpers of the engine.
''' </summary>
Public Module BpStrings

  ''' <summary>
  ''' The stored configuration's format: the text's UTF-8 bytes as hexadecimal, two digits a byte.
  ''' True decodes a stored value, False encodes a text.
  ''' </summary>
  Public Function DorvadexStringHEX(ByVal psText As String, ByVal pbDecode As Boolean) As String
    psText = If(psText, "")
    If Not pbDecode Then Return BitConverter.ToString(System.Text.Encoding.UTF8.GetBytes(psText)).Replace("-", "")

    Dim aBytes(psText.Length \ 2 - 1) As Byte
    For i As Integer = 0 To aBytes.Length - 1
      aBytes(i) = Convert.ToByte(psText.Substring(2 * i, 2), 16)
    Next
    Return System.Text.Encoding.UTF8.GetString(aBytes)
  End Function

End Module
