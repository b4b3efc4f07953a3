' Holds settings for the primary computer and for paging and e-mail delivery as public fields, a
' few of which also have property wrappers that read and write the same field with no checks.
' There is no processing logic and no required call order: a value set through a property is seen
' at once through its field, and the reverse. The paging settings come as a main group plus four
' numbered groups, B1 to B4, which repeat the same kinds of values, so code that picks one group
' must read the fields with the matching number.
Imports PRIRAREN.DataAccess
Imports PRIRAREN.Util
Imports PRIRAREN.Util.etCommon
Partial Public Class CCommSettings

#Region " Primary Computer Settings "

#Region " Processing Variables "
    ''' <summary>
    ''' Dates with no initializer start as Date's default of midnight on 1 January of year 1 until
    ''' something assigns them.
    ''' </summary>
    Public dtDayCloseToDoTime As Date
    Public mbStatDisplayFirst As Boolean
    ''' <summary>
    ''' Short limits this value to the range -32768 to 32767; the property below takes and returns
    ''' the same type, so larger values cannot be stored here.
    ''' </summary>
    Public mshPreSchedWarnTime As Short
    ''' <summary>
    ''' The only field in the class with an initializer, so LateColor returns "Black" even before
    ''' any setting is loaded.
    ''' </summary>
    Public msLateColor As String = "Black"

    'Last Timestamps
    Public mdtLastDayCloseDate As Date
#End Region

    ''' <summary>
    ''' Each property here is a plain pass-through to its public field, with no validation or change
    ''' notification, so setting the field directly has exactly the same effect.
    ''' </summary>
    Public Property StatDisplayFirst() As Boolean
        Get
            Return Me.mbStatDisplayFirst
        End Get
        Set(ByVal Value As Boolean)
            Me.mbStatDisplayFirst = Value
        End Set
    End Property

    Public Property DayCloseToDoTime() As Date
        Get
            Return Me.dtDayCloseToDoTime
        End Get
        Set(ByVal Value As Date)
            Me.dtDayCloseToDoTime = Value
        End Set
    End Property

    Public Property PreSchedWarnTime() As Short
        Get
            Return Me.mshPreSchedWarnTime
        End Get
        Set(ByVal Value As Short)
            Me.mshPreSchedWarnTime = Value
        End Set
    End Property

    Public Property LateColor() As String
        Get
            Return Me.msLateColor
        End Get
        Set(ByVal Value As String)
            Me.msLateColor = Value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is public as well, so this property adds no protection against direct
    ''' writes.
    ''' </summary>
    Public Property LastDayCloseDate() As Date
        Get
            Return Me.mdtLastDayCloseDate
        End Get
        Set(ByVal Value As Date)
            Me.mdtLastDayCloseDate = Value
        End Set
    End Property


#End Region

#Region " Pager & Paging Options Settings "

#Region " Processing Variables "
    ''' <summary>
    ''' One As String clause types all ten fields, and each starts as Nothing.
    ''' </summary>
    Public msDomainArch, _
            msDomainACS, _
            msDomainATT, _
            msDomainCingular, _
            msDomainNextel, _
            msDomainPocketPC, _
            msDomainSkytel, _
            msDomainSprint, _
            msDomainT900, _
            msDomainVerizon As String

    ''' <summary>
    ''' These names use the same suffixes as the domain fields above and the two exclude blocks
    ''' below, so adding another suffix means declaring a field in each of the four blocks.
    ''' </summary>
    Public msReplySepArch, _
                msReplySepACS, _
                msReplySepATT, _
                msReplySepCingular, _
                msReplySepNextel, _
                msReplySepPocketPC, _
                msReplySepSkytel, _
                msReplySepSprint, _
                msReplySepT900, _
                msReplySepVerizon As String

    Public msExcludeStartArch, _
                msExcludeStartACS, _
                msExcludeStartATT, _
                msExcludeStartCingular, _
                msExcludeStartNextel, _
                msExcludeStartPocketPC, _
                msExcludeStartSkytel, _
                msExcludeStartSprint, _
                msExcludeStartT900, _
                msExcludeStartVerizon As String

    Public msExcludeEndArch, _
                msExcludeEndACS, _
                msExcludeEndATT, _
                msExcludeEndCingular, _
                msExcludeEndNextel, _
                msExcludeEndPocketPC, _
                msExcludeEndSkytel, _
                msExcludeEndSprint, _
                msExcludeEndT900, _
                msExcludeEndVerizon As String

    Public msEMailNameToSend, msEMailAccountUserName, msEmailAccountPassword As String
    ''' <summary>
    ''' Integer ports default to 0 until assigned, so a 0 here means the port was never set.
    ''' </summary>
    Public miEMailPOP3RemotePort, miEMailSMTPRemotePort As Int32
    Public msEMailSMTPServerAddress, msEMailPOP3ServerAddress As String
    Public mbEMailSMTPAuthUsed, mbEMailPOP3UseSSL, mbEMailSMTPUseSSL As Boolean
    Public msEMailCommServerFullEMailAddress As String
    ''' <summary>
    ''' Declared As String despite its prefix, so callers get and assign text, not a Boolean.
    ''' </summary>
    Public mbEMailSMTPAuthType As String

    Public msPagerAccessType, msPagingProvider As String
    Public mb2WayEnabled As Boolean

    ''' <summary>
    ''' The numbered provider fields correspond to msPagingProvider in the main group, one for each
    ''' of the sets B1 to B4.
    ''' </summary>
    Public msB1PagingProvider As String
    Public msB2PagingProvider As String
    Public msB3PagingProvider As String
    Public msB4PagingProvider As String


    ''' <summary>
    ''' The SNPPs and SNPP address and port pairs are separate fields, and both pairs are repeated
    ''' for B1 to B4 below.
    ''' </summary>
    Public msSNPPsServerAddress As String
    Public miSNPPsRemotePort As Int32
    Public msSNPPServerAddress As String
    Public miSNPPRemotePort As Int32
    Public msSNPPUsername As String
    Public msSNPPPassword As String
    Public msB1SNPPsServerAddress As String
    Public msB2SNPPsServerAddress As String
    Public msB3SNPPsServerAddress As String
    Public msB4SNPPsServerAddress As String

    ''' <summary>
    ''' Like the main ports, these start at 0 until they are assigned.
    ''' </summary>
    Public miB1SNPPsServerPort As Int32
    Public miB2SNPPsServerPort As Int32
    Public miB3SNPPsServerPort As Int32
    Public miB4SNPPsServerPort As Int32

    Public msB1SNPPServerAddress As String
    Public msB2SNPPServerAddress As String
    Public msB3SNPPServerAddress As String
    Public msB4SNPPServerAddress As String

    Public miB1SNPPServerPort As Int32
    Public miB2SNPPServerPort As Int32
    Public miB3SNPPServerPort As Int32
    Public miB4SNPPServerPort As Int32

    Public msB1SNPPUsername As String
    Public msB2SNPPUsername As String
    Public msB3SNPPUsername As String
    Public msB4SNPPUsername As String

    Public msB1SNPPPassword As String
    Public msB2SNPPPassword As String
    Public msB3SNPPPassword As String
    Public msB4SNPPPassword As String


    ''' <summary>
    ''' The WCTP address and port follow the same layout as SNPP: one main pair plus a numbered
    ''' address and port for each of the sets B1 to B4.
    ''' </summary>
    Public msWCTPServerAddress As String
    Public miWCTPRemotePort As Int32

    Public msB1WCTPServerAddress As String
    Public msB2WCTPServerAddress As String
    Public msB3WCTPServerAddress As String
    Public msB4WCTPServerAddress As String

    Public miB1WCTPServerPort As Int32
    Public miB2WCTPServerPort As Int32
    Public miB3WCTPServerPort As Int32
    Public miB4WCTPServerPort As Int32

    ''' <summary>
    ''' The URL and method are both plain strings, with one main pair and one pair per numbered set.
    ''' </summary>
    Public msHTML_URL As String
    Public msHTML_Method As String
    Public msB1HTML_URL As String
    Public msB2HTML_URL As String
    Public msB3HTML_URL As String
    Public msB4HTML_URL As String
    Public msB1HTML_Method As String
    Public msB2HTML_Method As String
    Public msB3HTML_Method As String
    Public msB4HTML_Method As String

    ''' <summary>
    ''' Booleans start as False, so each numbered set stays disabled until one of these flags is set
    ''' to True.
    ''' </summary>
    Public mbB1PagerEnabled, _
            mbB2PagerEnabled, _
            mbB3PagerEnabled, _
            mbB4PagerEnabled As Boolean

    ''' <summary>
    ''' The remaining blocks mirror the main e-mail fields (name to send, credentials, full address,
    ''' access type, POP3 and SMTP server settings) once for each numbered set.
    ''' </summary>
    Public msB1EMailAccountUserName, _
                msB2EMailAccountUserName, _
                msB3EMailAccountUserName, _
                msB4EMailAccountUserName As String

    Public msB1EMailAccountPassword, _
                msB2EMailAccountPassword, _
                msB3EMailAccountPassword, _
                msB4EMailAccountPassword As String

    Public msB1EMailFullAddress, _
                msB2EMailFullAddress, _
                msB3EMailFullAddress, _
                msB4EMailFullAddress As String

    Public msB1NameToSend, _
                msB2NameToSend, _
                msB3NameToSend, _
                msB4NameToSend As String

    Public msB1PagerAccessType, _
                msB2PagerAccessType, _
                msB3PagerAccessType, _
                msB4PagerAccessType As String

    ''' <summary>
    ''' The SSL flags start as False and the POP3 ports start at 0 for every numbered set.
    ''' </summary>
    Public mbB1POP3UseSSL, _
                mbB2POP3UseSSL, _
                mbB3POP3UseSSL, _
                mbB4POP3UseSSL As Boolean

    Public miB1POP3ServerPort, _
                miB2POP3ServerPort, _
                miB3POP3ServerPort, _
                miB4POP3ServerPort As Int32

    Public msB1POP3ServerAddress, _
                msB2POP3ServerAddress, _
                msB3POP3ServerAddress, _
                msB4POP3ServerAddress As String

    Public mbB1SMTPUseSSL, _
                mbB2SMTPUseSSL, _
                mbB3SMTPUseSSL, _
                mbB4SMTPUseSSL As Boolean

    ''' <summary>
    ''' These Booleans correspond to mbEMailSMTPAuthUsed in the main group; there is no numbered
    ''' counterpart of mbEMailSMTPAuthType.
    ''' </summary>
    Public mbB1SMTPUseAuth, _
                mbB2SMTPUseAuth, _
                mbB3SMTPUseAuth, _
                mbB4SMTPUseAuth As Boolean

    Public miB1SMTPServerPort, _
                miB2SMTPServerPort, _
                miB3SMTPServerPort, _
                miB4SMTPServerPort As Int32

    ''' <summary>
    ''' Addresses start as Nothing, so code that reads a numbered set must handle an unset address
    ''' as well as an empty one.
    ''' </summary>
    Public msB1SMTPServerAddress, _
                msB2SMTPServerAddress, _
                msB3SMTPServerAddress, _
                msB4SMTPServerAddress As String
#End Region

#End Region

End Class
