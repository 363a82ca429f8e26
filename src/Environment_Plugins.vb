' Builds environment composition views in two forms, an HTML report and a three-column grid, each
' started either from selected environment objects or for every live environment. The
' selection-based actions reload each chosen object with GetCI and pass it to their class's shared
' EnvironmentReport. The standalone plug-ins instead query all live objects of the environment
' type and pass each result to that same shared method, so both paths render an environment
' identically. Every step follows one return-code rule: a positive code shows the error, a code
' above 4 abandons the run with 12, and codes 1 to 4 let processing continue.
#Region	" Imports "

Imports System
Imports System.Text
Imports System.Data
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls

#End Region

''' <summary>
''' Object action that produces one HTML report covering every selected environment, with each
''' environment rendered as a block of rows.
''' </summary>
Public Class SpecificEnvironmentCompositionReport
    Inherits CimeraPlugInObjectAction

    Public Overrides Function GetDescription() As String
        Return "Environment Composition"
    End Function

    ''' <summary>
    ''' Opens the outer table, appends one block per selected object in selection order (indexed
    ''' from 1 to Count), closes the table and hands the body to HTMLReport.
    ''' </summary>
    Public Overrides Function Execute(ByVal rzCimeraObjects As CimeraObjects) As Integer

        Dim liRC As Integer
        Dim lzSB As New StringBuilder
        Dim lzReport As New HTMLReport
        Dim lzErr As ErrorInfo
        Dim lzCIEnv As CIObject

        lzReport.Title = "Environment Composition Report"
        lzSB.Append("<TABLE WIDTH=100% BORDER=0>")
        For liCount As Integer = 1 To rzCimeraObjects.Count
            lzErr = New ErrorInfo()
            ' Reloads each selected object with navigation detail so that its link sets are
            ' available to EnvironmentReport; a code of 1 to 4 shows the error but still renders
            ' the object.
            liRC = CimeraGlobal.gzSession.GetCI(rzCimeraObjects(liCount).ObjectID, ge_CIDetail.Navigation, lzCIEnv, lzErr)
            If liRC > 0 Then
                Form_ErrorDisplay.Display(lzErr)
                If liRC > 4 Then Return 12
            End If
            ' EnvironmentReport returns 12 only when its device query fails with a code above 4,
            ' which abandons the whole report before anything is shown.
            liRC = EnvironmentReport(lzCIEnv, lzSB)
            If liRC > 4 Then Return 12
        Next
        lzSB.Append("</TABLE>")
        lzReport.ReportBody = lzSB.ToString()
        lzErr = New ErrorInfo()
        ' Rendering errors follow the same rule: a code of 1 to 4 is shown and the method still
        ' returns 0.
        liRC = lzReport.Report("", lzErr)
        If liRC > 0 Then
            Form_ErrorDisplay.Display(lzErr)
            If liRC > 4 Then Return 12
        End If
        Return 0

    End Function

    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges, ByVal rzCimeraObjects As CimeraObjects) As Boolean

        Dim lzCO As CimeraObject

        If rzCimeraObjects.Count = 0 Then Return False
        For liCount As Integer = 1 To rzCimeraObjects.Count
            lzCO = rzCimeraObjects(liCount)
            If Not TypeOf lzCO Is NonVersionableCI Then Return False
            If DirectCast(lzCO, NonVersionableCI).CIType <> "TYP:@OPER_ENV" Then Return False
        Next
        Return True

    End Function

    ''' <summary>
    ''' Appends one environment's rows to the caller's builder: a shaded name row, an owner row,
    ''' then a nested table listing each linked device, the software hosted on computer devices, and
    ''' a deduplicated summary of that software. The output is table rows only, so the caller must
    ''' open a TABLE before calling and close it afterwards. Returns 0, or 12 when the device query
    ''' fails with a code above 4.
    ''' </summary>
    Public Shared Function EnvironmentReport(ByRef rzEnvCI As CIObject, ByRef rzHTML As StringBuilder) As Integer

        Dim liRC As Integer

        Dim lsEnvironmentName As String = rzEnvCI.Fields("FLD:A$CINAME").Value

        rzHTML.Append("<TR BGCOLOR=#C9E9E9><TD><STRONG>")
        rzHTML.Append("Environment '" & lsEnvironmentName & "'" & vbCrLf)
        rzHTML.Append("</STRONG></TD></TR>")
        rzHTML.Append("<TR><TD>")
        rzHTML.Append("Owner: " & CimeraGlobal.gzSession.Cache.ToString(rzEnvCI.Fields("FLD:O$CIOWNER").Value) & vbCrLf)
        rzHTML.Append("</TD></TR>")
        ' Opens a cell holding a 50-pixel spacer cell and an inner table; all device and software
        ' rows below go inside that inner table, so the closing tags at the end must mirror these.
        rzHTML.Append("<TR><TD><TABLE><TR><TD width=50></TD><TD><TABLE>")
        ' Devices are the forward targets of the environment-comprises-device link; if there are
        ' none, only a placeholder row is written.
        Dim lzDeviceIDs As Strings = rzEnvCI.LinkSets.GetLinkTargets("VLK:@OPERENV_COMPRISES_NETWORKDEVICE:F")
        If lzDeviceIDs.Count > 0 Then
            Dim lzCompIDs As New Strings
            For Each lsCIID As String In lzDeviceIDs
                lzCompIDs.Add(lsCIID)
            Next
            ' One query with an In condition on object ID fetches every linked device as a live
            ' object in a single call.
            Dim lzQC As New QueryCondition("FLD:A$CIOBJID", QueryCondition.QueryOperator.In, lzCompIDs)
            Dim lzQB As New CIQuery(CIObject.CIObjectType.Live, ge_CIDetail.Navigation, ge_CIDetail.Header, ge_CIDetail.Header, lzQC)
            Dim lzLOs As LiveObjects
            Dim lzErr As New ErrorInfo()
            liRC = CimeraGlobal.gzSession.Query(lzQB, lzLOs, lzErr)
            If liRC > 0 Then
                Form_ErrorDisplay.Display(lzErr)
                If liRC > 4 Then Return 12
            End If

            Dim lzSoftwareNames As New Strings

            ' Each device gets a shaded heading row, but only devices whose type has TYP:@COMPUTER
            ' among its ancestors get software rows beneath it.
            For liCount As Integer = 1 To lzLOs.Count
                Dim lzLO As NonVersionableCI = lzLOs.GetNonVersionableCI(liCount)
                rzHTML.Append("<TR BGCOLOR=#E9E9E9><TD><STRONG>")
                rzHTML.Append(CimeraGlobal.gzSession.Cache.ResolveObjectReferences(lzLO.ToString()))
                rzHTML.Append("</STRONG></TD></TR>")
                Dim lzClosure As KeyList = CimeraGlobal.gzSession.Cache.CITypes.GetAncestors(lzLO.CIType)
                If lzClosure.Contains("TYP:@COMPUTER") Then
                    Dim lzSWIDs As Strings = lzLO.LinkSets.GetLinkTargets("VLK:@COMPUTERHOSTSREL:F")
                    If lzSWIDs.Count > 0 Then
                        Dim lzSWLinks As New Strings
                        For Each lsSWID As String In lzSWIDs
                            Dim lsCIRef As String = CimeraGlobal.gzSession.Cache.GetCimeraObject(lsSWID).ToString()
                            Dim lsResolvedCIRef As String = CimeraGlobal.gzSession.Cache.ResolveObjectReferences(lsCIRef)
                            lzSWLinks.Add(lsResolvedCIRef)
                        Next
                        ' Each computer's list is sorted for display and then merged into the
                        ' environment-wide list with AddIfNotPresent, so identical resolved names
                        ' count once; for example, computers hosting {A, B} and {A} give a summary
                        ' of 2 items.
                        lzSWLinks.Sort()
                        lzSoftwareNames.AddIfNotPresent(lzSWLinks)
                        For Each lsSWLink As String In lzSWLinks
                            rzHTML.Append("<TR><TD>")
                            rzHTML.Append(lsSWLink)
                            rzHTML.Append("</TD></TR>")
                        Next
                    Else
                        ' A computer with no hosting links shows None rather than an empty
                        ' section.
                        rzHTML.Append("<TR><TD>")
                        rzHTML.Append("None")
                        rzHTML.Append("</TD></TR>")
                    End If
                End If
            Next
            ' The summary appears only when at least one computer hosts software, and its count is
            ' the number of distinct resolved names.
            If lzSoftwareNames.Count > 0 Then
                rzHTML.Append("<TR BGCOLOR=#ECC8EC><TD><STRONG>")
                rzHTML.Append("All software installed in Environment '" & lsEnvironmentName & "' (" & lzSoftwareNames.Count.ToString() & " items)")
                rzHTML.Append("</STRONG></TD></TR>")
                lzSoftwareNames.Sort()
                For Each lsSWLink As String In lzSoftwareNames
                    rzHTML.Append("<TR><TD>")
                    rzHTML.Append(lsSWLink)
                    rzHTML.Append("</TD></TR>")
                Next
            End If
        Else
            rzHTML.Append("<TR><TD>")
            rzHTML.Append("There are no devices in this environment")
            rzHTML.Append("</TD></TR>")
        End If
        ' Closes the inner table, the spacer row and the outer cell in reverse order; this runs
        ' after both branches.
        rzHTML.Append("</TABLE></TD></TR></TABLE></TD></TR>")

        Return 0

    End Function

End Class

''' <summary>
''' Standalone plug-in that puts every live environment into one HTML report, reusing the object
''' action's shared EnvironmentReport.
''' </summary>
Public Class AllEnvironmentCompositionReport
    Inherits CylaTotandard

    Public Overrides Function GetDescription() As String
        Return "Environment Composition"
    End Function

    Public Overrides Function ToolTipText() As String
        Return "List Environments with their PCs/Laptops/Server that are in them, with the software installed on them."
    End Function

    Public Overrides ReadOnly Property Category() As String
        Get
            Return "Environment Management"
        End Get
    End Property


   Public Overrides Function Execute() As Integer

        Dim liRC As Integer
        Dim lzSB As New System.Text.StringBuilder
        Dim lzReport As New HTMLReport
        Dim lzErr As ErrorInfo

        lzReport.Title = "All Environments Composition Report"
        lzSB.Append("<TABLE WIDTH=100% BORDER=0>")

        ' Environments
        Dim lzCC1 As New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.Equal, "TYP:@OPER_ENV")
        Dim lzQB As New CIQuery(CIObject.CIObjectType.Live, ge_CIDetail.Navigation, ge_CIDetail.Header, ge_CIDetail.Header, lzCC1)
        Dim lzLOs As LiveObjects
        lzErr = New ErrorInfo()
        liRC = CimeraGlobal.gzSession.Query(lzQB, lzLOs, lzErr)
        If liRC > 0 Then
            Form_ErrorDisplay.Display(lzErr)
            If liRC > 4 Then Return 12
        End If

        ' Environments are appended in the order the query returns them, and a failure above 4 in
        ' any one of them abandons the report.
        For Each lzCI As CIObject In lzLOs
            liRC = SpecificEnvironmentCompositionReport.EnvironmentReport(lzCI, lzSB)
            If liRC > 4 Then Return 12
        Next

        lzSB.Append("</TABLE>")
        lzReport.ReportBody = lzSB.ToString()
        lzErr = New ErrorInfo()
        liRC = lzReport.Report("", lzErr)
        If liRC > 0 Then
            Form_ErrorDisplay.Display(lzErr)
            If liRC > 4 Then Return 12
        End If
        Return 0

    End Function

    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges) As Boolean

        Return True

    End Function

End Class

''' <summary>
''' Grid counterpart of the environment report: it flattens each selected environment into
''' Environment, Server and Software rows and shows them in a grid window.
''' </summary>
Public Class SpecificEnvironmentCompositionGrid
    Inherits CimeraPlugInObjectAction

    Public Overrides Function GetDescription() As String
        Return "Environment Composition (Grid)"
    End Function

    Public Overrides Function Execute(ByVal rzCimeraObjects As CimeraObjects) As Integer

        Dim liRC As Integer

        ' Set up Grid data set
        Dim lzDT As New DataTable
        ' Columns added by name alone are string-typed; the Server column holds the name of any
        ' computer-type device.
        lzDT.Columns.Add("Environment")
        lzDT.Columns.Add("Server")
        lzDT.Columns.Add("Software")

        Dim lzCIEnv As CIObject

        For liCount As Integer = 1 To rzCimeraObjects.Count
            Dim lzErr As New ErrorInfo()
            liRC = CimeraGlobal.gzSession.GetCI(rzCimeraObjects.Item(liCount).ObjectID, ge_CIDetail.Navigation, lzCIEnv, lzErr)
            If liRC > 0 Then
                Form_ErrorDisplay.Display(lzErr)
                If liRC > 4 Then Return 12
            End If
            liRC = EnvironmentReport(lzCIEnv, lzDT)
            If liRC > 4 Then Return 12
        Next

        Form_Grid.Display(lzDT, "Environment Composition", "EnvironmentComposition")

        Return 0

    End Function

    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges, ByVal rzCimeraObjects As CimeraObjects) As Boolean

        Return False

    End Function

    ''' <summary>
    ''' Adds rows for one environment: one row per software item on each computer device, one row
    ''' with a blank Software cell for a computer that hosts nothing, and one row with blank Server
    ''' and Software cells when no devices are linked. Non-computer devices add no row. For example,
    ''' an environment E linking computer C, which hosts A and B, plus a non-computer device, yields
    ''' (E, C, A) and (E, C, B). Returns 0, or 12 when the query fails with a code above 4.
    ''' </summary>
    Public Shared Function EnvironmentReport(ByRef rzEnvCI As CIObject, ByRef rzEnvData As DataTable) As Integer

        Dim liRC As Integer
        Dim lsEnvironmentName As String = rzEnvCI.Fields("FLD:A$CINAME").Value
        Dim lzDeviceIDs As Strings = rzEnvCI.LinkSets.GetLinkTargets("VLK:@OPERENV_COMPRISES_NETWORKDEVICE:F")
        If lzDeviceIDs.Count > 0 Then
            Dim lzCompIDs As New Strings
            For Each lsCIID As String In lzDeviceIDs
                lzCompIDs.Add(lsCIID)
            Next
            Dim lzQC As New QueryCondition("FLD:A$CIOBJID", QueryCondition.QueryOperator.In, lzCompIDs)
            Dim lzQB As New CIQuery(CIObject.CIObjectType.Live, ge_CIDetail.Navigation, ge_CIDetail.Header, ge_CIDetail.Header, lzQC)
            Dim lzLOs As LiveObjects
            Dim lzErr As New ErrorInfo()
            liRC = CimeraGlobal.gzSession.Query(lzQB, lzLOs, lzErr)
            If liRC > 0 Then
                Form_ErrorDisplay.Display(lzErr)
                If liRC > 4 Then Return 12
            End If

            For liCount As Integer = 1 To lzLOs.Count
                Dim lzLO As NonVersionableCI = lzLOs.GetNonVersionableCI(liCount)
                ' The device's display text is resolved once and repeated in every row for that
                ' device.
                Dim lsEnvDeviceName As String = CimeraGlobal.gzSession.Cache.ResolveObjectReferences(lzLO.ToString())
                Dim lzClosure As KeyList = CimeraGlobal.gzSession.Cache.CITypes.GetAncestors(lzLO.CIType)
                If lzClosure.Contains("TYP:@COMPUTER") Then
                    Dim lzSWIDs As Strings = lzLO.LinkSets.GetLinkTargets("VLK:@COMPUTERHOSTSREL:F")
                    If lzSWIDs.Count > 0 Then
                        For Each lsSWID As String In lzSWIDs
                            ' Resolved exactly as in the HTML report, but without sorting or
                            ' deduplication, so rows follow the link order.
                            Dim lsCIRef As String = CimeraGlobal.gzSession.Cache.GetCimeraObject(lsSWID).ToString()
                            Dim lsResolvedCIRef As String = CimeraGlobal.gzSession.Cache.ResolveObjectReferences(lsCIRef)
                            rzEnvData.Rows.Add(New Object() {lsEnvironmentName, lsEnvDeviceName, lsResolvedCIRef})
                        Next ' Software item
                    Else
                        rzEnvData.Rows.Add(New Object() {lsEnvironmentName, lsEnvDeviceName, ""})
                    End If
                End If
            Next ' Device
        Else
            rzEnvData.Rows.Add(New Object() {lsEnvironmentName, "", ""})
        End If
        Return 0

    End Function

End Class

''' <summary>
''' Standalone grid plug-in that covers every live environment, using the shared grid
''' EnvironmentReport.
''' </summary>
Public Class AllEnvironmentCompositionGrid
    Inherits CylaTotandard

    Public Overrides Function GetDescription() As String
        Return "Environment Composition (Grid)"
    End Function

    Public Overrides Function ToolTipText() As String
        Return "List Environments with their PCs/Laptops/Server that are in them, with the software installed on them."
    End Function

    Public Overrides ReadOnly Property Category() As String
        Get
            Return "Environment Management"
        End Get
    End Property

   Public Overrides Function Execute() As Integer

        Dim liRC As Integer

        ' Set up Grid data set
        Dim lzDT As New DataTable
        lzDT.Columns.Add("Environment")
        lzDT.Columns.Add("Server")
        lzDT.Columns.Add("Software")

        ' Get all Environment CIs
        Dim lzCC1 As New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.Equal, "TYP:@OPER_ENV")
        Dim lzQB As New CIQuery(CIObject.CIObjectType.Live, ge_CIDetail.Navigation, ge_CIDetail.Header, ge_CIDetail.Header, lzCC1)
        Dim lzLOs As LiveObjects
        Dim lzErr As ErrorInfo = New ErrorInfo()
        liRC = CimeraGlobal.gzSession.Query(lzQB, lzLOs, lzErr)
        If liRC > 0 Then
            Form_ErrorDisplay.Display(lzErr)
            If liRC > 4 Then Return 12
        End If

        For Each lzCI As CIObject In lzLOs
            ' Every environment writes into the same table, so the grid lists all environments'
            ' rows together in query order.
            liRC = SpecificEnvironmentCompositionGrid.EnvironmentReport(lzCI, lzDT)
            If liRC > 4 Then Return 12
        Next

        Form_Grid.Display(lzDT, "Environment Composition", "EnvironmentComposition")

        Return 0

    End Function

    ''' <summary>
    ''' Returns False for every user and privilege set, as the selection-based grid does for every
    ''' selection.
    ''' </summary>
    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges) As Boolean

        Return False

    End Function

   Public Sub New()

   End Sub

End Class
