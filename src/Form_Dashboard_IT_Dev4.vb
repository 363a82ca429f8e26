' Builds a white dashboard form with two line charts that plot active PR records by their Created
' date. Display creates the form and shows it only if Dashboard_Initialize returns 0. One query is
' built and loaded into both charts. The first chart groups by Created in TriMonthly periods, and
' the second groups by Created and then Status in HalfYearly periods. Any exception shows the
' error dialog and returns a failure code, and a resize handler keeps the first chart at half the
' form height.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls
Imports PropelSystems.Cimera.UI
Imports PropelSystems.Cimera.Controls.ChartConfigure

Public Class Form_Dashboard_IT_Dev4

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
  End Sub

  Public Shared Sub Display()

    Dim iRtn As Integer
    Dim Dashboard As New Form_Dashboard_IT_Dev4
    iRtn = Dashboard.Dashboard_Initialize
    If iRtn = 0 Then
      Dashboard.Show()
    Else
      'Error has already been displayed
    End If

  End Sub

  Private Function Dashboard_Initialize() As Integer

    Dim MyQuery As CIQuery

    Me.BackColor = Color.White

    Try

      MyQuery = CreateQuery_PRs()

      ChartPR_Created_Line.ChartConfig.TitleTop = "All Problems Raised by Date Raised"
      ChartPR_Created_Line.ChartConfig.ChartType = eChartType.Lines
      ChartPR_Created_Line.GroupBy_Field1 = "Created"
      ' Grouping and the date period are set before LoadData_Query so the data is bucketed with
      ' them when loaded.
      ChartPR_Created_Line.DateGroupingPeriod = CimeraCommonFunctions.eDateGroupingPeriod.TriMonthly

      ChartPR_Created_Line.LoadData_Query(MyQuery)

      ChartPR_CreatedStatus_Line.ChartConfig.TitleTop = "All Problems Raised by Status and Date Raised"
      ChartPR_CreatedStatus_Line.ChartConfig.ChartType = eChartType.Lines
      ChartPR_CreatedStatus_Line.GroupBy_Field1 = "Created"
      ChartPR_CreatedStatus_Line.GroupBy_Field2 = "Status"
      ' Uses a coarser period than the chart above, which keeps fewer points for each Status line.
      ChartPR_CreatedStatus_Line.DateGroupingPeriod = CimeraCommonFunctions.eDateGroupingPeriod.HalfYearly

      ChartPR_CreatedStatus_Line.LoadData_Query(MyQuery)

    Catch ex As Exception
      Form_ErrorDisplay.Display(CimeraPlugInError.CIP001("Unexpected Error in Cimera Plugin - Cimera_Dashboard_IT_Dev_Plugin : Dashboard_Load", ex.ToString, 8, 0))
      Return FunctionReturn.ePlugin_Fail

    End Try

    Return FunctionReturn.eOK

  End Function

  Private Function CreateQuery_PRs() As CIQuery

    '  Get active PRs (not QQQ or ZZZ state)
    Dim PRcondition As New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.EQUALS, "TYP:@PR")
    Dim StatusCondition1 As New QueryCondition("FLD:O$CISTATUS", QueryCondition.QueryOperator.NOTINCLUSIVE, New Strings("STA:@QQQ,STA:@ZZZ"))

    ' Unlike the other dashboard's queries, this one passes CIObjectWithGeneralInfo and Blank
    ' where those pass CIObjectWithGeneralInfo_Many and RelatedObject.
    Return New CIQuery(CIObject.CIObjectType.CustomerOrInternal, ge_CIDetail.CIObjectWithGeneralInfo, ge_CIDetail.Blank, ge_CIDetail.Blank, New QueryAND(PRcondition, StatusCondition1))

  End Function

  Private Sub Form_Dashboard_IT_Dev4_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

    ' The / operator yields a Double, and converting it to the Integer Height rounds half to even,
    ' so a form 601 high gives 300.5, which becomes 300.
    ChartPR_Created_Line.Height = Me.Height / 2

  End Sub

End Class
