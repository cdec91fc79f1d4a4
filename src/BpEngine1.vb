Imports System.Data.SqlClient
Imports VistaDB.Provider

''' <summary>
''' Engine services shared by the library: application state, data access over SQL Server and the
''' system database, conversions, files and the user messages.
''' </summary>
Public Module BpEngine1

#Region " Enums "
  Public Enum AppConvertAsEnum
    AppConvert_Auto
    AppConvert_Text
    AppConvert_Int
  End Enum

  Public Enum AppFileNameTokenEnum
    AppFileNameToken_FileName
  End Enum

  Public Enum AppInfoEnum
    AppInfo_SQLDatabaseRepor
  End Enum

  Public Enum AppDatabaseEnum
    AppSystem
    AppMaster
  End Enum
#End Region

#Region " Application "
  ''' <summary>
  ''' Application state. The server values come from the settings; AppBits is read from the stored
  ''' configuration on first use, and the host sets it again when the configuration is applied.
  ''' </summary>
  Public NotInheritable Class App
    Public Shared Session As Integer = 0
    Public Shared SQLServerName As String = My.Settings.SQLServerName
    Public Shared SQLServerUser As String = My.Settings.SQLServerUser
    Public Shared SQLServerPassword As String = My.Settings.SQLServerPassword
    Public Shared SystemVDB As String = My.Settings.SystemVDB

    Private Shared m_AppBits As String = Nothing

    Public Shared Property AppBits() As String
      Get
        If m_AppBits Is Nothing Then
          ' Same reading as the configuration form: "BITs|Sessions" in DorvadexStringHEX.
          Dim sValue As String = CStr(DbRead(Nothing, "Select CnfValue From dbo.[sys_db_cnf]", DbConnDatabase(AppDatabaseEnum.AppSystem), AppConvertAsEnum.AppConvert_Text))
          m_AppBits = DorvadexStringHEX(sValue, True).Split("|"c)(0)
        End If
        Return m_AppBits
      End Get
      Set(ByVal value As String)
        m_AppBits = value
      End Set
    End Property
  End Class

  Public Function AppInfoGet(ByVal peInfo As AppInfoEnum, ByVal peConvertAs As AppConvertAsEnum, ByVal poDefault As Object) As Object
    Dim oValue As Object = poDefault

    Select Case peInfo
      Case AppInfoEnum.AppInfo_SQLDatabaseRepor : oValue = My.Settings.SQLDatabase
    End Select

    Return CvAs(oValue, peConvertAs)
  End Function

  Public Function IsInternetConnected() As Boolean
    Return My.Computer.Network.IsAvailable
  End Function

  ''' <summary>
  ''' Waits the given milliseconds while the user interface keeps running.
  ''' </summary>
  Public Sub Delay(ByVal piMilliseconds As Integer)
    Dim dEnd As Date = Date.Now.AddMilliseconds(piMilliseconds)

    Do While Date.Now < dEnd
      System.Windows.Forms.Application.DoEvents()
      System.Threading.Thread.Sleep(10)
    Loop
  End Sub
#End Region

#Region " Database - SQL Server "
  Public Function DbConnDatabase(ByVal peDatabase As AppDatabaseEnum) As String
    Select Case peDatabase
      Case AppDatabaseEnum.AppSystem : Return DbConnString(My.Settings.SQLDatabaseSystem)
      Case Else : Return DbConnString(My.Settings.SQLDatabaseMaster)
    End Select
  End Function

  Friend Function DbConnString(ByVal psDatabase As String) As String
    Dim sCnStr As String = "Data Source=" & App.SQLServerName & ";" &
                           "Initial Catalog=" & psDatabase & ";"

    ' A non-empty user name selects SQL login; otherwise Windows integrated security is used.
    If Len(App.SQLServerUser) Then
      sCnStr &= "User Id=" & App.SQLServerUser & ";" &
                "Password=" & App.SQLServerPassword & ";"
    Else
      sCnStr &= "Integrated Security=SSPI;"
    End If

    Return sCnStr
  End Function

  ''' <summary>
  ''' An empty connection string means the company database. With values, psSQL is the name of a
  ''' stored procedure that gets them as parameters in order; without, it runs as given.
  ''' </summary>
  Private Function DbCommand(ByVal psSQL As String, ByVal psDbConn As String, ByVal poValues As Object()) As SqlCommand
    If String.IsNullOrEmpty(psDbConn) Then psDbConn = DbConnString(My.Settings.SQLDatabase)

    Dim oCmd As New SqlCommand(psSQL, New SqlConnection(psDbConn))
    If poValues IsNot Nothing AndAlso poValues.Length > 0 Then
      oCmd.CommandType = CommandType.StoredProcedure
      For Each oValue As Object In poValues
        oCmd.Parameters.Add(New SqlParameter() With {.Value = If(oValue, DBNull.Value)})
      Next
    End If
    oCmd.Connection.Open()

    Return oCmd
  End Function

  ''' <summary>
  ''' Returns the first column of the first row, converted; on an error the message is shown and
  ''' the conversion of Nothing is returned.
  ''' </summary>
  Public Function DbRead(ByVal poOwner As Object, ByVal psSQL As String, Optional ByVal psDbConn As String = "", Optional ByVal peConvertAs As AppConvertAsEnum = AppConvertAsEnum.AppConvert_Auto, Optional ByVal poValues As Object() = Nothing) As Object
    Dim oValue As Object = Nothing

    Try
      Using oCmd As SqlCommand = DbCommand(psSQL, psDbConn, poValues)
        oValue = oCmd.ExecuteScalar()
        oCmd.Connection.Close()
      End Using
    Catch ex As Exception
      ShowErrorPopup(ex.Message)
    End Try

    Return CvAs(oValue, peConvertAs)
  End Function

  Public Function DbExecute(ByVal poOwner As Object, ByVal psSQL As String, ByVal psDbConn As String, ByVal pbErrorShow As Boolean, Optional ByVal poValues As Object() = Nothing) As Boolean
    Try
      Using oCmd As SqlCommand = DbCommand(psSQL, psDbConn, poValues)
        oCmd.ExecuteNonQuery()
        oCmd.Connection.Close()
      End Using
      Return True
    Catch ex As Exception
      If pbErrorShow Then ShowErrorPopup(ex.Message)
      Return False
    End Try
  End Function

  Public Function DbExecute(ByVal poOwner As Object, ByVal psSQL As String, ByVal poValues As Object()) As Boolean
    Return DbExecute(poOwner, psSQL, "", True, poValues)
  End Function

  ''' <summary>
  ''' Opens a reader on the company database; True when it has rows. Close it with DbReaderClose,
  ''' which also closes its connection.
  ''' </summary>
  Public Function DbReaderOpen(ByRef poReader As SqlDataReader, ByVal psSQL As String, ByVal pbErrorShow As Boolean, ByVal poValues As Object()) As Boolean
    Try
      poReader = DbCommand(psSQL, "", poValues).ExecuteReader(CommandBehavior.CloseConnection)
      Return poReader.HasRows
    Catch ex As Exception
      If pbErrorShow Then ShowErrorPopup(ex.Message)
      Return False
    End Try
  End Function

  Public Sub DbReaderClose(ByRef poReader As SqlDataReader)
    If poReader IsNot Nothing Then
      poReader.Close()
      poReader = Nothing
    End If
  End Sub
#End Region

#Region " Database - System "
  Public Function VistaDbReaderOpen(ByRef poReader As VistaDBDataReader, ByVal psSQL As String, ByVal psDbFile As String, ByVal pbErrorShow As Boolean) As Boolean
    Try
      Dim oConn As New VistaDBConnection("Data Source=" & psDbFile)
      oConn.Open()
      poReader = New VistaDBCommand(psSQL, oConn).ExecuteReader(CommandBehavior.CloseConnection)
      Return True
    Catch ex As Exception
      If pbErrorShow Then ShowErrorPopup(ex.Message)
      Return False
    End Try
  End Function

  Public Sub VistaDbReaderClose(ByRef poReader As VistaDBDataReader)
    If poReader IsNot Nothing Then
      poReader.Close()
      poReader = Nothing
    End If
  End Sub

  Public Function VistaDbRead(ByVal psSQL As String, ByVal psDbFile As String, ByVal peConvertAs As AppConvertAsEnum) As Object
    Dim oValue As Object = Nothing

    Try
      Using oConn As New VistaDBConnection("Data Source=" & psDbFile)
        oConn.Open()
        oValue = New VistaDBCommand(psSQL, oConn).ExecuteScalar()
      End Using
    Catch ex As Exception
      ShowErrorPopup(ex.Message)
    End Try

    Return CvAs(oValue, peConvertAs)
  End Function
#End Region

#Region " Conversions and files "
  Public Function CvStr(ByVal poValue As Object, Optional ByVal pbTrim As Boolean = False) As String
    Dim sValue As String = ""

    If poValue IsNot Nothing AndAlso Not IsDBNull(poValue) Then sValue = CStr(poValue)
    If pbTrim Then TrimAllByRef(sValue)

    Return sValue
  End Function

  Public Function CvInt(ByVal poValue As Object) As Integer
    If poValue IsNot Nothing AndAlso Not IsDBNull(poValue) AndAlso IsNumeric(poValue) Then Return CInt(poValue)
    Return 0
  End Function

  Public Function CvAs(ByVal poValue As Object, ByVal peConvertAs As AppConvertAsEnum) As Object
    Select Case peConvertAs
      Case AppConvertAsEnum.AppConvert_Text : Return CvStr(poValue)
      Case AppConvertAsEnum.AppConvert_Int : Return CvInt(poValue)
      Case Else : Return If(IsDBNull(poValue), Nothing, poValue)
    End Select
  End Function

  Public Sub TrimAllByRef(ByRef psText As String)
    psText = If(psText, "").Trim()
  End Sub

  Public Function FileReadBytes(ByVal psFile As String) As Byte()
    Return System.IO.File.ReadAllBytes(psFile)
  End Function

  Public Function FileNameToken(ByVal psFile As String, ByVal peToken As AppFileNameTokenEnum) As String
    Return System.IO.Path.GetFileName(psFile)
  End Function
#End Region

#Region " Messages "
  Private m_WaitForm As Form = Nothing

  ''' <summary>
  ''' Shows the text in the wait box, which stays open until it is called with no text.
  ''' </summary>
  Public Sub ShowMessageWAIT_box(Optional ByVal psText As String = "")
    If String.IsNullOrEmpty(psText) Then
      If m_WaitForm IsNot Nothing Then m_WaitForm.Close()
      m_WaitForm = Nothing
    Else
      If m_WaitForm Is Nothing Then m_WaitForm = MessageForm("Attendere", psText)
      m_WaitForm.Controls(0).Text = psText
      m_WaitForm.Refresh()
    End If
  End Sub

  Public Sub ShowMessageWAIT_popup(ByVal psText As String)
    ShowMessageWAIT_box(psText)
  End Sub

  Public Sub ShowErrorPopup(ByVal psText As String)
    MessageForm("Errore", psText)
  End Sub

  Public Sub ShowMessageALERT_popup(ByVal ParamArray psTexts() As String)
    MessageForm("Attenzione", String.Concat(psTexts))
  End Sub

  Public Sub ShowMessageOk(ByVal poOwner As IWin32Window, ByVal psText As String)
    MessageBox.Show(poOwner, psText, "Informazione", MessageBoxButtons.OK, MessageBoxIcon.Information)
  End Sub

  ''' <summary>
  ''' A popup that does not stop the caller: it stays on top until the user closes it.
  ''' </summary>
  Private Function MessageForm(ByVal psTitle As String, ByVal psText As String) As Form
    Dim oForm As New Form With {.Text = psTitle, .TopMost = True, .ShowInTaskbar = False, .Size = New Size(420, 140),
                                .FormBorderStyle = FormBorderStyle.FixedToolWindow, .StartPosition = FormStartPosition.CenterScreen}
    oForm.Controls.Add(New Label With {.Text = psText, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
    oForm.Show()
    oForm.Refresh()
    Return oForm
  End Function
#End Region

End Module
