' Builds a dashboard form of four charts that all read one hardware query. Display constructs the
' form, runs Dashboard_Initialize and shows the form only when that returns 0.
' Dashboard_Initialize builds the query once through CreateQuery_Hardware and passes the same
' CIQuery to every chart, each with a different field label.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls

Public Class Form_Dashboard_IT_Dev
    Inherits CimeraForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Shared Sub Display()

        Dim frm As New Form_Dashboard_IT_Dev
        Dim iRtn As Integer

        ' A nonzero result means setup failed and the error was already reported, so the form is
        ' never shown.
        iRtn = frm.Dashboard_Initialize
        If iRtn = 0 Then
            frm.Show()
        End If

    End Sub

    Private Function Dashboard_Initialize() As Integer

        Me.BackColor = Color.White

        Try
            Dim callQuery_Hardware As CIQuery

            ' The query is built once and shared, so changing its conditions changes all four
            ' charts together.
            callQuery_Hardware = CreateQuery_Hardware()

            ' 1st Query :- By Hardware Type
            Chart_HardwareType.ChartConfig.TitleTop = "Hardware by its Type"
            Chart_HardwareType.ChartConfig.ChartType = ChartConfigure.eChartType.Bar
            Chart_HardwareType.LoadData_Query(callQuery_Hardware, "Hardware Type", "")

            ' 2nd Query :- By Hardware Location
            Chart_HardwareLocation.ChartConfig.TitleTop = "Hardware by its Location"
            Chart_HardwareLocation.ChartConfig.ChartType = ChartConfigure.eChartType.Pie_Percent
            Chart_HardwareLocation.LoadData_Query(callQuery_Hardware, "Where this Hardware is located", "")

            ' 3rd Query :- By Hardware Status
            Chart_HardwareStatus.ChartConfig.TitleTop = "Hardware by its Status"
            Chart_HardwareStatus.ChartConfig.ChartType = ChartConfigure.eChartType.Pie_Percent
            Chart_HardwareStatus.LoadData_Query(callQuery_Hardware, "Status", "")

            ' 4th Query :- By Hardware Owner
            Chart_HardwareOwner.ChartConfig.TitleTop = "Hardware by its Owner"
            Chart_HardwareOwner.ChartConfig.ChartType = ChartConfigure.eChartType.Bar
            Chart_HardwareOwner.LoadData_Query(callQuery_Hardware, "Owner", "")

        Catch ex As Exception
            ' Any exception, including one from building the query, skips the remaining charts and
            ' returns 4 instead of 0.
            Form_ErrorDisplay.Display(CimeraPlugInError.CIP001("Unexpected Error in Cimera Plugin - Cimera_Dashboard_IT_Dev_Plugin : Dashboard_Load", ex.ToString, 8, 0))
            Return 4
        End Try

        Return 0

    End Function

    Private Function CreateQuery_Hardware() As CIQuery

        Dim qbTYP_HW, qbSTA_ACT As QueryCondition
        Dim szTYPs As Strings

        ' The type list comes from the session cache for the hardware root type, so the qInList
        ' condition below matches any type in that returned list rather than one fixed type.
        szTYPs = gzSession.Cache.CITypes.GetDescendents("TYP:@HARDWARE")

        qbTYP_HW = New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.qInList, szTYPs)
        qbSTA_ACT = New QueryCondition("FLD:O$CISTATUS", QueryCondition.QueryOperator.qNotInList, New Strings("STA:@28")) ' Methodically want to find all subs.... ***

        ' QueryAND requires both conditions, and only live objects are queried.
        Return New CIQuery(CIObject.CIObjectType.Live, ge_CIDetail.Load_CI_Details_Full Or ge_CIDetail.Load_CI_Details_FK_Only, ge_CIDetail.Nothing, ge_CIDetail.Nothing, New QueryAND(qbTYP_HW, qbSTA_ACT))

    End Function

End Class
