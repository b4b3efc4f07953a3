Option Explicit On

Imports PRIRAREN.DataAccess
Imports PRIRAREN.Util
Imports PRIRAREN.Util.etCommon
Imports PRIRAREN.Security

Partial Public Class CCommSettings
    Inherits System.ComponentModel.Component

#Region " Component Designer generated code "

    Public Sub New(ByVal Container As System.ComponentModel.IContainer, ByVal psK As String, ByRef poCData As DataAccess, _
        ByVal peModuleID As ModuleID, ByVal piFacilityID As Integer)
        MyClass.New(psK, poCData, peModuleID, piFacilityID)

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

#End Region

    'Comp fields
    Private moCData As DataAccess
    Private meModuleID As ModuleID
    Private miFacilityID As Int32

    '***   Encryption fields
    Private msK As String
    Private Const msKS As String = "PLACEHOLDER-ACCESS-KEY"

    Public Sub New(ByVal psK As String, ByRef poCData As DataAccess, ByVal peModuleID As ModuleID, ByVal piFacilityID As Integer)
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Valid Call
        Try
            If Not (psK = "CLASS_CALL_KEY_PLACEHOLDER") Then
                Dim oEx As New Exception("Error 100024 - Invalid Call to Class")

                LogError(ApplicationType.DBSPop97, "SystemOptions.CCommSettings.New", 100024, "Error Invalid Call to Class")

                Throw oEx
            End If
            Me.msK = psK
        Catch ex As Exception

            Throw ex
        End Try

        moCData = poCData
        meModuleID = peModuleID
        miFacilityID = piFacilityID

        Call InitClass()
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer.
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer.
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#Region " Initialize "
    Private Sub InitClass()
        Try
            Dim oCSettings As New CGetSettings(Me.msK, moCData, "CCommSettings", PreDefinedEmpID.PRIRARENCore)

            Me.TraceWrite("   InitClass - Starting")

            'General Email Info
            Call Me.InitPrimaryComputer(oCSettings)
            Call Me.InitPagerInfo(oCSettings)
            Call Me.InitGeneralInfo(oCSettings)
            Call Me.InitHourTimes(oCSettings)

            Me.TraceWrite("   InitClass - Complete")
        Catch ex As Exception
            Call Me.LogErrorForm(100047, "InitClass", ex)
        End Try
    End Sub

    Private Sub InitPrimaryComputer(ByRef poCSettings As CGetSettings)
        Try
            Me.TraceWrite("   InitPrimaryComputer - Starting")

            With poCSettings
                Call .GetHospValue(Me.miFacilityID, "COMMSERVER", "DAY CLOSE TO DO TIME", Me.meModuleID, Me.dtDayCloseToDoTime)
                Call .GetHospValue(Me.miFacilityID, "COMMSERVER", "STAT TASKS DISPLAY FIRST", Me.meModuleID, mbStatDisplayFirst, "False")
                Call .GetHospValue(Me.miFacilityID, "HOSPITAL", "PRE WARN TIME MINUTES", Me.meModuleID, mshPreSchedWarnTime, "45")
                Call .GetHospValue(Me.miFacilityID, "HOSPITAL", "DEFAULT LATE COLOR", Me.meModuleID, Me.msLateColor, "Yellow")
                Call .GetHospValue(Me.miFacilityID, "COMMSERVER", "LAST DAYCLOSE DATE", Me.meModuleID, mdtLastDayCloseDate)
            End With

            Me.TraceWrite("   InitPrimaryComputer - Complete")
        Catch ex As Exception
            Call Me.LogErrorForm(100048, "InitPrimaryComputer", ex)
        End Try
    End Sub

    Private Sub InitPagerInfo(ByRef poCSettings As CGetSettings)
        Dim oCS As Security

        Try
            oCS = New Security(msKS)

            'Pager and paging options
            Me.TraceWrite("   InitPagerInfo - Starting")

            'Domains
            With poCSettings
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - DOMAIN NAME - ACS", Me.meModuleID, Me.msDomainACS)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - DOMAIN NAME - ARCH", Me.meModuleID, Me.msDomainArch)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - DOMAIN NAME - ATT", Me.meModuleID, Me.msDomainATT)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - DOMAIN NAME - CINGULAR", Me.meModuleID, Me.msDomainCingular)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - DOMAIN NAME - NEXTEL", Me.meModuleID, Me.msDomainNextel)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - DOMAIN NAME - POCKETPC", Me.meModuleID, Me.msDomainPocketPC)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - DOMAIN NAME - SKYTEL", Me.meModuleID, Me.msDomainSkytel)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - DOMAIN NAME - SPRINT", Me.meModuleID, Me.msDomainSprint)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - DOMAIN NAME - T900", Me.meModuleID, Me.msDomainT900)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - DOMAIN NAME - VERIZON", Me.meModuleID, Me.msDomainVerizon)

                Me.msDomainACS = Me.msDomainACS.ToUpper()
                Me.msDomainArch = Me.msDomainArch.ToUpper()
                Me.msDomainATT = Me.msDomainATT.ToUpper()
                Me.msDomainCingular = Me.msDomainCingular.ToUpper()
                Me.msDomainNextel = Me.msDomainNextel.ToUpper()
                Me.msDomainPocketPC = Me.msDomainPocketPC.ToUpper()
                Me.msDomainSkytel = Me.msDomainSkytel.ToUpper()
                Me.msDomainSprint = Me.msDomainSprint.ToUpper()
                Me.msDomainT900 = Me.msDomainT900.ToUpper()
                Me.msDomainVerizon = Me.msDomainVerizon.ToUpper()

                'Reply Separators
                Me.TraceWrite("   InitPagerInfo - Reply Separator")
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - REPLY SEPARATOR - ARCH", Me.meModuleID, Me.msReplySepArch)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - REPLY SEPARATOR - ACS", Me.meModuleID, Me.msReplySepACS)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - REPLY SEPARATOR - ATT", Me.meModuleID, Me.msReplySepATT)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - REPLY SEPARATOR - CINGULAR", Me.meModuleID, Me.msReplySepCingular)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - REPLY SEPARATOR - NEXTEL", Me.meModuleID, Me.msReplySepNextel)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - REPLY SEPARATOR - POCKETPC", Me.meModuleID, Me.msReplySepPocketPC)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - REPLY SEPARATOR - SKYTEL", Me.meModuleID, Me.msReplySepSkytel)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - REPLY SEPARATOR - SPRINT", Me.meModuleID, Me.msReplySepSprint)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - REPLY SEPARATOR - T900", Me.meModuleID, Me.msReplySepT900)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - REPLY SEPARATOR - VERIZON", Me.meModuleID, Me.msReplySepVerizon)

                Me.msReplySepArch = Me.msReplySepArch.ToUpper()
                Me.msReplySepACS = Me.msReplySepACS.ToUpper()
                Me.msReplySepATT = Me.msReplySepATT.ToUpper()
                Me.msReplySepCingular = Me.msReplySepCingular.ToUpper()
                Me.msReplySepNextel = Me.msReplySepNextel.ToUpper()
                Me.msReplySepPocketPC = Me.msReplySepPocketPC.ToUpper()
                Me.msReplySepSkytel = Me.msReplySepSkytel.ToUpper()
                Me.msReplySepSprint = Me.msReplySepSprint.ToUpper()
                Me.msReplySepT900 = Me.msReplySepT900.ToUpper()
                Me.msReplySepVerizon = Me.msReplySepVerizon.ToUpper()

                'Exclude Start
                Me.TraceWrite("   InitPagerInfo - Exclude Start")
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE START - ARCH", Me.meModuleID, Me.msExcludeStartArch)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE START - ACS", Me.meModuleID, Me.msExcludeStartACS)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE START - ATT", Me.meModuleID, Me.msExcludeStartATT)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE START - CINGULAR", Me.meModuleID, Me.msExcludeStartCingular)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE START - NEXTEL", Me.meModuleID, Me.msExcludeStartNextel)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE START - POCKETPC", Me.meModuleID, Me.msExcludeStartPocketPC)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE START - SKYTEL", Me.meModuleID, Me.msExcludeStartSkytel)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE START - SPRINT", Me.meModuleID, Me.msExcludeStartSprint)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE START - T900", Me.meModuleID, Me.msExcludeStartT900)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE START - VERIZON", Me.meModuleID, Me.msExcludeStartVerizon)

                Me.msExcludeStartArch = Me.msExcludeStartArch.ToUpper()
                Me.msExcludeStartACS = Me.msExcludeStartACS.ToUpper()
                Me.msExcludeStartATT = Me.msExcludeStartATT.ToUpper()
                Me.msExcludeStartCingular = Me.msExcludeStartCingular.ToUpper()
                Me.msExcludeStartNextel = Me.msExcludeStartNextel.ToUpper()
                Me.msExcludeStartPocketPC = Me.msExcludeStartPocketPC.ToUpper()
                Me.msExcludeStartSkytel = Me.msExcludeStartSkytel.ToUpper()
                Me.msExcludeStartSprint = Me.msExcludeStartSprint.ToUpper()
                Me.msExcludeStartT900 = Me.msExcludeStartT900.ToUpper()
                Me.msExcludeStartVerizon = Me.msExcludeStartVerizon.ToUpper()

                'Exclude End
                Me.TraceWrite("   InitPagerInfo - Exclude END")
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE END - ARCH", Me.meModuleID, Me.msExcludeEndArch)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE END - ACS", Me.meModuleID, Me.msExcludeEndACS)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE END - ATT", Me.meModuleID, Me.msExcludeEndATT)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE END - CINGULAR", Me.meModuleID, Me.msExcludeEndCingular)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE END - NEXTEL", Me.meModuleID, Me.msExcludeEndNextel)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE END - POCKETPC", Me.meModuleID, Me.msExcludeEndPocketPC)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE END - SKYTEL", Me.meModuleID, Me.msExcludeEndSkytel)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE END - SPRINT", Me.meModuleID, Me.msExcludeEndSprint)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE END - T900", Me.meModuleID, Me.msExcludeEndT900)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EXCLUDE END - VERIZON", Me.meModuleID, Me.msExcludeEndVerizon)

                Me.msExcludeEndArch = Me.msExcludeEndArch.ToUpper()
                Me.msExcludeEndACS = Me.msExcludeEndACS.ToUpper()
                Me.msExcludeEndATT = Me.msExcludeEndATT.ToUpper()
                Me.msExcludeEndCingular = Me.msExcludeEndCingular.ToUpper()
                Me.msExcludeEndNextel = Me.msExcludeEndNextel.ToUpper()
                Me.msExcludeEndPocketPC = Me.msExcludeEndPocketPC.ToUpper()
                Me.msExcludeEndSkytel = Me.msExcludeEndSkytel.ToUpper()
                Me.msExcludeEndSprint = Me.msExcludeEndSprint.ToUpper()
                Me.msExcludeEndT900 = Me.msExcludeEndT900.ToUpper()
                Me.msExcludeEndVerizon = Me.msExcludeEndVerizon.ToUpper()

                'Main Paging Settings
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - PAGER ACCESS TYPE", Me.meModuleID, Me.msPagerAccessType)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - PAGING PROVIDER", Me.meModuleID, Me.msPagingProvider, "OTHER", "The Paging Company - Valid Values are ACSWIRELESS, NEXTEL, CINGULAR, SKYTEL, SPRINT, VERIZON, OTHER")
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - 2 WAY PAGING ENABLED", Me.meModuleID, Me.mb2WayEnabled, "FALSE", "If True, System will check for a reply")

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EMAIL ACCOUNT USERNAME", Me.meModuleID, Me.msEMailAccountUserName)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EMAIL ACCOUNT PASSWORD", Me.meModuleID, Me.msEmailAccountPassword)
                If Me.msEmailAccountPassword.Length > 15 Then
                    Me.msEmailAccountPassword = oCS.Decrypt(Me.msEmailAccountPassword)
                End If
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EMAIL COMM SERVER NAME TO SEND", Me.meModuleID, Me.msEMailNameToSend, "", "The e-mail From which the message is sent")
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EMAIL POP3 - USE SSL", Me.meModuleID, Me.mbEMailPOP3UseSSL)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EMAIL POP3 REMOTE PORT", Me.meModuleID, Me.miEMailPOP3RemotePort)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EMAIL POP3 SERVER ADDRESS", Me.meModuleID, Me.msEMailPOP3ServerAddress)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EMAIL SMTP - USE SSL", Me.meModuleID, Me.mbEMailSMTPUseSSL)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EMAIL SMTP REMOTE PORT", Me.meModuleID, Me.miEMailSMTPRemotePort)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EMAIL SMTP SERVER ADDRESS", Me.meModuleID, Me.msEMailSMTPServerAddress)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EMAIL SMTP AUTH USED", Me.meModuleID, Me.mbEMailSMTPAuthUsed)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EMAIL SMTP AUTH TYPE", Me.meModuleID, Me.mbEMailSMTPAuthType, "USER", "The type of E-Mail Authentication - USER or CRAMMD5.  Default is USER")

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - EMAIL COMM SERVER FULL EMAIL ADDRESS", Me.meModuleID, Me.msEMailCommServerFullEMailAddress)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - SNPPS SERVER ADDRESS", Me.meModuleID, Me.msSNPPsServerAddress)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - SNPPS REMOTE PORT", Me.meModuleID, Me.miSNPPsRemotePort)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - SNPP SERVER ADDRESS", Me.meModuleID, Me.msSNPPServerAddress)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - SNPP REMOTE PORT", Me.meModuleID, Me.miSNPPRemotePort)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - SNPP SERVER USERNAME", Me.meModuleID, Me.msSNPPUsername)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - SNPP SERVER PASSWORD", Me.meModuleID, Me.msSNPPPassword)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - WCTP SERVER ADDRESS", Me.meModuleID, Me.msWCTPServerAddress)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - WCTP REMOTE PORT", Me.meModuleID, Me.miWCTPRemotePort)

                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - HTML URL PAGE", Me.meModuleID, Me.msHTML_URL)
                Call .GetHospValue(Me.miFacilityID, "PAGER", "MAIN - HTML METHOD", Me.meModuleID, Me.msHTML_Method, "POST")

                Me.TraceWrite("   InitPagerInfo - EMail Settings End")

                'Backup 1 Pager Settings
                Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - BACKUP ENABLED", Me.meModuleID, Me.mbB1PagerEnabled, "False")

                If Me.mbB1PagerEnabled Then
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - PAGER ACCESS TYPE", Me.meModuleID, Me.msB1PagerAccessType)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - PAGING PROVIDER", Me.meModuleID, Me.msB1PagingProvider, "OTHER", "ACSWIRELESS, NEXTEL, CINGULAR, SKYTEL, SPRINT, VERIZON, OTHER")
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - EMAIL ACCOUNT USERNAME", Me.meModuleID, Me.msB1EMailAccountUserName)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - EMAIL ACCOUNT PASSWORD", Me.meModuleID, Me.msB1EMailAccountPassword)
                    If Me.msB1EMailAccountPassword.Length > 15 Then
                        Me.msB1EMailAccountPassword = oCS.Decrypt(Me.msB1EMailAccountPassword)
                    End If
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - EMAIL COMM SERVER FULL EMAIL ADDRESS", Me.meModuleID, Me.msB1EMailFullAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - EMAIL COMM SERVER NAME TO SEND", Me.meModuleID, Me.msB1NameToSend)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - EMAIL POP3 - USE SSL", Me.meModuleID, Me.mbB1POP3UseSSL)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - EMAIL POP3 REMOTE PORT", Me.meModuleID, Me.miB1POP3ServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - EMAIL POP3 SERVER ADDRESS", Me.meModuleID, Me.msB1POP3ServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - EMAIL SMTP - USE SSL", Me.meModuleID, Me.mbB1SMTPUseSSL)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - EMAIL SMTP REMOTE PORT", Me.meModuleID, Me.miB1SMTPServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - EMAIL SMTP SERVER ADDRESS", Me.meModuleID, Me.msB1SMTPServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - EMAIL SMTP AUTH USED", Me.meModuleID, Me.mbB1SMTPUseAuth)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - SNPPS SERVER ADDRESS", Me.meModuleID, Me.msB1SNPPsServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - SNPPS REMOTE PORT", Me.meModuleID, Me.miB1SNPPsServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - SNPP SERVER ADDRESS", Me.meModuleID, Me.msB1SNPPServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - SNPP REMOTE PORT", Me.meModuleID, Me.miB1SNPPServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - SNPP SERVER USERNAME", Me.meModuleID, Me.msB1SNPPUsername)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - SNPP SERVER PASSWORD", Me.meModuleID, Me.msB1SNPPPassword)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - WCTP SERVER ADDRESS", Me.meModuleID, Me.msB1WCTPServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - WCTP REMOTE PORT", Me.meModuleID, Me.miB1WCTPServerPort)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - HTML URL PAGE", Me.meModuleID, Me.msB1HTML_URL)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP1 - HTML METHOD", Me.meModuleID, Me.msB1HTML_Method, "POST")
                End If

                'Backup 2 Pager Settings
                Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - BACKUP ENABLED", Me.meModuleID, Me.mbB2PagerEnabled, "False")

                If Me.mbB2PagerEnabled Then
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - PAGER ACCESS TYPE", Me.meModuleID, Me.msB2PagerAccessType)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - PAGING PROVIDER", Me.meModuleID, Me.msB2PagingProvider, "OTHER", "ACSWIRELESS, NEXTEL, CINGULAR, SKYTEL, SPRINT, VERIZON, OTHER")
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - EMAIL ACCOUNT USERNAME", Me.meModuleID, Me.msB2EMailAccountUserName)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - EMAIL ACCOUNT PASSWORD", Me.meModuleID, Me.msB2EMailAccountPassword)
                    If Me.msB2EMailAccountPassword.Length > 15 Then
                        Me.msB2EMailAccountPassword = oCS.Decrypt(Me.msB2EMailAccountPassword)
                    End If
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - EMAIL COMM SERVER FULL EMAIL ADDRESS", Me.meModuleID, Me.msB2EMailFullAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - EMAIL COMM SERVER NAME TO SEND", Me.meModuleID, Me.msB2NameToSend)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - EMAIL POP3 - USE SSL", Me.meModuleID, Me.mbB2POP3UseSSL)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - EMAIL POP3 REMOTE PORT", Me.meModuleID, Me.miB2POP3ServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - EMAIL POP3 SERVER ADDRESS", Me.meModuleID, Me.msB2POP3ServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - EMAIL SMTP - USE SSL", Me.meModuleID, Me.mbB2SMTPUseSSL)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - EMAIL SMTP REMOTE PORT", Me.meModuleID, Me.miB2SMTPServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - EMAIL SMTP SERVER ADDRESS", Me.meModuleID, Me.msB2SMTPServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - EMAIL SMTP AUTH USED", Me.meModuleID, Me.mbB2SMTPUseAuth)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - SNPPS SERVER ADDRESS", Me.meModuleID, Me.msB2SNPPsServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - SNPPS REMOTE PORT", Me.meModuleID, Me.miB2SNPPsServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - SNPP SERVER ADDRESS", Me.meModuleID, Me.msB2SNPPServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - SNPP REMOTE PORT", Me.meModuleID, Me.miB2SNPPServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - SNPP SERVER USERNAME", Me.meModuleID, Me.msB2SNPPUsername)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - SNPP SERVER PASSWORD", Me.meModuleID, Me.msB2SNPPPassword)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - WCTP SERVER ADDRESS", Me.meModuleID, Me.msB2WCTPServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - WCTP REMOTE PORT", Me.meModuleID, Me.miB2WCTPServerPort)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - HTML URL PAGE", Me.meModuleID, Me.msB2HTML_URL)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP2 - HTML METHOD", Me.meModuleID, Me.msB2HTML_Method, "POST")
                End If

                'Backup 3 Pager Settings
                Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - BACKUP ENABLED", Me.meModuleID, Me.mbB3PagerEnabled, "False")

                If Me.mbB3PagerEnabled Then
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - PAGER ACCESS TYPE", Me.meModuleID, Me.msB3PagerAccessType)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - PAGING PROVIDER", Me.meModuleID, Me.msB3PagingProvider, "OTHER", "ACSWIRELESS, NEXTEL, CINGULAR, SKYTEL, SPRINT, VERIZON, OTHER")
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - EMAIL ACCOUNT USERNAME", Me.meModuleID, Me.msB3EMailAccountUserName)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - EMAIL ACCOUNT PASSWORD", Me.meModuleID, Me.msB3EMailAccountPassword)
                    If Me.msB3EMailAccountPassword.Length > 15 Then
                        Me.msB3EMailAccountPassword = oCS.Decrypt(Me.msB3EMailAccountPassword)
                    End If
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - EMAIL COMM SERVER FULL EMAIL ADDRESS", Me.meModuleID, Me.msB3EMailFullAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - EMAIL COMM SERVER NAME TO SEND", Me.meModuleID, Me.msB3NameToSend)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - EMAIL POP3 - USE SSL", Me.meModuleID, Me.mbB3POP3UseSSL)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - EMAIL POP3 REMOTE PORT", Me.meModuleID, Me.miB3POP3ServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - EMAIL POP3 SERVER ADDRESS", Me.meModuleID, Me.msB3POP3ServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - EMAIL SMTP - USE SSL", Me.meModuleID, Me.mbB3SMTPUseSSL)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - EMAIL SMTP REMOTE PORT", Me.meModuleID, Me.miB3SMTPServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - EMAIL SMTP SERVER ADDRESS", Me.meModuleID, Me.msB3SMTPServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - EMAIL SMTP AUTH USED", Me.meModuleID, Me.mbB3SMTPUseAuth)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - SNPPS SERVER ADDRESS", Me.meModuleID, Me.msB3SNPPsServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - SNPPS REMOTE PORT", Me.meModuleID, Me.miB3SNPPsServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - SNPP SERVER ADDRESS", Me.meModuleID, Me.msB3SNPPServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - SNPP REMOTE PORT", Me.meModuleID, Me.miB3SNPPServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - SNPP SERVER USERNAME", Me.meModuleID, Me.msB3SNPPUsername)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - SNPP SERVER PASSWORD", Me.meModuleID, Me.msB3SNPPPassword)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - WCTP SERVER ADDRESS", Me.meModuleID, Me.msB3WCTPServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - WCTP REMOTE PORT", Me.meModuleID, Me.miB3WCTPServerPort)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - HTML URL PAGE", Me.meModuleID, Me.msB3HTML_URL)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP3 - HTML METHOD", Me.meModuleID, Me.msB3HTML_Method, "POST")
                End If

                'Backup 4 Pager Settings
                Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - BACKUP ENABLED", Me.meModuleID, Me.mbB4PagerEnabled, "False")

                If Me.mbB4PagerEnabled Then
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - PAGER ACCESS TYPE", Me.meModuleID, Me.msB4PagerAccessType)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - PAGING PROVIDER", Me.meModuleID, Me.msB4PagingProvider, "OTHER", "ACSWIRELESS, NEXTEL, CINGULAR, SKYTEL, SPRINT, VERIZON, OTHER")
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - EMAIL ACCOUNT USERNAME", Me.meModuleID, Me.msB4EMailAccountUserName)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - EMAIL ACCOUNT PASSWORD", Me.meModuleID, Me.msB4EMailAccountPassword)
                    If Me.msB4EMailAccountPassword.Length > 15 Then
                        Me.msB4EMailAccountPassword = oCS.Decrypt(Me.msB4EMailAccountPassword)
                    End If
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - EMAIL COMM SERVER FULL EMAIL ADDRESS", Me.meModuleID, Me.msB4EMailFullAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - EMAIL COMM SERVER NAME TO SEND", Me.meModuleID, Me.msB4NameToSend)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - EMAIL POP3 - USE SSL", Me.meModuleID, Me.mbB4POP3UseSSL)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - EMAIL POP3 REMOTE PORT", Me.meModuleID, Me.miB4POP3ServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - EMAIL POP3 SERVER ADDRESS", Me.meModuleID, Me.msB4POP3ServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - EMAIL SMTP - USE SSL", Me.meModuleID, Me.mbB4SMTPUseSSL)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - EMAIL SMTP REMOTE PORT", Me.meModuleID, Me.miB4SMTPServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - EMAIL SMTP SERVER ADDRESS", Me.meModuleID, Me.msB4SMTPServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - EMAIL SMTP AUTH USED", Me.meModuleID, Me.mbB4SMTPUseAuth)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - SNPPS SERVER ADDRESS", Me.meModuleID, Me.msB4SNPPsServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - SNPPS REMOTE PORT", Me.meModuleID, Me.miB4SNPPsServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - SNPP SERVER ADDRESS", Me.meModuleID, Me.msB4SNPPServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - SNPP REMOTE PORT", Me.meModuleID, Me.miB4SNPPServerPort)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - SNPP SERVER USERNAME", Me.meModuleID, Me.msB4SNPPUsername)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - SNPP SERVER PASSWORD", Me.meModuleID, Me.msB4SNPPPassword)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - WCTP SERVER ADDRESS", Me.meModuleID, Me.msB4WCTPServerAddress)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - WCTP REMOTE PORT", Me.meModuleID, Me.miB4WCTPServerPort)

                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - HTML URL PAGE", Me.meModuleID, Me.msB4HTML_URL)
                    Call .GetHospValue(Me.miFacilityID, "PAGER", "BACKUP4 - HTML METHOD", Me.meModuleID, Me.msB4HTML_Method, "POST")
                End If
            End With
        Catch ex As Exception
            Call Me.LogErrorForm(100049, "InitPagerInfo", ex)
        End Try
    End Sub

    Private Sub InitGeneralInfo(ByRef poCSettings As CGetSettings)
        Try
        Catch ex As Exception
            Call Me.LogErrorForm(100050, "InitGeneralInfo", ex)
        End Try
    End Sub

    Private Sub InitHourTimes(ByRef poCSettings As CGetSettings)
    End Sub

#End Region

#Region " Common "
    Private Sub TraceWrite(ByRef psMsg As String)
        Call TraceLog("CommServer.CCommSettings." & Me.meModuleID.ToString, psMsg)
    End Sub


    Private Sub LogErrorForm(ByVal piErrorID As Int32, ByVal psSender As String, ByVal pEx As Exception, Optional ByVal psErrorMsg As String = "")
        Dim lsError As String

        Try
            If Not (pEx Is Nothing) Then 'Is this exception come from other class?
                lsError = "Sender: SystemOptions.CCommSettings." & psSender & vbTab & "Error: " & pEx.Message & vbTab

                Call LogError(ApplicationType.DBSPop97, psSender, piErrorID, lsError & vbTab & "Stack: " & pEx.StackTrace)

                Throw pEx
            Else
                lsError = "Sender: SystemOptions.CCommSettings." & psSender & vbTab & "Error: " & psErrorMsg

                Call LogError(ApplicationType.DBSPop97, psSender, piErrorID, lsError)

                Dim eapplicationexception As New Exception(lsError)
                Throw eapplicationexception
            End If
        Catch ex As Exception

            Throw ex
        End Try
    End Sub
#End Region

End Class
