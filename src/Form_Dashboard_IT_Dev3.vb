' Builds a white dashboard form with four charts fed by three queries: active projects, active
' project risks and active business changes. The shared Display method creates the form, runs
' Dashboard_Initialize, and shows the form only if that returns 0. Dashboard_Initialize builds all
' three queries first. It then sets each chart's title and look before calling LoadData_Query, so
' the settings are in place when the data is loaded. Both project charts reuse the same query
' object, and any exception stops setup, shows the error dialog and returns a failure code.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls
Imports PropelSystems.Cimera.UI
Imports PropelSystems.Cimera.Controls.ChartConfigure

Public Class Form_Dashboard_IT_Dev3

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
  End Sub

  Public Shared Sub Display()

    ' Dashboard_Initialize shows its own error dialog, so a non-zero result only has to keep the
    ' new form hidden.
    Dim iRtn As Integer
    Dim Dashboard As New Form_Dashboard_IT_Dev3
    iRtn = Dashboard.Dashboard_Initialize
    If iRtn = 0 Then
      Dashboard.Show()
    Else
      'Error has already been displayed
    End If

  End Sub

  Private Function Dashboard_Initialize() As Integer

    Dim MyQuery_Projects As CIQuery
    Dim MyQuery_Risks As CIQuery
    Dim MyQuery_SR As CIQuery

    Me.BackColor = Color.White

    Try

      MyQuery_Projects = CreateQuery_Projects()
      MyQuery_Risks = CreateQuery_Risks()
      MyQuery_SR = CreateQuery_SR()

      ChartProjects_RAG.ChartConfig.TitleTop = "Projects by RAG Status"
      ChartProjects_RAG.ChartConfig.ColorModel_ModelStyle = eColorModel_ModelStyle.Custom
      ' The three colors are listed in the same order as the RAG values fixed below, so Red, Amber
      ' and Green pair with red, orange and green by position.
      ChartProjects_RAG.ChartConfig.ColorModel_CustomPalette = (New Color() {Color.FromArgb(255, 0, 0), Color.Orange, Color.Green})
      ChartProjects_RAG.ChartConfig.Axis_BarOrColumn_DataValue_AfterItem = True
      ChartProjects_RAG.ChartConfig.TitleTop_Height = 20
      ChartProjects_RAG.Options_Visible = False
      ' Fixes the group values and their order to Red, Amber, Green, so keep this list and the
      ' palette above in step when changing either.
      ChartProjects_RAG.GroupBy_Field1Values_Set("RAG Status", (New String() {"Red", "Amber", "Green"}), True)
      ' Groups by RAG Status only; the empty last argument passes no second field, unlike the next
      ' chart, which splits each RAG group by Status.
      ChartProjects_RAG.LoadData_Query(MyQuery_Projects, "RAG Status", "")

      ChartProjects_RAG_Status.ChartConfig.TitleTop = "Projects by RAG Status by Status"
      ChartProjects_RAG_Status.ChartConfig.ColorModel_ModelStyle = eColorModel_ModelStyle.Custom
      ChartProjects_RAG_Status.ChartConfig.ColorModel_CustomPalette = (New Color() {Color.FromArgb(255, 0, 0), Color.Orange, Color.Green})
      ChartProjects_RAG_Status.ChartConfig.Axis_BarOrColumn_DataValue_AfterItem = True
      ChartProjects_RAG_Status.ChartConfig.TitleTop_Height = 20
      ChartProjects_RAG_Status.GroupBy_Field1Values_Set("RAG Status", (New String() {"Red", "Amber", "Green"}), True)
      ' Reuses the project query already built for the chart above rather than creating a second
      ' one.
      ChartProjects_RAG_Status.LoadData_Query(MyQuery_Projects, "RAG Status", "Status")

      ChartRisks_Project.ChartConfig.TitleTop = "Projects Risks by Project"
      ChartRisks_Project.ChartConfig.ChartType = eChartType.Bars
      ChartRisks_Project.ChartConfig.Legend_SpanPercentage = 50
      ' Sets the grouping field as a property and then loads with the query alone, whereas the
      ' other charts pass their fields to LoadData_Query.
      ChartRisks_Project.GroupBy_Field1 = "Risk with Project"
      ChartRisks_Project.LoadData_Query(MyQuery_Risks)

      ChartSR_Owner.ChartConfig.TitleTop = "Business Changes by Owner"
      ChartSR_Owner.ChartConfig.ChartType = eChartType.Bars
      ChartSR_Owner.LoadData_Query(MyQuery_SR, "Owner", "")

    Catch ex As Exception
      ' Any failure above lands here, even after some charts have loaded, and the form is then
      ' never shown.
      Form_ErrorDisplay.Display(CimeraPlugInError.CIP001("Unexpected Error in Cimera Plugin - Cimera_Dashboard_IT_Dev_Plugin : Dashboard_Load", ex.ToString, 8, 0))
      Return FunctionReturn.ePlugin_Fail

    End Try

    Return FunctionReturn.eOK

  End Function

  Private Function CreateQuery_Projects() As CIQuery

    '  Get active Projects (not QQQ or ZZZ state)
    Dim ProjectCondition As New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.EQUALS, "TYP:@PROJECT")
    ' NOTINCLUSIVE with a two-item list drops objects in either status; QueryAND below requires
    ' both the type match and this exclusion.
    Dim StatusCondition1 As New QueryCondition("FLD:O$CISTATUS", QueryCondition.QueryOperator.NOTINCLUSIVE, New Strings("STA:@QQQ,STA:@ZZZ"))

    Return New CIQuery(CIObject.CIObjectType.CustomerOrInternal, ge_CIDetail.CIObjectWithGeneralInfo_Many, ge_CIDetail.Blank, ge_CIDetail.RelatedObject, New QueryAND(ProjectCondition, StatusCondition1))

  End Function

  Private Function CreateQuery_Risks() As CIQuery

    '  Get active Project Risks (not QQQ or ZZZ state)
    Dim ProjectCondition As New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.EQUALS, "TYP:@PROJECTRISK")
    Dim StatusCondition1 As New QueryCondition("FLD:O$CISTATUS", QueryCondition.QueryOperator.NOTINCLUSIVE, New Strings("STA:@QQQ,STA:@ZZZ"))

    Return New CIQuery(CIObject.CIObjectType.CustomerOrInternal, ge_CIDetail.CIObjectWithGeneralInfo_Many, ge_CIDetail.Blank, ge_CIDetail.RelatedObject, New QueryAND(ProjectCondition, StatusCondition1))

  End Function

  Private Function CreateQuery_SR() As CIQuery

    '  Get active Business Changes (not QQQ or ZZZ state)
    Dim SRCondition As New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.EQUALS, "TYP:@SR_PRODUCT")
    Dim StatusCondition1 As New QueryCondition("FLD:O$CISTATUS", QueryCondition.QueryOperator.NOTINCLUSIVE, New Strings("STA:@QQQ,STA:@ZZZ"))

    Return New CIQuery(CIObject.CIObjectType.CustomerOrInternal, ge_CIDetail.CIObjectWithGeneralInfo_Many, ge_CIDetail.Blank, ge_CIDetail.RelatedObject, New QueryAND(SRCondition, StatusCondition1))

  End Function

End Class
