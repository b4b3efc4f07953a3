' Wraps SQL Server access for the rest of the program. The constructor checks a caller key and
' sets the connection string. Each Execute method then opens a new connection through
' OpenConnection, runs one command and closes the connection in its Finally block through
' CloseConnection. oCnn and oCmd are single fields that each call overwrites, and ExecuteDR alone
' leaves its connection open for the reader it returns. Database errors are logged through
' Util.LogError with a numeric code and turned into -1, Nothing or an empty result, while the
' constructor and the time-parsing helpers log and rethrow. The date and time helpers read the
' current time through a database query and normalise typed times to HH:mm or HH:mm M/d/yyyy text.
Imports System.Data.SqlClient
Imports System.Configuration
Imports PRIRAREN.Security
Imports System.ComponentModel

Public Class DataAccess
       Inherits System.ComponentModel.Component

       ''' <summary>
       ''' Set only by the ConnectionString setter and read by OpenConnection each time it builds a
       ''' connection.
       ''' </summary>
       Private sConnString As String
       ''' <summary>
       ''' Holds one connection at a time: OpenConnection replaces it on every call and
       ''' CloseConnection disposes it and sets it to Nothing.
       ''' </summary>
       Private oCnn As SqlConnection
       ''' <summary>
       ''' Used only to run Decrypt on the connection string, whether it comes from the caller or
       ''' from configuration.
       ''' </summary>
       Private oSecurity As New Security("PLACEHOLDER-ACCESS-KEY")
       ''' <summary>
       ''' Shared by ExecuteNonQuery, ExecuteScalar and ExecuteDR, each of which assigns a new
       ''' command here before using it.
       ''' </summary>
       Private oCmd As SqlCommand
       Private oDA As SqlDataAdapter

#Region " Component Designer generated code "

       ''' <summary>
       ''' Chains to the key-only constructor, so an instance built for a designer container always
       ''' takes its connection string from the SQLConnString app setting.
       ''' </summary>
       Public Sub New(ByVal Container As System.ComponentModel.IContainer, ByVal psK As String)
           Me.New(psK)

           'Required for Windows.Forms Class Composition Designer support
           Container.Add(Me)
       End Sub

       ''' <summary>
       ''' An empty or omitted sConStr makes the ConnectionString setter fall back to the
       ''' SQLConnString app setting.
       ''' </summary>
       Public Sub New(ByVal psK As String, Optional ByVal sConStr As String = "")
           MyBase.New()

           'This call is required by the Component Designer.
           InitializeComponent()

           Try
               ' A key that does not match is logged as 130030 and the constructor throws, so no
               ' instance exists without the expected key.
               If psK <> "YOUR_CALLER_KEY" Then
                   Dim oEx As System.Exception = New System.Exception("Error 130030 - Invalid Call to Class")
                   Util.LogError(0, "DataAccess.New", 130030, "Error Invalid Call to Class", "", "")
                   Throw oEx
               End If
           Catch ex As System.Exception
               Throw ex
           End Try

           'Add any initialization after the InitializeComponent() call

           Try
               ' A failure here, including a Nothing passed explicitly for sConStr, where Trim
               ' throws, is logged as 130031 and rethrown out of the constructor.
               Me.ConnectionString = sConStr
           Catch ex As System.Exception
               Util.LogError(0, "DataAccess.New", 130031, ex.Message, "", "")
               Throw ex
           End Try
       End Sub

       'Component overrides dispose to clean up the component list.
       Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
           ' Only a call through Dispose() passes True; the components container is disposed then
           ' and not during finalisation.
           If disposing Then
               If Not (components Is Nothing) Then
                   components.Dispose()
               End If
           End If

           MyBase.Dispose(disposing)
       End Sub

       'Required by the Component Designer
       Private components As System.ComponentModel.IContainer

       'NOTE: The following procedure is required by the Component Designer
       'It can be modified using the Component Designer.  Do not modify it
       'using the code editor.
       <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
           components = New System.ComponentModel.Container
       End Sub

#End Region

       Public WriteOnly Property ConnectionString() As String
           Set(ByVal Value As String)

               ' Blank or whitespace-only input selects the configured setting; either branch
               ' passes the stored text through oSecurity.Decrypt before it is kept.
               If Value.Trim.Length = 0 Then
                   sConnString = System.Configuration.ConfigurationManager.AppSettings("SQLConnString")
                   sConnString = oSecurity.Decrypt(sConnString)
               Else
                   sConnString = Value
                   sConnString = oSecurity.Decrypt(sConnString)
               End If
           End Set
       End Property

       ''' <summary>
       ''' Returns the affected row count. It returns 0 when the SQL is blank or the connection
       ''' cannot open, because the result is never assigned, and -1 when any exception is caught.
       ''' </summary>
       Public Function ExecuteNonQuery(ByVal sSQL As String, Optional ByVal piTimeOutSeconds As Integer = 0, Optional ByVal paoParams() As SqlParameter = Nothing) As Integer

           Try
               ' Exit Function still runs the Finally block, so the command dispose and
               ' CloseConnection happen on this path too.
               If Util.GetDTString(sSQL) = "" Then Exit Function

               oCmd = New SqlCommand

               ' When OpenConnection fails, it has already logged the error and the command is
               ' skipped.
               If OpenConnection() Then
                   oCmd.Connection = oCnn
                   oCmd.CommandText = sSQL
                   If piTimeOutSeconds > 0 Then oCmd.CommandTimeout = piTimeOutSeconds
                   ' A command with parameters goes unprepared, so the server gets it as sp_executesql.
                   If paoParams Is Nothing Then oCmd.Prepare() Else oCmd.Parameters.AddRange(paoParams)
                   ExecuteNonQuery = oCmd.ExecuteNonQuery()
               End If
           Catch ex As SqlException
               ' SqlException must be caught before SystemException, from which it derives, or its
               ' 130001 code would never be logged. ApplicationException does not derive from
               ' SystemException, so its handler is still reachable.
               Util.LogError(0, "DataAccess.ExecuteNonQuery", 130001, ex.Source & vbTab & ex.Message.ToString & ".  SQL = " & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
               ExecuteNonQuery = -1
           Catch ex As SystemException
               Util.LogError(0, "DataAccess.ExecuteNonQuery", 130002, ex.Source & vbTab & ex.Message.ToString & ".  SQL = " & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
               ExecuteNonQuery = -1
           Catch ex As ApplicationException
               Util.LogError(0, "DataAccess.ExecuteNonQuery", 130003, ex.Source & vbTab & ex.Message.ToString & ".  SQL = " & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
               ExecuteNonQuery = -1
           Catch ex As System.Exception
               Util.LogError(0, "DataAccess.ExecuteNonQuery", 130004, ex.Source & vbTab & ex.Message.ToString & ".  SQL = " & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
               ExecuteNonQuery = -1
           Finally
               ' oCmd can still hold a command from an earlier call on this instance if the early
               ' exit was taken. Disposing it again is harmless.
               If oCmd IsNot Nothing Then oCmd.Dispose()
               CloseConnection()
           End Try
       End Function

       ''' <summary>
       ''' The result starts as an empty string. It stays "" for blank SQL or a failed open, becomes
       ''' -1 on any caught exception, and otherwise is whatever SqlCommand.ExecuteScalar gives,
       ''' which is Nothing when the query returns no rows.
       ''' </summary>
       Public Function ExecuteScalar(ByVal sSQL As String, Optional ByVal sCmdType As String = "", Optional ByVal piTimeOutSeconds As Integer = 0) As Object

           Try
               ExecuteScalar = ""
               If Util.GetDTString(sSQL) = "" Then Exit Function

               oCmd = New SqlCommand

               If OpenConnection() Then
                   oCmd.Connection = oCnn
                   oCmd.CommandText = sSQL
                   If piTimeOutSeconds > 0 Then oCmd.CommandTimeout = piTimeOutSeconds
                   ' Only the exact, case-sensitive text "SP" skips Prepare. CommandType is never
                   ' changed, so the command still runs as text.
                   If sCmdType <> "SP" Then
                       oCmd.Prepare()
                   End If
                   ExecuteScalar = oCmd.ExecuteScalar()
               End If
           Catch ex As SqlException
               Util.LogError(0, "DataAccess.ExecuteScalar", 130005, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
               ' A caller cannot tell this -1 apart from a query that legitimately returns -1.
               ExecuteScalar = -1
           Catch ex As SystemException
               Util.LogError(0, "DataAccess.ExecuteScalar", 130006, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
               ExecuteScalar = -1
           Catch ex As ApplicationException
               Util.LogError(0, "DataAccess.ExecuteScalar", 130007, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
               ExecuteScalar = -1
           Catch ex As System.Exception
               Util.LogError(0, "DataAccess.ExecuteScalar", 130008, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
               ExecuteScalar = -1
           Finally
               If oCmd IsNot Nothing Then oCmd.Dispose()
               CloseConnection()
           End Try
       End Function

       ''' <summary>
       ''' Returns Nothing for blank SQL, a failed open or any caught exception, because no other
       ''' path assigns the result.
       ''' </summary>
       Public Function ExecuteDS(ByVal sSQL As String, Optional ByVal piTimeOutSeconds As Integer = 0) As DataSet
           ' This local adapter hides the oDA field inside this method.
           Dim oDA As New SqlDataAdapter
           Dim ds As New DataSet

           Try
               If Util.GetDTString(sSQL) = "" Then Exit Function

               If OpenConnection() Then
                   ' The connection is already open, so Fill uses it and leaves it open for
                   ' CloseConnection in the Finally block.
                   oDA.SelectCommand = New SqlCommand(sSQL, oCnn)
                   If piTimeOutSeconds > 0 Then oDA.SelectCommand.CommandTimeout = piTimeOutSeconds
                   oDA.Fill(ds)
                   ' The Finally block closes the connection before the caller receives the
                   ' DataSet. That is fine because Fill has already copied every row into memory.
                   Return ds
               End If
           Catch ex As SqlException
               Util.LogError(0, "DataAccess.ExecuteDS", 130009, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
           Catch ex As SystemException
               Util.LogError(0, "DataAccess.ExecuteDS", 130010, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
           Catch ex As ApplicationException
               Util.LogError(0, "DataAccess.ExecuteDS", 130011, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
           Catch ex As System.Exception
               Util.LogError(0, "DataAccess.ExecuteDS", 130012, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
           Finally
               oDA.Dispose()
               CloseConnection()
           End Try
       End Function

       ''' <summary>
       ''' Like ExecuteDS, it returns Nothing for blank SQL, a failed open or any caught exception,
       ''' and otherwise a DataTable that holds every row.
       ''' </summary>
       Public Function ExecuteDT(ByVal sSQL As String, Optional ByVal piTimeOutSeconds As Integer = 0, Optional ByVal paoParams() As SqlParameter = Nothing) As DataTable
           Dim oDA As New SqlDataAdapter
           Dim dt As New DataTable

           Try
               If Util.GetDTString(sSQL) = "" Then Exit Function

               If OpenConnection() Then
                   oDA.SelectCommand = New SqlCommand(sSQL, oCnn)
                   If piTimeOutSeconds > 0 Then oDA.SelectCommand.CommandTimeout = piTimeOutSeconds
                   ' The caller's SqlParameter objects are added to this command's collection, so
                   ' their names must match those used in sSQL.
                   If paoParams IsNot Nothing Then oDA.SelectCommand.Parameters.AddRange(paoParams)
                   oDA.Fill(dt)
                   Return dt
               End If
           Catch ex As SqlException
               Util.LogError(0, "DataAccess.ExecuteDT", 130014, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
           Catch ex As SystemException
               Util.LogError(0, "DataAccess.ExecuteDT", 130015, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
           Catch ex As ApplicationException
               Util.LogError(0, "DataAccess.ExecuteDT", 130016, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
           Catch ex As System.Exception
               Util.LogError(0, "DataAccess.ExecuteDT", 130017, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
           Finally
               oDA.Dispose()
               CloseConnection()
           End Try
       End Function

       ''' <summary>
       ''' The caller must close the returned reader, which also closes its connection. Nothing is
       ''' returned for blank SQL, a failed open or any error.
       ''' </summary>
       Public Function ExecuteDR(ByVal sSQL As String, Optional ByVal piTimeOutSeconds As Integer = 0) As SqlDataReader
           Dim oRes As SqlDataReader = Nothing
           ' This flag tells the Finally block whether a connection was opened that this method
           ' still owns.
           Dim bOpened As Boolean = False

           Try
               If Util.GetDTString(sSQL) = "" Then Exit Function

               If OpenConnection() Then
                   bOpened = True
                   ' oCnn keeps pointing at the reader's connection until the next call on this
                   ' instance, whose OpenConnection replaces the field without closing it. The
                   ' reader still owns that connection.
                   oCmd = New SqlCommand(sSQL, oCnn)
                   If piTimeOutSeconds > 0 Then oCmd.CommandTimeout = piTimeOutSeconds
                   ' CommandBehavior.CloseConnection hands the open connection to the reader. It
                   ' stays open after this method returns and closes only when the caller closes
                   ' the reader, which is why the Finally block here calls CloseConnection only
                   ' when no reader was handed on.
                   oRes = oCmd.ExecuteReader(CommandBehavior.CloseConnection)
                   Return oRes
               End If
           Catch ex As SqlException
               Util.LogError(0, "DataAccess.ExecuteDR", 130018, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
           Catch ex As SystemException
               Util.LogError(0, "DataAccess.ExecuteDR", 130019, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
           Catch ex As ApplicationException
               Util.LogError(0, "DataAccess.ExecuteDR", 130020, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
           Catch ex As System.Exception
               Util.LogError(0, "DataAccess.ExecuteDR", 130021, ex.Source & vbTab & ex.Message.ToString & vbTab & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
           Finally
               ' If ExecuteReader throws, oRes stays Nothing, so the connection just opened is
               ' closed here. Otherwise the reader closes it.
               If bOpened And oRes Is Nothing Then CloseConnection()
           End Try
       End Function

       ''' <summary>
       ''' Returns True only after Open succeeds. On failure the new but unopened SqlConnection
       ''' stays in oCnn, so the caller's CloseConnection still has an object to close and dispose.
       ''' </summary>
       Private Function OpenConnection() As Boolean

           Try
               oCnn = New SqlConnection(sConnString)
               oCnn.Open()
               OpenConnection = True
           Catch ex As SqlException
               Util.LogError(0, "DataAccess.OpenConnection", 130022, "Error Opening Connection" & vbTab & ex.Source & vbTab & ex.Message.ToString & vbTab & "Stack = " & ex.StackTrace, "", "")
               OpenConnection = False
           Catch ex As SystemException
               Util.LogError(0, "DataAccess.OpenConnection", 130023, "Error Opening Connection" & vbTab & ex.Source & vbTab & ex.Message.ToString & vbTab & "Stack = " & ex.StackTrace, "", "")
               OpenConnection = False
           Catch ex As ApplicationException
               Util.LogError(0, "DataAccess.OpenConnection", 130024, "Error Opening Connection" & vbTab & ex.Source & vbTab & ex.Message.ToString & vbTab & "Stack = " & ex.StackTrace, "", "")
               OpenConnection = False
           Catch ex As System.Exception
               Util.LogError(0, "DataAccess.OpenConnection", 130025, "Error Opening Connection" & vbTab & ex.Source & vbTab & ex.Message.ToString & vbTab & "Stack = " & ex.StackTrace, "", "")
               OpenConnection = False
           End Try
       End Function

       ''' <summary>
       ''' Every caller ignores the Boolean result. When oCnn is already Nothing, the
       ''' NullReferenceException from Close is caught by the SystemException handler and logged as
       ''' 130027.
       ''' </summary>
       Private Function CloseConnection() As Boolean

           Try
               oCnn.Close()
               oCnn.Dispose()
               ' Clearing the field means a stale connection is never reused. OpenConnection
               ' always builds a new one.
               oCnn = Nothing

               Return True
           Catch ex As SqlException
               Util.LogError(0, "DataAccess.CloseConnection", 130026, "Error Closing Connection" & vbTab & ex.Source & vbTab & ex.Message.ToString & vbTab & "Stack = " & ex.StackTrace, "", "")
               Return False
           Catch ex As SystemException
               Util.LogError(0, "DataAccess.CloseConnection", 130027, "Error Closing Connection" & vbTab & ex.Source & vbTab & ex.Message.ToString & vbTab & "Stack = " & ex.StackTrace, "", "")
               Return False
           Catch ex As ApplicationException
               Util.LogError(0, "DataAccess.CloseConnection", 130028, "Error Closing Connection" & vbTab & ex.Source & vbTab & ex.Message.ToString & vbTab & "Stack = " & ex.StackTrace, "", "")
               Return False
           Catch ex As System.Exception
               Util.LogError(0, "DataAccess.CloseConnection", 130029, "Error Closing Connection" & vbTab & ex.Source & vbTab & ex.Message.ToString & vbTab & "Stack = " & ex.StackTrace, "", "")
               Return False
           Finally
           End Try
       End Function

       ''' <summary>
       ''' The result starts as an empty string, and the catch below logs under the name
       ''' DataAccess.GetSystemDateTime with code 130032 without rethrowing.
       ''' </summary>
       Public Function GetDTSystemDateTime() As String
           GetDTSystemDateTime = ""
           Dim sSQL As String = ""

           Try
               ' The current time comes from the database through this function call, not from the
               ' local machine clock.
               sSQL = "SELECT dbo.fnPRIRARENGetDate()"
               ' "HH:mm M/d/yyyy" gives a 24-hour time, then month and day without leading zeros
               ' and a four-digit year. Any exception, as when a failed query gives -1, which is
               ' no date, leaves the empty string set above as the result.
               Return Format(CDate(Me.ExecuteScalar(sSQL)), "HH:mm M/d/yyyy")
           Catch ex As System.Exception
               Util.LogError(0, "DataAccess.GetSystemDateTime", 130032, ex.Source & vbTab & ex.Message.ToString & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
           End Try
       End Function

       ''' <summary>
       ''' Same query as GetDTSystemDateTime, formatted as time only. For a server time of 9:05 in
       ''' the evening the result is "21:05". Any failure is logged as 130033, under the name
       ''' DataAccess.GetSystemTime, and gives "".
       ''' </summary>
       Public Function GetDTSystemTime() As String
           GetDTSystemTime = ""
           Dim sSQL As String = ""

           Try
               sSQL = "SELECT dbo.fnPRIRARENGetDate()"
               Return Format(CDate(Me.ExecuteScalar(sSQL)), "HH:mm")
           Catch ex As System.Exception
               Util.LogError(0, "DataAccess.GetSystemTime", 130033, ex.Source & vbTab & ex.Message.ToString & sSQL & vbTab & "Stack = " & ex.StackTrace, "", "")
           End Try
       End Function

       ''' <summary>
       ''' Normalises typed input to HH:mm text. Input longer than 5 characters is parsed as a date
       ''' or time, shorter input is read as a shorthand, and anything unusable falls back to the
       ''' database time. Errors are logged as 180001 under the name PRIRAREN.Util.CheckTime and
       ''' rethrown. A Nothing argument ends up here through the Length call.
       ''' </summary>
       Public Function CheckTime(ByVal psTempTime As String) As String
           Dim sHour As String
           Dim sTemp As String
           Dim sTime As String
           Try
               If psTempTime.Length > 5 Then
                   If IsDate(psTempTime) Then
                       ' A value without "/" is taken as time only, so today's date is appended
                       ' before conversion. "2:30 PM" becomes that text plus today's date, then
                       ' "14:30".
                       If InStr(psTempTime, "/") = 0 Then
                           psTempTime = psTempTime & " " & Today()
                       End If
                       CheckTime = Format(Convert.ToDateTime(psTempTime), "HH:mm")
                   Else
                       ' Input that is too long to be a shorthand and is not a date gives the
                       ' database time. If GetDTSystemDateTime returned "", Convert.ToDateTime
                       ' throws and the catch below rethrows.
                       CheckTime = Format(Convert.ToDateTime(GetDTSystemDateTime()), "HH:mm")
                   End If
               Else
                   ' Blank input, or one or two characters such as "9", gives the current database
                   ' time.
                   If psTempTime.Trim = "" Or psTempTime.Length < 3 Then
                       psTempTime = Format(Convert.ToDateTime(GetDTSystemDateTime), "HH:mm")
                       Return psTempTime
                   End If
                   sTemp = Microsoft.VisualBasic.Right(psTempTime, 3)
                   ' A colon third from the end, as in "9:30", means the input already has hours
                   ' and minutes. It is returned unchanged, so "9:30" keeps its single-digit hour
                   ' and is not checked.
                   If Microsoft.VisualBasic.Left(sTemp, 1) = ":" Then
                       Return psTempTime
                   Else
                       sTemp = Microsoft.VisualBasic.Right(psTempTime, 2)
                       ' The last two characters are the minutes and the rest is the hour. "930"
                       ' gives "09:30", which is valid, while "1275" gives "12:75", which fails
                       ' IsDate and gives the database time.
                       sHour = Microsoft.VisualBasic.Left(psTempTime, Microsoft.VisualBasic.Len(psTempTime) - 2)
                       If Microsoft.VisualBasic.Len(sHour) = 1 Then
                           sHour = "0" & sHour
                       End If
                       sTime = sHour & ":" & sTemp
                       If IsDate(sTime) Then
                           Return sTime
                       Else
                           CheckTime = Format(Convert.ToDateTime(GetDTSystemDateTime), "HH:mm")
                       End If
                   End If
               End If
           Catch ex As System.Exception
               Util.LogError(0, "PRIRAREN.Util.CheckTime", 180001, ex.Message, "Stack = " & ex.StackTrace, "")
               Throw ex
           End Try
       End Function

       ''' <summary>
       ''' Follows the same cases as CheckTime but returns HH:mm M/d/yyyy text, logging 180002 under
       ''' the name PRIRAREN.Util.CheckDateTime and rethrowing on error.
       ''' </summary>
       Public Function CheckDateTime(ByVal psTempTime As String) As String
           Dim sHour As String
           Dim sTemp As String
           Dim sTime As String
           Try
               If psTempTime.Length > 5 Then
                   If IsDate(psTempTime) Then
                       ' No date is appended here because Convert.ToDateTime gives a time-only
                       ' string today's date.
                       CheckDateTime = Format(Convert.ToDateTime(psTempTime), "HH:mm M/d/yyyy")
                   Else
                       CheckDateTime = Format(Convert.ToDateTime(GetDTSystemDateTime()), "HH:mm M/d/yyyy")
                   End If
               Else
                   If psTempTime.Trim = "" Or psTempTime.Length < 3 Then
                       psTempTime = Format(Convert.ToDateTime(GetDTSystemDateTime), "HH:mm M/d/yyyy")
                       Return psTempTime
                   End If
                   sTemp = Microsoft.VisualBasic.Right(psTempTime, 3)
                   If Microsoft.VisualBasic.Left(sTemp, 1) = ":" Then
                       ' This colon path returns the text without reformatting. "9:30" comes back
                       ' as "9:30 " followed by today's date as VB converts it to a string, not in
                       ' the HH:mm M/d/yyyy form that the other paths give.
                       If InStr(psTempTime, "/") = 0 Then
                           psTempTime = psTempTime & " " & Today()
                       End If
                       Return psTempTime
                   Else
                       sTemp = Microsoft.VisualBasic.Right(psTempTime, 2)
                       sHour = Microsoft.VisualBasic.Left(psTempTime, Microsoft.VisualBasic.Len(psTempTime) - 2)
                       If Microsoft.VisualBasic.Len(sHour) = 1 Then
                           sHour = "0" & sHour
                       End If
                       ' For "930" this builds "09:30" plus today's date, which is then formatted
                       ' to HH:mm M/d/yyyy.
                       sTime = sHour & ":" & sTemp & " " & Today
                       If IsDate(sTime) Then
                           Return Format(Convert.ToDateTime(sTime), "HH:mm M/d/yyyy")
                       Else
                           CheckDateTime = Format(Convert.ToDateTime(GetDTSystemDateTime), "HH:mm M/d/yyyy")
                       End If
                   End If
               End If
           Catch ex As System.Exception
               Util.LogError(0, "PRIRAREN.Util.CheckDateTime", 180002, ex.Message, "Stack = " & ex.StackTrace, "")
               Throw ex
           End Try
       End Function

       ''' <summary>
       ''' Formats a database or UI value as HH:mm M/d/yyyy. Nothing, DBNull or anything IsDate
       ''' rejects, such as the shorthand "930", gives the current database time instead. Failures
       ''' are logged as 180005 and rethrown.
       ''' </summary>
       Public Function GetDTDateTime(ByVal psValue As Object) As String

           Try
               If psValue Is Nothing Then
                   Return GetDTSystemDateTime()
               ElseIf IsDBNull(psValue) Then
                   Return GetDTSystemDateTime()
               ElseIf IsDate(psValue) = False Then
                   Return GetDTSystemDateTime()
               Else
                   Return Format(Convert.ToDateTime(psValue), "HH:mm M/d/yyyy")
               End If
           Catch ex As System.Exception
               Util.LogError(0, "PRIRAREN.Util.GetDTDateTime", 180005, ex.Message, "Stack = " & ex.StackTrace, "")
               Throw ex
           End Try
       End Function

       ''' <summary>
       ''' The time-only counterpart of GetDTDateTime. Unusable values give GetDTSystemTime, and
       ''' failures are logged as 180006 and rethrown.
       ''' </summary>
       Public Function GetDTTime(ByVal psValue As Object) As String
           Try
               If psValue Is Nothing Then
                   Return GetDTSystemTime()
               ElseIf IsDBNull(psValue) Then
                   Return GetDTSystemTime()
               ElseIf IsDate(psValue) = False Then
                   Return GetDTSystemTime()
               Else
                   Return Format(Convert.ToDateTime(psValue), "HH:mm")
               End If
           Catch ex As System.Exception
               Util.LogError(0, "PRIRAREN.Util.GetDTTime", 180006, ex.Message, "Stack = " & ex.StackTrace, "")
               Throw ex
           End Try
       End Function

   End Class
