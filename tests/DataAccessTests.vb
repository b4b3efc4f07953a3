Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports PRIRAREN

''' <summary>
''' DataAccess against the SQL Server stand-in. Its rows go under ModuleID 99, which no settings test reads.
''' </summary>
Public Class DataAccessTests
    Private moData As DataAccess = NewDataAccess()

    Private Function InsertSetting(ByVal psGroup As String, ByVal psName As String, ByVal psValue As String) As Integer
        Return moData.ExecuteNonQuery("INSERT INTO tHospSettings (Group1, Name1, Value1, ModuleID) VALUES ('" & psGroup & "', '" & psName & "', '" & psValue & "', 99)")
    End Function

    <Fact>
    Public Sub OpensWithTheEncryptedConnectionStringGiven()
        Dim lsGroup As String = Guid.NewGuid.ToString("N")
        Assert.Equal(1, InsertSetting(lsGroup, "A", "1"))
        Assert.Equal(1, NewDataAccess().ExecuteScalar("SELECT COUNT(*) FROM tHospSettings WHERE Group1 = '" & lsGroup & "'"))
    End Sub

    <Fact>
    Public Sub OpensWithTheSQLConnStringAppSetting()
        Assert.Equal("1", RunWithSettings(AddressOf CountOnce, Nothing, "SQLConnString", StandInConnString()))
    End Sub

    Private Shared Sub CountOnce()
        AppDomain.CurrentDomain.SetData("Result", Util.GetDTString(New DataAccess("YOUR_CALLER_KEY").ExecuteScalar("SELECT 1")))
    End Sub

    <Fact>
    Public Sub WrongCallerKeyIsRefusedAndLogged()
        Dim lsDir As String = NewFolder()
        Assert.Equal("Error 130030 - Invalid Call to Class", RunWithSettings(AddressOf OpenWithWrongKey, StandInConnString(), "ErrorLogFilePath", lsDir))
        Assert.Contains("ErrorNumber: 130030", File.ReadAllText(Path.Combine(lsDir, DatedLogName("PRIRAREN.Common.Error"))))
    End Sub

    Private Shared Sub OpenWithWrongKey()
        Try
            Dim loData As New DataAccess("WRONG", AppDomain.CurrentDomain.GetData("Input"))
        Catch ex As Exception
            AppDomain.CurrentDomain.SetData("Result", ex.Message)
        End Try
    End Sub

    <Fact>
    Public Sub ExecuteNonQueryGivesRowCountOrMinusOneLogged()
        Dim lsGroup As String = Guid.NewGuid.ToString("N")
        InsertSetting(lsGroup, "A", "1")
        InsertSetting(lsGroup, "B", "2")
        Assert.Equal(2, moData.ExecuteNonQuery("UPDATE tHospSettings SET Value1 = '3' WHERE Group1 = '" & lsGroup & "'"))
        Assert.Equal(0, moData.ExecuteNonQuery(""))
        Assert.Equal(-1, moData.ExecuteNonQuery("UPDATE tMissing" & lsGroup & " SET A = 1"))
        Dim lsLog As String = File.ReadAllText(Path.Combine(CurDir(), DatedLogName("PRIRAREN.Common.Error")))
        Assert.Contains("ErrorNumber: 130001", lsLog)
        Assert.Contains("SQL = UPDATE tMissing" & lsGroup, lsLog)
    End Sub

    <Fact>
    Public Sub ExecuteScalarGivesTheFirstValue()
        Dim lsGroup As String = Guid.NewGuid.ToString("N")
        InsertSetting(lsGroup, "A", "first")
        Assert.Equal("first", moData.ExecuteScalar("SELECT Value1 FROM tHospSettings WHERE Group1 = '" & lsGroup & "'"))
        Assert.Null(moData.ExecuteScalar("SELECT Value1 FROM tHospSettings WHERE Group1 = 'none" & lsGroup & "'"))
        Assert.Equal("", moData.ExecuteScalar(""))
        Assert.Equal(-1, moData.ExecuteScalar("SELECT A FROM tMissing"))
    End Sub

    <Fact>
    Public Sub ExecuteDSDTAndDRReadTheRowsInserted()
        Dim lsGroup As String = Guid.NewGuid.ToString("N")
        Dim lsSql As String = "SELECT Name1, Value1, ModuleID FROM tHospSettings WHERE Group1 = '" & lsGroup & "' ORDER BY Name1"
        InsertSetting(lsGroup, "A", "1")
        InsertSetting(lsGroup, "B", "2")
        Dim loDS As DataSet = moData.ExecuteDS(lsSql)
        Assert.Equal({"A", "B"}, loDS.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r("Name1")))
        Dim loDT As DataTable = moData.ExecuteDT(lsSql)
        Assert.Equal("2", loDT.Rows(1)("Value1"))
        Assert.Equal(99, loDT.Rows(1)("ModuleID"))
        Assert.Null(moData.ExecuteDT("SELECT A FROM tMissing"))
        Using loDR As SqlDataReader = moData.ExecuteDR(lsSql)
            Assert.True(loDR.Read())
            Assert.Equal("A", loDR("Name1"))
            ' The reader keeps its connection open while others run.
            Assert.Equal(2, moData.ExecuteScalar("SELECT COUNT(*) FROM tHospSettings WHERE Group1 = '" & lsGroup & "'"))
            Assert.True(loDR.Read())
            Assert.Equal("B", loDR("Name1"))
            Assert.False(loDR.Read())
        End Using
    End Sub

    <Fact>
    Public Sub ServerClockGivesTodaysTime()
        Dim lsDateTime As String = moData.GetDTSystemDateTime()
        Assert.Matches("^\d\d:\d\d \d{1,2}/\d{1,2}/\d{4}$", lsDateTime)
        Assert.InRange(Convert.ToDateTime(lsDateTime), Now.AddMinutes(-2), Now.AddMinutes(1))
        Assert.Matches("^\d\d:\d\d$", moData.GetDTSystemTime())
    End Sub

    <Fact>
    Public Sub CheckTimeReadsTypedTimesOrFallsBackToTheServer()
        Assert.Equal("09:30", moData.CheckTime("930"))
        Assert.Equal("14:15", moData.CheckTime("1415"))
        Assert.Equal("9:30", moData.CheckTime("9:30"))
        Assert.Equal("21:30", moData.CheckTime("9:30 PM"))
        AssertServerTime(moData.CheckTime(""))
        AssertServerTime(moData.CheckTime("12345"))
        AssertServerTime(moData.CheckTime("not a time"))
    End Sub

    <Fact>
    Public Sub CheckDateTimeAddsTodayOrFallsBackToTheServer()
        Dim lsToday As String = Format(Today, "M/d/yyyy")
        Assert.Equal("09:30 " & lsToday, moData.CheckDateTime("930"))
        Assert.Equal("21:30 3/4/2020", moData.CheckDateTime("3/4/2020 9:30 PM"))
        Assert.Equal("9:30 " & Today(), moData.CheckDateTime("9:30"))
        Assert.InRange(Convert.ToDateTime(moData.CheckDateTime("")), Now.AddMinutes(-2), Now.AddMinutes(1))
        Assert.InRange(Convert.ToDateTime(moData.CheckDateTime("9960")), Now.AddMinutes(-2), Now.AddMinutes(1))
    End Sub

    <Fact>
    Public Sub GetDTDateTimeAndTimeGiveTheServersTimeForNull()
        Dim ldtValue As New DateTime(2020, 3, 4, 21, 30, 0)
        Assert.Equal("21:30 3/4/2020", moData.GetDTDateTime(ldtValue))
        Assert.Equal("21:30", moData.GetDTTime(ldtValue))
        Assert.InRange(Convert.ToDateTime(moData.GetDTDateTime(DBNull.Value)), Now.AddMinutes(-2), Now.AddMinutes(1))
        AssertServerTime(moData.GetDTTime(DBNull.Value))
    End Sub

    Private Sub AssertServerTime(ByVal psTime As String)
        Assert.Matches("^\d\d:\d\d$", psTime)
        Assert.InRange(Convert.ToDateTime(psTime), Now.AddMinutes(-2), Now.AddMinutes(1))
    End Sub
End Class
