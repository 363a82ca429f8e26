' Produces an HTML report of selected product items and the change items linked to them. Execute
' accepts only product CIVersions, as checked by IsSupporting. It re-fetches each one and lets
' ReleaseReport append its rows to one shared StringBuilder inside an outer table, then hands the
' finished markup to HTMLReport. ReleaseReport writes a shaded detail block, followed either by a
' table of linked change items, each with its first linked driver, or by a note that there are
' none.
Imports System.Text
Imports PropelSystems.Cimera.Controls
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.UI

Public Class SpecificReleaseBreakdown
    Inherits CimeraPlugInObjectAction

    Public Const mcstrProductReleaseDate As String = "FLD:A@PRODUCT_RELEASEDATE"
    ''' <summary>
    ''' Stops at the first item whose fetch or report fails above RTN_WARNING, and the partial
    ''' report is then never displayed.
    ''' </summary>
    Public Overrides Function Execute(ByVal rzCimeraObjects As CimeraObjects) As Integer

        Dim intRet As Integer
        Dim zErr As ErrorInfo
        Dim zstrb As New StringBuilder
        Dim zRPT As New HTMLReport
        Dim intCounter As Integer
        Dim zciRelease As CIObject

        zRPT.Title = "Release Report"
        zstrb.Append("<TABLE WIDTH=100% BORDER=0>")

        For intCounter = 1 To rzCimeraObjects.Count
            zErr = New ErrorInfo
            ' Each selected object is fetched again by its ObjectID rather than using the object
            ' passed in, with a fresh ErrorInfo per item.
            intRet = gzSession.GetCI(rzCimeraObjects.Item(intCounter).ObjectID, ge_CIDetail.Header, zciRelease, zErr)
            If intRet > RTN_SUCCESS Then
                Call Form_ErrorDisplay.Display(zErr)
                If intRet > RTN_WARNING Then
                    Return PROC_FAILURE
                End If
            End If

            intRet = ReleaseReport(zciRelease, zstrb, False)
            If intRet > RTN_WARNING Then Return PROC_FAILURE
        Next intCounter

        zstrb.Append("</TABLE>")

        zRPT.ReportBody = zstrb.ToString

        zErr = New ErrorInfo
        intRet = zRPT.Report("", zErr)
        If intRet > RTN_SUCCESS Then
            'output to screen
            Call Form_ErrorDisplay.Display(zErr)

            If intRet > RTN_WARNING Then
                Return PROC_FAILURE
            End If
        End If

        Return PROC_SUCCESSFUL

    End Function

    Public Overrides Function GetDescription() As String
        Return "Release Report"
    End Function

    Public Overrides Function IsSupporting(ByVal rzUser As User, _
                                                  ByVal rzPrivileges As MemberPrivileges, _
                                                  ByVal rzCimeraObjects As CimeraObjects) As Boolean
        Dim intCounter As Integer
        Dim zCO As CimeraObject

        If rzCimeraObjects.Count = 0 Then Return False

        For intCounter = 1 To rzCimeraObjects.Count
            zCO = rzCimeraObjects.Item(intCounter)

            ' Every selected object must be a CIVersion of the product type; any other object
            ' rejects the whole selection.
            If TypeOf zCO Is CIVersion Then
                If CType(zCO, CIVersion).CIType <> "TYP:@PRODUCT" Then
                    Return False
                End If
            Else
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Appends two rows to the caller's outer table: one holding the release details and one
    ''' holding its changes, while rblnSuppressRelDate omits the date row. Rows are appended as it
    ''' goes, so a failed change query returns after the detail rows are already in rzHTML.
    ''' </summary>
    Public Shared Function ReleaseReport(ByRef rzRelCIV As CIObject, ByRef rzHTML As StringBuilder, ByVal rblnSuppressRelDate As Boolean) As Integer
        rzHTML.Append("<TR><TD><TABLE WIDTH=100% BORDER=0>")
        rzHTML.Append("<TR BGCOLOR=#E9E9E9>")
        rzHTML.Append("<TD width = 100><STRONG>Release</STRONG></TD>")
        rzHTML.Append("<TD><STRONG>")
        rzHTML.Append(gzSession.Cache.ResolveObjectReferences(rzRelCIV.ToString) & "<br>" & vbCrLf)
        rzHTML.Append("</STRONG></TD></TR>")

        If Not rblnSuppressRelDate Then
            If rzRelCIV.Fields.Exists(mcstrProductReleaseDate) Then
                rzHTML.Append("<TR BGCOLOR=#E9E9E9>")
                rzHTML.Append("<TD width = 100>Release Date</TD>")
                rzHTML.Append("<TD>")
                ' The stored value is converted with CDate and printed day first, with day and
                ' month written without leading zeros.
                rzHTML.Append(CDate(rzRelCIV.Fields.Item(mcstrProductReleaseDate).Value).ToString("d/M/yyyy") & "<br>" & vbCrLf)
                rzHTML.Append("</TD></TR>")
            End If
        End If

        rzHTML.Append("<TR BGCOLOR=#E9E9E9>")
        rzHTML.Append("<TD width = 100>Owner</TD>")
        rzHTML.Append("<TD>")
        ' Owner and status are stored as object references and are turned into display text by the
        ' session cache.
        rzHTML.Append(gzSession.Cache.ToString(rzRelCIV.Fields("FLD:O$CIASSIGNEE").Value) & "<br>" & vbCrLf)
        rzHTML.Append("</TD></TR>")

        rzHTML.Append("<TR BGCOLOR=#E9E9E9>")
        rzHTML.Append("<TD width = 100>Status</TD>")
        rzHTML.Append("<TD>")
        rzHTML.Append(gzSession.Cache.ToString(rzRelCIV.Fields("FLD:O$CISTATUS").Value) & "<br>" & vbCrLf)
        rzHTML.Append("</TD></TR>")

        rzHTML.Append("</TABLE></TD></TR>")

        Dim intRet As Integer
        Dim zstrLinksFromRelease As String
        Dim zstrlstLF As Strings
        Dim zCIQChanges As CIQuery
        Dim zErr As ErrorInfo
        Dim zQCCIOBJID As QueryCondition
        Dim zliveChangeCI As LiveObjects
        Dim zlinkToDriver As CILink
        Dim zNVCIChange As NonVersionableCI

        zstrLinksFromRelease = "VLK:@PRODUCTER:F"
        ' IDs of the items listed under the VLK:@PRODUCTER:F links feed a single In query, so all
        ' change items are fetched in one call.
        zstrlstLF = rzRelCIV.LinkSets.GetLinkTargets(zstrLinksFromRelease)
        ' With no link targets the query is skipped, and a single explanatory row is written
        ' instead of the changes table.
        If zstrlstLF.Count > 0 Then
            zQCCIOBJID = New QueryCondition("FLD:A$CIOBJID", QueryCondition.QueryOperator.In, zstrlstLF)
            zCIQChanges = New CIQuery(CIObject.CIObjectType.NonVersionableCI, ge_CIDetail.Header, ge_CIDetail.None, ge_CIDetail.None, zQCCIOBJID)
            zErr = New ErrorInfo
            intRet = gzSession.Query(zCIQChanges, zliveChangeCI, zErr)
            If intRet > RTN_SUCCESS Then
                Call Form_ErrorDisplay.Display(zErr)
                If intRet > RTN_WARNING Then
                    Return PROC_FAILURE
                End If
            End If

            rzHTML.Append("<TR><TD><TABLE WIDTH=100% BORDER=0>")

            For Each zNVCIChange In zliveChangeCI
                rzHTML.Append("<TR><TD width=50%>")
                rzHTML.Append(gzSession.Cache.ResolveObjectReferences(zNVCIChange.ToString))
                ' Only the first driver link is shown; a change without one gets just its own cell
                ' in the row.
                zlinkToDriver = zNVCIChange.LinkSets.GetFirstLink("VLK:@ERDRIVER:R")
                If (Not zlinkToDriver Is Nothing) Then
                    Dim zstrDriverRef As String = gzSession.Cache.GetCimeraObject(zlinkToDriver.TargetObjectID).ToString
                    rzHTML.Append("</TD><TD><FONT COLOR=#606060>")
                    rzHTML.Append(gzSession.Cache.ResolveObjectReferences(zstrDriverRef))
                    rzHTML.Append("</FONT><br>")
                End If

                rzHTML.Append("</TD></TR>")
            Next

            rzHTML.Append("</TABLE></TD></TR>")
        Else
            rzHTML.Append("<TR><TD>")
            rzHTML.Append("There are no changes in this release<br>")
            rzHTML.Append("</TD></TR>")
        End If

        Return PROC_SUCCESSFUL
    End Function

End Class
