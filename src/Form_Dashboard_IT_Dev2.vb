' Builds a four-chart dashboard of outstanding problem and ER records from two queries. Display
' creates the form and shows it only when Dashboard_Initialize returns 0. Dashboard_Initialize
' builds both queries first. The first two charts then read the problem-only query and the last
' two read the combined ER and PR query, each chart setting its title and type before loading.
' Both queries exclude the same two statuses, so the charts differ only in the type filter and the
' fields they are given.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls

Public Class Form_Dashboard_IT_Dev2
    Inherits CimeraForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Shared Sub Display()

        Dim frm As New Form_Dashboard_IT_Dev2
        Dim iRtn As Integer

        iRtn = frm.Dashboard_Initialize
        If iRtn = 0 Then
            frm.Show()
        End If

    End Sub

    Private Function Dashboard_Initialize() As Integer

        Me.BackColor = Color.White

        Try
            Dim callQuery_PRs As CIQuery
            Dim callQuery_ERsPRs As CIQuery

            ' Both queries are built before any chart is touched, so a failure in either one
            ' leaves every chart unloaded and returns 4.
            callQuery_PRs = CreateQuery_PRs()
            callQuery_ERsPRs = CreateQuery_OSERsPRs()

            ' Changes by Problem Status
            Chart_PR_Status.ChartConfig.TitleTop = "Outstanding Problems by Status"
            Chart_PR_Status.ChartConfig.ChartType = ChartConfigure.eChartType.Area_Percent
            Chart_PR_Status.LoadData_Query(callQuery_PRs, "Status", "")

            ' Changes by Problem Release Reporting Period
            Chart_PR2.ChartConfig.TitleTop = "Outstanding Problems by the Release they are destined for"
            Chart_PR2.ChartConfig.ChartType = ChartConfigure.eChartType.Bar_Stacked
            ' This is the only chart here with a non-empty third argument, pairing Status with the
            ' release field; the other three pass an empty string.
            Chart_PR2.LoadData_Query(callQuery_PRs, "Status", "Problem planned for resolution in")

            ' Changes/Problems by Problem Status
            Chart_ERsPRs_Status.ChartConfig.TitleTop = "Outstanding ERs & PRs by Status"
            Chart_ERsPRs_Status.ChartConfig.ChartType = ChartConfigure.eChartType.Pie_Percent
            ' The two pie charts set different legend spans, 50 and 60, before loading their data.
            Chart_ERsPRs_Status.ChartConfig.Legend_SpanPercentage = 50
            Chart_ERsPRs_Status.LoadData_Query(callQuery_ERsPRs, "Status", "")

            ' Changes/Problems by Problem Owner
            Chart_ERsPRs_Owner.ChartConfig.TitleTop = "Outstanding ERs & PRs by Owner"
            Chart_ERsPRs_Owner.ChartConfig.ChartType = ChartConfigure.eChartType.Pie_Percent
            Chart_ERsPRs_Owner.ChartConfig.Legend_SpanPercentage = 60
            Chart_ERsPRs_Owner.LoadData_Query(callQuery_ERsPRs, "Owner", "")

        Catch ex As Exception
            ' The error text is the same as the hardware dashboard's, including the Dashboard_Load
            ' label, and code 4 keeps the form hidden.
            Form_ErrorDisplay.Display(CimeraPlugInError.CIP001("Unexpected Error in Cimera Plugin - Cimera_Dashboard_IT_Dev_Plugin : Dashboard_Load", ex.ToString, 8, 0))
            Return 4
        End Try

        Return 0

    End Function

    Private Function CreateQuery_PRs() As CIQuery

        Dim qbTYP_PR, qbSTA_OS As QueryCondition

        ' qEqual on a single type means only records of exactly that type match, unlike the
        ' qInList over two types in CreateQuery_OSERsPRs.
        qbTYP_PR = New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.qEqual, "TYP:@PR")
        qbSTA_OS = New QueryCondition("FLD:O$CISTATUS", QueryCondition.QueryOperator.qNotInList, New Strings("STA:@5,STA:@9")) ' Methodically want to find all subs.... ***

        ' Return the query results. 
        Return New CIQuery(CIObject.CIObjectType.Live, ge_CIDetail.Load_CI_Details_Full Or ge_CIDetail.Load_CI_Details_FK_Only, ge_CIDetail.Nothing, ge_CIDetail.Nothing, New QueryAND(qbTYP_PR, qbSTA_OS)) ' Query for Outstanding changes 

    End Function

    Private Function CreateQuery_OSERsPRs() As CIQuery

        Dim qbTYP_ERPR, qbSTA_OS As QueryCondition

        ' Each list is passed to New Strings as one comma-joined text, and the status list matches
        ' CreateQuery_PRs, so both queries agree on what counts as outstanding.
        qbTYP_ERPR = New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.qInList, New Strings("TYP:@ER,TYP:@PR"))
        qbSTA_OS = New QueryCondition("FLD:O$CISTATUS", QueryCondition.QueryOperator.qNotInList, New Strings("STA:@5,STA:@9")) ' Methodically want to find all subs.... ***

        ' Like the problem query, this reads live objects only, with its own detail flags for each
        ' part.
        Return New CIQuery(CIObject.CIObjectType.Live, ge_CIDetail.Load_CI_Details_Full, ge_CIDetail.Load_CI_Details_Full, ge_CIDetail.Load_CI_Details_FK_Only, New QueryAND(qbTYP_ERPR, qbSTA_OS))

    End Function

End Class
