Imports System.Data.SqlClient
Imports PRIRAREN.Util
Imports PRIRAREN.Util.etCommon

''' <summary>
''' Reads the settings of one facility and module from tHospSettings, as CStatic.GetHospValue does
''' for a site. A missing setting is written once with its default and comments, stamped with the
''' employee ID given to the constructor.
''' </summary>
Public Class CGetSettings
    Private moCData As DataAccess
    Private msK As String
    Private msCaller As String
    Private miEmpID As Int32

    Public Sub New(ByVal psK As String, ByRef poCData As DataAccess, ByVal psCaller As String, ByVal piEmpID As Int32)
        msK = psK
        moCData = poCData
        msCaller = psCaller
        miEmpID = piEmpID
    End Sub

    '
    'These versions fetch booleans, numbers and dates through the String version
    '
    Public Function GetHospValue(ByVal piFacilityID As Int32, ByVal psGroup As String, ByVal psName As String, ByVal peModuleID As ModuleID, ByRef pbReturn As Boolean, Optional ByVal psDefault As String = "", Optional ByVal psComments As String = "") As Boolean
        Dim lsValue As String = ""
        GetHospValue = GetHospValue(piFacilityID, psGroup, psName, peModuleID, lsValue, psDefault, psComments)
        pbReturn = GetDTBoolean(lsValue)
    End Function
    Public Function GetHospValue(ByVal piFacilityID As Int32, ByVal psGroup As String, ByVal psName As String, ByVal peModuleID As ModuleID, ByRef pshReturn As Int16, Optional ByVal psDefault As String = "", Optional ByVal psComments As String = "") As Boolean
        Dim lsValue As String = ""
        GetHospValue = GetHospValue(piFacilityID, psGroup, psName, peModuleID, lsValue, psDefault, psComments)
        pshReturn = GetDTNum16(lsValue)
    End Function
    Public Function GetHospValue(ByVal piFacilityID As Int32, ByVal psGroup As String, ByVal psName As String, ByVal peModuleID As ModuleID, ByRef piReturn As Int32, Optional ByVal psDefault As String = "", Optional ByVal psComments As String = "") As Boolean
        Dim lsValue As String = ""
        GetHospValue = GetHospValue(piFacilityID, psGroup, psName, peModuleID, lsValue, psDefault, psComments)
        piReturn = GetDTNum32(lsValue)
    End Function
    ''' <summary>
    ''' Falls back in order, as CStatic's does: the stored value, then psDefault, then "12:00:00".
    ''' </summary>
    Public Function GetHospValue(ByVal piFacilityID As Int32, ByVal psGroup As String, ByVal psName As String, ByVal peModuleID As ModuleID, ByRef pdtReturn As DateTime, Optional ByVal psDefault As String = "", Optional ByVal psComments As String = "") As Boolean
        Dim lsValue As String = ""
        GetHospValue = GetHospValue(piFacilityID, psGroup, psName, peModuleID, lsValue, psDefault, psComments)
        If IsDate(lsValue) Then
            pdtReturn = Convert.ToDateTime(lsValue)
        ElseIf IsDate(psDefault) Then
            pdtReturn = Convert.ToDateTime(psDefault)
        Else
            pdtReturn = Convert.ToDateTime("12:00:00")
        End If
    End Function

    ''' <summary>
    ''' Core lookup: the module's row comes before the ModuleID 0 row. A missing setting gives
    ''' psDefault ("" when none is given) and is written with it. Failures are logged and rethrown.
    ''' </summary>
    Public Function GetHospValue(ByVal piFacilityID As Int32, ByVal psGroup As String, ByVal psName As String, ByVal peModuleID As ModuleID, ByRef psReturn As String, Optional ByVal psDefault As String = "", Optional ByVal psComments As String = "") As Boolean
        Dim loDT As DataTable
        Dim loParams As List(Of SqlParameter)
        Try
            loDT = moCData.ExecuteDT("SELECT Value1 FROM tHospSettings WHERE FacilityID = @FacilityID" _
                    & " AND (ModuleID = @ModuleID OR ModuleID = 0) AND UPPER(Group1) = @Group1 AND UPPER(Name1) = @Name1" _
                    & " ORDER BY ModuleID DESC", 0, KeyParams(piFacilityID, psGroup, psName, peModuleID).ToArray)
            If loDT.Rows.Count > 0 Then
                psReturn = GetDTString(loDT.Rows(0).Item("Value1"))
            Else
                psReturn = psDefault
                loParams = KeyParams(piFacilityID, psGroup, psName, peModuleID)
                loParams.Add(New SqlParameter("@Value1", psDefault))
                loParams.Add(New SqlParameter("@UserCanEdit", GetDTNum16(YesNo.Yes)))
                loParams.Add(New SqlParameter("@Comments", psComments))
                loParams.Add(New SqlParameter("@LastUpdatedUserID", miEmpID))
                moCData.ExecuteNonQuery("INSERT INTO tHospSettings (FacilityID, Group1, Name1, Value1, ModuleID, UserCanEdit, Comments, LastUpdatedUserID)" _
                    & " VALUES (@FacilityID, @Group1, @Name1, @Value1, @ModuleID, @UserCanEdit, @Comments, @LastUpdatedUserID)", 0, loParams.ToArray)
            End If
            Return True
        Catch ex As Exception
            LogError(ApplicationType.Library, "SystemOptions.CGetSettings.GetHospValue", 4310, msCaller & vbTab & ex.Message, "Stack = " & ex.StackTrace, "")
            Throw ex
        End Try
    End Function

    Private Function KeyParams(ByVal piFacilityID As Int32, ByVal psGroup As String, ByVal psName As String, ByVal peModuleID As ModuleID) As List(Of SqlParameter)
        Return New List(Of SqlParameter)(New SqlParameter() {New SqlParameter("@FacilityID", piFacilityID), _
            New SqlParameter("@ModuleID", CInt(peModuleID)), New SqlParameter("@Group1", psGroup.ToUpper), New SqlParameter("@Name1", psName.ToUpper)})
    End Function
End Class
