' Builds an HTML status report for the projects a user has selected. Each project gets one row
' with its name, title, status and owner, a coloured RAG cell, a count of open risks and a count
' of current issues. IsSupporting offers the action only when every selected object is a
' non-versionable TYP:@PROJECT CI, and Execute copies the selection into a LiveObjects for the
' shared ProjectStatus. ProjectStatus first runs a single query for the open risks and issues
' linked from all those projects. It then fetches each project again with its links and counts the
' linked IDs found in that result, and the most severe open risk, scored as probability plus
' impact, sets the risk cell colour.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls
Imports System.Text
Imports PropelSystems.Cimera.UI

Public Class SpecificProjectStatus
    Inherits CimeraPlugInObjectAction


    ''' <summary>
    ''' Every selected object is copied; this relies on the selection being projects, as
    ''' IsSupporting requires, because ProjectStatus walks it as NonVersionableCI.
    ''' </summary>
    Public Overrides Function Execute(ByVal rzCimeraObjects As CimeraObjects) As Integer

        Dim lzProjects As New LiveObjects
        Dim lzCIObject As CIObject

        For Each lzCIObject In rzCimeraObjects
            lzProjects.Add(lzCIObject)
        Next

        Return ProjectStatus(lzProjects)

    End Function

    Public Overrides Function GetDescription() As String
        Return "Project Status"
    End Function

    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges, ByVal rzCimeraObjects As CimeraObjects) As Boolean
        'is supporting is checked when displaying the menu option for the user. If a plug in conditions cannot be supported (in this case if there are some attributes which aren't loaded)
        'then the option will be hidden.

        Dim i As Integer
        Dim lzCimeraObject As CimeraObject


        If rzCimeraObjects.Count = 0 Then
            'there are no objects
            Return False
        End If

        'for this Plug In to be supported, all the objects must be Projects
        For i = 1 To rzCimeraObjects.Count
            ' Indexing runs from 1 to Count, treating the collection as one-based; a single
            ' non-project makes the whole selection unsupported.
            lzCimeraObject = rzCimeraObjects(i)
            ' The type test comes first so the cast to CIObject below is only made on
            ' non-versionable CIs.
            If TypeOf lzCimeraObject IsNot NonVersionableCI Then
                Return False
            End If
            If CType(lzCimeraObject, CIObject).CIType <> "TYP:@PROJECT" Then
                Return False
            End If
        Next


        Return True

    End Function

    ''' <summary>
    ''' Returns 0 once the report is shown, or 12 when a query, a project fetch or the report fails
    ''' worse than a warning; errors at warning level are shown and processing goes on.
    ''' </summary>
    Shared Function ProjectStatus(ByRef rzProjectCIs As LiveObjects) As Integer

        'creates a status report for the given Projects, with the number of their open Risks and Issues
        'columns: Project ID, Title, Status, Project Manager, RAG Assessment, Open Risks, Current Issues
        Dim lintReturn As Integer
        Dim lzProjectIDs As Strings
        Dim lzOpenRiskIssueStatuses As Strings

        Dim lzCIQuery As CIQuery
        Dim lzErrorInfo As ErrorInfo
        Dim lstrLog As New StringBuilder

        Dim lzCILinkQuery As CILinkQuery

        Dim lzSpecificProject_OLKObj1ID_QueryCondition As QueryCondition
        Dim lzProjectHasRiskIssue_OLKVLKID_QueryCondition As QueryCondition
        Dim lzOutput_OLKDir_QueryCondition As QueryCondition

        Dim lzRiskIssueType_QueryCondition As QueryCondition
        Dim lzRiskIssueObjID_QueryCondition As QueryCondition
        Dim lzOpenStatus_QueryCondition As QueryCondition

        Dim lzHTMLReport As New HTMLReport
        Dim lzOpenRisksAndIssues As LiveObjects
        Dim lzProject As NonVersionableCI

        lzHTMLReport.Title = "Project Status Report"
        lstrLog.Append("<TABLE WIDTH=100% BORDER=0>")

        'Project IDs
        lzProjectIDs = New Strings
        ' It restricts links to those starting from these projects.
        For Each lzProject In rzProjectCIs
            lzProjectIDs.Add(lzProject.ObjectID)
        Next

        ' The three link conditions select forward PROJECT_HAS_RISK or PROJECT_HAS_ISSUE links
        ' whose first object is one of the given projects.
        lzSpecificProject_OLKObj1ID_QueryCondition = New QueryCondition("FLD:A$OLKObj1ID", QueryCondition.QueryOperator.IsInList, lzProjectIDs)
        lzProjectHasRiskIssue_OLKVLKID_QueryCondition = New QueryCondition("FLD:A$OLKVLKID", QueryCondition.QueryOperator.IsInList, New Strings("VLK:@PROJECT_HAS_RISK,VLK:@PROJECT_HAS_ISSUE"))
        lzOutput_OLKDir_QueryCondition = New QueryCondition("FLD:A$OLKDir", QueryCondition.QueryOperator.Equals, "F")

        ' No link detail is requested because this query is only used as a subquery of the CI
        ' query below.
        lzCILinkQuery = New CILinkQuery(ge_CILinkDetail.None, New QueryAND(lzSpecificProject_OLKObj1ID_QueryCondition, _
                                        lzProjectHasRiskIssue_OLKVLKID_QueryCondition, _
                                        lzOutput_OLKDir_QueryCondition))

        lzRiskIssueType_QueryCondition = New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.IsInList, New Strings("TYP:@PROJECTRISK,TYP:@PROJECTISSUE"))
        ' This condition carries no operator or value of its own; the attached link query supplies
        ' what it matches, tying the CIs to the chosen projects' links.
        lzRiskIssueObjID_QueryCondition = New QueryCondition("FLD:A$CIOBJID", QueryCondition.QueryOperator.None)
        lzRiskIssueObjID_QueryCondition.SubQuery = lzCILinkQuery


        'Version with statuses:
        lzOpenRiskIssueStatuses = New Strings
        ' Only these four statuses count as open; a risk or issue in any other status is missing
        ' from the result and so from both counts.
        lzOpenRiskIssueStatuses.Add("STA:@36")
        lzOpenRiskIssueStatuses.Add("STA:@2")
        lzOpenRiskIssueStatuses.Add("STA:@7")
        lzOpenRiskIssueStatuses.Add("STA:@1")
        lzOpenStatus_QueryCondition = New QueryCondition("FLD:O$CISTATUS", QueryCondition.QueryOperator.IsInList, lzOpenRiskIssueStatuses)

        ' All three conditions must hold, so the result has only risk or issue CIs that are linked
        ' from the chosen projects and in an open status.
        lzCIQuery = New CIQuery(CIObject.CIObjectType.NonVersionableCI, _
                                                    ge_CIDetail.Links, _
                                                    ge_CIDetail.None, _
                                                    ge_CIDetail.None, _
                                                    New QueryAND(lzRiskIssueType_QueryCondition, _
                                                    lzRiskIssueObjID_QueryCondition, _
                                                    lzOpenStatus_QueryCondition))

        lzErrorInfo = New ErrorInfo()

        ' lzOpenRisksAndIssues receives the open risk and issue CIs, and risks are looked up in it
        ' by ID below.
        lintReturn = gzSession.Query(lzCIQuery, lzOpenRisksAndIssues, lzErrorInfo)
        ' A failure above Warning ends the report before any project row is written.
        If lintReturn > PropelSystems.Cimera.Common.Query.ge_QueryReturnCode.OK Then
            PropelSystems.Cimera.Controls.Form_ErrorDisplay.Display(lzErrorInfo)
            If lintReturn > PropelSystems.Cimera.Common.Query.ge_QueryReturnCode.Warning Then
                Return 12
            End If
        End If

        'now go through the projects and populate report
        lstrLog.Append("<TR bgcolor=#C9E9E9>")
        ' Seven header cells, in the same order as the cells each project row appends below.
        lstrLog.Append("<TD>Project ID</TD>")
        lstrLog.Append("<TD>Title</TD>")
        lstrLog.Append("<TD>Status</TD>")
        lstrLog.Append("<TD>Project Manager</TD>")
        lstrLog.Append("<TD>RAG Assessment</TD>")
        lstrLog.Append("<TD>Open Risks</TD>")
        lstrLog.Append("<TD>Current Issues</TD>")

        Dim lzResultCI As CIObject
        Dim lintHighestRisk As Integer
        Dim lintRiskImpact As Integer
        Dim lintRiskProbability As Integer
        Dim lintOpenRisks As Integer
        Dim lintOpenIssues As Integer

        For Each lzProject In rzProjectCIs
            lzErrorInfo = New ErrorInfo()
            ' Link targets are read from this fetched copy, lzResultCI, while the name, title,
            ' status and owner cells come from the passed project object.
            lintReturn = gzSession.GetCI(lzProject.ObjectID, ge_CIDetail.Links, lzResultCI, lzErrorInfo)
            If lintReturn > PropelSystems.Cimera.Common.Query.ge_QueryReturnCode.OK Then
                PropelSystems.Cimera.Controls.Form_ErrorDisplay.Display(lzErrorInfo)
                If lintReturn > PropelSystems.Cimera.Common.Query.ge_QueryReturnCode.Warning Then
                    Return 12
                End If
            End If

            lstrLog.Append("<TR>")
            lstrLog.Append("<TD><FONT face=Arial><STRONG>" & lzProject.CIName & "</STRONG></TD>")
            lstrLog.Append("<TD>")
            ' Title and RAG cells stay empty when the project lacks the field, so each row keeps
            ' seven cells.
            If lzProject.Fields.Exists("FLD:A@Title") = True Then
                lstrLog.Append(lzProject.Fields("FLD:A@Title").Value)
            End If
            lstrLog.Append("</TD>")
            ' Status and owner keys are turned into display text through the session cache.
            lstrLog.Append("<TD>" & gzSession.Cache.ToString(lzProject.CIStatus) & "</TD>")
            lstrLog.Append("<TD>" & gzSession.Cache.ToString(lzProject.CIOwner) & "</TD>")

            If lzProject.Fields.Exists("FLD:A@PROJECTSTATUS") = True Then
                ' The value is upper-cased before matching, so Red, red and RED all colour the
                ' cell; any other value leaves it blank.
                Select Case lzProject.Fields("FLD:A@PROJECTSTATUS").Value.ToUpper
                    Case "RED"
                        lstrLog.Append("<td bgcolor=#FF0000><font color=#FFFFFF>Red</font></td>")
                    Case "AMBER"
                        lstrLog.Append("<td bgcolor=#FEC602>Amber</td>")
                    Case "GREEN"
                        lstrLog.Append("<td bgcolor=#00FF00>Green</td>")
                    Case Else
                        lstrLog.Append("<td></td>")
                End Select
            Else
                lstrLog.Append("<td></td>")
            End If


            ' Both values are reset for each project so scores and counts do not carry over
            ' between rows.
            lintHighestRisk = 0
            lintOpenRisks = 0

            Dim lzRiskLinks As Strings
            lzRiskLinks = lzResultCI.LinkSets.GetLinkTargets("VLK:@PROJECT_HAS_RISK:F")
            For Each lstrId As String In lzRiskLinks
                Dim lzRisk As NonVersionableCI
                ' A linked risk not in the open query's result is skipped, so closed risks neither
                ' count nor affect the colour.
                lzRisk = lzOpenRisksAndIssues.GetNonVersionableCI(lstrId)
                If lzRisk Is Nothing Then Continue For
                lintOpenRisks += 1
                Dim lstrRiskImpactTIME As String
                lstrRiskImpactTIME = ""
                If lzRisk.Fields.Exists("FLD:A@RISKIMPACTTIME") = True Then
                    lstrRiskImpactTIME = lzRisk.Fields("FLD:A@RISKIMPACTTIME").Value
                End If
                Dim lstrRiskImpactCOST As String
                lstrRiskImpactCOST = ""
                If lzRisk.Fields.Exists("FLD:A@RISKIMPACTCOST") = True Then
                    lstrRiskImpactCOST = lzRisk.Fields("FLD:A@RISKIMPACTCOST").Value
                End If
                lintRiskImpact = 0
                ' Impact takes the worse of time and cost, e.g. time Low and cost High give 3; if
                ' neither holds a recognised value, impact stays 0.
                If lstrRiskImpactTIME = "High" OrElse lstrRiskImpactCOST = "High" Then
                    lintRiskImpact = 3
                ElseIf lstrRiskImpactTIME = "Medium" OrElse lstrRiskImpactCOST = "Medium" Then
                    lintRiskImpact = 2
                ElseIf lstrRiskImpactTIME = "Low" OrElse lstrRiskImpactCOST = "Low" Then
                    lintRiskImpact = 1
                End If
                ' A missing or unrecognised probability stays 0, leaving only the impact in the
                ' score.
                lintRiskProbability = 0
                If lzRisk.Fields.Exists("FLD:A@RISKPROBABILITY") = True Then
                    Select Case lzRisk.Fields("FLD:A@RISKPROBABILITY").Value
                        Case "High"
                            lintRiskProbability = 3
                        Case "Medium"
                            lintRiskProbability = 2
                        Case "Low"
                            lintRiskProbability = 1
                    End Select
                End If
                ' The score ranges from 0 to 6; e.g. High probability (3) with Medium impact (2)
                ' gives 5.
                If lintHighestRisk < lintRiskProbability + lintRiskImpact Then
                    lintHighestRisk = lintRiskProbability + lintRiskImpact
                End If
            Next

            ' Scores 0 to 3 give green, 4 amber, 5 and 6 red, covering every possible score; a
            ' project with no open risks shows a green 0.
            Select Case lintHighestRisk
                Case 0, 1, 2, 3
                    ' The number shown is the project's open risks, while the colour comes only
                    ' from the scores above.
                    lstrLog.Append("<td bgcolor=#00FF00>" & lintOpenRisks & "</td>")
                Case 4
                    lstrLog.Append("<td bgcolor=#FEC602>" & lintOpenRisks & "</td>")
                Case 5, 6
                    lstrLog.Append("<td bgcolor=#FF0000><font color=#FFFFFF>" & lintOpenRisks & "</font></td>")
            End Select
            ' Counts the issue links whose issue is among the open ones fetched above.
            lintOpenIssues = 0
            For Each lstrId As String In lzResultCI.LinkSets.GetLinkTargets("VLK:@PROJECT_HAS_ISSUE:F")
                If lzOpenRisksAndIssues.GetNonVersionableCI(lstrId) IsNot Nothing Then lintOpenIssues += 1
            Next
            ' The issue count cell is plain, with no colour.
            lstrLog.Append("<TD>" & lintOpenIssues & "</TD>")
            lstrLog.Append("</TR>")

        Next

        ' The table is closed and the note explaining the risk column follows it.
        lstrLog.Append("</table>")
        lstrLog.Append("<p>Note: Open Risks shows number of unaddressed risks. Colour indicates severity of most severe risk</p>")
        lzHTMLReport.ReportBody = lstrLog.ToString
        lintReturn = lzHTMLReport.Report("", lzErrorInfo)
        If lintReturn > PropelSystems.Cimera.Common.Query.ge_QueryReturnCode.OK Then
            PropelSystems.Cimera.Controls.Form_ErrorDisplay.Display(lzErrorInfo)
            If lintReturn > PropelSystems.Cimera.Common.Query.ge_QueryReturnCode.Warning Then
                Return 12
            End If
        End If

        Return 0

    End Function


End Class
