' Asks the user how many weeks ahead to look, queries products whose release date falls in that
' window, and shows them as an HTML report grouped under date header rows. Execute only delegates
' to the shared CreateReleaseSchedule. Products are ordered through a keyed collection sorted on
' date text plus ID. SpecificReleaseBreakdown.ReleaseReport then appends each product's rows into
' the same StringBuilder. Returns 4 when the prompt is cancelled or the number is negative, 12 on
' errors worse than a warning, else 0.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls
Imports System.Text
Imports PropelSystems.Cimera.UI

Public Class ReleaseSchedule
    Inherits CylaTotandard

    ''' <summary>
    ''' Release date field key, used by both date conditions, the sort key and the header rows.
    ''' </summary>
    Public Const mcstrProductReleaseDate As String = "FLD:A@PRODUCT_RELEASEDATE"

    Public Overrides Function Execute() As Integer

        Return CreateReleaseSchedule()

    End Function

    Public Shared Function CreateReleaseSchedule() As Integer
        'Changed so that the Product Versions are now sorted by Release Date

        Dim lzQuery As CIQuery

        Dim lzHTMLReport As New HTMLReport()

        Dim lintWeeks As Integer
        Dim lstrMessage As String
        Dim ldtLastReleaseDate As Date 'ReleaseDate in format 2009-12-11 - can't be compared as string
        Dim lstrWeeks As String

        Dim ldtReleaseDate As Date

        Dim lintReturn As Integer
        Dim lzErrorInfo As ErrorInfo

        Dim lzReleaseList As LiveObjects
        Dim lzKeyedCollection As KeyedCollection
        Dim lzLOBJ_Release As CIObject
        Dim lstrLog As New Text.StringBuilder
        Dim lzDateFrom As CimeraDate
        Dim lzDateTo As CimeraDate
        Dim lstrDateRange As String

        lstrMessage = "Produce a Release Schedule for all Products which have a Release Date coming up in the specified number of weeks time." & vbNewLine & "Put 0 weeks for all Products." & vbNewLine & vbNewLine & "How many weeks?" & vbNewLine & vbNewLine
        lstrWeeks = InputBox(lstrMessage, "Release Schedule", "0")

        ' Cancel or an empty reply ends the loop with an empty string; any non-numeric reply shows
        ' the same prompt again.
        While lstrWeeks <> ""
            If IsNumeric(lstrWeeks) = True Then
                Exit While
            Else
                lstrWeeks = InputBox(lstrMessage, "Release Schedule", "0")
            End If
        End While
        If lstrWeeks = "" Then
            Return 4
        End If
        ' CInt rounds a fractional reply to the nearest even integer on a tie, so 2.5 becomes 2
        ' and 3.5 becomes 4.
        lintWeeks = CInt(lstrWeeks)

        If lintWeeks < 0 Then
            Return 4
        End If

        ' Zero removes the date limit by using fixed bounds far apart instead of today's date.
        If lintWeeks = 0 Then
            lzDateFrom = New CimeraDate("1900-01-01")
            lzDateTo = New CimeraDate("2900-01-01")
            lstrDateRange = "all dates"
        Else
            ' For 3 weeks the window runs from today up to today plus 21 days; the end is excluded
            ' because the To condition is LessThan.
            lzDateFrom = New CimeraDate(Today)
            lzDateTo = New CimeraDate(Today.AddDays(lintWeeks * 7))
            If lintWeeks = 1 Then
                lstrDateRange = "next week"
            Else
                lstrDateRange = "next " & lintWeeks & " weeks"
            End If
        End If
        lzHTMLReport.Title = "Release Schedule for " & lstrDateRange

        ' The table opened here is closed after the loop; ReleaseReport writes its content inside
        ' it.
        lstrLog.Append("<TABLE WIDTH=100% BORDER=0>")

        Dim lzProduct_QueryCondition As QueryCondition
        Dim lzProductReleaseDateFrom_QueryCondition As QueryCondition
        Dim lzProductReleaseDateTo_QueryCondition As QueryCondition


        lzProduct_QueryCondition = New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.Equals, "TYP:@PRODUCT")
        lzProductReleaseDateFrom_QueryCondition = New QueryCondition(mcstrProductReleaseDate, QueryCondition.QueryOperator.GreaterOrEqual, lzDateFrom.ToString)
        lzProductReleaseDateTo_QueryCondition = New QueryCondition(mcstrProductReleaseDate, QueryCondition.QueryOperator.LessThan, lzDateTo.ToString)

        ' All three conditions must hold; the products come back as versionable CIs.
        lzQuery = New CIQuery(CIObject.CIObjectType.VersionableCI, _
                              ge_CIDetail.None, _
                              ge_CIDetail.Links, _
                              ge_CIDetail.Basic, _
                              New QueryAND(lzProduct_QueryCondition, lzProductReleaseDateFrom_QueryCondition, lzProductReleaseDateTo_QueryCondition))

        lzErrorInfo = New ErrorInfo()

        lintReturn = gzSession.Query(lzQuery, lzReleaseList, lzErrorInfo)
        ' Errors above OK are shown, but only those above Warning stop the report.
        If lintReturn > PropelSystems.Cimera.Common.Query.ge_QueryReturnCode.OK Then
            PropelSystems.Cimera.Controls.Form_ErrorDisplay.Display(lzErrorInfo)
            If lintReturn > PropelSystems.Cimera.Common.Query.ge_QueryReturnCode.Warning Then
                Return 12
            End If
        End If

        lzKeyedCollection = New KeyedCollection()
        ' Appending the ObjectID keeps keys distinct when two products share a release date, and
        ' such ties are then ordered by the ID text.
        For Each lzLOBJ_Release In lzReleaseList
            'First create a keyed collection keyed by Release Date - so that the list sorts by date.
            lzKeyedCollection.Add(lzLOBJ_Release, lzLOBJ_Release.Fields(mcstrProductReleaseDate).Value & lzLOBJ_Release.ObjectID)
        Next

        ' Keys are compared as text, so the order follows the stored date text rather than a
        ' parsed date.
        lzKeyedCollection.SortByKey(KeyedCollectionBase.ge_CollectionKeyType.AlphaNumeric, False)

        For Each lzLOBJ_Release In lzKeyedCollection
            ldtReleaseDate = CDate(lzLOBJ_Release.Fields(mcstrProductReleaseDate).Value)

            ' ldtLastReleaseDate starts at the default Date, so the first product always opens a
            ' header. Because the list is sorted, each date gets exactly one header row.
            If ldtReleaseDate <> ldtLastReleaseDate Then 'value has changed
                lstrLog.Append("<TR><TD bgcolor=#C9E9E9><FONT face=Arial>")
                ' The header format gives day, month and year without leading zeros.
                lstrLog.Append("<STRONG>" & ldtReleaseDate.ToString("d/M/yyyy") & "</STRONG>")
                lstrLog.Append("</TD></TR>")
                ldtLastReleaseDate = ldtReleaseDate
            End If
            ' ReleaseReport appends this product's rows to lstrLog; a result above Warning
            ' abandons the whole report without showing an error here.
            lintReturn = SpecificReleaseBreakdown.ReleaseReport(lzLOBJ_Release, lstrLog, True)
            If lintReturn > PropelSystems.Cimera.Common.Query.ge_QueryReturnCode.Warning Then
                Return 12
            End If
        Next
        lstrLog.Append("</TABLE>")


        lzHTMLReport.ReportBody = lstrLog.ToString
        lzErrorInfo = New ErrorInfo()
        ' Report, with an empty first argument, runs the assembled HTML report; its result is
        ' checked the same way as the query's.
        lintReturn = lzHTMLReport.Report("", lzErrorInfo)
        If lintReturn > PropelSystems.Cimera.Common.Query.ge_QueryReturnCode.OK Then
            PropelSystems.Cimera.Controls.Form_ErrorDisplay.Display(lzErrorInfo)
            If lintReturn > PropelSystems.Cimera.Common.Query.ge_QueryReturnCode.Warning Then
                Return 12
            End If
        End If

        Return 0
    End Function

    Public Overrides Function GetDescription() As String

        Return "Release Schedule"

    End Function

    Public Overrides Function ToolTipText() As String
        Return "List all Products whose Release Dates are within the specified range"
    End Function

    Public Overrides ReadOnly Property Category() As String
        Get
            Return "Release Management"
        End Get
    End Property

    ''' <summary>
    ''' Available to every user regardless of privileges.
    ''' </summary>
    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges) As Boolean
        Return True
    End Function


End Class
