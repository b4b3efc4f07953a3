Imports PRIRAREN
Imports PRIRAREN.Util.etCommon

''' <summary>
''' CStatic and CCommSettings against the SQL Server stand-in. Each test has a module or facility
''' of its own, so that the settings one writes are not read by another.
''' </summary>
Public Class SettingsTests
    ''' <summary>
    ''' xUnit creates a new class instance for each test, so each test gets its own DataAccess on
    ''' the test database.
    ''' </summary>
    Private moData As DataAccess = NewDataAccess()

    Private Sub Store(ByVal piFacilityID As Integer, ByVal peModuleID As ModuleID, ByVal psGroup As String, ByVal psName As String, ByVal psValue As String)
        ' Only these five columns are filled, so the other columns of each stored row take the
        ' table's defaults.
        moData.ExecuteNonQuery("INSERT INTO tHospSettings (FacilityID, Group1, Name1, Value1, ModuleID) VALUES (" & piFacilityID & ", '" & psGroup & "', '" & psName & "', '" & psValue & "', " & CInt(peModuleID) & ")")
    End Sub

    Private Function CountRows(ByVal psWhere As String) As Integer
        ' COUNT(*) comes back as an Object, and GetDTNum32 turns it into an Integer. psWhere is
        ' inserted as raw SQL after WHERE.
        Return Util.GetDTNum32(moData.ExecuteScalar("SELECT COUNT(*) FROM tHospSettings WHERE " & psWhere))
    End Function

    Private Function NewCStatic(ByVal peModuleID As ModuleID) As CStatic
        Dim loStatic As New CStatic("<CLASS_ACCESS_KEY>", moData)
        loStatic.ModuleID = peModuleID
        loStatic.CurrentEmpID = 77
        loStatic.CurrentIPAddress = "127.0.0.1"
        loStatic.InitClass()
        Return loStatic
    End Function

    <Fact>
    Public Sub CStaticLoadsStoredSettingsAndWritesMissingOnesOnce()
        ' tPriority and tModeTran are emptied first so the defaults can only come from the rows
        ' inserted here. Row 5 differs from row 6 only in IsItem, and row 7 differs from row 6
        ' only in IsAppt.
        moData.ExecuteNonQuery("DELETE FROM tPriority")
        moData.ExecuteNonQuery("INSERT INTO tPriority (PriorityID, IsItem, IsStat, IsAppt) VALUES (5, 1, 2, 0)")
        moData.ExecuteNonQuery("INSERT INTO tPriority (PriorityID, IsItem, IsStat, IsAppt) VALUES (6, 2, 2, 0)")
        moData.ExecuteNonQuery("INSERT INTO tPriority (PriorityID, IsItem, IsStat, IsAppt) VALUES (7, 2, 2, 2)")
        moData.ExecuteNonQuery("DELETE FROM tModeTran")
        moData.ExecuteNonQuery("INSERT INTO tModeTran (ModeTranID) VALUES (3)")
        Store(0, ModuleID.Housekeeping, "HOSPITAL", "Default Late Color", "Red")
        ' Stored under ModuleID.ALL, yet read by a Housekeeping CStatic, and no module copy of it
        ' is written afterwards.
        Store(0, ModuleID.ALL, "HOSPITAL", "PRE WARN TIME MINUTES", "15")
        Store(0, ModuleID.Housekeeping, "HOSPITAL", "CONFIRM ALL ACTIONS", "False")
        Store(0, ModuleID.Housekeeping, "HOSPITAL", "AUTO CLOCK LUNCH START TIME", "11:30:00 AM")

        Dim loStatic As CStatic = NewCStatic(ModuleID.Housekeeping)
        Assert.Equal("Red", loStatic.LateColor)
        Assert.Equal(15S, loStatic.PreWarnTime)
        Assert.False(loStatic.ActionConfirm)
        ' "11:30:00 AM" becomes today at 11:30, which is Today.AddHours(11.5). The lunch end time
        ' is not stored, so it stays at today's midnight.
        Assert.Equal(Today.AddHours(11.5), loStatic.StartTimeLunch)
        Assert.Equal(Today, loStatic.EndTimeLunch)
        ' These values are not stored, so each comes from CStatic's default.
        Assert.Equal("RP", loStatic.DefaultPriority)
        Assert.Equal(30S, loStatic.StandardLunchTime)
        Assert.Equal(1, loStatic.PrintLeftMargin)
        Assert.Equal(6, loStatic.miDefaultPriorityID)
        Assert.Equal(7, loStatic.miDefaultPriorityApptID)
        Assert.Equal(3, loStatic.miDefaultModeTranID)
        ' The missing DEFAULT PRIORITY setting is written with its comment text, the caller's user
        ' and address, and UserCanEdit 1, under ModuleID 2 for this Housekeeping instance.
        Assert.Equal(1, CountRows("ModuleID = 2 AND Name1 = 'DEFAULT PRIORITY' AND Value1 = 'RP' AND Comments = 'Default Priority to use'" _
                                  & " AND LastUpdatedUserID = 77 AND LastUpdatedIPAddress = '127.0.0.1' AND UserCanEdit = 1"))
        Assert.Equal(0, CountRows("ModuleID = 2 AND Name1 = 'PRE WARN TIME MINUTES'"))

        ' A second InitClass on the same module adds no rows, because the defaults were already
        ' written by the first one.
        Dim liRows As Integer = CountRows("ModuleID = 2")
        NewCStatic(ModuleID.Housekeeping)
        Assert.Equal(liRows, CountRows("ModuleID = 2"))
    End Sub

    <Fact>
    Public Sub AutoLogoffAfterTheIdleMinutesUntilTheNextAction()
        Dim loStatic As CStatic = NewCStatic(ModuleID.BedManagement)
        ' A new instance with no action time yet counts as idle, and SetActionTime clears that.
        Assert.True(loStatic.AutoLogoff())
        loStatic.SetActionTime()
        Assert.False(loStatic.AutoLogoff())
        ' With 0 minutes stored for PreAdmissions, even a new instance that never set an action
        ' time does not log off.
        Store(0, ModuleID.PreAdmissions, "HOSPITAL", "AUTOMATIC LOGOUT MINUTES", "0")
        Assert.False(NewCStatic(ModuleID.PreAdmissions).AutoLogoff())
    End Sub

    Private Function NewCCommSettings(ByVal piFacilityID As Integer) As CCommSettings
        ' Each instance uses the TransportPatient module for the given facility, and its settings
        ' are loaded in the constructor.
        Return New CCommSettings("CLASS_CALL_KEY_PLACEHOLDER", moData, ModuleID.TransportPatient, piFacilityID)
    End Function

    <Fact>
    Public Sub CCommSettingsTakesDefaultsAndWritesThemOnce()
        ' Facility 7 has no stored rows, so every value here is a default, and the passwords
        ' default to empty text.
        Dim loComm As CCommSettings = NewCCommSettings(7)
        Assert.Equal("OTHER", loComm.msPagingProvider)
        Assert.Equal("POST", loComm.msHTML_Method)
        Assert.Equal(45S, loComm.PreSchedWarnTime)
        Assert.Equal("Yellow", loComm.LateColor)
        Assert.Equal("USER", loComm.mbEMailSMTPAuthType)
        Assert.False(loComm.mb2WayEnabled)
        Assert.Equal("", loComm.msDomainATT)
        Assert.Equal("", loComm.msEmailAccountPassword)
        ' The written default row is filed under ModuleID 1 with LastUpdatedUserID 999999997.
        Assert.Equal(1, CountRows("FacilityID = 7 AND ModuleID = 1 AND Name1 = 'MAIN - PAGING PROVIDER' AND Value1 = 'OTHER'" _
                                  & " AND Comments LIKE 'The Paging Company%' AND LastUpdatedUserID = 999999997"))

        ' Building a second instance for facility 7 must not add rows, so each default is written
        ' only once.
        Dim liRows As Integer = CountRows("FacilityID = 7")
        NewCCommSettings(7)
        Assert.Equal(liRows, CountRows("FacilityID = 7"))
    End Sub

    <Fact>
    Public Sub CCommSettingsTypesStoredValuesAndReadsEnabledBackupsOnly()
        Store(8, ModuleID.TransportPatient, "COMMSERVER", "DAY CLOSE TO DO TIME", "11:45 PM")
        Store(8, ModuleID.ALL, "COMMSERVER", "STAT TASKS DISPLAY FIRST", "True")
        Store(8, ModuleID.TransportPatient, "HOSPITAL", "PRE WARN TIME MINUTES", "20")
        Store(8, ModuleID.ALL, "PAGER", "MAIN - DOMAIN NAME - ATT", "txt.att.net")
        Store(8, ModuleID.TransportPatient, "PAGER", "MAIN - EMAIL POP3 REMOTE PORT", "995")
        ' The main password is stored encrypted with Security and is expected back decrypted as
        ' "s3cret".
        Store(8, ModuleID.TransportPatient, "PAGER", "MAIN - EMAIL ACCOUNT PASSWORD", New Security("PLACEHOLDER-ACCESS-KEY").Encrypt("s3cret"))
        Store(8, ModuleID.TransportPatient, "PAGER", "BACKUP1 - BACKUP ENABLED", "True")
        Store(8, ModuleID.TransportPatient, "PAGER", "BACKUP1 - PAGING PROVIDER", "SKYTEL")
        ' This BACKUP1 password is stored as plain text and is expected back unchanged.
        Store(8, ModuleID.TransportPatient, "PAGER", "BACKUP1 - EMAIL ACCOUNT PASSWORD", "short")

        Dim loComm As CCommSettings = NewCCommSettings(8)
        ' Only the time of day is compared, so the date that CCommSettings attaches does not
        ' matter.
        Assert.Equal(New TimeSpan(23, 45, 0), loComm.DayCloseToDoTime.TimeOfDay)
        Assert.True(loComm.StatDisplayFirst)
        Assert.Equal(20S, loComm.PreSchedWarnTime)
        ' The domain name comes back upper-cased.
        Assert.Equal("TXT.ATT.NET", loComm.msDomainATT)
        Assert.Equal(995, loComm.miEMailPOP3RemotePort)
        Assert.Equal("s3cret", loComm.msEmailAccountPassword)
        Assert.True(loComm.mbB1PagerEnabled)
        Assert.Equal("SKYTEL", loComm.msB1PagingProvider)
        Assert.Equal("short", loComm.msB1EMailAccountPassword)
        ' Not stored, so the BACKUP1 HTML method takes the POST default.
        Assert.Equal("POST", loComm.msB1HTML_Method)
        Assert.False(loComm.mbB2PagerEnabled)
        ' BACKUP2 is not enabled, so its provider is never read and stays Nothing.
        Assert.Null(loComm.msB2PagingProvider)
        ' For BACKUP2 only the ENABLED row is written, since both counts equal 1.
        Assert.Equal(1, CountRows("FacilityID = 8 AND Name1 = 'BACKUP2 - BACKUP ENABLED'"))
        Assert.Equal(1, CountRows("FacilityID = 8 AND Name1 LIKE 'BACKUP2%'"))
    End Sub
End Class
