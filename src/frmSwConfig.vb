' Lets the user choose which application modules are enabled and how many sessions are allowed,
' stores both as one encoded configuration value, and saves a licence code. On construction
' Me_Init reads the stored value, turns its bit string into comma-separated module IDs through
' Bits_Tokens, and checks the matching list entries. Apply runs the reverse path: ListBox_Tokens
' collects the checked IDs, Tokens_Bits maps each one to its BitID position in a 97-character
' string, and the result is written back and raised through SwConfigApplyBits. Both conversions
' depend on the AppModule table to map module IDs to bit positions.
Option Explicit On
Imports BpEngine1
Imports BpStrings
Imports VistaDB.Provider
Public Class frmSwConfig

#Region "Events"

  ''' <summary>
  ''' Raised only when the save succeeds, and it carries the plain 97-character bit string, not the
  ''' encoded stored value.
  ''' </summary>
  Public Event SwConfigApplyBits(ByVal BITs As String)

#End Region

#Region "Form"

  Public Sub New()

    ' La chiamata è richiesta da Progettazione Windows Form.
    InitializeComponent()
    Me_Init()

  End Sub
  Private Sub cmdClose_Click(sender As Object, e As System.EventArgs)

    Me.Close()
    Me.Dispose()

  End Sub
  ''' <summary>
  ''' Must run after InitializeComponent because it fills lstModules and cmbSessions from the stored
  ''' configuration.
  ''' </summary>
  Private Sub Me_Init()

    Me.Cursor = Cursors.WaitCursor

    Dim DbConn As String = DbConnDatabase(AppDatabaseEnum.AppSystem)
    Dim SQL_Modules As String = "Select ModuleID + ': ' + ModuleDes From [AppModule] Where IsNull(ModuleHide, 0) = 0 Order By SortID"

    Dim DbValue As Object = DbRead(Me, "Select CnfValue From dbo.[sys_db_cnf]", DbConn, AppConvertAsEnum.AppConvert_Text)
    ' The stored value is "BITs|Sessions" passed through DorvadexStringHEX. True is used here and
    ' False when saving, so the two calls must stay paired.
    DbValue = DorvadexStringHEX(CStr(DbValue), True)
    Dim DbValue_BITs As String = DbValue.Split("|"c)(0)
    ' The '|' added keeps index 1 present when no configuration is stored yet, as on first run;
    ' the sessions then read 0.
    Dim DbValue_Sessions As Integer = CvInt((DbValue & "|").Split("|"c)(1))
    ' Yields the IDs of the enabled modules joined by commas, such as "BB,VV", or an empty string
    ' when no bit is set.
    Dim BITs_ModuleIDs As String = Bits_Tokens(DbValue_BITs)

    Dim VistaDbReader As VistaDBDataReader = Nothing
    Dim VistaDbReaderText As String
    Dim VistaDbReaderToken As String
    Dim VistaDbReaderRecIndex As Integer
    Dim VistaDbReaderCheck As Boolean

    lstModules.Items.Clear()

    If VistaDbReaderOpen(VistaDbReader, SQL_Modules, App.SystemVDB, False) = True Then

      VistaDbReaderText = ""
      VistaDbReaderToken = ""
      VistaDbReaderRecIndex = 0
      VistaDbReaderCheck = False

      Do While VistaDbReader.Read

        VistaDbReaderText = CvAs(VistaDbReader.Item(0), AppConvertAsEnum.AppConvert_Text)
        ' Wrapping the ID in commas makes the match cover a whole token, so "A2" cannot match
        ' inside another ID.
        VistaDbReaderToken = "," & VistaDbReaderText.Split(":"c)(0) & ","
        VistaDbReaderCheck = (InStr(BITs_ModuleIDs, VistaDbReaderToken, CompareMethod.Text) <> 0)

        With lstModules
          ' Items.Add returns the index of the new item, and that index is used to set its check
          ' state.
          VistaDbReaderRecIndex = .Items.Add(VistaDbReaderText)
          .SetItemChecked(VistaDbReaderRecIndex, VistaDbReaderCheck)
        End With

      Loop

    End If

    VistaDbReaderClose(VistaDbReader)
    lstModules.SelectionMode = SelectionMode.One
    lstModules.Enabled = True

    cmbSessions.Items.Clear()
    ' The combo offers only 1 to 50 sessions.
    For SessionIndex As Integer = 1 To 50
      cmbSessions.Items.Add(SessionIndex)
    Next
    ' A stored count of zero or less, which includes the first run, becomes 1.
    DbValue_Sessions = IIf(DbValue_Sessions <= 0, 1, DbValue_Sessions)
    cmbSessions.SelectedItem = DbValue_Sessions

    ' ListBox_TokensCheck sets every item's check state again against a comma-padded list, so when
    ' any IDs were decoded it replaces the state set in the read loop.
    If Not String.IsNullOrEmpty(BITs_ModuleIDs) = True Then
      ListBox_TokensCheck(BITs_ModuleIDs)
    End If

    Me.Cursor = Cursors.Default

  End Sub
#End Region

#Region "Modules"

  Private Sub ModulesBaseSet_Click(sender As Object, e As System.EventArgs) Handles ModulesBaseSet.Click

    For I As Integer = 0 To lstModules.Items.Count - 1
      lstModules.SetItemChecked(I, False)
    Next

    ' Unchecks everything and then checks a fixed base set of module IDs. IDs that are not in the
    ' list are ignored.
    Me.ListBox_TokensCheck("BB,BX,VV,V3,V4,AA,A2,A3,MM,CG,C1")

  End Sub
  Private Sub lstModulesCheckAll_CheckedChanged(sender As Object, e As System.EventArgs) Handles lstModulesCheckAll.CheckedChanged

    ' An indeterminate state counts as unchecked.
    Dim lstModulesCheck As Boolean = (lstModulesCheckAll.CheckState = CheckState.Checked)

    For I As Integer = 0 To lstModules.Items.Count - 1
      lstModules.SetItemChecked(I, lstModulesCheck)
    Next

  End Sub
  Private Sub cmdApply_Click(sender As Object, e As System.EventArgs) Handles cmdApply.Click

    Me.Cursor = Cursors.WaitCursor

    Dim DbConn As String = DbConnDatabase(AppDatabaseEnum.AppSystem)

    Dim DbValue_Tokens As String = ListBox_Tokens()
    Dim DbValue_BITs As String = Tokens_Bits(DbValue_Tokens)
    ' The session count is taken from the combo's text.
    Dim DbValue_Sessions As String = cmbSessions.Text
    Dim DbValue_CnfDate As String = Format(Date.Now, "dd/MM/yyyy")
    ' For example, bits "1…1" and 5 sessions give "1…1|5" before encoding.
    Dim DbValue As String = DbValue_BITs & "|" & DbValue_Sessions
    DbValue = DorvadexStringHEX(DbValue, False)

    ' Deleting before inserting keeps the table to one row, which Me_Init reads without a filter.
    Dim SQL_CreateCommand As String = "Delete dbo.[sys_db_cnf]; " & _
                                      "Insert dbo.[sys_db_cnf](CnfDate, CnfValue) " & _
                                      "Values('" & DbValue_CnfDate & "','" & DbValue & "')"
    If DbExecute(Me, SQL_CreateCommand, DbConn, True) = True Then
      RaiseEvent SwConfigApplyBits(DbValue_BITs)
    End If

    Me.Cursor = Cursors.Default

  End Sub
  ''' <summary>
  ''' Matching ignores case. For example, "BB,VV" becomes ",BB,VV,", so the item "VV: …" matches
  ''' ",VV," and "V3" does not. Every item is set, so any item not listed ends up unchecked.
  ''' </summary>
  Private Sub ListBox_TokensCheck(ByVal psTokens As String)

    Dim ModuleID As String = ""
    Dim ModuleCheck As Boolean = False

    psTokens = "," & psTokens & ","

    For Index As Integer = 0 To lstModules.Items.Count - 1
      ' The ID is the text before the first colon of the "ModuleID: ModuleDes" item.
      ModuleID = lstModules.Items(Index).ToString.Split(":"c)(0).Trim
      ModuleCheck = (InStr(psTokens, "," & ModuleID & ",", CompareMethod.Text) > 0)
      lstModules.SetItemChecked(Index, ModuleCheck)
    Next

  End Sub
  ''' <summary>
  ''' Returns the checked IDs joined by commas in list order, such as "BB,VV", or "" when no item is
  ''' checked.
  ''' </summary>
  Private Function ListBox_Tokens() As String

    Dim psTokens As String = ""
    Dim ModuleID As String = ""

    For Index As Integer = 0 To lstModules.Items.Count - 1
      If lstModules.GetItemChecked(Index) = True Then
        ModuleID = lstModules.Items(Index).ToString.Split(":"c)(0).Trim
        If Not String.IsNullOrEmpty(ModuleID) = True Then
          psTokens &= "," & ModuleID
        End If
      End If
    Next

    If Not String.IsNullOrEmpty(psTokens) = True Then
      ' Mid from position 2 drops the leading comma.
      psTokens = Mid(psTokens, 2)
    End If

    Return psTokens

  End Function
  ''' <summary>
  ''' Positions in the string are 1-based. Positions 1, 50 and 97 are always set to "1", and
  ''' Bits_Tokens skips them when it decodes.
  ''' </summary>
  Private Function Tokens_Bits(ByVal psTokens As String) As String

    Dim psRetValue As String = StrDup(97, "0"c)
    Dim BitID As Integer = 0
    Dim SRV_SqlText As String = "Select BitID From [AppModule] Where ModuleID = '{TOKEN}' And IsNull(ModuleHide, 0) = 0"

    Mid(psRetValue, 1, 1) = "1"
    Mid(psRetValue, 50, 1) = "1"
    Mid(psRetValue, 97, 1) = "1"

    For Each Token As String In psTokens.Split(","c)
      Token = Token.Trim
      If Not String.IsNullOrEmpty(Token) = True Then
        ' Single quotes in the token are doubled before it is placed in the query.
        BitID = VistaDbRead(Replace(SRV_SqlText, "{TOKEN}", Replace(Token, "'", "''"), 1, -1, CompareMethod.Text), App.SystemVDB, AppConvertAsEnum.AppConvert_Int)
        ' A BitID of 0 means no visible module has that ID, so nothing is set. A BitID of 12 sets
        ' the 12th character.
        If Not BitID = 0 Then Mid(psRetValue, BitID, 1) = "1"
      End If
    Next

    Return psRetValue

  End Function
  ''' <summary>
  ''' Each "1" outside positions 1, 50 and 97 is looked up as a BitID. For example, a "1" at
  ''' position 12 yields the ModuleID whose BitID is 12. Bits with no visible module are dropped,
  ''' and an empty input returns "".
  ''' </summary>
  Private Function Bits_Tokens(ByVal psBits As String) As String

    Dim psRetValue As String = ""
    Dim SRV_SqlText As String = "Select ModuleID From [AppModule] Where BitID = {BIT} And IsNull(ModuleHide, 0) = 0"

    For I As Integer = 1 To Len(psBits)
      Select Case I
        Case 1, 50, 97
        Case Else
          If Mid(psBits, I, 1) = "1" Then
            Dim Token As String = ""
            Token = VistaDbRead(Replace(SRV_SqlText, "{BIT}", I.ToString), App.SystemVDB, AppConvertAsEnum.AppConvert_Text)
            If Not String.IsNullOrEmpty(Token) = True Then
              psRetValue &= "," & Token
            End If
          End If
      End Select
    Next

    If Not String.IsNullOrEmpty(psRetValue) = True Then
      psRetValue = Mid(psRetValue, 2)
    End If

    Return psRetValue

  End Function

#End Region

#Region "Licence"

  ''' <summary>
  ''' Writes the licence code as the only row of a table in the master database. Empty text does
  ''' nothing.
  ''' </summary>
  Private Sub cmdApplyLicence_Click(sender As Object, e As EventArgs) Handles cmdApplyLicence.Click

    Me.Cursor = Cursors.WaitCursor

    Dim DbConn As String = DbConnDatabase(AppDatabaseEnum.AppMaster)

    ListBox_Tokens()
    Dim LicenceCode As Object = txtLicence.Text
    If Not IsDBNull(LicenceCode) AndAlso LicenceCode <> "" Then

      Dim SQL_CreateCommand As String = "Delete dbo.[sys_setup_id]; " & _
                                        "Insert dbo.[sys_setup_id](SetupID) " & _
                                        "Values('" & Replace(CStr(LicenceCode), "'", "''") & "')"

      ' The message tells the user the licence takes effect at the next restart of the software.
      ShowMessageOk(Me, "Licenza inserita, sarà attiva al prossimo riavvio del software.")
      DbExecute(Me, SQL_CreateCommand, DbConn, True)
      Me.Close()

    End If

    Me.Cursor = Cursors.Default

  End Sub

#End Region

  ''' <summary>
  ''' Mono 6.8 no longer hands a URL to the desktop's opener (xdg-open) from Process.Start, so
  ''' there it is called directly.
  ''' </summary>
  Private Sub UrlOpen(ByVal psUrl As String)
    ' The normal shell open is tried first on every platform.
    Try
      System.Diagnostics.Process.Start(psUrl)
    Catch ex As System.ComponentModel.Win32Exception When Environment.OSVersion.Platform = PlatformID.Unix
      ' The When filter limits the fallback to Unix, so elsewhere the exception propagates. The
      ' URL is quoted so that it reaches xdg-open as a single argument.
      System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("xdg-open", """" & psUrl & """") With {.UseShellExecute = False})
    End Try
  End Sub

  ''' <summary>
  ''' Each link label passes a fixed URI to UrlOpen: tel, https or mailto.
  ''' </summary>
  Private Sub linkInfoNumber_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkInfoNumber.LinkClicked

    Call UrlOpen("tel:0100000000")

  End Sub

  Private Sub linkInfoWebsite_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkInfoWebsite.LinkClicked

    Call UrlOpen("https://www.fabrikam.example/Contatti")

  End Sub

  Private Sub linkInfoEmail_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkInfoEmail.LinkClicked

    Call UrlOpen("mailto:info@fabrikam.example?subject=Rinnovo%20Licenza%20BEE.P&cc=backoffice@fabrikam.example")

  End Sub

End Class
