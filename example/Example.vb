' A short example of a caller of PRIRAREN. It reads its connection string from App.config, so start
' the SQL Server stand-in first (see README), then: mono Example.exe [typed time, such as 930]
Imports PRIRAREN
Imports PRIRAREN.Util.etCommon

Module Example
    Sub Main(ByVal pasArgs() As String)
        Dim loData As New DataAccess("YOUR_CALLER_KEY")
        Console.WriteLine("Server time: " & loData.GetDTSystemDateTime())

        Dim loStatic As New CStatic("<CLASS_ACCESS_KEY>", loData)
        loStatic.ModuleID = ModuleID.TransportPatient
        loStatic.CurrentEmpID = 1
        loStatic.CurrentIPAddress = New Util().GetIPAddress(Net.Dns.GetHostName())
        loStatic.InitClass()
        Console.WriteLine("Site settings of " & loStatic.ModuleID.ToString & ": default priority " & loStatic.DefaultPriority _
                          & ", late color " & loStatic.LateColor & ", lunch " & loStatic.StandardLunchTime & " minutes")

        Dim loComm As New CCommSettings("CLASS_CALL_KEY_PLACEHOLDER", loData, ModuleID.TransportPatient, 1)
        Console.WriteLine("Paging of facility 1: provider " & loComm.msPagingProvider & ", HTML method " & loComm.msHTML_Method _
                          & ", pre-warn " & loComm.PreSchedWarnTime & " minutes, backup 1 enabled " & loComm.mbB1PagerEnabled)

        Dim lsTyped As String = If(pasArgs.Length > 0, pasArgs(0), "")
        Console.WriteLine("CheckTime(""" & lsTyped & """): " & loData.CheckTime(lsTyped))
    End Sub
End Module
