''' <summary>
''' Runs the grid and list plug-ins and checks the tables and lists they open on the host. Rows
''' joins each grid row's cells with "|", so an empty cell shows as two bars side by side. Listed
''' reads the one Form_CIList window and checks its title before returning its items. Expected rows
''' are written in the plug-ins' own order, so a change in how items are walked changes what these
''' tests assert.
''' </summary>
Public Class GridTests
    Implements IDisposable
    Private ReadOnly mHost As New TestHost

    Public Sub Dispose() Implements IDisposable.Dispose
        mHost.Dispose()
    End Sub

    ''' <summary>The rows of the one open grid window, cells joined by "|".</summary>
    Private Function Rows() As List(Of String)
        Return mHost.Grid().Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray)).ToList()
    End Function

    Private Function Listed() As List(Of String)
        Dim window As Form_CIList = mHost.Windows(Of Form_CIList)().Single()
        ' Every call checks this title, so a list window with any other title fails before its
        ' items are read.
        Assert.Equal("Problem fixes & Technical Changes delivered by Builds", window.Text)
        Return DirectCast(window.Controls("List"), ListBox).Items.Cast(Of String)().ToList()
    End Function

    <Fact>
    Public Sub AllEnvironmentCompositionGrid_ARowPerEnvironmentComputerAndSoftware()
        Assert.Equal(0, New AllEnvironmentCompositionGrid().Execute())

        ' A computer with no software still gets a row with an empty last cell. An environment
        ' with no computers gets one row with both of those cells empty.
        Assert.Equal({"Production|PC-LON-01|Payroll 1.0", "Production|PC-LON-01|Office Suite 2024", "Production|PC-LON-01|Office Suite 2025",
                      "Production|SRV-LDS-01|Payroll 1.1", "Production|SRV-LDS-01|Payroll 1.0",
                      "Test|PC-LON-01|Payroll 1.0", "Test|PC-LON-01|Office Suite 2024", "Test|PC-LON-01|Office Suite 2025", "Test|LAP-01|",
                      "Disaster Recovery||"}, Rows())
    End Sub

    <Fact>
    Public Sub SpecificEnvironmentCompositionGrid_RowsOfTheSelectedEnvironmentsOnly()
        Assert.Equal(0, New SpecificEnvironmentCompositionGrid().Execute(mHost.Selection("CI:133", "CI:132")))

        ' Rows follow the selection order, CI:133 before CI:132.
        Assert.Equal({"Disaster Recovery||", "Test|PC-LON-01|Payroll 1.0", "Test|PC-LON-01|Office Suite 2024", "Test|PC-LON-01|Office Suite 2025", "Test|LAP-01|"}, Rows())
    End Sub

    <Fact>
    Public Sub InfrastructureReport_ARowPerDeviceEnvironmentAndSoftware_LocationsInOneCell()
        Assert.Equal(0, New InfrastructureReport_Standard().Execute())

        Dim found As List(Of String) = Rows()
        ' PC-LON-01 sits in two environments with three software items each, giving six rows.
        Assert.Equal(Enumerable.Repeat("PC-LON-01", 6), found.Where(Function(r) r.StartsWith("PC-LON-01|")).Select(Function(r) r.Split("|"c)(0)))
        Assert.Contains("PC-LON-02||Office Suite 2024|London Office", found)
        ' A device with several locations lists them in one cell, comma-joined.
        Assert.Contains("SRV-LDS-01|Production|Payroll 1.0|Leeds Data Centre,London Office", found)
        ' A device with no environment, software or location still gets one row of empty cells,
        ' while PRN-LON-01 gets no row at all.
        Assert.Contains("PC-OLD-09|||", found)
        Assert.DoesNotContain(found, Function(r) r.StartsWith("PRN-LON-01"))
        ' The exact total catches extra or duplicated rows that the checks above would miss.
        Assert.Equal(12, found.Count)
        Assert.Equal("Infrastructure Report", mHost.Windows(Of Form_Grid)().Single().Controls("Title").Text)
    End Sub

    <Fact>
    Public Sub InfrastructureReportObjectAction_LimitsToTheSelectedEnvironments_NamesThemInTheTitle()
        Dim plugIn As New InfrastructureReport_ObjectAction
        Assert.True(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Selection("CI:132", "CI:131")))

        ' IsSupporting accepts two environments, but Execute gets only CI:132, so only Test rows
        ' appear and the title names Test alone.
        Assert.Equal(0, plugIn.Execute(mHost.Selection("CI:132")))

        Assert.Equal({"PC-LON-01|Test|Payroll 1.0|London Office", "PC-LON-01|Test|Office Suite 2024|London Office",
                      "PC-LON-01|Test|Office Suite 2025|London Office", "LAP-01|Test||London Office"}, Rows())
        Assert.Equal("Infrastructure Report for Environments: Test", mHost.Windows(Of Form_Grid)().Single().Controls("Title").Text)
    End Sub

    <Fact>
    Public Sub ProblemsOutstanding_ARowPerProblemNotClosedOrRejected_InTheDefinitionsColumnOrder()
        Assert.Equal(0, New Problems_Outstanding().Execute())

        Dim grid As DataTable = mHost.Grid()
        ' The column names and their order come from the plug-in's definitions, and this list pins
        ' both.
        Assert.Equal({"Reference", "Title", "Affected Items", "Problem planned for resolution in", "Status", "Assignee", "Priority", "Problem Raised By", "Full Description", "Created", "Last Updated"},
                     grid.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName))
        ' Several affected items or releases share one cell, joined by vbCrLf. Missing values stay
        ' as empty cells, and closed or rejected problems get no row.
        Assert.Equal({"PR-181 Payroll rounding error|Payroll rounding error|Office Suite 2024" & vbCrLf & "Payroll 1.0|Payroll 1.0" & vbCrLf & "Payroll 1.1|Assigned|Bob Builder|High|Alice Admin|Net pay is a penny out.|2026-02-10|2026-03-01",
                      "PR-182 Login timeout|Login timeout|PC-LON-01|Payroll 1.1|Diagnosed|Carol Chen|Medium|Bob Builder||2026-05-20|",
                      "PR-185 Slow search|Slow search||CRM 3.0|Open||Low|||2026-08-30|"}, Rows())
    End Sub

    <Fact>
    Public Sub ProblemsAndTechnicalChangesDelivered_ListsTheBuildsAndWhatTheyDeliver_EachOnce()
        ' Each build is followed by what it delivers, and an item delivered by more than one
        ' selected build is listed only once.
        Assert.Equal(0, New ProblemsAndTechnicalChangesDelivered().Execute(mHost.Selection("CIV:151", "CIV:152", "CIV:154")))

        Assert.Equal({"Payroll 1.0", "PR-181 Payroll rounding error", "ER-171 Faster login", "Payroll 1.1", "PR-182 Login timeout", "Office Suite 2025"}, Listed())
    End Sub

    <Fact>
    Public Sub ProblemsAndTechnicalChangesDelivered_BuildsWithoutSuchLinksAreListedAlone()
        Assert.Equal(0, New ProblemsAndTechnicalChangesDelivered().Execute(mHost.Selection("CIV:154", "CIV:153")))

        ' Builds that deliver nothing are listed alone, in selection order.
        Assert.Equal({"Office Suite 2025", "Office Suite 2024"}, Listed())
    End Sub

    <Fact>
    Public Sub ProblemsAndTechnicalChangesDelivered_IsSupportingOnlyANonEmptySelectionOfBuilds()
        Dim plugIn As New ProblemsAndTechnicalChangesDelivered
        Assert.True(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Selection("CIV:151", "CIV:153")))
        Assert.False(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Selection()))
        Assert.False(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Selection("CIV:151", "CIV:161")))
        ' A CIV item that is not a build, or any CIS item, is refused.
        Assert.False(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Selection("CIS:141")))
    End Sub
End Class
