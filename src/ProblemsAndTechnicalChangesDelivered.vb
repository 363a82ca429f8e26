' Lists the problem fixes and technical changes delivered by one or more selected builds. Execute
' first checks whether any selected build version already carries either delivery link. If none
' does, it reloads the underlying CI objects by their CIObjID and reads the links from those
' instead. The chosen items and the targets of both forward links are gathered into one key list
' without duplicates and shown in a CI list form. IsSupporting limits the action to a non-empty
' selection made up only of build versions.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls
Imports PropelSystems.Cimera.Common.CIObject
Imports PropelSystems.Cimera.Common.CIFields
Imports PropelSystems.Cimera.Common.CILinks
Imports PropelSystems.Cimera.Controls.GridClasses

Public Class ProblemsAndTechnicalChangesDelivered
    Inherits CimeraPlugInObjectAction

    Public Overloads Overrides Function Execute(ByVal rzBuilds As CimeraObjects) As Integer

        ' Stays True only while no build checked so far has either link. The first build with a
        ' link clears it and stops the scan, which leaves zDeliverables partial; that does no
        ' harm, because that path lists rzBuilds directly.
        Dim bOnlyIssuesRaisedInCurrentBuild As Boolean = True
        Dim zDeliverables As New KeyList
        For Each oBuild As CIVersion In rzBuilds
            zDeliverables.AddIfNotPresent(oBuild.CIObjID)
            If oBuild.LinkSets.GetLinkTargets("VLK:@PRODUCT_RESOLVES_PROBLEM:F").Count > 0 Then
                bOnlyIssuesRaisedInCurrentBuild = False
                Exit For
            End If
            If oBuild.LinkSets.GetLinkTargets("VLK:@PRODUCTER:F").Count > 0 Then
                bOnlyIssuesRaisedInCurrentBuild = False
                Exit For
            End If
        Next

        Dim oItems As New LiveObjects
        Dim oError As ErrorInfo
        If bOnlyIssuesRaisedInCurrentBuild = False Then
            For Each oBuild As CIVersion In rzBuilds
                oItems.Add(oBuild)
            Next
        Else
            CimeraGlobal.gzSession.GetItems(zDeliverables, ge_CIDetail.None, ge_CIDetail.PotentialActions, ge_CIDetail.None, Nothing, oItems, Nothing, oError)
            ' Codes 1 to 4 show the error and go on with whatever was loaded; a code above 4 is
            ' returned as the result.
            If oError.RC > 0 Then
                Form_ErrorDisplay.Display(oError)
                If oError.RC > 4 Then
                    Return oError.RC
                End If
            End If
        End If

        Dim zCIsToDisplay As New KeyList
        For Each oDeliverable As CIVersion In oItems
            zCIsToDisplay.AddIfNotPresent(oDeliverable.CIObjID)
            zCIsToDisplay.AddIfNotPresent(oDeliverable.LinkSets.GetLinkTargets("VLK:@PRODUCT_RESOLVES_PROBLEM:F"))
            zCIsToDisplay.AddIfNotPresent(oDeliverable.LinkSets.GetLinkTargets("VLK:@PRODUCTER:F"))
        Next

        Form_CIList.Display(zCIsToDisplay, "Problem fixes & Technical Changes delivered by Builds")
    End Function

    Public Overrides Function GetDescription() As String
        Return "List the Problem fixes & Technical Changes delivered by a Build"
    End Function

    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges, ByVal rzCimeraObjects As CimeraObjects) As Boolean
        If rzCimeraObjects.Count = 0 Then Return False
        For iIndex As Integer = 1 To rzCimeraObjects.Count
            Dim oCimeraObject As CimeraObject = rzCimeraObjects.Item(iIndex)

            If TypeOf oCimeraObject Is CIVersion Then
                If CType(oCimeraObject, CIVersion).CIType <> "TYP:@BUILD" Then Return False
            Else
                Return False
            End If
        Next
        Return True
    End Function

End Class
