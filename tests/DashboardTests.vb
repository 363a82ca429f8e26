''' <summary>
''' Runs each dashboard plug-in against the test host's data and checks the rows behind its charts.
''' Each test builds its own TestHost, and Dispose releases it. Counts finds the one open window of
''' the given form type and reads the named chart's DataTable_Base as space-joined rows, so one
''' string holds a label and its counts. A test can change an item's field before Execute, or point
''' gzSession at an edited copy of the data file, to steer what gets counted.
''' </summary>
Public Class DashboardTests
    Implements IDisposable
    Private ReadOnly mHost As New TestHost

    Public Sub Dispose() Implements IDisposable.Dispose
        mHost.Dispose()
    End Sub

    ''' <summary>The counts a chart of the one open dashboard holds, a row a line.</summary>
    Private Function Counts(Of T As Form)(ByVal chart As String) As List(Of String)
        ' Single throws unless exactly one window of type T is open, so each test must open one
        ' dashboard only.
        Dim table As DataTable = DirectCast(mHost.Windows(Of T)().Single().Controls(chart), ChartControl).DataTable_Base
        Return table.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(" ", r.ItemArray)).ToList()
    End Function

    <Fact>
    Public Sub HardwareDashboard_CountsHardwareNotDisposed_ADeviceOnceForEachLocation()
        Assert.Equal(0, New CimeraDashboard_IT_Dev_PlugIn1().Execute())

        ' Each location row counts a device linked to it, so a device with two locations counts in
        ' both rows.
        Assert.Equal({"Leeds Data Centre 2", "London Office 5"}, Counts(Of Form_Dashboard_IT_Dev)("Chart_HardwareLocation"))
        Assert.Equal({"In Store 1", "In Use 5"}, Counts(Of Form_Dashboard_IT_Dev)("Chart_HardwareStatus"))
    End Sub

    <Fact>
    Public Sub ProblemDashboard_CountsOutstandingProblemsByStatusAndPlannedRelease()
        Assert.Equal(0, New CimeraDashboard_IT_Dev_PlugIn2().Execute())

        Assert.Equal({"Assigned 0 1 1", "Diagnosed 0 0 1", "Open 1 0 0"}, Counts(Of Form_Dashboard_IT_Dev2)("Chart_PR2"))
        Assert.Equal({"Alice Admin 2", "Bob Builder 2", "Carol Chen 1"}, Counts(Of Form_Dashboard_IT_Dev2)("Chart_ERsPRs_Owner"))
    End Sub

    <Fact>
    Public Sub ProjectDashboard_CountsProjectsNotClosedByRagInRedAmberGreenOrder()
        mHost.Item("CI:265").Fields("FLD:O$CISTATUS").Value = "STA:@ZZZ"

        Assert.Equal(0, New CimeraDashboard_IT_Dev_PlugIn3().Execute())

        ' Red, Amber, Green is not alphabetical order, so the plug-in must set this order itself.
        Assert.Equal({"Red 1", "Amber 1", "Green 2"}, Counts(Of Form_Dashboard_IT_Dev3)("ChartProjects_RAG"))
    End Sub

    <Fact>
    Public Sub ProjectDashboard_AFixedRagValueThatNoProjectHasCountsZero()
        ' With this status blanked the expected Amber row still appears with 0 rather than being
        ' dropped.
        mHost.Item("CI:266").Fields("FLD:A@PROJECTSTATUS").Value = ""

        Call New CimeraDashboard_IT_Dev_PlugIn3().Execute()

        Assert.Equal({"Red 2", "Amber 0", "Green 2"}, Counts(Of Form_Dashboard_IT_Dev3)("ChartProjects_RAG"))
    End Sub

    <Fact>
    Public Sub ProblemsRaised_CountsByQuarterAndByStatusAndHalfYear_UpperChartHalfTheHeight()
        Assert.Equal(0, New CimeraDashboard_IT_Dev_PlugIn4().Execute())

        Assert.Equal({"2025 Q4 1", "2026 Q1 1", "2026 Q2 2", "2026 Q3 1"}, Counts(Of Form_Dashboard_IT_Dev4)("ChartPR_Created_Line"))
        ' These rows are half-years with five status counts each, and the quarters above fold into
        ' them: 2026 Q1 with 1 and Q2 with 2 give the 3 spread over 2026 H1.
        Assert.Equal({"2025 H2 0 0 0 0 1", "2026 H1 1 1 1 0 0", "2026 H2 0 0 0 1 0"}, Counts(Of Form_Dashboard_IT_Dev4)("ChartPR_CreatedStatus_Line"))
        Dim dashboard As Form = mHost.Windows(Of Form_Dashboard_IT_Dev4)().Single()
        ' The 350 expected at 700 shows that the upper chart's height follows the form's height
        ' rather than staying fixed.
        dashboard.Height = 700
        Assert.Equal(350, dashboard.Controls("ChartPR_Created_Line").Height)
    End Sub

    <Fact>
    Public Sub Dashboard_ALabelTheDataLacksShowsTheErrorAndNoDashboard()
        ' Every line holding "<label " is dropped from a copy of the data file, and the session is
        ' rebuilt from that copy.
        Dim data As String = Path.Combine(mHost.Output, "no-labels.xml")
        Directory.CreateDirectory(mHost.Output)
        File.WriteAllLines(data, File.ReadAllLines(Settings.DataFile()).Where(Function(l) Not l.Contains("<label ")))
        gzSession = New CimeraSession(data)

        ' Execute still returns 0. The failure shows only as an error window naming the missing
        ' label, with no dashboard window.
        Assert.Equal(0, New CimeraDashboard_IT_Dev_PlugIn1().Execute())

        Assert.Empty(mHost.Windows(Of Form_Dashboard_IT_Dev)())
        Assert.Contains("Hardware Type", mHost.Windows(Of Form_ErrorDisplay)().Single().Controls("Message").Text)
    End Sub
End Class
