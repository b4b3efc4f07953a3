' Shared helpers and code tables used across the application. Nested classes hold enums and string
' constants for status codes, message types and record codes. Shared functions write traces and
' errors to dated text files, and turn loosely typed values, often fields from data rows, into
' strings, numbers, booleans, times and SQL date fragments. Each conversion helper catches its own
' exceptions, passes them to LogError under the Common application type with its own error number,
' and rethrows; GetIPAddress instead returns an empty string. TraceLog and LogError fall back to
' the Windows event log when the file write fails, and guard the shared EventLog field with a lock
' on the Util type.
Imports System.IO
Imports System.Configuration
Imports System.Net


#Region "Util Class"
''' <summary>
''' Derives from Component so it can sit in a designer container; every public helper except
''' GetIPAddress is Shared and needs no instance.
''' </summary>
Public Class Util
    Inherits System.ComponentModel.Component


    ''' <summary>
    ''' Runs the parameterless constructor first, then registers this instance with the given
    ''' container, so disposing the container also disposes this object.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

    ''' <summary>
    ''' InitializeComponent creates the private components container that Dispose releases later.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed members are released only when disposing is True; a call with False skips them
        ' and goes straight to the base class.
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
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#Region "Public Constants: etCommon"
    ''' <summary>
    ''' Each number is set explicitly, so a member's value identifies it, not its position; changing
    ''' a number changes the meaning of every value already converted to it.
    ''' </summary>
    Public Class etCommon
        'Note: When adding a new Application, please also add it to Property "etCommon.ApplicationType" in PRIRAREN.Structures.vb
        Public Enum ApplicationType
            ''' <summary>
            ''' The numbers skip 6, 9, 11 and 13. An Integer with no member can still be cast in,
            ''' and it prints as its digits, as LogError's default file name shows.
            ''' </summary>
            Common = 0
            WindowsClient = 1
            IVR = 2
            Web = 3
            Report = 4
            PDA = 5
            CommServer = 7
            Dashboard = 8
            WebCommandCenter = 10
            WebPRIRARENAdmin = 12
            WebService = 14
            WebKiosk = 15
            DBSPop97 = 16
            Library = 17
        End Enum

        ''' <summary>
        ''' The values are not contiguous (13, 29, 37 and 38 are absent), so a loop over a numeric
        ''' range reaches undefined values; Enum.GetValues lists only declared members.
        ''' </summary>
        Public Enum ModuleID
            ALL = 0
            TransportPatient = 1
            Housekeeping = 2
            PreAdmissions = 3
            BedManagement = 4
            CallCenter = 5
            Lab = 6
            SurgeryOR = 7
            TransportItem = 8
            Dashboard = 9
            PatientManagement = 10
            Linen = 11
            Security = 12
            Dietary = 14
            ClinicalEngineering = 15
            InterpreterServices = 16
            Mobility = 17
            PhysicalTherapy = 18
            Facilities = 19
            Courier = 20
            RapidMessaging = 21
            Sensors = 22
            Mail = 23
            InformationServices = 24
            Valet = 25
            Wellness = 26
            Opinion = 27
            EOC = 28
            GeneralServices = 30
            OPEN____1 = 31
            OPEN____2 = 32
            PatientEquipment = 33
            MaterialsManagement = 34
            Offsite = 35
            Specialty = 36
            OPEN____3 = 39
            ExecutiveRounding = 40
            ReAdmissions = 41
            WelcomeCalls = 42
            OPEN____4 = 43
            OPEN____5 = 44
            SurgeryBoard = 45
            FollowUp = 46
        End Enum

        ''' <summary>
        ''' Twelve distinct IDs fill every number from 999999987 to 999999998, all within Integer
        ''' range; a new entry cannot take a number inside that span without repeating one.
        ''' </summary>
        Public Enum PreDefinedEmpID
            CommServer = 999999998
            CommServerADT = 999999994
            CommServerOrder = 999999993
            CommServerBedMgmt = 999999992
            CommServerPaging = 999999991
            CommServerDC = 999999990
            CommServerRules = 999999989
            CommServerADTCheck = 999999988
            CommServerAutoDisp = 999999987

            PRIRARENCore = 999999997
            License = 999999996
            IVR = 999999995
        End Enum

        ''' <summary>
        ''' No member has the value 0, so a YesNo variable that was never set, which holds 0, is
        ''' neither Yes nor No.
        ''' </summary>
        Public Enum YesNo
            Yes = 1
            No = 2
        End Enum
    End Class

#End Region

#Region "etAuditLog"
    Public Class etAuditLog

        ''' <summary>
        ''' Numbering starts at 1, so a default value of 0 matches no action.
        ''' </summary>
        Public Enum ActionID
            Add = 1
            Delete = 2
            Modify = 3
        End Enum
    End Class
#End Region
#Region "etBedInspect"
    Public Class etBedInspect
        ''' <summary>
        ''' The values run from 1 to 5 with no zero member, so a default value matches none of them.
        ''' </summary>
        Public Enum StatusID
            Requested = 1
            Omitted = 2
            Passed = 3
            Failed = 4
            InProcess = 5
        End Enum
    End Class
#End Region
#Region "etClockTrans"
    ''' <summary>
    ''' These numbers differ from etEmployees.StatusID for the same names: Training is 5 here and 4
    ''' there, Break is 6 here and 5 there. A value from one enum cannot be cast straight into the
    ''' other.
    ''' </summary>
    Public Class etClockTrans
        Public Enum StatusID
            ClockedIn = 1
            ClockedOut = 2
            Training = 5
            Break = 6
            Lunch = 7
            Dinner = 8
            Other = 10
        End Enum
    End Class
#End Region
#Region "etDeptBeds"
    ''' <summary>
    ''' Unknown = 0 is what an unset variable holds; 13 has no member.
    ''' </summary>
    Public Class etDeptBeds
        Public Enum StatusID
            Unknown = 0
            Clean = 1
            Dirty = 2
            CleanAssigned = 3
            InProcess = 4
            ReClean = 5
            Occupied = 6
            ReservedClean = 7
            ReservedDirty = 8
            ReservedInProcess = 9
            Maintenance = 10
            Blocked = 11
            Closed = 12
            InProcessIsolationTreatment = 14
        End Enum
    End Class
#End Region
#Region "etDepts"
    Public Class etDepts
        Public Enum DeptType
            NursingUnit = 1
            AncilliaryUnit = 2
            SupportServices = 3
            Other = 4
        End Enum
    End Class
#End Region
#Region "etEmployees"
    Public Class etEmployees
        ''' <summary>
        ''' The numbers run from 1 to 8 without gaps; see etClockTrans.StatusID for the different
        ''' numbers behind matching names.
        ''' </summary>
        Public Enum StatusID
            Available = 1
            ClockedOut = 2
            Assigned = 3
            Training = 4
            Break = 5
            Lunch = 6
            Dinner = 7
            Other = 8
        End Enum
    End Class
#End Region
#Region "etEmpZoneAssoc"
    Public Class etEmpZoneAssoc
        Public Enum ToAndFrom
            ''' <summary>
            ''' Ignore = 0 is what an unset variable holds.
            ''' </summary>
            Ignore = 0
            FromOnly = 1
            ToOnly = 2
            FromAndTo = 3
            FromOrTo = 4
        End Enum
    End Class
#End Region
#Region "etMessages"
    Public Class etMessages
        ''' <summary>
        ''' Everyone = 0 is also the default value of an unset variable.
        ''' </summary>
        Public Enum MessageTypeID
            Everyone = 0
            Employee = 1
            DistributionList = 2
            Department = 3
            ADT = 4
        End Enum
    End Class
#End Region
#Region "etPagerList"
    Public Class etPagerList
        Public Enum PagerTypeID
            ''' <summary>
            ''' Unknown = 0 is the default; the other members run from 1 to 10 without gaps.
            ''' </summary>
            Unknown = 0
            Nextel = 1
            ATT = 2
            Sprint = 3
            Verizon = 4
            OneWay = 5
            Skytel = 6
            Arch = 7
            Cingular = 8
            PocketPC = 9
            T900 = 10
        End Enum
    End Class
#End Region
#Region "etPagesSent"
    Public Class etPagesSent
        Public Enum StatusID
            Sent = 1
            Acknowledged = 2
            ReSent = 3
            Arrived = 4
            Departed = 5
            Delay = 6
            Done = 7
            Cancel = 8
            NextLevel = 9
        End Enum
    End Class
#End Region
#Region "etPreDefinedMessages"
    Public Class etPreDefinedMessages
        Public Enum PreDefinedTypeID
            Message = 1
            Reply = 2
        End Enum
    End Class
#End Region
#Region "etPriority"
    Public Class etPriority
        ''' <summary>
        ''' None = 0 is the default value.
        ''' </summary>
        Public Enum IsAppt
            None = 0
            ApptTaskEnd = 1
            ApptTaskBegin = 2
        End Enum
    End Class
#End Region
#Region "etPrivGroup"
    Public Class etPrivGroup
        Public Enum EmpTypeID
            Dispatcher = 1
            Transporter = 2
            Housekeeper = 3
            HospitalUser = 4
            Supervisor = 5
            Doctor = 6
            Nurse = 7
            System = 8
        End Enum
    End Class
#End Region
#Region "etReasons"
    Public Class etReasons
        ''' <summary>
        ''' The category names match the prefixes of the ReasonTypeID members (Tasks, Patients,
        ''' TaskFromTemplate); Beds has no matching group there.
        ''' </summary>
        Public Enum ReasonCatID
            Tasks = 1
            Beds = 2
            Patients = 3
            TaskFromTemplate = 4
        End Enum

        ''' <summary>
        ''' Values repeat across groups. Tasks_Common and Patients_Common are both 0, and
        ''' Tasks_Canceled, Patients_Telemetry and TaskFromTemplate_Open are all 1. A bare number
        ''' cannot show its group, and ToString on a shared value may return any member that has it.
        ''' </summary>
        Public Enum ReasonTypeID
            Tasks_Common = 0
            Tasks_Canceled = 1
            Tasks_Delayed = 2

            Patients_Common = 0
            Patients_Telemetry = 1
            Patients_Sitter = 2
            Patients_Constant_Obs = 3
            Patients_Security_PEC = 4
            Patients_Restraints = 5
            Patients_Near_Nursing_Station = 6
            Patients_Private_Room = 7
            Patients_Negative_Pressure = 11
            Patients_Specialty_Bed = 12
            Patients_Special_Needs = 13
            Patients_Isolation = 14
            Patients_UserDef1 = 15
            Patients_UserDef2 = 16
            Patients_UserDef3 = 17

            ''' <summary>
            ''' These numbers equal etTaskFromTemplate.StatusID member for member (Open 1,
            ''' NurseCompleted 2, PatientOK 3 and so on), so a cast between the two keeps the
            ''' meaning; change both lists together.
            ''' </summary>
            TaskFromTemplate_Open = 1
            TaskFromTemplate_PatientOK = 3
            TaskFromTemplate_NurseFollowup = 7
            TaskFromTemplate_Not_Connected = 8
            TaskFromTemplate_RequestedCallBack = 10
            TaskFromTemplate_NurseCall_1 = 4
            TaskFromTemplate_NurseCall_2 = 5
            TaskFromTemplate_NurseCall_3 = 6
            TaskFromTemplate_NurseCompleted = 2
            TaskFromTemplate_UnitFollowUp = 11
            TaskFromTemplate_Other = 12
        End Enum

    End Class
#End Region
#Region "etTaskReasonAssoc"
    Public Class etTaskReasonAssoc
        Public Enum DelayTypeID
            None = 0
            Cancel = 1
            Delay = 2
        End Enum
    End Class
#End Region
#Region "etTasks"
    Public Class etTasks
        ''' <summary>
        ''' 10 has no member, so the values are not contiguous.
        ''' </summary>
        Public Enum TaskStatusID
            ReceivedOpen = 1
            Dispatched = 2
            Done = 3
            AppointmentSingle = 4
            TaskWaiting = 5
            PageSent = 6
            TaskPausedPendingNotify = 7
            TaskPausedTillOtherDone = 8
            AppointmentRecurring = 9
            ReClean = 11
            Arrived = 12
            PageError = 13
            Departed = 14
            Acknowledged = 15
            AssistRequested = 16
        End Enum

        ''' <summary>
        ''' Each value is a packed color number with red in the low byte, as Red = 255 (0x0000FF)
        ''' and Blue = 16711680 (0xFF0000) show; Black is 0.
        ''' </summary>
        Public Enum RowColor
            Black = 0
            Red = 255
            Teal = 12632064
            Maroon = 8388736
            Blue = 16711680
        End Enum


    End Class
#End Region
#Region "etTaskFromTemplate"
    ''' <summary>
    ''' Members are listed out of numeric order. Only their explicit numbers count, and those match
    ''' the TaskFromTemplate_ members of etReasons.ReasonTypeID.
    ''' </summary>
    Public Class etTaskFromTemplate
        Public Enum StatusID
            Open = 1
            Patient_OK = 3
            Nurse_Follow_up = 7
            Not_Connected_With_Patient = 8
            Requested_Call_Back = 10
            Nurse_Called_1 = 4
            Nurse_Called_2 = 5
            Nurse_Called_3 = 6
            Nurse_Completed = 2
            Unit_Follow_Up = 11
            Other = 12
        End Enum
    End Class
#End Region
#Region "etWindowConfig"
    Public Class etWindowConfig
        Public Enum IDType
            SystemWideUse = 0
            SystemUserIsDept = 1
            SystemUserIsEmpl = 2
            SystemUserIsOther = 3
        End Enum
    End Class
#End Region
#Region "etPatients"
    Public Class etPatients
        ''' <summary>
        ''' Each constant holds a three-character HL7 ADT event code, the letter A and two digits,
        ''' and that text is what gets compared; the member name only describes it. The codes are
        ''' not contiguous, so A19 to A22 and several others have no constant.
        ''' </summary>
        Public Class HL7MessageType
            Public Const A00_Unknown As String = "A00"
            Public Const A01_AdmitVisitNotification As String = "A01"
            Public Const A02_TransferPatient As String = "A02"
            Public Const A03_DischargeEndVisit As String = "A03"
            Public Const A04_RegisterPatient As String = "A04"
            Public Const A05_PreAdmitPatient As String = "A05"
            Public Const A06_ChangeOutpatientToInpatient As String = "A06"
            Public Const A07_ChangeInpatientToOutpatient As String = "A07"
            Public Const A08_UpdatePatientInformation As String = "A08"
            Public Const A09_PatientDeparting As String = "A09"
            Public Const A10_PatientArriving As String = "A10"
            Public Const A11_CancelAdmitVisitNotification As String = "A11"
            Public Const A12_CancelTransfer As String = "A12"
            Public Const A13_CancelDischarge As String = "A13"
            Public Const A14_PendingAdmit As String = "A14"
            Public Const A15_PendingTransfer As String = "A15"
            Public Const A16_PendingDischarge As String = "A16"
            Public Const A17_SwapPatients As String = "A17"
            Public Const A18_MergePatientID As String = "A18"
            Public Const A23_DeletePatientRecord As String = "A23"
            Public Const A25_CancelPendingDischarge As String = "A25"
            Public Const A26_CancelPendingTransfer As String = "A26"
            Public Const A27_CancelPendingAdmit As String = "A27"
            Public Const A28_AddPersonPatientInfo As String = "A28"
            Public Const A31_UpdatePersonInfo As String = "A31"
            Public Const A34_MergePatientID As String = "A34"
            Public Const A35_MergePatientAccount As String = "A35"
            Public Const A38_CancelPreAdmit As String = "A38"
            Public Const A40_MergePatientInfoPatientIdentifierList As String = "A40"
            Public Const A41_MergePatientAccountOnly As String = "A41"
            Public Const A42_MergePatientVisitOnly As String = "A42"
            Public Const A44_MovePatientAccount As String = "A44"
            Public Const A45_MovePatientVisit As String = "A45"
            Public Const A46_ChangePatientID As String = "A46"
            Public Const A47_ChangePatientIdentifier As String = "A47"
            Public Const A49_ChangePatientAccountNumber As String = "A49"
            Public Const A50_ChangePatientVisitNumber As String = "A50"
        End Class

        ''' <summary>
        ''' Unknown = 0 is the default; the same three-value layout repeats in etPatientAccount and
        ''' etPatientBedAssigned, but as separate types.
        ''' </summary>
        Public Enum StatusID
            Unknown = 0
            Active = 1
            InActive = 2
        End Enum
    End Class
#End Region
#Region "etPatientAccount"
    Public Class etPatientAccount
        Public Enum StatusID
            Unknown = 0
            Active = 1
            InActive = 2
        End Enum
    End Class
#End Region
#Region "etPatientVisit"
    Public Class etPatientVisit
        Public Enum PatientClass
            Unknown_U = 0
            InPatient_I = 1
            OutPatient_O = 2
            Observation = 3
            Emergency_E = 4
            PreAdmit_P = 5
            RecurringPatient_R = 6
            Obstetrics_B = 7
            CommercialAccount_C = 8
            NotApplicable_N = 9
        End Enum
        Public Enum StatusID
            Unknown = 0
            PreAdmit = 1
            PendingAdmit = 2
            Admitted = 3
            AdmitCancel = 4
            Visit = 5
            Closed_Discharged = 6
            PendingDischarge = 7
            WaitingForBed = 8
        End Enum
    End Class
#End Region
#Region "etPatientBedAssigned"
    Public Class etPatientBedAssigned
        ''' <summary>
        ''' Unknown = 0 is the default; the other members run from 1 to 10 without gaps.
        ''' </summary>
        Public Enum AssignmentType
            Unknown = 0
            Assigned = 1
            PendingDischarge = 2
            AssignmentRequested = 3
            PendingTransferIN = 4
            PendingAssignment = 5
            Transferred = 6
            TransferCanceled = 7
            Discharged = 8
            PendingTransferOUT = 9
            PatientSwapped = 10
        End Enum

        Public Enum StatusID
            Unknown = 0
            Active = 1
            InActive = 2
        End Enum
    End Class
#End Region
#Region "etPatientBedRequest"
    Public Class etPatientBedRequest
        Public Enum StatusID
            Unknown = 0
            Open = 1
            BedIsAssigned = 2
            Canceled = 3
        End Enum
    End Class
#End Region
#Region "etNames"
    Public Class etNames
        ''' <summary>
        ''' Each constant is a one-letter code string; compare against its value, not the member
        ''' name.
        ''' </summary>
        Public Class NameTypes
            Public Const A_Alias_Name As String = "A"
            Public Const B_Name_at_Birth As String = "B"
            Public Const C_Adopted_Name As String = "C"
            Public Const D_Display_Name As String = "D"
            Public Const I_Licensing_Name As String = "I"
            Public Const L_Legal_Name As String = "L"
            Public Const M_Maiden_Name As String = "M"
            Public Const N_Nickname_Street_Name As String = "N"
            Public Const P_Name_of_PartnerSpouse As String = "P"
            Public Const R_Registered_Name_Animals_only As String = "R"
            Public Const S_Coded_PseudoName_For_Anonymity As String = "S"
            Public Const T_IndigenousTribalCommunityName As String = "T"
            Public Const U_Unspecified As String = "U"
        End Class


        ''' <summary>
        ''' ExternalIDType is declared identically here, in etIdentifiers and in etPhones. They are
        ''' three distinct types, so passing one where another is expected needs an explicit cast
        ''' even though the numbers match.
        ''' </summary>
        Public Enum ExternalIDType
            Unknown = 0
            PatientID = 1
            NextOfKinID = 2
            GuarantorID = 3
            InsuranceID = 4
        End Enum
    End Class
#End Region
#Region "etIdentifiers"
    Public Class etIdentifiers
        ''' <summary>
        ''' The codes are two to four letters long and case matters in an ordinary string
        ''' comparison, so compare with the constant rather than typed text.
        ''' </summary>
        Public Class IdentifierType
            Public Const AM_American_Express As String = "AM"
            Public Const AN_Account_Number As String = "AN"
            Public Const BA_Bank_Account_Number As String = "BA"
            Public Const BR_Birth_Registry_Number As String = "BR"
            Public Const BRN_Breed_Registry_Number As String = "BRN"
            Public Const DI_Diners_Club_card As String = "DI"
            Public Const DL_Drivers_License_Number As String = "DL"
            Public Const DN_Doctor_Number As String = "DN"
            Public Const DR_Donor_Registration_Number As String = "DR"
            Public Const DS_Discover_Card As String = "DS"
            Public Const EI_Employee_Number As String = "EI"
            Public Const EN_Employer_Number As String = "EN"
            Public Const FI_Facility_ID As String = "FI"
            Public Const GI_Guarantor_Internal_Identifier As String = "GI"
            Public Const GN_Guarantor_External_Identifier As String = "GN"
            Public Const HC_Health_Card_Number As String = "HC"
            Public Const JHN_Jurisdictional_Health_Number_Canada As String = "JHN"
            Public Const LN_License_Number As String = "LN"
            Public Const LR_Local_Registry_ID As String = "LR"
            Public Const MA_Medicaid_Number As String = "MA"
            Public Const MC_Medicare_Number As String = "MC"
            Public Const MCN_Microchip_Number As String = "MCN"
            Public Const MR_Medical_Record_Number As String = "MR"
            Public Const MS_Mastercard As String = "MS"
            Public Const NE_National_Employer_Identifier As String = "NE"
            Public Const NH_National_Health_Plan_Identifier As String = "NH"
            Public Const NI_National_Unique_Individual_Identifier As String = "NI"
            Public Const NPI_National_Provider_Identifier As String = "NPI"
            Public Const PEN_Pension_Number As String = "PEN"
            Public Const PI_Patient_Internal_Identifier As String = "PI"
            Public Const PN_Person_Number As String = "PN"
            Public Const PRN_Provider_Number As String = "PRN"
            Public Const PT_Patient_External_Identifier As String = "PT"
            Public Const RR_Railroad_Retirement_Number As String = "RR"
            Public Const RRI_Regional_Registry_ID As String = "RRI"
            Public Const SL_State_License As String = "SL"
            Public Const SR_State_Registry_ID As String = "SR"
            Public Const SS_Social_Security_ID As String = "SS"
            Public Const U_Unspecified As String = "U"
            Public Const UPIN_MedicareHCFA_Universal_Physician_Identification As String = "UPIN"
            Public Const VN_Visit_Number As String = "VN"
            Public Const VS_VISA As String = "VS"
            Public Const WC_WIC_Identifier As String = "WC"
            Public Const WCN_Workers_Comp_Number As String = "WCN"
            Public Const XX_Organization_Identifier As String = "XX"
        End Class

        Public Enum ExternalIDType
            Unknown = 0
            PatientID = 1
            NextOfKinID = 2
            GuarantorID = 3
            InsuranceID = 4
        End Enum
    End Class
#End Region
#Region "etPhones"
    Public Class etPhones
        ''' <summary>
        ''' PhoneType codes are two letters, while the PhoneLocation codes below are three.
        ''' </summary>
        Public Class PhoneType
            Public Const BP_Beeper As String = "BP"
            Public Const CP_Cellular_Phone As String = "CP"
            Public Const FX_Fax As String = "FX"
            Public Const MD_Modem As String = "MD"
            Public Const PH_Telephone As String = "PH"
        End Class

        Public Class PhoneLocation
            Public Const ASN_Answering_Service_Number As String = "ASN"
            Public Const BPN_Beeper_Number As String = "BPN"
            Public Const EMR_Emergency_Number As String = "EMR"
            Public Const NET_Network_EMail_Address As String = "NET"
            Public Const ORN_Other_Residence_Number As String = "ORN"
            Public Const PRN_Primary_Residence_Number As String = "PRN"
            Public Const VHN_Vacation_Home_Number As String = "VHN"
            Public Const WPN_Work_Number As String = "WPN"
        End Class

        Public Enum ExternalIDType
            Unknown = 0
            PatientID = 1
            NextOfKinID = 2
            GuarantorID = 3
            InsuranceID = 4
        End Enum
    End Class
#End Region
#Region "etRuleActions"
    Public Class etRuleActions
        ''' <summary>
        ''' The eNN prefix of each name repeats its number, for example e20_CreatePatientTask = 20;
        ''' keep that match when adding members. The numbers 8, 9, 18 and 19 are unused.
        ''' </summary>
        Public Enum RuleTypeID
            e01_NotifyOnly = 1
            e02_InsertRow = 2
            e03_UpdateRow = 3
            e04_EscalateTaskIfEstimateNoTech = 4
            e05_ResendPage = 5
            e06_InsertRowAndUpdateBed = 6
            e07_CreateEMailFile = 7
            e10_CreateInterfaceFileRecd = 10
            e11_CreateInterfaceFileDisp = 11
            e12_CreateInterfaceFilePageSent = 12
            e13_CreateInterfaceFileAck = 13
            e14_CreateInterfaceFileArrive = 14
            e15_CreateInterfaceFileDepart = 15
            e16_CreateInterfaceFileDone = 16
            e17_CreateInterfaceFileDelay = 17
            e20_CreatePatientTask = 20
            e21_CreatePatientTaskFill = 21
        End Enum
    End Class
#End Region

#Region "Public Functions"
    Public Shared Sub TraceLog(ByVal psSource As String, ByVal psMsg As String, Optional ByVal pbForceTrace As Boolean = False)
        ' **********************************************************************
        '	Procedure	     TraceLog
        '	Parameters	     psSource: the source of the trace
        '	                 psMsg: the trace message
        '	                 pbForceTrace: write the trace even if tracing is turned off
        '	Returns		     Nothing
        '	Description:     Write the traces to a text file
        ' **********************************************************************
        Dim oSWr As StreamWriter
        Dim sSWLine As String

        'If the Trace is turned off, then we will not record the trace
        Try
            ' A forced trace skips the setting check entirely; otherwise the setting is read again
            ' on every call.
            If pbForceTrace = False Then
                Dim sTraceOn As String
                ' Appending "" turns a missing key (Nothing) into an empty string, so Left and
                ' ToUpper have a value to work on.
                sTraceOn = ConfigurationManager.AppSettings("Trace Turned On") & ""
                ' Tracing is on when the first character is Y or T in any case, or when the whole
                ' value converts to 1. So "yes", "True" and "1" pass, while "", "0" and "No" exit.
                ' Or does not short-circuit, so GetDTNum32 runs even when the first letter has
                ' already matched.
                If Not (Left(sTraceOn, 1).ToUpper() = "Y" Or Left(sTraceOn, 1).ToUpper() = "T" Or GetDTNum32(sTraceOn) = 1) Then
                    Exit Sub
                End If
            End If
        Catch oEx As Exception
            ' Any exception in the check drops this trace silently. That includes one rethrown by
            ' GetDTNum32 for a number too large for Integer, which will already have written an
            ' error log entry.
            Exit Sub
        End Try

        ' The lock stops two threads from building the shared file name at once. The name is built
        ' only while msTraceFile is still empty, then kept for as long as the process runs.
        SyncLock GetType(Util)
        If msTraceFile = "" Then
            Dim sTracePath As String = ""
            Try
                sTracePath = ConfigurationManager.AppSettings("TraceFilePath") & ""
            Catch oEx As Exception
                sTracePath = ""
            Finally
                ' A missing path setting falls back to the current directory, and a trailing
                ' backslash is added, so "C:\Logs" becomes "C:\Logs\".
                If sTracePath = "" Then sTracePath = CurDir()
                If Right(sTracePath, 1) <> "\" Then sTracePath = sTracePath & "\"
            End Try
            Try
                ' A missing key returns Nothing, and VB's = treats Nothing as equal to "", so the
                ' fixed default name below still applies.
                msTraceFile = System.Configuration.ConfigurationManager.AppSettings("TraceFileName")
            Catch oEx As Exception
                msTraceFile = ""
            End Try
            If msTraceFile = "" Then
                msTraceFile = "PRIRAREN_Trace"
            ElseIf Right(msTraceFile, 4).ToUpper() = ".LOG" Then
                msTraceFile = Left(msTraceFile, msTraceFile.Length - 4)
            End If
            ' Month and day are not zero-padded, so month 3 and day 7 give "App_<year>_3_7.Log".
            ' The whole path is cached, so its date part stays the one from the first traced call
            ' until the process ends.
            msTraceFile = sTracePath & msTraceFile & "_" & Today.Year.ToString() & "_" & Today.Month.ToString() & "_" & _
                          Today.Day.ToString() & ".Log"
        End If
        End SyncLock

        Try
            ' Append mode creates the file when it is missing and adds to it otherwise; the file
            ' is opened and closed on each call, outside the lock.
            oSWr = New StreamWriter(msTraceFile, True)
            ' Each entry is a Date line followed by tab-indented Source and Message lines. The two
            ' trailing line breaks plus the one from WriteLine leave blank lines between entries.
            sSWLine = "Date: " & Now.ToString() & vbCrLf & _
                      vbTab & "Source: " & vbTab & psSource & vbCrLf & _
                      vbTab & "Message:" & vbTab & psMsg & vbCrLf & vbCrLf
            oSWr.WriteLine(sSWLine)
            oSWr.Flush()
            oSWr.Close()
        Catch oEx As Exception
            '   Trap any error
            SyncLock GetType(Util)
            ' Any failure to write, such as another writer holding the file open, is reported to
            ' the event log instead. The shared field is created, used, closed and cleared inside
            ' the lock, so no other thread sees it half used.
            If moEventLog Is Nothing Then moEventLog = New EventLog()
            moEventLog.Source = "Application"
            moEventLog.WriteEntry(oEx.Message)
            moEventLog.Close()
            moEventLog = Nothing
            End SyncLock
        Finally
            oSWr = Nothing
        End Try
    End Sub

    Public Shared Sub LogError(ByVal peApplicationName As etCommon.ApplicationType, ByVal psMethodName As String, _
                        ByVal piErrNum As Integer, ByVal psErrorMessage As String, _
                        Optional ByVal psAdditionalMessage As String = "", _
                        Optional ByVal psApplicationVersion As String = "")
        ' **********************************************************************
        '   Purpose:    Log an error
        '   Inputs:     peApplicationName as Integer
        '                   1 - WindowsClient
        '                   2 - IVR
        '                   3 - Web
        '                   4 - Report
        '                   5 - PDA
        '               psMethodName as String
        '               piErrNum as Integer
        '               psErrorMessage as String
        '               psAdditionalMessage as String
        '               psApplicationVersion as String
        '   Returns:    None
        ' **********************************************************************
        Dim bFileTypeMatches As Boolean = False
        Dim oSWr As StreamWriter
        Dim sSWLine As String
        Dim sErrorLogFile As String

        Dim sErrorLogPath As String = ""
        Try
            ' Unlike TraceLog, the path is resolved on every call and nothing is cached; no
            ' setting turns error logging off.
            sErrorLogPath = System.Configuration.ConfigurationManager.AppSettings("ErrorLogFilePath")
            ' A missing key returns Nothing, which compares equal to "", so the current directory
            ' is used; a trailing backslash is then ensured.
            If sErrorLogPath = "" Then sErrorLogPath = CurDir()
            If sErrorLogPath.EndsWith("\") = False Then sErrorLogPath &= "\"
            ' When the resolved directory does not exist, the path is dropped. The bare file name
            ' is then resolved against the process's current directory when the file is opened.
            If System.IO.Directory.Exists(sErrorLogPath) = False Then
                sErrorLogPath = ""
            End If
        Catch oEx As Exception
        End Try
        sErrorLogFile = ""
        Try
            ' An exception while reading the setting leaves the name empty, so it takes the
            ' default built from the application type.
            sErrorLogFile = System.Configuration.ConfigurationManager.AppSettings("ErrorLogFileName")
        Catch oEx As Exception
        End Try
        If sErrorLogFile = "" Then
            ' With no ErrorLogFileName setting the name comes from the enum member, so
            ' WindowsClient gives "PRIRAREN.WindowsClient.Error". A number with no member, such as 6,
            ' gives "PRIRAREN.6.Error". Renaming an ApplicationType member changes this file name.
            sErrorLogFile = "PRIRAREN." & peApplicationName.ToString.Trim & ".Error"
        ElseIf Right(sErrorLogFile, 4).ToUpper() = ".LOG" Then
            ' The suffix is handled as in TraceLog: "Errors.log" becomes "Errors" before the date
            ' and ".Log" are appended.
            sErrorLogFile = Left(sErrorLogFile, sErrorLogFile.Length - 4)
        End If

        ' The date is taken on each call, so a long-running process starts a new file each day;
        ' month and day are not zero-padded.
        sErrorLogFile = sErrorLogFile & "_" & Today.Year.ToString() & "_" & Today.Month.ToString() & "_" & _
                      Today.Day.ToString() & ".Log"

        ' The record always has the same seven labeled lines; an empty optional argument still
        ' writes its label with nothing after it.
        sSWLine = "DateTime: " & Now.ToString() & vbCrLf & _
                  vbTab & "Application: " & peApplicationName.ToString & vbCrLf & _
                  vbTab & "Method: " & psMethodName & vbCrLf & _
                  vbTab & "ErrorNumber: " & piErrNum.ToString & vbCrLf & _
                  vbTab & "ErrorMessage: " & psErrorMessage & vbCrLf & _
                  vbTab & "ApplicationVersion: " & psApplicationVersion & vbCrLf & _
                  vbTab & "AdditionalMessage: " & psAdditionalMessage & vbCrLf & vbCrLf

        Try
            ' The directory part may be empty here, which leaves a relative path; append mode
            ' creates the file when needed.
            oSWr = New StreamWriter(sErrorLogPath & sErrorLogFile, True)
            With oSWr
                .WriteLine(sSWLine)
                .Flush()
            End With
            oSWr.Close()
        Catch oEx As Exception
            '   Trap any error
            SyncLock GetType(Util)
            ' A failed write goes to the event log with the method name in front and is not raised
            ' to the caller; the shared EventLog field is touched only inside the lock.
            If moEventLog Is Nothing Then moEventLog = New EventLog()
            moEventLog.Source = "Application"
            moEventLog.WriteEntry(psMethodName & vbTab & oEx.Message)
            moEventLog.Close()
            moEventLog = Nothing
            End SyncLock
        Finally
            oSWr = Nothing
        End Try
    End Sub

    Public Shared Function ConvertToSQLDateTime(ByVal psDate As String) As String
        ' **********************************************************************
        '   Purpose:    Convert a string to a SQL-Compliant date/time  (shared)
        '   Inputs:     psDate As String
        '   Returns:    A string of the SQL-Compliant date
        ' **********************************************************************
        Try
            ' The result is a SQL fragment that starts with a space, ready to be joined after a
            ' comma or operator. Blank or whitespace-only input gives " NULL".
            If Trim(psDate) = "" Then
                ConvertToSQLDateTime = " NULL"
            ElseIf IsDate(psDate) = False Then
                ConvertToSQLDateTime = " NULL"
            ElseIf Convert.ToDateTime(psDate) < #1/1/1900 12:01:00 AM# Then
                ConvertToSQLDateTime = " CONVERT(smalldatetime, '1/1/1900 12:01:00 AM')"
            Else
                ' Accepted text is inserted exactly as given, not reformatted, so the database
                ' parses it again under its own date settings.
                ConvertToSQLDateTime = " CONVERT(smalldatetime, '" + psDate + "')"
            End If
        Catch oEX As Exception
            ' As in the other conversion helpers, the error is logged under Common with this
            ' method's own number and then rethrown, so the caller still sees the exception.
            LogError(etCommon.ApplicationType.Common, "PRIRAREN.Util.ConvertToSQLDateTime", 180011, oEX.Message, _
                     "Stack = " & oEX.StackTrace)
            Throw oEX
        End Try
    End Function

    Public Shared Function GetDTString(ByVal psValue As Object) As String
        ' **********************************************************************
        '   Purpose:    Check a valid string
        '   Inputs:     psValue As Object
        '   Returns:    String
        '**********************************************************************
        Try
            ' Nothing and DBNull both map to "", so a caller can pass a data row field without
            ' checking it for null first.
            If psValue Is Nothing Then
                GetDTString = ""
            ElseIf IsDBNull(psValue) Then
                GetDTString = ""
            Else
                ' Any other value goes through Convert.ToString, which uses the current culture
                ' for numbers and dates; a DateTime comes back in the local date format.
                GetDTString = System.Convert.ToString(psValue)
            End If
            Exit Function
        Catch oEX As Exception
            LogError(etCommon.ApplicationType.Common, "PRIRAREN.Util.GetDTString", 180003, oEX.Message, _
                            "Stack = " & oEX.StackTrace)
            Throw oEX
        End Try
    End Function

    Public Shared Function GetDTBoolean(ByVal psValue As Object) As Boolean
        ' **********************************************************************
        '   Purpose:    Check a valid boolean value
        '   Inputs:     psValue As Object
        '   Returns:    True - if the Value is Boolean and = True
        '               False - All else
        ' **********************************************************************
        Try
            If psValue Is Nothing Then
                GetDTBoolean = False
            ElseIf IsDBNull(psValue) Then
                GetDTBoolean = False
            Else
                ' The type tests are exact, so only the listed runtime types are recognized; Byte,
                ' Decimal, Double and any other type fall through to False.
                If (psValue.GetType() Is Type.GetType("System.Boolean")) Then
                    If (Convert.ToBoolean(psValue)) Then
                        GetDTBoolean = True
                    Else
                        GetDTBoolean = False
                    End If
                ElseIf (psValue.GetType() Is Type.GetType("System.Int16")) _
                    Or (psValue.GetType() Is Type.GetType("System.Int32")) Or (psValue.GetType() Is Type.GetType("System.Int64")) Then
                    ' Integer types give True only for 1, so 2 or -1 give False. The value is
                    ' converted through Int16 first, so an Int32 or Int64 outside that range, such
                    ' as 40000, throws; the exception is logged and rethrown instead of returning
                    ' False.
                    GetDTBoolean = (System.Convert.ToInt16(psValue) = 1)
                ElseIf (psValue.GetType() Is Type.GetType("System.String")) Then
                    ' Only the text "true" in any case counts; "1", "Y" and " true" with a leading
                    ' space all give False.
                    GetDTBoolean = (Convert.ToString(psValue).ToUpper() = "TRUE")
                Else
                    GetDTBoolean = False
                End If
            End If
            Exit Function
        Catch oEX As Exception
            LogError(etCommon.ApplicationType.Common, "PRIRAREN.Util.GetDTBoolean", 180004, oEX.Message, _
                            "Stack = " & oEX.StackTrace)
            Throw oEX
        End Try
    End Function

    Public Shared Function GetDTTimeCheckOnly(ByVal psValue As Object) As String
        ' **********************************************************************
        '   Purpose:    Check a valid time value
        '   Inputs:     psValue As Object
        '   Returns:    HH:mm
        '**********************************************************************
        Try
            If psValue Is Nothing Then
                GetDTTimeCheckOnly = ""
            ElseIf IsDBNull(psValue) Then
                GetDTTimeCheckOnly = ""
            ElseIf IsDate(psValue) = False Then
                GetDTTimeCheckOnly = ""
            Else
                ' HH gives a 24-hour clock and the date part is dropped, so a value at 2:05 PM
                ' returns "14:05".
                GetDTTimeCheckOnly = Format(Convert.ToDateTime(psValue), "HH:mm")
            End If
            Exit Function
        Catch oEX As Exception
            LogError(etCommon.ApplicationType.Common, "PRIRAREN.Util.GetDTTimeCheckOnly", 180012, oEX.Message, _
                            "Stack = " & oEX.StackTrace)
            Throw oEX
        End Try
    End Function

    Public Shared Function GetDTNum16(ByVal psValue As Object) As Int16
        ' **********************************************************************
        '   Purpose:    Check a valid 16-bit numeric value
        '   Inputs:     psValue as Object
        '   Returns:    the Int16 value of psValue
        '               0 - All else
        ' **********************************************************************
        Try
            ' Nothing, DBNull, empty text and non-numeric text all return 0, so a result of 0
            ' cannot tell a missing value from a real zero.
            If psValue Is Nothing Then
                GetDTNum16 = 0
            ElseIf IsDBNull(psValue) Then
                GetDTNum16 = 0
            ElseIf Convert.ToString(psValue) = "" Then
                GetDTNum16 = 0
            ElseIf IsNumeric(psValue) = False Then
                GetDTNum16 = 0
            Else
                ' IsNumeric also accepts decimal text and out-of-range numbers, which
                ' Convert.ToInt16 rejects. The text "2.5" throws a FormatException and "40000"
                ' throws an OverflowException; either is logged and rethrown. A Double 2.5, by
                ' contrast, is rounded to even and gives 2.
                GetDTNum16 = System.Convert.ToInt16(psValue)
            End If
            Exit Function
        Catch oEX As Exception
            LogError(etCommon.ApplicationType.Common, "PRIRAREN.Util.GetDTNum16", 180007, oEX.Message, _
                            "Stack = " & oEX.StackTrace)
            Throw oEX
        End Try
    End Function

    Public Shared Function GetDTNum32(ByVal psValue As Object) As Integer
        ' **********************************************************************
        '   Purpose:    Check a valid 32-bit numeric value
        '   Inputs:     psValue as Object
        '   Returns:    the Int32 value of psValue
        '               0 - All else
        ' **********************************************************************
        Try
            If psValue Is Nothing Then
                GetDTNum32 = 0
            ElseIf IsDBNull(psValue) Then
                GetDTNum32 = 0
            ElseIf Convert.ToString(psValue) = "" Then
                GetDTNum32 = 0
            ElseIf IsNumeric(psValue) = False Then
                GetDTNum32 = 0
            Else
                ' Same steps as GetDTNum16 but with the Integer range: text such as "3000000000"
                ' passes IsNumeric and overflows here. TraceLog's setting check relies on this
                ' conversion.
                GetDTNum32 = System.Convert.ToInt32(psValue)
            End If
            Exit Function
        Catch oEX As Exception
            LogError(etCommon.ApplicationType.Common, "PRIRAREN.Util.GetDTNum32", 180008, oEX.Message, _
                            "Stack = " & oEX.StackTrace)
            Throw oEX
        End Try
    End Function

    Public Shared Function GetDTNum64(ByVal psValue As Object) As Long
        ' **********************************************************************
        '   Purpose:    Check a valid 64-bit numeric value
        '   Inputs:     psValue as Object
        '   Returns:    the Int64 value of psValue
        '               0 - All else
        ' **********************************************************************
        Try
            If psValue Is Nothing Then
                GetDTNum64 = 0
            ElseIf IsDBNull(psValue) Then
                GetDTNum64 = 0
            ElseIf Convert.ToString(psValue) = "" Then
                GetDTNum64 = 0
            ElseIf IsNumeric(psValue) = False Then
                GetDTNum64 = 0
            Else
                ' Same steps as the narrower versions; text with a decimal point still throws,
                ' because Convert.ToInt64 on a string accepts only whole numbers.
                GetDTNum64 = System.Convert.ToInt64(psValue)
            End If
            Exit Function
        Catch oEX As Exception
            LogError(etCommon.ApplicationType.Common, "PRIRAREN.Util.GetDTNum64", 180009, oEX.Message, _
                            "Stack = " & oEX.StackTrace)
            Throw oEX
        End Try
    End Function

    Public Shared Function IsDTValid(ByVal poDT As DataTable) As Boolean
        ' **********************************************************************
        '   Purpose:    Validate a SQL data table
        '   Inputs:     poDT as DataTable
        '   Returns:    True - Not Nothing and the Row.Count > 0
        '               False - All else
        ' **********************************************************************
        Try
            ' Returns True only for a table that exists and has at least one row; a table with
            ' columns but no rows counts as invalid.
            IsDTValid = False
            If poDT Is Nothing Then
                IsDTValid = False
            ElseIf poDT.Rows.Count() = 0 Then
                IsDTValid = False
            Else
                IsDTValid = True
            End If
        Catch oEX As Exception
            LogError(etCommon.ApplicationType.Common, "PRIRAREN.Util.IsDTValid", 180010, oEX.Message, _
                            "Stack = " & oEX.StackTrace)
            Throw oEX
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other helpers this is an instance method, so a caller needs a Util object to use
    ''' it.
    ''' </summary>
    Public Function GetIPAddress(ByVal psHostName As String) As String
        ' **********************************************************************
        '   Purpose:    Get the IP Address from host name
        '   Inputs:     psHostName as String, such as "webapp1"
        '   Returns:    psIpAddress as string
        ' **********************************************************************
        Dim sIpAddress As String = ""
        Dim i As Integer
        Dim oIPHE As IPHostEntry
        Dim oIPA() As IPAddress
        Try
            ' GetHostEntry resolves the name through DNS and may return several addresses, in the
            ' order the resolver gives them.
            oIPHE = Dns.GetHostEntry(psHostName)
            oIPA = oIPHE.AddressList
            For i = 0 To oIPA.Length() - 1
                ' The first address whose text is under 20 characters is kept. Every IPv4 address
                ' fits, at most 15 characters as in 255.255.255.255. Most IPv6 text is longer and
                ' is passed over, though a short form such as ::1 also fits.
                If GetDTString(oIPA(i)).Length() < 20 Then
                    sIpAddress = GetDTString(oIPA(i))
                    Exit For
                End If
            Next
            ' When no address is short enough, the result is "".
            GetIPAddress = sIpAddress
        Catch oEx As Exception
            ' Unlike the other helpers, a lookup failure is logged and not rethrown; the caller
            ' receives the empty string it started with.
            LogError(etCommon.ApplicationType.Common, "PRIRAREN.Util.GetIPAddress", 180014, oEx.Message, _
                    "Stack = " & oEx.StackTrace)
            GetIPAddress = sIpAddress
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Full path of the trace file, built once by TraceLog; "" means it has not been built yet, and
    ''' nothing in this class resets it.
    ''' </summary>
    Private Shared msTraceFile As String = ""
    ''' <summary>
    ''' Used only inside a lock on the Util type and set back to Nothing after each event log write,
    ''' so it holds no instance between calls.
    ''' </summary>
    Private Shared moEventLog As EventLog

End Class
#End Region
