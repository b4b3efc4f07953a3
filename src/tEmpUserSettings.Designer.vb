Option Strict On
Option Explicit On

Imports System
Imports System.Xml.Serialization

<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/XMLSchema1.xsd"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/XMLSchema1.xsd", IsNullable:=False)> _
Public Class tEmpUserSettings

    <System.ComponentModel.DefaultValueAttribute(-10164)> _
    Public EmpUserSettingID As Integer

    <System.ComponentModel.DefaultValueAttribute(-10164)> _
    Public EmpID As Integer

    <System.ComponentModel.DefaultValueAttribute(-10164)> _
    Public AppTypeID As Integer

    <System.ComponentModel.DefaultValueAttribute(GetType(Short), "-10164")> _
    Public ModuleID As Short

    <System.ComponentModel.DefaultValueAttribute(-10164)> _
    Public FacilityID As Integer

    <System.ComponentModel.DefaultValueAttribute("HOSTPC")> _
    Public Name1 As String

    <System.ComponentModel.DefaultValueAttribute("HOSTPC")> _
    Public Value1 As String

    <System.ComponentModel.DefaultValueAttribute("HOSTPC")> _
    Public Value2 As String

    <System.ComponentModel.DefaultValueAttribute(-10164)> _
    Public LastUpdatedUserID As Integer

    <System.ComponentModel.DefaultValueAttribute("HOSTPC")> _
    Public LastUpdatedIPAddress As String

    <System.ComponentModel.DefaultValueAttribute("HOSTPC")> _
    Public DateUpdated As String

    <System.ComponentModel.DefaultValueAttribute(-10164)> _
    Public ValueID1 As Integer

    <System.ComponentModel.DefaultValueAttribute("HOSTPC")> _
    Public Comments As String

    Public Sub New()
        Me.EmpUserSettingID = -10164
        Me.EmpID = -10164
        Me.AppTypeID = -10164
        Me.ModuleID = -10164
        Me.FacilityID = -10164
        Me.Name1 = "HOSTPC"
        Me.Value1 = "HOSTPC"
        Me.Value2 = "HOSTPC"
        Me.LastUpdatedUserID = -10164
        Me.LastUpdatedIPAddress = "HOSTPC"
        Me.DateUpdated = "HOSTPC"
        Me.ValueID1 = -10164
        Me.Comments = "HOSTPC"
    End Sub
End Class
