' Reports status for projects still in progress. Execute queries projects of the project type
' whose status is in a two-key list and passes the resulting LiveObjects to
' SpecificProjectStatus.ProjectStatus, returning its code. The report needs no selection and is
' offered to every user.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls
Imports PropelSystems.Cimera.Common.CIObject
Imports PropelSystems.Cimera.Common.CIFields
Imports PropelSystems.Cimera.Common.CILinks
Imports PropelSystems.Cimera.Controls.GridClasses

Public Class ProjectStatus
    Inherits CylaTotandard

    Public Overrides Function Execute() As Integer

        'First, retrieve the list of Projects with a status of *Define or *Develop

        Dim oCIQuery As CIQuery
        oCIQuery = New CIQuery(CIObjectType.Projects, ge_CIDetail.Standard, , , _
                               New QueryAND(New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.Equals, "TYP:@PROJECT"), _
                               New QueryCondition("FLD:O$CISTATUS", QueryCondition.QueryOperator.BelongsToList, New Strings("STA:@6,STA:@35"))))

        Dim oError As ErrorInfo
        oError = New ErrorInfo

        Dim oProjects As LiveObjects
        Dim iReturnCode As Integer = CimeraGlobal.gzSession.Query(oCIQuery, oProjects, oError)

        ' Codes 1 to 4 only display the error and the report continues; anything above 4 returns
        ' 12 rather than the query's own code.
        If iReturnCode > 0 Then
            Form_ErrorDisplay.Display(oError)
            If iReturnCode > 4 Then Return 12
        End If

        Return SpecificProjectStatus.ProjectStatus(oProjects)

    End Function

    Public Overrides Function GetDescription() As String

        Return "Project Status"

    End Function

    ''' <summary>
    ''' Reuses the description as the tooltip, so changing one changes both.
    ''' </summary>
    Public Overrides Function ToolTipText() As String

        Return GetDescription()

    End Function

    Public Overrides ReadOnly Property Category() As String
        Get
            Return "Project Management"
        End Get
    End Property

    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges) As Boolean

        Return True

    End Function

End Class
