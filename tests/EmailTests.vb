''' <summary>
''' Checks the SendEmailFromTemplate and SendExistingEmail plug-ins against the host's data. They
''' merge the template CIV:252 into items, create Email Out items linked to the template and to each
''' recipient, and send mail that the host keeps as files read back by Mail. Each test queues the
''' window answers on the host before Execute: an action run on the template chooser, typed ids, or
''' Nothing for cancel. Messages holds what the plug-ins told the user, so tests check both the
''' result and the wording.
''' </summary>
Public Class EmailTests
    Implements IDisposable
    Private ReadOnly mHost As New TestHost
    Private Const Template As String = "CIV:252"

    Public Sub Dispose() Implements IDisposable.Dispose
        mHost.Dispose()
    End Sub

    ''' <summary>Chooses the first item the template window lists.</summary>
    Private Shared Sub ChooseFirst(ByVal window As Form)
        ' This needs at least one listed item. Clicking the AcceptButton then confirms the choice
        ' as a user would.
        DirectCast(window.Controls("List"), ListBox).SelectedIndex = 0
        window.AcceptButton.PerformClick()
    End Sub

    Private Function Mail() As List(Of String)
        Return mHost.Files("mail").Select(Function(f) File.ReadAllText(f)).ToList()
    End Function

    Private Function Merge(ByVal itemId As String) As CIObject
        ' The merged email comes back through the ByRef argument, so Merge returns whatever the
        ' call set it to.
        Dim merged As NonVersionableCI = Nothing
        SendEmailFromTemplate.CreateEmailFromEmailTemplateAndItem(mHost.Item(Template), itemId, merged, New ErrorInfo)
        Return merged
    End Function

    <Fact>
    Public Sub SendEmailFromTemplate_MergesCreatesLinksAndSendsForEachRecipientWithAnAddress()
        mHost.Answers(New Action(Of Form)(AddressOf ChooseFirst))

        ' Of the three items only two have an address. So two emails are created and sent, and one
        ' message names the item without one.
        Assert.Equal(0, New SendEmailFromTemplate().Execute(mHost.Selection("CI:211", "CI:212", "CI:221")))

        ' The template's VLK:4:F targets are the created emails, with emails(0) made for CI:211
        ' and emails(1) for CI:221, as the link checks below expect.
        Dim emails As KeyList = mHost.Item(Template).LinkSets.GetLinkTargets("VLK:4:F")
        Assert.Equal(2, emails.Count)
        Dim company As CIObject = mHost.Item(emails(0))
        Assert.Equal("TYP:$EMAIL_OUT", company.CIType)
        Assert.Equal({"sales@cylato.example", "info@acme.example", "[ACME] Your renewal", "<p>Dear Customer,</p><p>Account ACC-0042 is due for renewal.</p>"},
                     {"FLD:AEMAIL_FROM", "FLD:TEMAIL_TO", "FLD:AEMAIL_SUBJECT", "FLD:TEMAIL_BODY"}.Select(Function(k) company.Fields(k).Value))
        ' The attachment field holds a file path, and that file's text is the merged body.
        Assert.Equal("<p>Dear Customer,</p><p>Account ACC-0042 is due for renewal.</p>", File.ReadAllText(company.Fields("FLD:X@ATTACHMENT").Value))
        Assert.Equal("Created from Template: Renewal reminder v2", company.Fields("FLD:A@TITLE").Value)
        ' Each created email is also linked from its recipient item through VLK:@COMMUNICATION:F.
        Assert.Contains(emails(0), mHost.Item("CI:211").LinkSets.GetLinkTargets("VLK:@COMMUNICATION:F"))
        Assert.Contains(emails(1), mHost.Item("CI:221").LinkSets.GetLinkTargets("VLK:@COMMUNICATION:F"))
        Assert.Equal({"There is no Email Address specified for " & vbCrLf & "Globex plc"}, mHost.Messages)
        Dim sent As List(Of String) = Mail()
        Assert.Equal(2, sent.Count)
        ' The sent mail carries the contact's own merge values, and a value the contact lacks
        ' comes out as "(no account)".
        Assert.Contains(sent, Function(m) m.Contains("To: ann@acme.example") AndAlso m.Contains("Subject: [Ann] Your renewal") AndAlso m.Contains("From: sales@cylato.example") AndAlso m.Contains("<p>Dear Ms Archer,</p><p>Account (no account) is due for renewal.</p>"))
    End Sub

    <Fact>
    Public Sub SendEmailFromTemplate_CancelInTheTemplateWindowCreatesAndSendsNothing()
        mHost.Answers(Nothing)

        ' Cancelling the chooser returns PROC_FAILURE and leaves no links and no mail behind.
        Assert.Equal(PROC_FAILURE, New SendEmailFromTemplate().Execute(mHost.Selection("CI:211")))

        Assert.Empty(mHost.Item(Template).LinkSets.GetLinkTargets("VLK:4:F"))
        Assert.Empty(mHost.Files("mail"))
    End Sub

    <Fact>
    Public Sub CreateEmail_MergesAFieldPresentOrElseTheAlias_AndLeavesAPlaceholderAFieldHoldsAsText()
        ' Placeholders read #field#alias#, and the three here are separated by "|": a field the
        ' item has, one it lacks so the alias "friend" is used, and the item's name.
        mHost.Item(Template).Fields("FLD:TEMAIL_TEMPLATE_BODY").Value = "#FLD:APERSONSALUTATION#Sir#|#FLD:A@NOTHERE#friend#|#FLD:A$CINAME#x#"
        ' This value itself looks like a placeholder. The merge must insert it as plain text and
        ' not expand it again.
        mHost.Item("CI:222").Fields("FLD:APERSONSALUTATION").Value = "Dear #FLD:A@PERSON_EMAIL1#someone#"

        Assert.Equal("Dear #FLD:A@PERSON_EMAIL1#someone#|friend|Andy Adams", Merge("CI:222").Fields("FLD:TEMAIL_BODY").Value)
    End Sub

    <Fact>
    Public Sub CanSendEmailsTo_NeedsANonEmptySelectionWhoseItemsAllHaveAnEmailField()
        Dim plugIn As New SendEmailFromTemplate
        Assert.True(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Selection("CI:212", "CI:223")))
        Assert.False(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Selection()))
        ' CI:121 lacks an email field, and that makes the whole selection unsupported.
        Assert.False(plugIn.IsSupporting(New User, New MemberPrivileges, mHost.Selection("CI:211", "CI:121")))
        Assert.False(New SendExistingEmail().IsSupporting(New User, New MemberPrivileges, mHost.Selection("CIV:252")))
    End Sub

    <Fact>
    Public Sub SendEmailToItem_RefusesAnItemNotEmailOutOrWithoutAFromField()
        ' The second argument is the email. CI:211 is not Email Out, so the call returns
        ' PROC_CANCELLED and shows a message.
        Assert.Equal(PROC_CANCELLED, SendEmailFromTemplate.SendEmailToItem(mHost.Item("CI:221"), mHost.Item("CI:211"), "", New ErrorInfo))
        Dim data As String = Path.Combine(mHost.Output, "bare-email.xml")
        Directory.CreateDirectory(mHost.Output)
        ' Dropping FLD:AEMAIL_FROM from the field list in a copy of the data file gives an Email
        ' Out type without a From field, so GetNewCI below makes an email lacking it.
        File.WriteAllText(data, File.ReadAllText(Settings.DataFile()).Replace("fields=""FLD:AEMAIL_FROM,", "fields="""))
        gzSession = New CimeraSession(data)
        Dim bare As CIObject = Nothing
        gzSession.GetNewCI("TYP:$EMAIL_OUT", "", bare, Nothing)

        Assert.Equal(PROC_CANCELLED, SendEmailFromTemplate.SendEmailToItem(mHost.Item("CI:221"), bare, "", New ErrorInfo))

        Assert.Equal({"The Item to be emailed is not of Item Type ""Email Out"". {CI:211}", "Email to send does not have a ""From"" field:{}"}, mHost.Messages)
        Assert.Empty(mHost.Files("mail"))
    End Sub

    <Fact>
    Public Sub SendExistingEmail_SendsToEachAddressOnce_ThenSaysTheLinkIsThere()
        ' Both runs answer CI:241. The second run finds the link the first one made, so it sends
        ' nothing and reports that the link exists.
        mHost.Answers("CI:241", "CI:241")

        Assert.Equal(0, New SendExistingEmail().Execute(mHost.Selection("CI:211", "CI:221")))
        Assert.Equal(0, New SendExistingEmail().Execute(mHost.Selection("CI:211")))

        ' Sorting the addresses makes the check independent of send order.
        Assert.Equal({"info@acme.example", "ann@acme.example"}, Mail().Select(Function(m) m.Split({vbCrLf}, StringSplitOptions.None).First(Function(l) l.StartsWith("To: ")).Substring(4)).OrderByDescending(Function(a) a))
        Assert.Equal({"There is already a link between" & vbCrLf & "Season's greetings" & vbCrLf & "and" & vbCrLf & "Acme Ltd"}, mHost.Messages)
    End Sub

    <Fact>
    Public Sub SendExistingEmail_ANonEmailOutIdReturns4_CancelReturns0()
        ' A non-Email Out id makes Execute return 4 with a message, while Nothing is a cancel that
        ' returns 0 silently.
        mHost.Answers("CI:231", Nothing)

        Assert.Equal(4, New SendExistingEmail().Execute(mHost.Selection("CI:211")))
        Assert.Equal(0, New SendExistingEmail().Execute(mHost.Selection("CI:211")))

        Assert.Equal({"CI:231 is not the ID of an Item of Item Type 'Email Out'"}, mHost.Messages)
        Assert.Empty(mHost.Files("mail"))
    End Sub

    <Fact>
    Public Sub SendExistingEmail_ExecuteOriginalRunsAsWritten()
        mHost.Answers("CI:241")

        ' Execute_Original is expected to return 0 for one selected item answered with CI:241.
        Assert.Equal(0, New SendExistingEmail().Execute_Original(mHost.Selection("CI:211")))
    End Sub
End Class
