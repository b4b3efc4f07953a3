Imports System.Xml.Serialization
Imports PRIRAREN

Public Class UtilTests
    <Fact>
    Public Sub GetDTStringTurnsNullsIntoEmptyText()
        Assert.Equal("", Util.GetDTString(Nothing))
        Assert.Equal("", Util.GetDTString(DBNull.Value))
        Assert.Equal("12", Util.GetDTString(12))
    End Sub

    <Fact>
    Public Sub GetDTBooleanTrustsOnlyTrueOneAndTrueText()
        Assert.True(Util.GetDTBoolean(True))
        ' Only 1 counts as true among integers, and the number 2 does not.
        Assert.True(Util.GetDTBoolean(1))
        Assert.False(Util.GetDTBoolean(2))
        Assert.True(Util.GetDTBoolean("tRuE"))
        ' Text is true only when it reads "true" in any case, so "1" as text is false, and so is
        ' the Double 1.0.
        Assert.False(Util.GetDTBoolean("1"))
        Assert.False(Util.GetDTBoolean(1.0))
        Assert.False(Util.GetDTBoolean(DBNull.Value))
        ' An out-of-range integer throws rather than giving False.
        Assert.Throws(Of OverflowException)(Function() Util.GetDTBoolean(70000))
    End Sub

    <Fact>
    Public Sub GetDTNumGivesZeroForNonNumbersAndThrowsPastItsRange()
        ' Null, empty or non-numeric input gives 0. Numeric text is parsed, and a Double 2.5 gives
        ' 2.
        Assert.Equal(0S, Util.GetDTNum16(DBNull.Value))
        Assert.Equal(0, Util.GetDTNum32(""))
        Assert.Equal(0L, Util.GetDTNum64("abc"))
        Assert.Equal(42S, Util.GetDTNum16("42"))
        Assert.Equal(2, Util.GetDTNum32(2.5))
        Assert.Equal(5000000000L, Util.GetDTNum64("5000000000"))
        ' Values past the target type's range throw, and so does decimal text passed to the 32-bit
        ' version.
        Assert.Throws(Of OverflowException)(Function() Util.GetDTNum16(40000))
        Assert.Throws(Of FormatException)(Function() Util.GetDTNum32("1.5"))
    End Sub

    <Fact>
    Public Sub GetDTTimeCheckOnlyGives24HourTimeOrEmpty()
        Assert.Equal("14:05", Util.GetDTTimeCheckOnly(New DateTime(2020, 3, 4, 14, 5, 0)))
        ' A 12-hour time string comes back in 24-hour "HH:mm" form, and anything unparseable gives
        ' empty text.
        Assert.Equal("14:05", Util.GetDTTimeCheckOnly("2:05 PM"))
        Assert.Equal("", Util.GetDTTimeCheckOnly("not a time"))
        Assert.Equal("", Util.GetDTTimeCheckOnly(DBNull.Value))
    End Sub

    <Fact>
    Public Sub IsDTValidNeedsATableWithRows()
        Dim loDT As New DataTable
        loDT.Columns.Add("A")
        Assert.False(Util.IsDTValid(Nothing))
        Assert.False(Util.IsDTValid(loDT))
        loDT.Rows.Add("x")
        Assert.True(Util.IsDTValid(loDT))
    End Sub

    <Fact>
    Public Sub ConvertToSQLDateTimeGivesNullFloorOrTheTextAsWritten()
        ' Each result starts with a space. Blank or unparseable text gives NULL, a date before
        ' 1900 is raised to 1/1/1900 12:01 AM, and a valid date keeps the text exactly as written.
        Assert.Equal(" NULL", Util.ConvertToSQLDateTime(" "))
        Assert.Equal(" NULL", Util.ConvertToSQLDateTime("not a date"))
        Assert.Equal(" CONVERT(smalldatetime, '1/1/1900 12:01:00 AM')", Util.ConvertToSQLDateTime("1/1/1800"))
        Assert.Equal(" CONVERT(smalldatetime, '3/4/2020 10:00')", Util.ConvertToSQLDateTime("3/4/2020 10:00"))
    End Sub

    <Fact>
    Public Sub LogErrorAppendsToOneDatedFileADay()
        Dim lsDir As String = NewFolder()
        ' The test runs in a separate AppDomain so that ErrorLogFilePath points only that run at
        ' the new folder.
        RunWithSettings(AddressOf LogTwoErrors, Nothing, "ErrorLogFilePath", lsDir)
        Dim lsLog As String = File.ReadAllText(Path.Combine(lsDir, DatedLogName("PRIRAREN.Report.Error")))
        Assert.Contains("ErrorNumber: 4711", lsLog)
        Assert.Contains("ErrorMessage: second", lsLog)
        Assert.Contains("AdditionalMessage: more", lsLog)
        ' Both errors of the day are appended to one file named with the prefix and today's date.
        Assert.Single(Directory.GetFiles(lsDir))
    End Sub

    Private Shared Sub LogTwoErrors()
        Util.LogError(Util.etCommon.ApplicationType.Report, "UtilTests", 4711, "first")
        Util.LogError(Util.etCommon.ApplicationType.Report, "UtilTests", 4712, "second", "more")
    End Sub

    <Fact>
    Public Sub TraceLogWritesOnlyWhenTraceIsTurnedOn()
        Dim lsDir As String = NewFolder()
        Dim lsFile As String = Path.Combine(lsDir, DatedLogName("PRIRAREN_Trace"))
        ' With "Trace Turned On" set to "No", no file appears. With "Yes", the message is written
        ' after "Message:" and a tab.
        RunWithSettings(AddressOf TraceOnce, Nothing, "Trace Turned On", "No", "TraceFilePath", lsDir)
        Assert.False(File.Exists(lsFile))
        RunWithSettings(AddressOf TraceOnce, Nothing, "Trace Turned On", "Yes", "TraceFilePath", lsDir)
        Assert.Contains("Message:" & vbTab & "written", File.ReadAllText(lsFile))
    End Sub

    Private Shared Sub TraceOnce()
        Util.TraceLog("UtilTests", "written")
    End Sub

    <Fact>
    Public Sub GetIPAddressResolvesLocalhost()
        ' Either the IPv4 or the IPv6 loopback address is accepted.
        Assert.Contains(New Util().GetIPAddress("localhost"), {"127.0.0.1", "::1"})
    End Sub

    <Fact>
    Public Sub CNameIDShowsItsName()
        Dim loItem As New CNameID("Stat Transport", 3)
        Assert.Equal("Stat Transport", loItem.ToString())
        Assert.Equal(3, loItem.MyID)
    End Sub

    <Fact>
    Public Sub EmpUserSettingGoesThroughXmlAndBack()
        Dim loSerializer As New XmlSerializer(GetType(tEmpUserSettings))
        Dim loSetting As New tEmpUserSettings With {.EmpID = 42, .Name1 = "THEME", .Value1 = "Dark"}
        Dim loWriter As New StringWriter
        loSerializer.Serialize(loWriter, loSetting)
        Dim lsXml As String = loWriter.ToString()
        Assert.Contains("<EmpID>42</EmpID>", lsXml)
        ' AppTypeID never appears in the XML, yet it reads back as -10164 after deserializing.
        Assert.DoesNotContain("AppTypeID", lsXml)
        Dim loBack As tEmpUserSettings = CType(loSerializer.Deserialize(New StringReader(lsXml)), tEmpUserSettings)
        Assert.Equal(42, loBack.EmpID)
        Assert.Equal("Dark", loBack.Value1)
        Assert.Equal(-10164, loBack.AppTypeID)
    End Sub
End Class
