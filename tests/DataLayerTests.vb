Imports System.Data.SqlClient
Imports System.Linq

' The data layer (BpEngine1 over SqlClient) as the jobs call it, through the SQL Server stand-in and
' MariaDB; and J1 stopped by its licence check.
Public Class DataLayerTests
  ' Longer than 4000 characters, so it travels as nvarchar(max).
  Private Shared ReadOnly Xml As String = "<FatturaElettronica>" & StrDup(5000, "à"c) & "</FatturaElettronica>"

  ''' <summary>
  ''' xUnit builds a new instance for each test method, so this setup runs before every test in the
  ''' class.
  ''' </summary>
  Public Sub New()
    TestSetup.Configure()
  End Sub

  ' Two new documents, inserted with parameterized SqlClient; their DocUniq.
  Private Shared Function NewDocs() As Integer()
    Using c As SqlConnection = Connect("BpData")
      ' ToArray forces both inserts while the connection is still open; a lazy sequence returned
      ' out of the Using would run against a disposed connection.
      Return Enumerable.Range(1, 2).Select(
        Function(i)
          ' The batch's second statement returns the id the insert just generated, and
          ' ExecuteScalar reads that first value.
          Dim cmd As New SqlCommand("Insert Into [FepaDoc] (DocFileName, DocFileXML) Values (@n, @x); Select Last_Insert_Id()", c)
          cmd.Parameters.AddWithValue("@n", "IT01234567890_D" & i & ".xml")
          cmd.Parameters.AddWithValue("@x", Xml)
          Return CInt(cmd.ExecuteScalar())
        End Function).ToArray()
    End Using
  End Function

  <Fact>
  Public Sub DbReadOfAProcedureGivesTheSettingsValue()
    ' The setting name is the procedure's only argument, and AppConvert_Int turns the value read
    ' into the Integer 2.
    Assert.Equal(2, DbRead(Nothing, "dbo.[uspEnvironRead]", "", AppConvertAsEnum.AppConvert_Int, New Object() {"AppFepaSendTimeout"}))
  End Sub

  <Fact>
  Public Sub ReaderOverAProcedureGivesTheListedDocumentsInOrder()
    Dim docs As Integer() = NewDocs()
    Dim r As SqlDataReader = Nothing
    Dim got As New List(Of String)
    Assert.True(DbReaderOpen(r, "dbo.[uspFepaXML_validate]", True, New Object() {docs(1) & ";" & docs(0)}))
    While r.Read()
      ' Each row becomes "id name True/False", where the flag shows whether the 5000-character XML
      ' came back unchanged.
      got.Add(CvInt(r.Item("DocUniq")) & " " & CvStr(r.Item("DocFileName")) & " " & (CvStr(r.Item("DocFileXML")) = Xml))
    End While
    DbReaderClose(r)
    Assert.Equal({docs(0) & " IT01234567890_D1.xml True", docs(1) & " IT01234567890_D2.xml True"}, got)
  End Sub

  <Fact>
  Public Sub ReaderOverGivenTextGivesNullsAsEmpty()
    Dim docs As Integer() = NewDocs()
    Dim r As SqlDataReader = Nothing
    ' False marks plain text rather than a procedure name, so the parameter array is empty;
    ' ValidResult was never set by NewDocs.
    Assert.True(DbReaderOpen(r, "Select DocFileName, ValidResult From dbo.[FepaDoc] Where DocUniq In(" & docs(0) & ")", False, New Object() {}))
    Assert.True(r.Read())
    ' The NULL ValidResult is read as an empty string, so nothing follows the bar.
    Assert.Equal("IT01234567890_D1.xml|", CvStr(r.Item(0)) & "|" & CvStr(r.Item(1)))
    ' Only one id is in the In list, so a second Read must find no row.
    Assert.False(r.Read())
    DbReaderClose(r)
  End Sub

  <Fact>
  Public Sub ConfigurationBatchReplacesTheStoredRow()
    Dim conn As String = DbConnDatabase(AppDatabaseEnum.AppSystem)
    Dim batch As String = "Delete dbo.[sys_db_cnf]; Insert dbo.[sys_db_cnf](CnfDate, CnfValue) Values('{0}','{1}')"
    ' The stored date and value are kept so the Finally block can put the seeded row back.
    Dim seedDate As String = CStr(DbRead(Nothing, "Select CnfDate From dbo.[sys_db_cnf]", conn, AppConvertAsEnum.AppConvert_Text))
    Dim seed As String = CStr(DbRead(Nothing, "Select CnfValue From dbo.[sys_db_cnf]", conn, AppConvertAsEnum.AppConvert_Text))
    Try
      Assert.True(DbExecute(Nothing, String.Format(batch, "01/02/2025", "317C31"), conn, True))
      ' The batch deletes every row before its single insert, so the count is 1 and Max gives the
      ' inserted value.
      Assert.Equal("1 317C31", DbRead(Nothing, "Select Concat(Count(*), ' ', Max(CnfValue)) From dbo.[sys_db_cnf]", conn, AppConvertAsEnum.AppConvert_Text))
    Finally
      ' This runs even when an assertion fails, so later tests see the original configuration.
      DbExecute(Nothing, String.Format(batch, seedDate, seed), conn, True)
    End Try
  End Sub

  <Fact>
  Public Sub FailingStatementShowsTheServersMessage()
    Assert.False(DbExecute(Nothing, "Insert dbo.[NoSuchTable](x) Values(1)", DbConnDatabase(AppDatabaseEnum.AppSystem), True))
    ' The failure is shown in a form titled "Errore", and the newest such form is the one this
    ' statement opened.
    Dim popup As Form = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.Text = "Errore")
    ' The message names the BpDataSystem database, so it is the server's own text passed through
    ' unchanged.
    Assert.Contains("Table 'BpDataSystem.NoSuchTable' doesn't exist", popup.Controls(0).Text)
    ' Closing the popup keeps later tests from finding it in OpenForms.
    popup.Close()
  End Sub

  <Fact>
  Public Sub ValidationWithEInvoiceServicesOffStoresMinus3ForItsDocuments()
    Dim docs As Integer() = NewDocs()
    ' Only the first of the 97 bits is set, leaving the e-invoice services off.
    App.AppBits = "1" & StrDup(96, "0"c)
    Assert.Equal(-3, BpEngine4.FE_XmlValidate(7, docs(0) & ";" & docs(1), False, True))
    Dim stored As String = CStr(DbRead(Nothing, "Select Group_Concat(Concat(ValidSession, ValidNotify, ValidResult) Order By DocUniq) From dbo.[FepaDoc] Where DocUniq In(" & docs(0) & "," & docs(1) & ")", "", AppConvertAsEnum.AppConvert_Text))
    ' Each document stores session 7, notify 1 and result -3, concatenated as "71-3" and joined by
    ' a comma in DocUniq order.
    Assert.Equal("71-3,71-3", stored)
  End Sub
End Class
