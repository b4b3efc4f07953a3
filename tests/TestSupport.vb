Imports System.Security

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers of the tests: a run of code under app settings of its own, the stand-in's database,
''' and a new folder for logs.
''' </summary>
Public Module TestSupport
    ''' <summary>
    ''' Runs poAction in a new AppDomain whose config file holds the key and value pairs given, and
    ''' gives back what it left in the domain's "Result" data. "Input" carries poInput into it.
    ''' </summary>
    Public Function RunWithSettings(ByVal poAction As CrossAppDomainDelegate, ByVal poInput As Object, ByVal ParamArray pasSettings() As String) As Object
        Dim lsXml As String = "<configuration><appSettings>"
        For i As Integer = 0 To pasSettings.Length - 1 Step 2
            lsXml &= "<add key=""" & SecurityElement.Escape(pasSettings(i)) & """ value=""" & SecurityElement.Escape(pasSettings(i + 1)) & """ />"
        Next
        Dim lsConfig As String = Path.Combine(NewFolder(), "test.config")
        File.WriteAllText(lsConfig, lsXml & "</appSettings></configuration>")
        Dim loDomain As AppDomain = AppDomain.CreateDomain("settings", Nothing, _
            New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = lsConfig})
        Try
            loDomain.SetData("Input", poInput)
            loDomain.DoCallBack(poAction)
            Return loDomain.GetData("Result")
        Finally
            AppDomain.Unload(loDomain)
        End Try
    End Function

    ''' <summary>
    ''' The connection string of the SQL Server stand-in that test.sh started, encrypted as DataAccess reads it.
    ''' </summary>
    Public Function StandInConnString() As String
        Dim lsPort As String = Environment.GetEnvironmentVariable("PRIRAREN_STANDIN_PORT")
        If lsPort Is Nothing Then Throw New InvalidOperationException("Run the tests with test.sh, which starts the SQL Server stand-in")
        Return New PRIRAREN.Security("PLACEHOLDER-ACCESS-KEY").Encrypt("Data Source=127.0.0.1," & lsPort & ";Initial Catalog=PRIRAREN;User ID=sa;Password=standin")
    End Function

    Public Function NewDataAccess() As PRIRAREN.DataAccess
        Return New PRIRAREN.DataAccess("YOUR_CALLER_KEY", StandInConnString())
    End Function

    Public Function NewFolder() As String
        Dim lsDir As String = Path.Combine(Path.GetTempPath(), "PRIRAREN.Tests." & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(lsDir)
        Return lsDir
    End Function

    Public Function DatedLogName(ByVal psPrefix As String) As String
        Return psPrefix & "_" & Today.Year & "_" & Today.Month & "_" & Today.Day & ".Log"
    End Function
End Module
