' Builds, without running it, a query for non-versionable CIs of type TYP:@PR whose status is
' neither STA:@5 nor STA:@9, so that the caller can run it against the session.
Imports PropelSystems.Cimera.Common

Public Class QueryFunctions

    Public Shared Function CreateQuery_ProblemsOS() As CIQuery

        'Problem CIs, filtered on statuses 5 and 9

        Dim lzProblems_CI_QueryCondition As QueryCondition
        Dim lzStatuses_QueryCondition As QueryCondition
        Dim lzCIQuery As CIQuery


        lzProblems_CI_QueryCondition = New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.Equals, "TYP:@PR")
        ' IsNotInList excludes the listed statuses, so a CI in either one is left out of the
        ' results.
        lzStatuses_QueryCondition = New QueryCondition("FLD:O$CISTATUS", QueryCondition.QueryOperator.IsNotInList, New Strings("STA:@5,STA:@9"))

        lzCIQuery = New CIQuery(CIObject.CIObjectType.NonVersionableCI, _
                                ge_CIDetail.AllFields, _
                                ge_CIDetail.None, _
                                ge_CIDetail.None, _
                                New QueryAND(lzProblems_CI_QueryCondition, lzStatuses_QueryCondition))

        Return lzCIQuery

    End Function

End Class
