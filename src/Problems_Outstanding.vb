' Builds a grid report of outstanding problems. Execute hands over to the shared
' ProblemsOutstanding, which takes its columns from SetUpGridDefinition and loads problems through
' a prepared query. For each problem it adds one row of field cells plus two link cells. The link
' cells come from CommonFunctions_GetLinkedItems, which turns one link set into a list of target
' IDs and a list of display names. The report needs no selection, and IsSupporting offers it to
' every user.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls
Imports PropelSystems.Cimera.Common.CIObject
Imports PropelSystems.Cimera.Common.CIFields
Imports PropelSystems.Cimera.Common.CILinks
Imports PropelSystems.Cimera.Common.CINames
Imports PropelSystems.PropelIO
Imports PropelSystems.Cimera.Common.QueryCondition
Imports PropelSystems.Cimera.Controls.GridClasses

Public Class Problems_Outstanding
    Inherits CylaTotandard

#Region "Public Functions"

    Public Overrides Function GetDescription() As String

        Return "Outstanding Problems Report"

    End Function

    Public Overrides Function ToolTipText() As String

        Return "Report on Problems that are still outstanding"

    End Function

    Public Overrides ReadOnly Property Category() As String
        Get
            Return "Problem Management"
        End Get
    End Property

    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges) As Boolean

        Return True

    End Function

    ''' <summary>
    ''' ProblemsOutstanding returns nothing, so this function ends without a Return and yields 0
    ''' whatever the query outcome.
    ''' </summary>
    Public Overrides Function Execute() As Integer

        ProblemsOutstanding()

    End Function

#End Region

#Region "Public Shared Functions"

    Public Shared Sub ProblemsOutstanding()

        Dim oGridDefinition As GridDefinition = SetUpGridDefinition()
        Dim oDataTable As GridDataTable = New GridDataTable(oGridDefinition)

        Dim oErrorInfo As New ErrorInfo

        Dim oLiveObjects As LiveObjects
        Dim iReturnCode As Integer = CimeraGlobal.gzSession.GetItems(QueryFunctions.CreateQuery_ProblemsOS, Nothing, oLiveObjects, Nothing, oErrorInfo)

        ' A return code from 1 to 4 is shown, but the report still builds from whatever came back;
        ' above 4 the report stops.
        If iReturnCode > 0 Then
            Form_ErrorDisplay.Display(oErrorInfo)
            If iReturnCode > 4 Then
                Exit Sub
            End If
        End If

        Dim oDataRow As GridDataRow
        Dim zLinkedItemsSublist As KeyList
        Dim zLinkedItemsSublistToString As Strings
        Dim oPlannedReleases As KeyList
        Dim oPlannedReleasesToString As Strings
        Dim oNVCIProblem As NonVersionableCI

        For iIndex As Integer = 1 To oLiveObjects.Count

            oNVCIProblem = oLiveObjects.GetNonVersionableCI(iIndex)

            ' These new lists are replaced inside the helper, which assigns fresh lists to its
            ' ByRef parameters, so the lists read below are the ones the helper built.
            zLinkedItemsSublist = New KeyList
            zLinkedItemsSublistToString = New Strings
            CommonFunctions_GetLinkedItems(oNVCIProblem.LinkSets, "VLK:@AFFBYPR:R", zLinkedItemsSublist, zLinkedItemsSublistToString)
            oPlannedReleases = New KeyList
            oPlannedReleasesToString = New Strings
            CommonFunctions_GetLinkedItems(oNVCIProblem.LinkSets, "VLK:@PRODUCT_RESOLVES_PROBLEM:R", oPlannedReleases, oPlannedReleasesToString)

            oDataRow = oDataTable.Add()

            ' Each cell key here matches a column key in SetUpGridDefinition, though the cells are
            ' added in a different order from the columns.
            oDataRow.AddCell_FromLiveObject("FLD:A$CINAME", oNVCIProblem) 'Reference
            oDataRow.AddCell_FromLiveObject("FLD:A@TITLE", oNVCIProblem) 'Title
            oDataRow.AddCell_FromLiveObject("FLD:O$CISTATUS", oNVCIProblem) 'Status
            oDataRow.AddCell_FromLiveObject("FLD:A$CICREATED", oNVCIProblem) 'Created
            oDataRow.AddCell_FromLiveObject("FLD:A$CIUPDATED", oNVCIProblem) 'Last Updated
            oDataRow.AddCell_FromLiveObject("FLD:O$CIASSIGNEE", oNVCIProblem) 'Assignee
            oDataRow.AddCell_FromLiveObject("FLD:A@PROBLEMPRIORITY", oNVCIProblem) 'Priority
            oDataRow.AddCell_FromLiveObject("FLD:O@PR_RAISEDBY", oNVCIProblem) 'Problem Raised By
            oDataRow.AddCell_FromLiveObject("FLD:T@PR_FULLDESC", oNVCIProblem) 'Full Description
            ' The visible text lists the sorted display names one per line, while the second
            ' argument carries the IDs in link order, so the two need not line up entry by entry.
            oDataRow.AddCell_ItemLookup("VLK:@AFFBYPR:R", zLinkedItemsSublistToString.ToStringCRLF(), zLinkedItemsSublist.ToString()) 'Affected Items
            oDataRow.AddCell_ItemLookup("VLK:@PRODUCT_RESOLVES_PROBLEM:R", oPlannedReleasesToString.ToStringCRLF(), oPlannedReleases.ToString())

        Next

        Form_Grid.Display(oDataTable, "DeploymentsOutstanding")

    End Sub

    ''' <summary>
    ''' Fills the two ByRef lists from the links under rstrValidLinkKey. Each link's target is
    ''' fetched from the session cache and its ID is added as it comes. Its ToString text, with
    ''' object references resolved, goes into the names list, which is sorted at the end. Both lists
    ''' are reset first, so a missing link key yields two empty lists. For example, links to targets
    ''' named B then A give IDs in B, A order and names in A, B order.
    ''' </summary>
    Public Shared Sub CommonFunctions_GetLinkedItems(ByVal rzLinkSets As LinkSetCollection, ByVal rstrValidLinkKey As String, ByRef rzLinkedItemsIDs As KeyList, ByRef rzLinkedItemsToString As Strings)

        rzLinkedItemsIDs = New KeyList
        rzLinkedItemsToString = New Strings

        If Not rzLinkSets.Exists(rstrValidLinkKey) Then Exit Sub

        Dim oLinkSet As LinkSet = rzLinkSets.Item(rstrValidLinkKey)

        If Not oLinkSet Is Nothing Then
            Dim strToString As String
            Dim oObject As CimeraObject
            Dim oLink As CILink
            For iLink As Integer = 1 To oLinkSet.CILinks.Count
                oLink = oLinkSet.CILinks.Item(iLink).CILink
                oObject = CimeraGlobal.gzSession.Cache.GetCimeraObject(oLink.TargetObjectID)
                strToString = CimeraGlobal.gzSession.Cache.ResolveObjectReferences(oObject.ToString)
                rzLinkedItemsIDs.Add(oObject.ObjectID)
                rzLinkedItemsToString.Add(strToString)

            Next
        End If
        rzLinkedItemsToString.Sort()
    End Sub

#End Region

#Region "Private Functions"

    Private Shared Function SetUpGridDefinition() As GridDefinition

        Dim oGridDefinition As New GridDefinition

        oGridDefinition.Title = "All Outstanding Problems"
        oGridDefinition.FormTitle = "Outstanding Problem Report"

        oGridDefinition.RowSizingAutoMaxLines = 2

        oGridDefinition.GridColumns.AddColumn("FLD:A$CINAME", "Reference")
        oGridDefinition.GridColumns.AddColumn("FLD:A@TITLE", "Title")
        oGridDefinition.GridColumns.AddColumn("VLK:@AFFBYPR:R", "Affected Items")
        oGridDefinition.GridColumns.AddColumn("VLK:@PRODUCT_RESOLVES_PROBLEM:R", "Problem planned for resolution in")
        oGridDefinition.GridColumns.AddColumn("FLD:O$CISTATUS", "Status")
        oGridDefinition.GridColumns.AddColumn("FLD:O$CIASSIGNEE", "Assignee")
        oGridDefinition.GridColumns.AddColumn("FLD:A@PROBLEMPRIORITY", "Priority")
        oGridDefinition.GridColumns.AddColumn("FLD:O@PR_RAISEDBY", "Problem Raised By")
        oGridDefinition.GridColumns.AddColumn("FLD:T@PR_FULLDESC", "Full Description")
        oGridDefinition.GridColumns.AddColumn("FLD:A$CICREATED", "Created")
        oGridDefinition.GridColumns.AddColumn("FLD:A$CIUPDATED", "Last Updated")

        Return oGridDefinition

    End Function

#End Region

End Class
