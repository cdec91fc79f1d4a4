Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection

' J7, J8: the software configuration form, created, handled and shown as the example does, over the
' system database file (db/system.sql), the SQL Server stand-in and stubs/xdg-open. Each test puts
' back the stored configuration and empties the licence code.
Public Class SwConfigTests
  Implements IDisposable

  ' The catalogue's visible modules in SortID order (XD is hidden).
  Private Shared ReadOnly Listed As String() = {"BB", "FE", "BX", "PR", "VV", "V3", "V4", "AA", "A2", "A3", "MM", "CG", "C1", "CS"}
  ''' <summary>
  ''' The first sys_db_cnf row (CnfDate, CnfValue) as found before the test; Dispose writes it back.
  ''' </summary>
  Private ReadOnly Kept As Object()
  ''' <summary>
  ''' The form last opened by Open. It is disposed when replaced and again in Dispose.
  ''' </summary>
  Private Form As frmSwConfig
  ''' <summary>
  ''' The bit string received by the last SwConfigApplyBits event.
  ''' </summary>
  Private AppliedBits As String
  Private Closer As Timer
  ''' <summary>
  ''' The number of modal boxes the Closer timer has closed.
  ''' </summary>
  Private BoxesClosed As Integer

  Public Sub New()
    TestSetup.Configure()
    ' One row must exist here: with none, Read returns False and reading r(0) throws.
    Using c = Connect("BpDataSystem"), r = New SqlCommand("Select CnfDate, CnfValue From [sys_db_cnf]", c).ExecuteReader()
      r.Read()
      Kept = {r(0), r(1)}
    End Using
  End Sub

  ''' <summary>
  ''' xUnit disposes each test's class instance, so every test starts from the saved configuration.
  ''' The table is replaced by the kept row, and sys_setup_id is emptied of any licence code.
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    If Closer IsNot Nothing Then Closer.Dispose()
    If Form IsNot Nothing Then Form.Dispose()
    Using c = Connect("BpDataSystem")
      Call New SqlCommand("Delete From [sys_db_cnf]", c).ExecuteNonQuery()
      Dim cmd As New SqlCommand("Insert Into [sys_db_cnf] (CnfDate, CnfValue) Values (@d, @v)", c)
      cmd.Parameters.AddWithValue("@d", Kept(0))
      cmd.Parameters.AddWithValue("@v", Kept(1))
      cmd.ExecuteNonQuery()
    End Using
    Using c = Connect("BpDataMaster")
      Call New SqlCommand("Delete From [sys_setup_id]", c).ExecuteNonQuery()
    End Using
  End Sub

  ' As the example: created, its handler attached, shown.
  Private Function Open() As frmSwConfig
    ' Disposing the previous form lets a test reopen the form to see what it reads back from the
    ' database.
    If Form IsNot Nothing Then Form.Dispose()
    Form = New frmSwConfig
    AddHandler Form.SwConfigApplyBits, Sub(bits) AppliedBits = bits
    Form.Show()
    ' DoEvents processes the messages queued by Show before the test inspects the controls.
    Application.DoEvents()
    Return Form
  End Function

  ' The stored configuration, decoded here from its two uppercase hex digits a character.
  Private Shared Function Stored() As String
    Using c = Connect("BpDataSystem")
      Dim hex As String = CStr(New SqlCommand("Select CnfValue From [sys_db_cnf]", c).ExecuteScalar())
      Assert.Matches("^([0-9A-F]{2})+$", hex)
      ' Each pair of hex digits is one character code. For example, "3130" gives "10".
      Return String.Concat(Enumerable.Range(0, hex.Length \ 2).Select(Function(i) ChrW(Convert.ToInt32(hex.Substring(2 * i, 2), 16))))
    End Using
  End Function

  ' 97 bits: 1, 50, 97 and the given ones on.
  Private Shared Function Bits(ParamArray ids As Integer()) As String
    ' Positions 1, 50 and 97 are always on. For example, Bits(2, 6, 51) starts "110001" and also
    ' has ones at 50, 51 and 97.
    Return String.Concat(Enumerable.Range(1, 97).Select(Function(i) If(i = 1 OrElse i = 50 OrElse i = 97 OrElse ids.Contains(i), "1", "0")))
  End Function

  Private Shared Function IdOf(item As Object) As String
    ' IdOf returns the text before the first colon. For example, "BB: Base anagrafiche" gives
    ' "BB".
    Return item.ToString().Split(":"c)(0)
  End Function

  Private Shared Function CheckedIDs(f As frmSwConfig) As String()
    Return f.lstModules.CheckedItems.Cast(Of Object)().Select(AddressOf IdOf).ToArray()
  End Function

  Private Shared Sub Check(f As frmSwConfig, ParamArray ids As String())
    For i As Integer = 0 To f.lstModules.Items.Count - 1
      ' Check only sets items, never clears them, so items already checked stay checked.
      If ids.Contains(IdOf(f.lstModules.Items(i))) Then f.lstModules.SetItemChecked(i, True)
    Next
  End Sub

  ' A user's click on a control, shown or hidden (PerformClick skips hidden ones).
  Private Shared Sub Click(c As Control)
    ' Reflection reaches Control's protected OnClick, which raises Click directly.
    GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
  End Sub

  ' Closes, from a WinForms timer, each modal message box opened over the form, as the user would.
  Private Sub CloseBoxes(owner As Form)
    ' A WinForms Timer ticks on the UI thread. It therefore still fires every 200 ms while a modal
    ' box runs its own message loop inside PerformClick.
    Closer = New Timer With {.Interval = 200}
    AddHandler Closer.Tick, Sub()
                  ' The matches are copied with ToList before closing, because closing a form
                  ' removes it from OpenForms. The owner and any non-modal forms are left open.
                  For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o IsNot owner AndAlso o.Modal).ToList()
                    box.Close()
                    BoxesClosed += 1
                  Next
                End Sub
    Closer.Start()
  End Sub

  <Fact>
  Public Sub Opening_ListsVisibleModulesInSortOrder_CheckedFromSeed()
    Dim seed As String() = Stored().Split("|"c)
    ' The seed holds only the three fixed bits, so no module starts checked.
    Assert.Equal(Bits(), seed(0))
    Dim f = Open()
    Assert.Equal(Listed, f.lstModules.Items.Cast(Of Object)().Select(AddressOf IdOf).ToArray())
    Assert.Equal("BB: Base anagrafiche", f.lstModules.Items(0))
    Assert.Empty(CheckedIDs(f))
    Assert.Equal(Enumerable.Range(1, 50).ToArray(), f.cmbSessions.Items.Cast(Of Integer)().ToArray())
    ' The combo lists sessions 1 to 50 and selects the count stored after "|".
    Assert.Equal(CInt(seed(1)), f.cmbSessions.SelectedItem)
  End Sub

  <Fact>
  Public Sub Opening_StoredCountZeroOrNoConfiguration_SelectsOne()
    Using c = Connect("BpDataSystem")
      ' "<97 bits>|" is 196 hex digits; "30" is "0".
      Call New SqlCommand("Update [sys_db_cnf] Set CnfValue = Concat(Left(CnfValue, 196), '30')", c).ExecuteNonQuery()
    End Using
    ' A stored count of 0 is not in the list, so the form selects 1.
    Assert.Equal(1, Open().cmbSessions.SelectedItem)

    Using c = Connect("BpDataSystem")
      ' With no configuration row at all, the form also opens with 1 selected and nothing checked.
      Call New SqlCommand("Delete From [sys_db_cnf]", c).ExecuteNonQuery()
    End Using
    Dim f = Open()
    Assert.Equal(1, f.cmbSessions.SelectedItem)
    Assert.Empty(CheckedIDs(f))
  End Sub

  <Fact>
  Public Sub Apply_StoresBitsAndSessions_AndOpeningChecksThem()
    Dim f = Open()
    Check(f, "BB", "V4", "CS")
    f.cmbSessions.SelectedItem = 12
    Click(f.Controls("cmdApply"))
    ' BB, V4 and CS become bit positions 2, 6 and 51. The stored value is the bits, "|" and the
    ' session count, while the event carries only the bits.
    Assert.Equal(Bits(2, 6, 51) & "|12", Stored())
    Assert.Equal(Bits(2, 6, 51), AppliedBits)

    f = Open()
    Assert.Equal({"BB", "V4", "CS"}, CheckedIDs(f))
    Assert.Equal(12, f.cmbSessions.SelectedItem)
  End Sub

  <Fact>
  Public Sub ModulesBaseSet_ChecksTheBaseModulesOnly()
    Dim f = Open()
    Check(f, "PR", "CS")
    Click(f.Controls("ModulesBaseSet"))
    ' The base set unchecks what is outside it: PR and CS, checked just before, end up unchecked.
    Assert.Equal({"BB", "BX", "VV", "V3", "V4", "AA", "A2", "A3", "MM", "CG", "C1"}, CheckedIDs(f))
  End Sub

  <Fact>
  Public Sub CheckAll_ChecksThenUnchecksEveryModule()
    Dim f = Open()
    Dim all = DirectCast(f.Controls("lstModulesCheckAll"), CheckBox)
    all.Checked = True
    Assert.Equal(Listed, CheckedIDs(f))
    all.Checked = False
    Assert.Empty(CheckedIDs(f))
  End Sub

  <Fact>
  Public Sub ApplyLicence_StoresTheCode_AndCloses()
    Dim f = Open()
    ' The quote in the code must reach the database unchanged.
    f.txtLicence.Text = "AB'12-CD"
    ' The timer starts before the click because PerformClick does not return until the
    ' confirmation box is closed.
    CloseBoxes(f)
    f.cmdApplyLicence.PerformClick()
    Assert.Equal(1, BoxesClosed)
    Assert.True(f.IsDisposed)
    Using c = Connect("BpDataMaster")
      Assert.Equal("AB'12-CD", New SqlCommand("Select SetupID From [sys_setup_id]", c).ExecuteScalar())
    End Using
  End Sub

  <Fact>
  Public Sub ApplyLicence_Empty_StoresNothing_AndStaysOpen()
    Dim f = Open()
    CloseBoxes(f)
    f.cmdApplyLicence.PerformClick()
    ' With an empty code, no box opens, nothing is stored and the form stays visible.
    Assert.Equal(0, BoxesClosed)
    Assert.True(f.Visible)
    Using c = Connect("BpDataMaster")
      Assert.Equal(0, CInt(New SqlCommand("Select Count(*) From [sys_setup_id]", c).ExecuteScalar()))
    End Using
  End Sub

  <Fact>
  Public Sub Links_HandTheirUrlToTheOpener()
    Dim log As String = Path.Combine(Path.GetTempPath(), "swconfig-xdg-open.log")
    File.Delete(log)
    ' The test expects the opener to append each URL it receives to the file named by
    ' XDG_OPEN_LOG. Deleting the file first means only this test's lines count.
    Environment.SetEnvironmentVariable("XDG_OPEN_LOG", log)
    Dim f = Open()
    For Each link As LinkLabel In {f.linkInfoNumber, f.linkInfoWebsite, f.linkInfoEmail}
      ' OnLinkClicked is protected, so it is invoked by reflection with each label's first link.
      GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
    Next
    ' The log is polled every 100 ms, at most 50 times (about 5 s), until it holds three lines.
    For i As Integer = 1 To 50
      If File.Exists(log) AndAlso File.ReadAllLines(log).Length >= 3 Then Exit For
      Threading.Thread.Sleep(100)
    Next
    ' Ordinal sorting makes the comparison independent of the order in which the lines were
    ' written.
    Assert.Equal({"https://www.fabrikam.example/Contatti", "mailto:info@fabrikam.example?subject=Rinnovo%20Licenza%20BEE.P&cc=backoffice@fabrikam.example", "tel:0100000000"},
          File.ReadAllLines(log).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray())
  End Sub
End Class
