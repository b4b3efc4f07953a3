' Holds one session's context (current employee, department, facility, zone, user name, IP
' address, database number and module) together with hospital settings read from tHospSettings,
' and also defines CNameID, a simple name and ID pair. The keyed constructor rejects any caller
' without the expected key, then records the data access object and an INI path beside the
' executing assembly. InitClass must be called afterwards; until then every read-only setting
' holds its type default. InitHospSettings reads all settings rows for the current ModuleID or
' module 0 into one DataTable, and each typed GetHospValue overload looks a setting up through the
' String overload. That overload inserts any missing setting with its default, using ModuleID,
' CurrentEmpID and CurrentIPAddress, so those should be set before InitClass.
Option Strict On
Imports PRIRAREN.Util.etCommon
Imports PRIRAREN.Util
Imports PRIRAREN.DataAccess

''' <summary>
''' Pairs a display name with an integer ID so both can travel as one object, with ToString giving
''' the name.
''' </summary>
Public Class CNameID
    Private msName As String
    Private mlID As Int32

    ''' <summary>
    ''' Both values are stored exactly as given and can be replaced later through MyName and MyID.
    ''' </summary>
    Public Sub New(ByVal psName As String, ByVal plID As Int32)

        msName = psName
        mlID = plID
    End Sub
    Public Property MyName() As String
        Get
            MyName = msName
        End Get
        Set(ByVal Value As String)
            msName = Value
        End Set
    End Property
    Public Property MyID() As Int32
        Get
            MyID = mlID
        End Get
        Set(ByVal Value As Int32)
            mlID = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the name alone, so New CNameID("Ward A", 5) renders as "Ward A" wherever ToString is
    ''' used; when the name is Nothing, ToString returns Nothing.
    ''' </summary>
    Public Overrides Function Tostring() As String
        Tostring = MyName
    End Function


End Class
Public Class CStatic
    Inherits System.ComponentModel.Component
#Region " Component Designer generated code "
    ''' <summary>
    ''' Delegates to the keyed constructor first, so the key check runs before Container.Add; when
    ''' the key is wrong the exception propagates and the component is never added to the container.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer, ByVal psK As String, ByRef poCData As DataAccess)
        MyClass.New(psK, poCData)

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

    ''' <summary>
    ''' Validates the key, then sets the INI path and the data access object; no settings are read
    ''' here, which is why InitClass is a separate step.
    ''' </summary>
    Public Sub New(ByVal psK As String, ByRef poCData As DataAccess)
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        Try
            ' Any other key, including Nothing, is rejected: error 100025 is logged and the
            ' exception is thrown before msK, msINIFile or moCData are assigned.
            If psK <> "<CLASS_ACCESS_KEY>" Then
                Dim loEx As New System.Exception("Error 100025 - Invalid Call to Class")
                LogError(etCommon.ApplicationType.Library, "SystemOptions.CStatic.New", 100025, "Error Invalid Call to Class", "", "")
                Throw loEx
            End If

            msK = psK
        Catch ex As Exception
            Throw ex
        End Try

        ' The INI path is built beside the executing assembly, for example "C:\App\Lib.dll" gives
        ' "C:\App\PRIRAREN.INI". If the location has no backslash, msINIFile stays Nothing.
        Dim lsCodeBase As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        Dim liPos As Integer = InStrRev(lsCodeBase, "\")
        If liPos > 0 Then
            msINIFile = Left$(lsCodeBase, liPos) & "PRIRAREN.INI"
        End If
        ' Kept for later database work; InitHospSettings and the String overload of GetHospValue
        ' both use it, so it must not be Nothing by the time InitClass runs.
        moCData = poCData

    End Sub
    ''' <summary>
    ''' Disposes the designer's container only when called through Dispose, not from finalization,
    ''' and then lets the base Component finish.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'System.ComponentModel.Component overrides dispose to clean up the component list.

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub
#End Region

    ''' <summary>
    ''' Session values that callers set after construction. CurrentEmpID and CurrentIPAddress also
    ''' become LastUpdatedUserID and LastUpdatedIPAddress on any settings row the String overload of
    ''' GetHospValue inserts.
    ''' </summary>
    Private miCurEmpID As Int32
    Private msCurEmpAbbr As String
    Private msCurUserName As String
    Private miCurFacilityID As Int32
    Private miCurZoneID As Int32
    Private miDatabaseNumber As Integer

    Private msIPAddress As String


    Public Property CurrentEmpID() As Int32
        Get
            CurrentEmpID = miCurEmpID
        End Get
        Set(ByVal Value As Int32)
            miCurEmpID = Value
        End Set
    End Property

    Public Property CurrentEmpAbbr() As String
        Get
            CurrentEmpAbbr = msCurEmpAbbr
        End Get
        Set(ByVal Value As String)
            msCurEmpAbbr = Value
        End Set
    End Property
    Public Property CurrentUserName() As String
        Get
            CurrentUserName = msCurUserName
        End Get
        Set(ByVal Value As String)
            msCurUserName = Value
        End Set
    End Property
    Public Property CurrentIPAddress() As String
        Get
            CurrentIPAddress = msIPAddress
        End Get
        Set(ByVal Value As String)
            msIPAddress = Value
        End Set
    End Property

    Private miCurEmpDeptID As Int32
    Public Property CurrentEmpDeptID() As Int32
        Get
            CurrentEmpDeptID = miCurEmpDeptID
        End Get
        Set(ByVal Value As Int32)
            miCurEmpDeptID = Value
        End Set
    End Property

    Public Property CurrentFacilityID() As Int32
        Get
            CurrentFacilityID = miCurFacilityID
        End Get
        Set(ByVal Value As Int32)
            miCurFacilityID = Value
        End Set
    End Property

    Public Property CurrentZoneID() As Int32
        Get
            CurrentZoneID = miCurZoneID
        End Get
        Set(ByVal Value As Int32)
            miCurZoneID = Value
        End Set
    End Property

    Public Property DatabaseNumber() As Integer
        Get
            DatabaseNumber = miDatabaseNumber
        End Get
        Set(ByVal Value As Integer)
            miDatabaseNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Selects which tHospSettings rows InitHospSettings reads (this module's rows plus module 0).
    ''' It is also written as the ModuleID of inserted default rows, so it must be set before
    ''' InitClass.
    ''' </summary>
    Private meModuleID As etCommon.ModuleID
    Public Property ModuleID() As etCommon.ModuleID
        Get
            ModuleID = meModuleID
        End Get
        Set(ByVal Value As etCommon.ModuleID)
            meModuleID = Value
        End Set
    End Property

    Private msINIFile As String
    ''' <summary>
    ''' The setter upper-cases its value, so "c:\app\x.ini" is stored as "C:\APP\X.INI". The path
    ''' the constructor builds is assigned to the field directly and keeps its original case.
    ''' </summary>
    Public Property INIFile() As String
        Get
            INIFile = msINIFile
        End Get
        Set(ByVal Value As String)
            msINIFile = UCase(Value)
        End Set

    End Property

    ''' <summary>
    ''' This read-only value and the ones after it have no setters; InitHospSettings is the only
    ''' code that fills them.
    ''' </summary>
    Private mbCheckForAvailEscorts As Boolean
    Public ReadOnly Property CheckForAvailEscorts() As Boolean
        Get
            CheckForAvailEscorts = mbCheckForAvailEscorts
        End Get
    End Property


    'Start / End values for various breaks
    Private mdtStartTimeBreak As DateTime
    ''' <summary>
    ''' The break, lunch and dinner times come from time-only strings. Parsing such a string gives
    ''' the current date with that time, so the default "12:00:00 AM" becomes today's midnight.
    ''' </summary>
    Public ReadOnly Property StartTimeBreak() As DateTime
        Get
            StartTimeBreak = mdtStartTimeBreak
        End Get
    End Property
    Private mdtEndTimeBreak As DateTime
    Public ReadOnly Property EndTimeBreak() As DateTime
        Get
            EndTimeBreak = mdtEndTimeBreak
        End Get
    End Property
    Private mdtStartTimeBreak2 As DateTime
    Public ReadOnly Property StartTimeBreak2() As DateTime
        Get
            StartTimeBreak2 = mdtStartTimeBreak2
        End Get
    End Property
    Private mdtEndTimeBreak2 As DateTime
    Public ReadOnly Property EndTimeBreak2() As DateTime
        Get
            EndTimeBreak2 = mdtEndTimeBreak2
        End Get
    End Property
    Private mdtStartTimeLunch As DateTime
    Public ReadOnly Property StartTimeLunch() As DateTime
        Get
            StartTimeLunch = mdtStartTimeLunch
        End Get
    End Property
    Private mdtEndTimeLunch As DateTime
    Public ReadOnly Property EndTimeLunch() As DateTime
        Get
            EndTimeLunch = mdtEndTimeLunch
        End Get
    End Property
    Private mdtStartTimeDinner As DateTime
    Public ReadOnly Property StartTimeDinner() As DateTime
        Get
            StartTimeDinner = mdtStartTimeDinner
        End Get
    End Property
    Private mdtEndTimeDinner As DateTime
    Public ReadOnly Property EndTimeDinner() As DateTime
        Get
            EndTimeDinner = mdtEndTimeDinner
        End Get
    End Property
    'Standard value used for automatic time clocking in minutes
    Private mshStandardBreakTime As Int16
    ''' <summary>
    ''' Each property returns the field matching its own name, even though the fields are declared
    ''' in a different order from the properties; values are minutes (break default 0, lunch and
    ''' dinner default 30).
    ''' </summary>
    Public ReadOnly Property StandardLunchTime() As Int16
        Get
            StandardLunchTime = mshStandardLunchTime
        End Get
    End Property
    Private mshStandardLunchTime As Int16
    Public ReadOnly Property StandardBreakTime() As Int16
        Get
            StandardBreakTime = mshStandardBreakTime
        End Get
    End Property
    Private mshStandardDinnerTime As Int16
    Public ReadOnly Property StandardDinnerTime() As Int16
        Get
            StandardDinnerTime = mshStandardDinnerTime
        End Get
    End Property
    Private mbEnableDClickDispDone As Boolean
    Public ReadOnly Property EnableDClickDispDone() As Boolean
        Get
            EnableDClickDispDone = mbEnableDClickDispDone
        End Get
    End Property
    Private mbActionConfirm As Boolean
    Public Property ActionConfirm() As Boolean
        Get
            ActionConfirm = mbActionConfirm
        End Get
        Set(ByVal Value As Boolean)
            mbActionConfirm = Value
        End Set
    End Property
    Private msLateColor As String
    Public ReadOnly Property LateColor() As String
        Get
            LateColor = msLateColor
        End Get
    End Property
    Private mbConvertNameToUpper As Boolean
    Public ReadOnly Property ConvertNameToUpper() As Boolean
        Get
            ConvertNameToUpper = mbConvertNameToUpper
        End Get
    End Property

    ''' <summary>
    ''' Loaded from "PRE WARN TIME MINUTES", default 0.
    ''' </summary>
    Private mshPreWarnTime As Int16
    Public ReadOnly Property PreWarnTime() As Int16
        Get
            PreWarnTime = mshPreWarnTime
        End Get
    End Property
    Private msDefaultPriority As String
    Public ReadOnly Property DefaultPriority() As String
        Get
            DefaultPriority = msDefaultPriority
        End Get
    End Property
    Private msDefaultPriorityAppt As String
    Public ReadOnly Property DefaultPriorityAppt() As String
        Get
            DefaultPriorityAppt = msDefaultPriorityAppt
        End Get
    End Property
    Private mbCheckDuplPatient As Boolean
    Public ReadOnly Property CheckDuplicatePatient() As Boolean
        Get
            CheckDuplicatePatient = mbCheckDuplPatient
        End Get
    End Property
    ''' <summary>
    ''' Number of leading name characters to compare; per the stored description, 0 means the full
    ''' name and 7 compares the first 7 characters.
    ''' </summary>
    Private mshCheckDuplPatientNumChars As Int16
    Public ReadOnly Property CheckDuplicatePatientNumChars() As Int16
        Get
            CheckDuplicatePatientNumChars = mshCheckDuplPatientNumChars
        End Get
    End Property
    Private mbAutoClockEmployeeAfterLunchBreak As Boolean
    Public ReadOnly Property AutoClockEmployeeAfterLunchBreak() As Boolean
        Get
            AutoClockEmployeeAfterLunchBreak = mbAutoClockEmployeeAfterLunchBreak
        End Get
    End Property
    ''' <summary>
    ''' These are public fields rather than properties, so callers can overwrite them.
    ''' InitHospSettings fills them, and the three ID fields fall back to a database lookup when the
    ''' stored value is 0 or less.
    ''' </summary>
    Public miDefaultFromBedID As Int32
    Public miDefaultPriorityID As Int32
    Public miDefaultPriorityApptID As Int32
    Public miDefaultModeTranID As Int32
    Public mbConfirmAssignTaskToUnAvailEmpl As Boolean

    ''' <summary>
    ''' Both margins default to "1"; the stored description gives the unit as hundredths of an inch.
    ''' </summary>
    Private miPrintRightMargin As Int32
    Public ReadOnly Property PrintRightMargin() As Int32
        Get
            PrintRightMargin = miPrintRightMargin
        End Get
    End Property

    Private miPrintLeftMargin As Int32
    Public ReadOnly Property PrintLeftMargin() As Int32
        Get
            PrintLeftMargin = miPrintLeftMargin
        End Get
    End Property
    ''' <summary>
    ''' Stays DateTime.MinValue until SetActionTime first runs; AutoLogoff measures idle time from
    ''' it.
    ''' </summary>
    Private mdtLastActionTime As DateTime
    ''' <summary>
    ''' Loaded from "AUTOMATIC LOGOUT MINUTES" (default 30); a value of 0 or less turns AutoLogoff
    ''' off.
    ''' </summary>
    Private miLogOutMinutes As Int32

    Private moCData As DataAccess
    ''' <summary>
    ''' Keeps the accepted key; it is only assigned after the check in the constructor has passed.
    ''' </summary>
    Private msK As String

    ''' <summary>
    ''' Runs InitValidValues and then InitHospSettings. Both Boolean results are ignored, so a
    ''' failure reaches the caller only as an exception.
    ''' </summary>
    Public Sub InitClass()
        InitValidValues()
        InitHospSettings()
    End Sub
    '
    'These versions fetch booleans and numeric versions 
    '
    Private Function GetHospValue(ByRef poDT As DataTable, ByVal psGroup As String, ByVal psName As String, ByRef pbReturn As Boolean, ByVal psDefault As String, ByVal psComments As String) As Boolean
        Try
            Dim lsValue As String = ""
            GetHospValue = False
            GetHospValue = GetHospValue(poDT, psGroup, psName, lsValue, psDefault, psComments)
            pbReturn = GetDTBoolean(lsValue)
        Catch ex As Exception
            LogError(etCommon.ApplicationType.Web, "SystemOptions.CStatic.GetHospValue", 4301, ex.Message, "Stack = " & ex.StackTrace, "")
            Throw ex
        End Try


    End Function
    ''' <summary>
    ''' Same pattern for Int16 settings, converting with GetDTNum16; the standard times, pre-warn
    ''' time and name-length settings use it.
    ''' </summary>
    Private Function GetHospValue(ByRef poDT As DataTable, ByVal psGroup As String, ByVal psName As String, ByRef pshReturn As Int16, ByVal psDefault As String, ByVal psComments As String) As Boolean
        Try
            Dim lsValue As String = ""
            GetHospValue = False
            GetHospValue = GetHospValue(poDT, psGroup, psName, lsValue, psDefault, psComments)
            pshReturn = GetDTNum16(lsValue)
        Catch ex As Exception
            LogError(etCommon.ApplicationType.Web, "SystemOptions.CStatic.GetHospValue", 4302, ex.Message, "Stack = " & ex.StackTrace, "")
            Throw ex
        End Try


    End Function
    ''' <summary>
    ''' Same pattern for Int32 settings, converting with GetDTNum32; the margins, logout minutes and
    ''' default IDs use it.
    ''' </summary>
    Private Function GetHospValue(ByRef poDT As DataTable, ByVal psGroup As String, ByVal psName As String, ByRef piReturn As Int32, ByVal psDefault As String, ByVal psComments As String) As Boolean
        Try
            Dim lsValue As String = ""
            GetHospValue = False
            GetHospValue = GetHospValue(poDT, psGroup, psName, lsValue, psDefault, psComments)
            piReturn = GetDTNum32(lsValue)
        Catch ex As Exception
            LogError(etCommon.ApplicationType.Web, "SystemOptions.CStatic.GetHospValue", 4303, ex.Message, "Stack = " & ex.StackTrace, "")
            Throw ex
        End Try


    End Function
    ''' <summary>
    ''' Same pattern for Int64 settings, converting with GetDTNum64.
    ''' </summary>
    Private Function GetHospValue(ByRef poDT As DataTable, ByVal psGroup As String, ByVal psName As String, ByRef plReturn As Int64, ByVal psDefault As String, ByVal psComments As String) As Boolean
        Try
            Dim lsValue As String = ""
            GetHospValue = False
            GetHospValue = GetHospValue(poDT, psGroup, psName, lsValue, psDefault, psComments)
            plReturn = GetDTNum64(lsValue)
        Catch ex As Exception
            LogError(etCommon.ApplicationType.Web, "SystemOptions.CStatic.GetHospValue", 4304, ex.Message, "Stack = " & ex.StackTrace, "")
            Throw ex
        End Try


    End Function
    ''' <summary>
    ''' Tries three values in order: the stored value if it parses as a date, otherwise psDefault if
    ''' it parses, otherwise "12:00:00", which is noon. For example, stored "abc" with default
    ''' "12:00:00 AM" gives today's midnight.
    ''' </summary>
    Private Function GetHospValue(ByRef poDT As DataTable, ByVal psGroup As String, ByVal psName As String, ByRef pdtReturn As DateTime, ByVal psDefault As String, ByVal psComments As String) As Boolean
        Try
            Dim lsValue As String = ""
            GetHospValue = False
            GetHospValue = GetHospValue(poDT, psGroup, psName, lsValue, psDefault, psComments)
            If IsDate(lsValue) Then
                pdtReturn = Convert.ToDateTime(lsValue)
            ElseIf IsDate(psDefault) Then
                pdtReturn = Convert.ToDateTime(psDefault)
            Else
                pdtReturn = Convert.ToDateTime("12:00:00")
            End If
        Catch ex As Exception
            LogError(etCommon.ApplicationType.Web, "SystemOptions.CStatic.GetHospValue", 4305, ex.Message, "Stack = " & ex.StackTrace, "")
            Throw ex
        End Try
    End Function
    Private Function GetHospValue(ByRef poDT As DataTable, ByVal psGroup As String, ByVal psName As String, ByRef pdblReturn As Double, ByVal psDefault As String, ByVal psComments As String) As Boolean
        Try
            Dim lsValue As String = ""
            GetHospValue = False
            GetHospValue = GetHospValue(poDT, psGroup, psName, lsValue, psDefault, psComments)

            pdblReturn = Convert.ToDouble(lsValue)

        Catch ex As Exception
            LogError(etCommon.ApplicationType.Web, "SystemOptions.CStatic.GetHospValue", 4306, ex.Message, "Stack = " & ex.StackTrace, "")
            Throw ex
        End Try


    End Function
    ''' <summary>
    ''' The lookup that every typed overload calls. It finds the row by group and name and returns
    ''' its Value1. When no row is found, it returns psDefault and inserts the setting so the next
    ''' load finds it. It returns True on both paths and False only just before rethrowing an
    ''' exception.
    ''' </summary>
    Private Function GetHospValue(ByRef poDT As DataTable, ByVal psGroup As String, ByVal psName As String, ByRef psReturn As String, ByVal psDefault As String, ByVal psComments As String) As Boolean
        Dim lbFound As Boolean
        Dim larRows() As DataRow
        Dim lsSql As String


        Try
            lbFound = True
            GetHospValue = True

            ' InitHospSettings upper-cases Group1 and Name1 in its SELECT, and callers pass
            ' upper-case keys to match. When more than one row matches, for example the same name
            ' under module 0 and under the current module, only the first row returned is read,
            ' and the query has no ORDER BY.
            larRows = poDT.Select("Group1 = '" & psGroup & "' AND Name1 = '" & psName & "'")
            If larRows Is Nothing Then
                psReturn = psDefault
                lbFound = False
            ElseIf larRows.GetUpperBound(0) < 0 Then
                psReturn = psDefault
                lbFound = False
                'Create Setting
            End If
            ' A missing row leaves psReturn at psDefault; the default is also what gets saved, so
            ' the first run and later runs see the same value unless someone edits the row.
            If Not lbFound Then
                ' Every text value has its single quotes doubled before being placed in the SQL.
                ' The row records ModuleID, UserCanEdit set from YesNo.Yes, the description, and
                ' the current employee and IP address.
                lsSql = "INSERT INTO tHospSettings" _
                            & " (Group1, Name1, Value1" _
                            & ", ModuleID, UserCanEdit, Comments, LastUpdatedUserID, LastUpdatedIPAddress) VALUES (" _
                            & "'" & Replace(psGroup, "'", "''") & "'" _
                            & ", '" & Replace(psName, "'", "''") & "'" _
                            & ", '" & Replace(psDefault, "'", "''") & "'" _
                            & "," & ModuleID & "," & GetDTNum16(etCommon.YesNo.Yes).ToString _
                            & ",'" & Replace(psComments, "'", "''") & "'" _
                            & "," & CurrentEmpID & ",'" & Replace(CurrentIPAddress, "'", "''") & "')"
                ' The insert only changes the database; the row is not added to poDT, so a second
                ' lookup of the same key during this load would insert again.
                moCData.ExecuteNonQuery(lsSql, 0)
            Else
                psReturn = GetDTString(larRows(0).Item("Value1")) 'will trim characters already
            End If

        Catch Ex As Exception
            ' The function value is set to False before the exception is logged as 4307 and
            ' rethrown.
            GetHospValue = False
            LogError(etCommon.ApplicationType.Web, "SystemOptions.CStatic.GetHospValue", 4307, ex.Message, "Stack = " & ex.StackTrace, "")
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Loads every setting in a fixed order from one DataTable read. After each call a False result
    ''' leaves the function at once, so later settings keep their earlier values; any exception is
    ''' logged as 4308 and rethrown.
    ''' </summary>
    Private Function InitHospSettings() As Boolean
        Dim lbRet As Boolean
        Dim loDT As DataTable
        Dim lsSql As String
        Try
            InitHospSettings = False
            ' Rows for module 0 apply to every module and are read along with those for the
            ' current ModuleID.
            lsSql = "SELECT UPPER(Group1) AS Group1, UPPER(Name1) AS Name1, Value1 FROM tHospSettings" _
                    & " WHERE ModuleID = " & GetDTNum32(ModuleID).ToString & " OR ModuleID = 0"
            loDT = moCData.ExecuteDT(lsSql, 0)

            ' Each default is a string that the chosen overload parses like a stored value, so
            ' "False" goes through GetDTBoolean and "30" through the numeric converter.
            lbRet = GetHospValue(loDT, "HOSPITAL", "CHECK FOR AVAIL EMPLOYEES", mbCheckForAvailEscorts, "False", "If True, Check for Available Escorts and flash Avail Escort button on Toolbar.")
            If Not lbRet Then Exit Function
            ' The default time "12:00:00 AM", which the stored description says disables the
            ' window, parses to today's midnight.
            lbRet = GetHospValue(loDT, "HOSPITAL", "AUTO CLOCK BREAK START TIME", mdtStartTimeBreak, "12:00:00 AM", "Break, Lunch And Dinner Start and End Times.  Enter 12:00:00 AM to disable")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "AUTO CLOCK BREAK END TIME", mdtEndTimeBreak, "12:00:00 AM", "Break, Lunch And Dinner Start and End Times.  Enter 12:00:00 AM to disable")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "AUTO CLOCK BREAK 2 START TIME", mdtStartTimeBreak2, "12:00:00 AM", "Break, Lunch And Dinner Start and End Times.  Enter 12:00:00 AM to disable")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "AUTO CLOCK BREAK 2 END TIME", mdtEndTimeBreak2, "12:00:00 AM", "Break, Lunch And Dinner Start and End Times.  Enter 12:00:00 AM to disable")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "AUTO CLOCK LUNCH START TIME", mdtStartTimeLunch, "12:00:00 AM", "Break, Lunch And Dinner Start and End Times.  Enter 12:00:00 AM to disable")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "AUTO CLOCK LUNCH END TIME", mdtEndTimeLunch, "12:00:00 AM", "Break, Lunch And Dinner Start and End Times.  Enter 12:00:00 AM to disable")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "AUTO CLOCK DINNER START TIME", mdtStartTimeDinner, "12:00:00 AM", "Break, Lunch And Dinner Start and End Times.  Enter 12:00:00 AM to disable")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "AUTO CLOCK DINNER END TIME", mdtEndTimeDinner, "12:00:00 AM", "Break, Lunch And Dinner Start and End Times.  Enter 12:00:00 AM to disable")
            If Not lbRet Then Exit Function
            ' The three standard times, in minutes, default to 0 for a break and 30 for lunch and
            ' for dinner.
            lbRet = GetHospValue(loDT, "HOSPITAL", "AUTO CLOCK STANDARD BREAK TIME", mshStandardBreakTime, "0", "")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "AUTO CLOCK STANDARD LUNCH TIME", mshStandardLunchTime, "30", "")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "AUTO CLOCK STANDARD DINNER TIME", mshStandardDinnerTime, "30", "")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "ENABLE DOUBLE CLICK DISP DONE", mbEnableDClickDispDone, "False", "")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "CONFIRM ALL ACTIONS", mbActionConfirm, "True", "")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "CONVERT NAME TO UPPERCASE", mbConvertNameToUpper, "False", "True if should convert Name field to Upper Case automatically")
            If Not lbRet Then Exit Function
            ' Priority codes are read as strings and returned without conversion.
            lbRet = GetHospValue(loDT, "HOSPITAL", "DEFAULT PRIORITY", msDefaultPriority, "RP", "Default Priority to use")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "DEFAULT PRIORITY APPT", msDefaultPriorityAppt, "ZP", "Default to use")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "DEFAULT LATE COLOR", msLateColor, "Yellow", "")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "PRE WARN TIME MINUTES", mshPreWarnTime, "0", "")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "CHECK PATIENT NAME FOR DUPLICATES", mbCheckDuplPatient, "False", "True if should check Patient Name for existing duplicates in Recd or Disp window")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "CHECK PATIENT NAME CHARACTERS", mshCheckDuplPatientNumChars, "0", "Length of Patient Name to match.  If 0, matches full name.  Ex. 7 matches first 7 chars of Name")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "AUTO CLOCK EMPLOYEE IN AFTER BREAK/LUNCH", mbAutoClockEmployeeAfterLunchBreak, "False", "If True, System will automatically Clock in Escort if out on Break (minutes).")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "PRINT RIGHT MARGIN", miPrintRightMargin, "1", "Window Printer Margin in 100s of an inch")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "PRINT LEFT MARGIN", miPrintLeftMargin, "1", "Window Printer Margin in 100s of an inch")
            If Not lbRet Then Exit Function
            ' Feeds AutoLogoff; the default of 30 minutes turns automatic logout on when no row
            ' exists.
            lbRet = GetHospValue(loDT, "HOSPITAL", "AUTOMATIC LOGOUT MINUTES", miLogOutMinutes, "30", "")
            If Not lbRet Then Exit Function
            lbRet = GetHospValue(loDT, "HOSPITAL", "DEFAULT FROM BED ID", miDefaultFromBedID, "0", "Default to use")
            If Not lbRet Then Exit Function

            lbRet = GetHospValue(loDT, "HOSPITAL", "DEFAULT PRIORITY ID", miDefaultPriorityID, "0", "Default to use")
            If Not lbRet Then Exit Function
            ' A stored ID of 0 or less falls back to the first tPriority row that matches these
            ' flag values. For example, with no row, "0" is inserted and then the query supplies
            ' the ID.
            If miDefaultPriorityID <= 0 Then
                lsSql = "SELECT TOP 1 PriorityID FROM tPriority WHERE IsItem = 2 AND IsStat = 2 AND IsAppt = 0"
                miDefaultPriorityID = GetDTNum32(moCData.ExecuteScalar(lsSql, "", 0))
            End If
            lbRet = GetHospValue(loDT, "HOSPITAL", "DEFAULT PRIORITY APPT ID", miDefaultPriorityApptID, "0", "Default to use")
            If Not lbRet Then Exit Function
            ' Same fallback for the appointment priority; it differs only in the IsAppt flag
            ' value.
            If miDefaultPriorityApptID <= 0 Then
                lsSql = "SELECT TOP 1 PriorityID FROM tPriority WHERE IsItem = 2 AND IsStat = 2 AND IsAppt = 2"
                miDefaultPriorityApptID = GetDTNum32(moCData.ExecuteScalar(lsSql, "", 0))
            End If
            lbRet = GetHospValue(loDT, "HOSPITAL", "DEFAULT MODETRAN ID", miDefaultModeTranID, "0", "Default to use")
            If Not lbRet Then Exit Function
            If miDefaultModeTranID <= 0 Then
                ' No WHERE or ORDER BY, so the fallback is whichever tModeTran row the database
                ' returns first.
                lsSql = "SELECT TOP 1 ModeTranID FROM tModeTran"
                miDefaultModeTranID = GetDTNum32(moCData.ExecuteScalar(lsSql, "", 0))
            End If
            lbRet = GetHospValue(loDT, "HOSPITAL", "CONFIRM ASSIGN TASK TO UNAVAILABLE EMPLOYEE", mbConfirmAssignTaskToUnAvailEmpl, "False", "")
            If Not lbRet Then Exit Function

            ' Reached only after every setting has loaded without an early exit.
            Return True
        Catch ex As Exception
            LogError(etCommon.ApplicationType.Web, "SystemOptions.CStatic.InitHospSettings", 4308, ex.Message, "Stack = " & ex.StackTrace, "")
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Called first by InitClass. It always returns True unless an exception occurs, in which case
    ''' it logs 4309 and rethrows.
    ''' </summary>
    Private Function InitValidValues() As Boolean
        Try
            InitValidValues = False


            Return True
        Catch ex As Exception
            LogError(etCommon.ApplicationType.Web, "SystemOptions.CStatic.InitValidValues", 4309, ex.Message, "Stack = " & ex.StackTrace, "")
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Callers invoke this on each user action so that AutoLogoff measures idle time from the
    ''' latest one.
    ''' </summary>
    Public Sub SetActionTime()
        Try
            mdtLastActionTime = Now
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when logout minutes are above 0 and the last action plus that many minutes
    ''' is earlier than Now. With 30 minutes and a last action at 10:00, it returns True at 10:31
    ''' and False at exactly 10:30. If SetActionTime was never called, it returns True as soon as
    ''' the limit is positive; before InitClass the limit is 0 and it stays False.
    ''' </summary>
    Public Function AutoLogoff() As Boolean
        Try
            AutoLogoff = False
            If miLogOutMinutes > 0 Then
                If DateAdd(DateInterval.Minute, miLogOutMinutes, mdtLastActionTime) < Now Then
                    Return True
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


End Class
