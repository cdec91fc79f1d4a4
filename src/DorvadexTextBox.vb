''' <summary>
''' The engine's text box: a TextBox with the right margin the forms set.
''' </summary>
Public Class DorvadexTextBox
  Inherits TextBox

  Public Property MarginRight As Integer = 0

End Class
