Imports System.Configuration

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The test host on Mono does not load the tests' .config, so its settings are applied here (App's too, which may be filled
''' before), and relative paths are taken from the repository root, as in the example run by run.sh.
''' </summary>
Public Module TestSetup
  Private m_Done As Boolean = False

  ' The library's settings class is Friend: its values are reached through this indexer.
  Public ReadOnly Settings As ApplicationSettingsBase = Type.GetType("DORVADEX.My.MySettings, DORVADEX").GetProperty("Default").GetValue(Nothing)

  Public Sub Configure()
    If m_Done Then Return
    m_Done = True
    Dim sAssembly As String = New Uri(GetType(TestSetup).Assembly.CodeBase).LocalPath
    Environment.CurrentDirectory = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(sAssembly), "..", "..", "..", ".."))
    Dim oSection As ClientSettingsSection = ConfigurationManager.OpenExeConfiguration(sAssembly).GetSectionGroup("applicationSettings").Sections("DORVADEX.My.MySettings")
    For Each oSetting As SettingElement In oSection.Settings
      Settings(oSetting.Name) = oSetting.Value.ValueXml.InnerText
    Next
    App.SQLServerName = Settings("SQLServerName")
    App.SQLServerUser = Settings("SQLServerUser")
    App.SQLServerPassword = Settings("SQLServerPassword")
    App.SystemVDB = Settings("SystemVDB")
  End Sub

  ''' <summary>
  ''' An open connection to a database of the SQL Server stand-in, for the tests' own rows.
  ''' </summary>
  Public Function Connect(ByVal psDatabase As String) As SqlClient.SqlConnection
    Dim oConn As New SqlClient.SqlConnection("Data Source=" & App.SQLServerName & ";Initial Catalog=" & psDatabase & ";User Id=" & App.SQLServerUser & ";Password=" & App.SQLServerPassword)
    oConn.Open()
    Return oConn
  End Function
End Module
