''' <summary>
''' Tests for the bulk create, update, query and get plug-ins, whose counts and ids come from input
''' boxes answered through the host. Results are checked by querying the session with Items or by
''' reading the single log file the plug-in writes into Temp with LogLines.
''' </summary>
Public Class VolumeTests
    Implements IDisposable
    Private ReadOnly mHost As New TestHost

    Public Sub Dispose() Implements IDisposable.Dispose
        mHost.Dispose()
    End Sub

    Private Function Items(ByVal ParamArray types() As String) As List(Of CIObject)
        Dim found As LiveObjects = Nothing
        ' The types are joined with commas into one In condition; the session fills found ByRef.
        gzSession.Query(New CIQuery(CIObject.CIObjectType.Live, ge_CIDetail.None, , , New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.In, New PropelSystems.Cimera.Common.Strings(String.Join(",", types)))), found, Nothing)
        Return found.Cast(Of CIObject)().ToList()
    End Function

    Private Function LogLines() As String()
        Return File.ReadAllLines(mHost.Files("Temp").Single())
    End Function

    <Fact>
    Public Sub MultipleCreating_CreatesTheNamedPeopleAndCompanies_EachPersonLinkedToItsCompany()
        mHost.Answers("3", "t1")

        Assert.Equal(0, New Testing_MultipleCreating().Execute())

        ' Three people and three companies are created, all with names starting "zz-".
        Dim created As List(Of CIObject) = Items("TYP:@PERSON_EXTERNAL", "TYP:@CUSTOMER").Where(Function(i) i.CIName.StartsWith("zz-")).ToList()
        Assert.Equal(6, created.Count)
        For Each person As CIObject In created.Where(Function(i) i.CIType = "TYP:@PERSON_EXTERNAL")
            ' Each person has exactly one target on this link, a customer with the same name as
            ' the person.
            Dim company As CIObject = mHost.Item(person.LinkSets.GetLinkTargets("VLK:@ORGANISATION_EMPLOYS_PERSON:F").Single())
            Assert.Equal("TYP:@CUSTOMER", company.CIType)
            Assert.Equal(person.CIName, company.CIName)
        Next
        ' The last five characters, e.g. "-t1-1", show the companies numbered from 1 with the
        ' typed name part.
        Assert.Equal({"-t1-1", "-t1-2", "-t1-3"}, created.Where(Function(i) i.CIType = "TYP:@CUSTOMER").Select(Function(i) i.CIName.Substring(i.CIName.Length - 5)))
    End Sub

    <Fact>
    Public Sub MultipleCreating_ANonNumericCountSaysSoAndCreatesNothing()
        mHost.Answers("abc")

        ' Called directly, the create step returns 8 after the message, and the count of people
        ' stays at the sample data's 3.
        Assert.Equal(8, New Testing_MultipleCreating().CreateAndLinkThePersonsAndCompanies(Nothing))

        Assert.Equal({"Must be numeric"}, mHost.Messages)
        Assert.Equal(3, Items("TYP:@PERSON_EXTERNAL").Count)
    End Sub

    <Fact>
    Public Sub MultipleUpdating_RaisesEveryComputersDescription_ANonNumericOneFromZero()
        mHost.Answers("2")

        Assert.Equal(0, New Testing_MultipleUpdating().Execute())

        Assert.Equal({"9", "2", "5", "2", "3"}, {"CI:121", "CI:122", "CI:123", "CI:124", "CI:126"}.Select(Function(id) mHost.Item(id).CIDescription))
        ' CI:125 keeps its empty description, so it is not among the items raised.
        Assert.Equal("", mHost.Item("CI:125").CIDescription)
    End Sub

    <Fact>
    Public Sub MultipleQuery_LogsOneLineAPassWithTheNumberOfComputers()
        mHost.Answers("3")

        Assert.Equal(0, New Testing_MultipleQuery().Execute())

        ' Three passes log one line each; only the first 13 characters are compared, the count of
        ' 5 computers.
        Assert.Equal(Enumerable.Repeat("Retrieved : 5", 3), LogLines().Select(Function(l) l.Substring(0, 13)))
    End Sub

    <Fact>
    Public Sub MultipleQuery_ANonNumericCountSaysSoThenShowsTheErrorWindow()
        mHost.Answers("abc")

        Assert.Equal(8, New Testing_MultipleQuery().Execute())

        Assert.Equal({"Must be numeric"}, mHost.Messages)
        Assert.Single(mHost.Windows(Of Form_ErrorDisplay)())
    End Sub

    <Fact>
    Public Sub MultipleQuery_CancelOnTheProgressWindowStopsEarly_KeepingTheLinesSoFar()
        ' A second timer clicks Cancel on any progress window every 200 ms, while 5000 passes keep
        ' the run going long enough to be cancelled.
        Dim cancel As New Timer With {.Interval = 200}
        AddHandler cancel.Tick, Sub()
                                    For Each progress As Form_Progress In mHost.Windows(Of Form_Progress)()
                                        progress.CancelButton.PerformClick()
                                    Next
                                End Sub
        cancel.Start()
        mHost.Answers("5000")

        Call New Testing_MultipleQuery().Execute()

        ' Disposed before the asserts so it can't fire again.
        cancel.Dispose()
        ' Fewer than 5000 lines proves the run stopped early, and every line written so far is
        ' kept.
        Assert.InRange(LogLines().Length, 0, 4999)
        Assert.All(LogLines(), Sub(l) Assert.StartsWith("Retrieved : 5", l))
    End Sub

    <Fact>
    Public Sub MultipleGet_LogsTheItemOnceAPass()
        ' The id first, then the number of passes.
        mHost.Answers("CI:123", "2")

        Assert.Equal(0, New Testing_MultipleGet().Execute())

        Assert.Equal(Enumerable.Repeat("Got : {CI:123}", 2), LogLines().Select(Function(l) l.Substring(0, 14)))
    End Sub

    <Fact>
    Public Sub MultipleGet_AnUnknownIdShowsTheSessionsErrorAndWritesNoLog()
        mHost.Answers("CI:999", "2")

        Call New Testing_MultipleGet().Execute()

        Assert.Equal("Return code 8: There is no item CI:999", mHost.Windows(Of Form_ErrorDisplay)().Single().Controls("Message").Text)
        ' The log file is never created when the get fails.
        Assert.Empty(mHost.Files("Temp"))
    End Sub
End Class
