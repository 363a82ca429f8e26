''' <summary>
''' Tests for the link plug-ins and the calculator custom action, each run against a fresh TestHost
''' that answers the plug-ins' windows and collects their message boxes. Allowed runs a valid-link
''' plug-in and turns what it hands back into ids, so each test can compare both the list and the
''' returned status. The launch tests change the process-wide PATH, so the value captured at
''' construction is put back in Dispose before the host closes any windows still open.
''' </summary>
Public Class LinkTests
    Implements IDisposable
    Private ReadOnly mHost As New TestHost
    ''' <summary>
    ''' Captured before any test edits PATH; environment variables are process-wide, so without
    ''' restoring this value a changed PATH would leak into later tests.
    ''' </summary>
    Private ReadOnly mPath As String = Environment.GetEnvironmentVariable("PATH")

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PATH", mPath)
        ' The host's Dispose stops its timer and closes every open form, including the window the
        ' launch tests leave open.
        mHost.Dispose()
    End Sub

    ''' <summary>Runs a valid-link plug-in for the item and target type; the items handed back by id.</summary>
    Private Function Allowed(ByVal plugIn As CimeraPlugInValidLinkAddItemsListAllowed, ByVal id As String, ByVal type As String, ByVal kind As CIObject.CIObjectType, ByRef status As PluginReturnStatus) As List(Of String)
        ' Filled ByRef by the plug-in; because the fallback tests assert an empty list, the
        ' plug-in must hand back an empty list there, not Nothing.
        Dim items As LiveObjects = Nothing
        ' The criteria carry the target type id and object kind; the status is passed back ByRef
        ' so a caller can assert it next to the list.
        status = plugIn.Execute(mHost.Item(id), New ValidTypeCriteria With {.CITypeID = type, .CIObjType = kind}, items)
        Return items.Select(Function(i) i.ObjectID).ToList()
    End Function

    <Fact>
    Public Sub RelatedItemsAllCommunications_TheCompanysAndItsPeoplesCommunicationsEachOnce()
        Dim plugIn As New RelatedItems_AllCommunications
        Dim related As New LiveObjects

        Assert.True(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Item("CI:211")))
        Assert.Equal(0, plugIn.Execute(mHost.Item("CI:211"), related))

        ' Assert.Equal compares the sequences in order, so a communication listed twice or out of
        ' order fails the test.
        Assert.Equal({"CI:231", "CI:232", "CI:233", "CI:234"}, related.Select(Function(i) i.ObjectID))
        Assert.False(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Item("CI:221")))
    End Sub

    <Fact>
    Public Sub IncidentPerson_ThePeopleOfTheIncidentsCompanies()
        Dim status As PluginReturnStatus

        Assert.Equal({"CI:221", "CI:222"}, Allowed(New ValidLink_AddItems_IncidentPerson, "CI:201", "TYP:@PERSON_EXTERNAL", CIObject.CIObjectType.Live, status))
        Assert.Equal(PluginReturnStatus.SuppressStandardCimeraFunctionality, status)
    End Sub

    <Fact>
    Public Sub IncidentPerson_FallsBackToStandardForAnotherTargetNoCompanyOrNoIncident()
        Dim status As PluginReturnStatus
        Dim plugIn As New ValidLink_AddItems_IncidentPerson

        ' Three cases: another target type, item CI:202 and item CI:181; each must give an empty
        ' list and the Standard status.
        For Each item As String() In {({"CI:201", "TYP:@CUSTOMER"}), ({"CI:202", "TYP:@PERSON_EXTERNAL"}), ({"CI:181", "TYP:@PERSON_EXTERNAL"})}
            Assert.Empty(Allowed(plugIn, item(0), item(1), CIObject.CIObjectType.Live, status))
            Assert.Equal(PluginReturnStatus.StandardCimeraFunctionality, status)
        Next
        ' Only two messages for three cases, so the other target type falls back without any
        ' warning box.
        Assert.Equal(2, mHost.Messages.Count)
        ' The warning is a header naming the plug-in, two CRLFs, then the reason.
        Assert.StartsWith("Warning Message in PlugIn 'ValidLink_AddItems_IncidentPerson'" & vbCrLf & vbCrLf & "No Company has been specified", mHost.Messages(0))
        Assert.Contains("The supplied item is not an Incident", mHost.Messages(1))
    End Sub

    <Fact>
    Public Sub IncidentProductOrBuildStem_EveryStemOfTheType_ElseCancel()
        Dim status As PluginReturnStatus
        Dim plugIn As New ValidLink_AddItems_IncidentProductOrBuildStem

        ' The kind must match as well: product stems are given for eCIStem, while BUILD as
        ' Versionable and PR as eCIStem both cancel with an empty list instead of falling back.
        Assert.Equal({"CIS:143", "CIS:144"}, Allowed(plugIn, "CI:201", "TYP:@PRODUCT", CIObject.CIObjectType.eCIStem, status))
        Assert.Equal(PluginReturnStatus.SuppressStandardCimeraFunctionality, status)
        Assert.Empty(Allowed(plugIn, "CI:201", "TYP:@BUILD", CIObject.CIObjectType.Versionable, status))
        Assert.Equal(PluginReturnStatus.CancelStandardCimeraFunctionality, status)
        Assert.Empty(Allowed(plugIn, "CI:201", "TYP:@PR", CIObject.CIObjectType.eCIStem, status))
        Assert.Equal(PluginReturnStatus.CancelStandardCimeraFunctionality, status)
    End Sub

    <Fact>
    Public Sub ProblemOrTCForBuildOrProduct_TheVersionsInTheListedStatuses()
        Dim status As PluginReturnStatus
        Dim plugIn As New ValidLink_AddItems_ProblemOrTC_For_BuildOrProduct

        ' CIV:153 is left out while the order of the others is kept.
        Assert.Equal({"CIV:151", "CIV:152", "CIV:154"}, Allowed(plugIn, "CI:181", "TYP:@BUILD", CIObject.CIObjectType.Live, status))
        Assert.Equal(PluginReturnStatus.SuppressStandardCimeraFunctionality, status)
        Assert.Equal({"CIV:161", "CIV:162", "CIV:163", "CIV:165"}, Allowed(plugIn, "CI:171", "TYP:@PRODUCT", CIObject.CIObjectType.Live, status))
    End Sub

    <Fact>
    Public Sub ProblemOrTCForBuildOrProduct_FallsBackToStandardForAnotherTargetOrAnIncident()
        Dim status As PluginReturnStatus
        Dim plugIn As New ValidLink_AddItems_ProblemOrTC_For_BuildOrProduct

        Assert.Empty(Allowed(plugIn, "CI:181", "TYP:@IR", CIObject.CIObjectType.Live, status))
        Assert.Equal(PluginReturnStatus.StandardCimeraFunctionality, status)
        ' Single proves that only this call warns; the IR target falls back without a message.
        Assert.Empty(Allowed(plugIn, "CI:201", "TYP:@BUILD", CIObject.CIObjectType.Live, status))
        Assert.Equal(PluginReturnStatus.StandardCimeraFunctionality, status)
        Assert.Contains("The supplied item is not a Problem or a Technical Change", mHost.Messages.Single())
    End Sub

    <Fact>
    Public Sub LaunchCalculator_TheButtonStartsCalcExe()
        Dim bin As String = Path.Combine(mHost.Output, "bin")
        Directory.CreateDirectory(bin)
        ' A shell script named Calc.exe that only touches a marker file, so the test needs a
        ' Unix-like host with sh and chmod.
        File.WriteAllText(Path.Combine(bin, "Calc.exe"), "#!/bin/sh" & vbLf & "touch """ & Path.Combine(mHost.Output, "started") & """" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(bin, "Calc.exe")).WaitForExit()
        ' Putting the fake folder first makes the lookup find this Calc.exe before any other.
        Environment.SetEnvironmentVariable("PATH", bin & Path.PathSeparator & mPath)

        ' The window is still open after Execute returns, so it is found by its caption.
        Assert.Equal(0, New CustomAction_LaunchCalculator().Execute(mHost.Item("CI:121")))
        Dim window As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = "Custom Action Example")
        DirectCast(window.Controls("cmdCalculator"), Button).PerformClick()

        ' The process starts asynchronously, so the marker file is polled for up to 5000 ms.
        Assert.True(Threading.SpinWait.SpinUntil(Function() File.Exists(Path.Combine(mHost.Output, "started")), 5000))
    End Sub

    <Fact>
    Public Sub LaunchCalculator_WithoutCalcExeTheErrorWindowSaysWhy()
        ' PATH holds only the output folder, so the lookup for Calc.exe fails.
        Environment.SetEnvironmentVariable("PATH", mHost.Output)
        Call New CustomAction_LaunchCalculator().Execute(mHost.Item("CI:121"))

        DirectCast(Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = "Custom Action Example").Controls("cmdCalculator"), Button).PerformClick()

        Assert.Contains("Cannot find the specified file", mHost.Windows(Of Form_ErrorDisplay)().Single().Controls("Message").Text)
    End Sub
End Class
