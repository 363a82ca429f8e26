''' <summary>
''' Tests for the project-status and release report plug-ins, which write one HTML report into the
''' host's Reports folder. Text is checked through ReportLines with tags stripped, and colours
''' through ProjectRow, which returns the raw HTML row holding the project's bold name.
''' SetReleaseDate overwrites a version's release date in the sample data before a run, so the
''' date-window tests can place versions relative to today.
''' </summary>
Public Class ReportTests
    Implements IDisposable
    Private ReadOnly mHost As New TestHost

    Public Sub Dispose() Implements IDisposable.Dispose
        mHost.Dispose()
    End Sub

    Private Function ProjectRow(ByVal name As String) As String
        ' Single throws unless exactly one row holds the bold name, so each project may appear
        ' only once in the report.
        Return mHost.ReportRows().Single(Function(r) r.Contains("<STRONG>" & name & "</STRONG>"))
    End Function

    Private Sub SetReleaseDate(ByVal id As String, ByVal day As Date)
        ' Written as yyyy-MM-dd, whatever the current culture.
        mHost.Item(id).Fields(ReleaseSchedule.mcstrProductReleaseDate).Value = day.ToString("yyyy-MM-dd")
    End Sub

    <Fact>
    Public Sub ProjectStatus_ReportsProjectsInDefineOrDevelop_RiskCountColouredByTheWorstScore()
        Assert.Equal(0, New ProjectStatus().Execute())

        ' The header plus the three projects, in this order; any later rows are not compared.
        Assert.Equal({"Project ID Title Status Project Manager RAG Assessment Open Risks Current Issues",
                      "PRJ-261 Data centre move Define Carol Chen Red 2 2", "PRJ-262 CRM upgrade Develop Alice Admin Amber 1 0",
                      "PRJ-263 Intranet refresh Develop Bob Builder Green 1 0"}, mHost.ReportLines().Take(4))
        ' Worst scores: 5 (High + Medium) is red, 4 (Low + High) amber, 3 (Medium + Low) green.
        Assert.Contains("<td bgcolor=#FF0000><font color=#FFFFFF>2</font></td>", ProjectRow("PRJ-261"))
        ' Amber and green colour both the RAG and the count cell, with no font tag; only the red
        ' cell uses white text.
        Assert.Contains("<td bgcolor=#FEC602>Amber</td><td bgcolor=#FEC602>1</td>", ProjectRow("PRJ-262"))
        Assert.Contains("<td bgcolor=#00FF00>Green</td><td bgcolor=#00FF00>1</td>", ProjectRow("PRJ-263"))
    End Sub

    <Fact>
    Public Sub SpecificProjectStatus_ReportsTheSelectedProjects()
        Assert.Equal(0, New SpecificProjectStatus().Execute(mHost.Selection("CI:265", "CI:262")))

        ' Skip(1) passes over the header; the rows follow the selection's order, CI:265 before
        ' CI:262.
        Assert.Equal({"PRJ-265 Office fit-out Open Alice Admin Red 1 0", "PRJ-262 CRM upgrade Develop Alice Admin Amber 1 0"}, mHost.ReportLines().Skip(1).Take(2))
    End Sub

    <Fact>
    Public Sub SpecificProjectStatus_ARiskNotOpenAddsNothingToTheColourOrTheCount()
        ' With this risk moved to another status, the count falls from 2 to 1 and its cell turns
        ' from red to green, while RAG Red and the issue count 2 stay.
        mHost.Item("CI:271").Fields("FLD:O$CISTATUS").Value = "STA:@5"

        Assert.Equal(0, New SpecificProjectStatus().Execute(mHost.Selection("CI:261")))

        Assert.Contains("<td bgcolor=#FF0000><font color=#FFFFFF>Red</font></td><td bgcolor=#00FF00>1</td><TD>2</TD>", ProjectRow("PRJ-261"))
    End Sub

    <Fact>
    Public Sub SpecificProjectStatus_IsSupportingOnlyANonEmptySelectionOfProjects()
        Dim plugIn As New SpecificProjectStatus
        Assert.True(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Selection("CI:261", "CI:267")))
        Assert.False(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Selection()))
        ' CI:271 is the risk item edited above, so a selection holding it is refused: every
        ' selected item has to qualify.
        Assert.False(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Selection("CI:261", "CI:271")))
    End Sub

    <Fact>
    Public Sub ReleaseSchedule_AllWeeks_EveryProductVersionByDate_OneHeaderADate()
        mHost.Answers("0")

        Assert.Equal(0, New ReleaseSchedule().Execute())

        Dim lines As List(Of String) = mHost.ReportLines()
        ' The filter keeps date headers (text with "/20") and release lines; 22/12/2026 appears
        ' once with both its releases beneath it.
        Assert.Equal({"1/11/2026", "Release Web Portal 4.9", "22/12/2026", "Release CRM 3.0", "Release Web Portal 5.0", "5/1/2027", "Release Web Portal 5.1", "1/3/2027", "Release CRM 3.1"},
                     lines.Where(Function(l) l.Contains("/20") OrElse l.StartsWith("Release ")))
        Assert.Contains("ER-172 New invoice layout IR-201 Invoice print fails", lines)
    End Sub

    <Fact>
    Public Sub ReleaseSchedule_AsksAgainUntilNumeric_ThenTakesTodayUpToButNotTheLastDay()
        ' Versions at today, +20, +21 and -1 days test the edges: 3 weeks is 21 days, so today and
        ' +20 are in, while +21 and yesterday are out.
        SetReleaseDate("CIV:161", Today)
        SetReleaseDate("CIV:163", Today.AddDays(20))
        SetReleaseDate("CIV:165", Today.AddDays(21))
        SetReleaseDate("CIV:164", Today.AddDays(-1))
        ' Message boxes don't take a queued answer, so "3" is kept for the second input box
        ' whether or not "abc" raises a message.
        mHost.Answers("abc", "3")

        Assert.Equal(0, New ReleaseSchedule().Execute())

        Assert.Equal({"Release CRM 3.0", "Release Web Portal 5.0"}, mHost.ReportLines().Where(Function(l) l.StartsWith("Release ")))
        ' The title carries the number entered.
        Assert.Contains("<TITLE>Release Schedule for next 3 weeks</TITLE>", File.ReadAllText(mHost.Files("Reports").Single()))
    End Sub

    <Fact>
    Public Sub ReleaseSchedule_CancelOrANegativeNumberReturns4AndWritesNothing()
        ' The first run gets Cancel and the second gets -1; both return 4 and write no report.
        mHost.Answers(Nothing, "-1")

        Assert.Equal(4, New ReleaseSchedule().Execute())
        Assert.Equal(4, New ReleaseSchedule().Execute())

        Assert.Empty(mHost.Files("Reports"))
    End Sub

    <Fact>
    Public Sub SpecificReleaseBreakdown_ReportsEachVersionWithItsChangesAndWhatDroveThem()
        Assert.Equal(0, New SpecificReleaseBreakdown().Execute(mHost.Selection("CIV:161", "CIV:165")))

        Assert.Equal({"Release CRM 3.0", "Release Date 22/12/2026", "Owner Alice Admin", "Status Release Approved",
                      "ER-171 Faster login Payroll for new tax year", "ER-172 New invoice layout IR-201 Invoice print fails",
                      "Release Web Portal 5.1", "Release Date 5/1/2027", "Owner Alice Admin", "Status Pending Approval",
                      "There are no changes in this release"}, mHost.ReportLines().Where(Function(l) l <> ""))
    End Sub
End Class
