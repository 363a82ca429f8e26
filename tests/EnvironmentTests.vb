''' <summary>
''' Checks the environment composition report plug-ins by the lines they write to the host's report
''' and by the selections they accept. The all-environments test finds the Production heading and
''' reads fixed-size blocks at offsets from it. So the number of lines in each section is part of
''' what is checked, and an extra line in one section shifts every block after it.
''' </summary>
Public Class EnvironmentTests
    Implements IDisposable
    Private ReadOnly mHost As New TestHost

    Public Sub Dispose() Implements IDisposable.Dispose
        mHost.Dispose()
    End Sub

    <Fact>
    Public Sub AllEnvironmentCompositionReport_ReportsEveryEnvironmentWithItsDevicesAndSoftware()
        ' The router (not a computer) gets no software rows; Disaster Recovery has no devices.
        Assert.Equal(0, New AllEnvironmentCompositionReport().Execute())

        Dim lines As List(Of String) = mHost.ReportLines()
        ' Production takes 15 lines. Test starts at +15, and its nine lines checked here plus
        ' three software lines put Disaster Recovery at +27.
        Dim production As Integer = lines.IndexOf("Environment 'Production'")
        ' Payroll 1.0 is on both devices but appears once in the summary, so five device rows give
        ' 4 items.
        Assert.Equal({"Environment 'Production'", "Owner: Carol Chen", "PC-LON-01", "Office Suite 2024", "Office Suite 2025", "Payroll 1.0",
                      "SRV-LDS-01", "Payroll 1.0", "Payroll 1.1", "RTR-LDS-01",
                      "All software installed in Environment 'Production' (4 items)", "Office Suite 2024", "Office Suite 2025", "Payroll 1.0", "Payroll 1.1"},
                     lines.Skip(production).Take(15))
        ' A device with no software shows "None" under it.
        Assert.Equal({"Environment 'Test'", "Owner: Bob Builder", "PC-LON-01", "Office Suite 2024", "Office Suite 2025", "Payroll 1.0", "LAP-01", "None",
                      "All software installed in Environment 'Test' (3 items)"}, lines.Skip(production + 15).Take(9))
        Assert.Equal({"Environment 'Disaster Recovery'", "Owner: Alice Admin", "There are no devices in this environment"}, lines.Skip(production + 27).Take(3))
    End Sub

    <Fact>
    Public Sub SpecificEnvironmentCompositionReport_ReportsOnlyTheSelectedEnvironments()
        ' The environments are reported in selection order, CI:133 first, not in data order.
        Assert.Equal(0, New SpecificEnvironmentCompositionReport().Execute(mHost.Selection("CI:133", "CI:132")))

        Dim environments As List(Of String) = mHost.ReportLines().Where(Function(l) l.StartsWith("Environment '")).ToList()
        Assert.Equal({"Environment 'Disaster Recovery'", "Environment 'Test'"}, environments)
    End Sub

    <Fact>
    Public Sub SpecificEnvironmentCompositionReport_IsSupportingOnlyANonEmptySelectionOfEnvironments()
        Dim plugIn As New SpecificEnvironmentCompositionReport
        Assert.True(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Selection("CI:131", "CI:133")))
        Assert.False(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Selection()))
        ' One item that is not an environment makes the whole selection unsupported.
        Assert.False(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Selection("CI:131", "CI:121")))
    End Sub
End Class
