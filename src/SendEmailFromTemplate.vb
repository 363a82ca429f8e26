' Merges an email template item with each selected item and sends the result as an HTML email.
' Execute asks the user to pick a template whose status is not a final lifecycle state. For each
' selected item it calls CreateEmailFromEmailTemplateAndItem to build and store a new outgoing
' email item, then passes that item to SendEmailToItem, which links it to the recipient and sends
' it. CanSendEmailsTo gates the action and GetEmailAddress picks the recipient address, and both
' read the same two address fields. Return codes follow one convention throughout: above
' RTN_SUCCESS the error is shown, and above RTN_WARNING the step aborts.
Imports System.Web.Mail
Imports PropelSystems.Utilities
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls
Imports PropelSystems.Cimera.UI


Public Class SendEmailFromTemplate
    Inherits CimeraPlugInObjectAction

    'TYP:$EMAIL_TEMPLATE       (Email Template)
    Public Const mcstrTYPEmailTemplateID As String = "TYP:$EMAIL_TEMPLATE"
    ''' <summary>
    ''' Item type of the outgoing email items created here; SendEmailToItem refuses any item of
    ''' another type.
    ''' </summary>
    Public Const mcstrTYPEmailOut As String = "TYP:$EMAIL_OUT"
    Public Const mcstrBKTGeneral As String = "BKT:@GENERAL"
    'FLD for Email Templates
    Public Const mcstrFLDEmailFrom As String = "FLD:AEMAIL_FROM"
    Public Const mcstrFLDEmailTo As String = "FLD:TEMAIL_TO"
    Public Const mcstrFLDEmailSubject As String = "FLD:AEMAIL_SUBJECT"
    Public Const mcstrFLDEmailBody As String = "FLD:TEMAIL_BODY"
    Public Const mcstrFLDEmailBodyAsAnAttachment As String = "FLD:X@ATTACHMENT"
    Public Const mcstrFLDEmailSummary As String = "FLD:A@TITLE"
    'FLD from items
    Public Const mcstrFLDCompanyEmail As String = "FLD:A@EMAIL"
    ''' <summary>
    ''' Second-choice recipient address, read only when the company email field above is absent.
    ''' </summary>
    Public Const mcstrFLDPersonEmail1 As String = "FLD:A@PERSON_EMAIL1"
    Public Const mcstrFLDEmailSubjectPrefix As String = "FLD:A@EMAILSUBJECTPREFIX"
    Public Const mcstrFLDPersonSalutation As String = "FLD:APERSONSALUTATION"
    Public Const mcstrFLD3rdPartySalutation As String = "FLD:A3RDPARTYSALUTATION"
    'FLD for vue email template
    Public Const mcstrFLDEmailTemplateBody As String = "FLD:TEMAIL_TEMPLATE_BODY"
    ''' <summary>
    ''' The template supplies sender, subject and body, while the recipient address always comes
    ''' from the item being emailed.
    ''' </summary>
    Public Const mcstrFLDEmailTemplateFrom As String = "FLD:AEMAIL_TEMPLATE_FROM"
    Public Const mcstrFLDEmailTemplateSubject As String = "FLD:AEMAIL_TEMPLATE_SUBJECT"
    'Valid Link Types
    Public Const mcstrVLKCommunication As String = "VLK:@COMMUNICATION"
    'L> EMAIL TEMPLATE CREATES EMAIL [4]
    Public Const mcstrVLKEmailTemplateCreatesEmail As String = "VLK:4"

    Public Overrides Function GetDescription() As String
        Return "Send Email (using Template)"
    End Function
    ''' <summary>
    ''' The action is offered only when every selected item can be addressed; see CanSendEmailsTo.
    ''' </summary>
    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges, ByVal rzCimeraObjects As CimeraObjects) As Boolean
        Return CanSendEmailsTo(rzUser, rzPrivileges, rzCimeraObjects)
    End Function
    ''' <summary>
    ''' Returns PROC_SUCCESSFUL only after every item has been processed; a step failing above
    ''' RTN_WARNING returns its code at once and leaves the remaining items unsent.
    ''' </summary>
    Public Overrides Function Execute(ByVal rzCimeraObjects As CimeraObjects) As Integer

        Dim zliveSelectedEmailTemplates As LiveObjects
        Dim intRet As Integer
        Dim zEmailTemplateCIV As CIVersion
        Dim zfrmProgress As New Form_Progress

        Try
            Dim zErr As ErrorInfo
            Dim intCounter As Integer
            Dim zqcTYPE As QueryCondition
            Dim zqcStatus As QueryCondition
            Dim zstrValidStatuses As Strings
            Dim zCITypeEmailTemplate As ItemType

            Dim zCIEmailOut As NonVersionableCI

            zErr = New ErrorInfo
            zCITypeEmailTemplate = gzSession.Cache.CITypes(mcstrTYPEmailTemplateID)

            ' The status condition below restricts the pick list to the status IDs returned for
            ' final state False, so templates in a final status are not offered.
            zstrValidStatuses = zCITypeEmailTemplate.GetStatusesInLifecycle(gzSession.Cache).GetAllStatuses_FinalState(False).StatusIDs

            'build the user selection
            zqcTYPE = New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.EqualTo, mcstrTYPEmailTemplateID)
            zqcStatus = New QueryCondition("FLD:O$CISTATUS", QueryCondition.QueryOperator.In, zstrValidStatuses)

            Form_CISelect.DisplayModal(Form_CISelect.DisplayMode.Multi, Form_CISelect.eSelectType.STEM, _
                                            Form_CISelect.eListType.Browse, zqcTYPE, zqcStatus, _
                                            mcstrTYPEmailTemplateID, Nothing, "", _
                                            "Select the Email Template to create email from", "", _
                                            "SendEmail", True, _
                                            zliveSelectedEmailTemplates, Nothing)

            ' Multi-selection is allowed, but only the first selected template is used for every
            ' item; cancelling or choosing nothing fails the action.
            If Not zliveSelectedEmailTemplates Is Nothing AndAlso zliveSelectedEmailTemplates.Count >= 1 Then
                zEmailTemplateCIV = zliveSelectedEmailTemplates.GetCIObject(1)
            Else
                Return PROC_FAILURE
            End If

            zfrmProgress.Initialise("Sending emails to " & rzCimeraObjects.Count & " items", "Sending Emails", True, FormStartPosition.WindowsDefaultLocation)
            ' Starts the bar at half of one item's share so it moves before the first item is
            ' done: with 4 items it shows 12.5%, then 25, 50, 75 and 100 as each item finishes.
            zfrmProgress.DisplayProgress(0.5 / rzCimeraObjects.Count * 100)

            For intCounter = 1 To rzCimeraObjects.Count
                ' Lets the progress form repaint and the UI respond between items.
                Application.DoEvents()

                ' Reset so that an item whose email could not be built is never sent the email
                ' built for the previous item.
                zCIEmailOut = Nothing
                intRet = CreateEmailFromEmailTemplateAndItem(zEmailTemplateCIV, rzCimeraObjects.Item(intCounter).ObjectID, zCIEmailOut, zErr)

                ' Warnings are shown and the loop continues; only results above RTN_WARNING stop
                ' the whole run.
                If intRet > RTN_SUCCESS Then
                    Call Form_ErrorDisplay.Display(zErr)

                    If intRet > RTN_WARNING Then
                        Return intRet
                    End If
                End If

                ' Nothing means creation returned before the email item was assigned, so there is
                ' nothing to send for this item.
                If Not zCIEmailOut Is Nothing Then
                    intRet = SendEmailToItem(rzCimeraObjects.Item(intCounter), zCIEmailOut, "", zErr)

                    If intRet > RTN_SUCCESS Then
                        Call Form_ErrorDisplay.Display(zErr)

                        If intRet > RTN_WARNING Then
                            Return intRet
                        End If
                    End If
                End If

                zfrmProgress.DisplayProgress(intCounter / rzCimeraObjects.Count * 100)

            Next intCounter

            Return PROC_SUCCESSFUL
        Catch ex As Exception
            ' Any exception is shown in a message box and the action ends as failed.
            MsgBox(ex.ToString)
            Return PROC_FAILURE
        Finally
            ' Runs on every exit path, including the early returns inside the loop, so the
            ' progress form is always closed and released.
            zfrmProgress.Close()
            zfrmProgress.Dispose()
            zfrmProgress = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Builds one outgoing email item for a recipient and returns it through rzMergedEmail, which
    ''' is assigned only after the item has been created in the store. Sender and body come from the
    ''' template and the address from the recipient. The subject is the template subject, with the
    ''' recipient's optional prefix placed in front.
    ''' </summary>
    Public Shared Function CreateEmailFromEmailTemplateAndItem(ByVal rzEmailTemplate As CIVersion, ByVal rstrItemID As String, ByRef rzMergedEmail As NonVersionableCI, ByVal rzErr As ErrorInfo) As Integer

        Dim intRet As Integer
        Dim zstrSubject As String
        Dim zstrFrom As String
        Dim zstrBody As String
        Dim zCINVItem As CIObject
        Dim zstrTo As String
        Dim zEmailCI As CIObject

        zstrSubject = rzEmailTemplate.Fields(mcstrFLDEmailTemplateSubject).Value
        zstrFrom = rzEmailTemplate.Fields(mcstrFLDEmailTemplateFrom).Value
        zstrBody = rzEmailTemplate.Fields(mcstrFLDEmailTemplateBody).Value

        ' Only the header detail is fetched; it supplies the fields read below for the address,
        ' the subject prefix and the placeholders.
        intRet = gzSession.GetCI(rstrItemID, ge_CIDetail.Header, zCINVItem, rzErr)
        If intRet > RTN_SUCCESS Then
            Call Form_ErrorDisplay.Display(rzErr)
            If intRet > RTN_WARNING Then
                Return PROC_FAILURE
            End If
        End If

        zstrTo = GetEmailAddress(zCINVItem)
        ' Also reached when an address field exists but is empty.
        If zstrTo = "" Then
            MsgBox("There is no Email Address specified for " & vbCrLf & gzSession.Cache.ResolveObjectReferences(zCINVItem.ToString), , Nothing)
            Return PROC_CANCELLED
        End If

        ' Example: prefix "Ref 12" and template subject "Invoice" give "Ref 12 Invoice".
        If zCINVItem.Fields.Exists(mcstrFLDEmailSubjectPrefix) Then
            zstrSubject = zCINVItem.Fields(mcstrFLDEmailSubjectPrefix).Value & " " & _
                          zstrSubject
        End If

        ' A warning from creating the new item is tolerated; only worse results stop here.
        intRet = gzSession.GetNewCI(mcstrTYPEmailOut, mcstrBKTGeneral, zEmailCI, rzErr)
        If intRet > RTN_WARNING Then
            Return intRet
        End If

        ' REPLACE the fields of the body with real content
        '   #FLD:fieldid# is replaced with the content of the field given

        Dim zstrStartMaterial As String
        Dim zstrSuffix As String
        Dim zstrFieldID As String
        Dim zstrAlias As String
        Dim zstrMerged As String = ""

        ' Each pass splits the remaining body at the next placeholder, written #FLD:id#alias#. The
        ' text before it goes to zstrMerged, followed by the recipient's field value, or by the
        ' alias when that field is missing. For "Dear #FLD:ANAME#Customer#, thanks", with
        ' FLD:ANAME holding "X", the result is "Dear X, thanks"; without that field it is "Dear
        ' Customer, thanks".
        Do
            zstrStartMaterial = ""
            zstrSuffix = ""
            zstrFieldID = ""
            zstrAlias = ""

            StringFunctions.ParseVar(zstrBody, zstrStartMaterial, "#FLD:", zstrFieldID, _
                        "#", zstrAlias, "#", zstrSuffix, _
                        "", "", "", "", "", "", "", "", "", "", "", "")

            ' An empty id means no placeholder is left; this is the only way out of the loop.
            ' Each pass scans only the text after the last placeholder, so text inserted from a
            ' field is not parsed again.
            If zstrFieldID <> "" Then
                zstrFieldID = "FLD:" & zstrFieldID
            Else
                Exit Do
            End If

            If zCINVItem.Fields.Exists(zstrFieldID) Then
                zstrMerged = zstrMerged & zstrStartMaterial & _
                            zCINVItem.Fields.Item(zstrFieldID).Value
            Else
                zstrMerged = zstrMerged & zstrStartMaterial & _
                            zstrAlias
            End If
            zstrBody = zstrSuffix
        Loop
        ' Whatever follows the last placeholder is appended unchanged; with no placeholders at all
        ' zstrMerged is empty and the body stays as it was.
        zstrBody = zstrMerged & zstrBody

        zEmailCI.Fields(mcstrFLDEmailFrom).Value = zstrFrom
        zEmailCI.Fields(mcstrFLDEmailTo).Value = zstrTo
        zEmailCI.Fields(mcstrFLDEmailSubject).Value = zstrSubject
        zEmailCI.Fields(mcstrFLDEmailBody).Value = zstrBody
        ' The summary names the source template so the created email can be traced back to it.
        zEmailCI.Fields(mcstrFLDEmailSummary).Value = "Created from Template: " & gzSession.Cache.ResolveObjectReferences(rzEmailTemplate.ToString)

        Dim zstrBodyFile As String
        Dim zFileAttachments As FileAttachmentCollection
        'create a file and then an attachment for that file
        zstrBodyFile = GetCimeraTempFileName("Emails", "CimeraEmailBody", "htm")
        FileOperations.String_To_File(zstrBody, zstrBodyFile, False)
        zFileAttachments = New FileAttachmentCollection(New Strings(zstrBodyFile))
        With zEmailCI.Fields(mcstrFLDEmailBodyAsAnAttachment)
            .Value = .Value & zFileAttachments.SerializeData.ToString
        End With

        ' The item must exist in the store before linking, because the link uses its ObjectID.
        intRet = gzSession.CreateCI(zEmailCI, Nothing, rzErr)
        If intRet > RTN_WARNING Then
            Return intRet
        End If

        rzMergedEmail = zEmailCI

        Dim zblnLinkExists As Boolean = False
        ' Links template to email in the forward direction, so the email records which template
        ' produced it.
        intRet = CreateLink(rzEmailTemplate.ObjectID, rzMergedEmail.ObjectID, mcstrVLKEmailTemplateCreatesEmail, _
        ValidLink.eDirection.FORWARD, True, _
        zblnLinkExists, rzErr)

        ' An existing link cancels the call even though the email item has already been created,
        ' and rzMergedEmail is already set at this point.
        If zblnLinkExists Then
            MsgBox("There is already a link between" & vbCrLf & _
                    gzSession.Cache.ResolveObjectReferences(rzEmailTemplate.ToString) & vbCrLf & _
                    "and" & vbCrLf & _
                    gzSession.Cache.ResolveObjectReferences(rzMergedEmail.ToString), , Nothing)
            Return PROC_CANCELLED
        ElseIf intRet > RTN_SUCCESS Then
            If intRet > RTN_WARNING Then
                Return PROC_FAILURE
            End If
        End If

    End Function
    ''' <summary>
    ''' Validates the outgoing email item, links it to the recipient, then sends its body as HTML. A
    ''' non-empty rstrOverrideToAddress replaces the stored To field; otherwise that field must
    ''' exist. A wrong type or missing field shows a message and returns PROC_CANCELLED before
    ''' anything is linked or sent.
    ''' </summary>
    Friend Shared Function SendEmailToItem(ByVal rzCimeraObject As CimeraObject, ByVal rzEmailItem As NonVersionableCI, ByVal rstrOverrideToAddress As String, ByVal rzErr As ErrorInfo) As Integer

        Dim zblnLinkExists As Boolean = False
        Dim intRet As Integer

        If rzEmailItem.CIType <> mcstrTYPEmailOut Then
            MsgBox("The Item to be emailed is not of Item Type ""Email Out"". " & _
                    rzEmailItem.ToString, , Nothing)
            Return PROC_CANCELLED
        End If

        If rzEmailItem.Fields.Exists(mcstrFLDEmailFrom) = False Then
            MsgBox("Email to send does not have a ""From"" field:" & rzEmailItem.ToString, , Nothing)
            Return PROC_CANCELLED
        End If

        Dim zstrFrom As String
        Dim zstrTo As String
        Dim zstrSubject As String
        Dim zstrBody As String
        Dim zMsg As CimeraMailMessage

        zstrFrom = rzEmailItem.Fields(mcstrFLDEmailFrom).Value
        If rstrOverrideToAddress <> "" Then
            zstrTo = rstrOverrideToAddress
        Else
            If rzEmailItem.Fields.Exists(mcstrFLDEmailTo) = False Then
                MsgBox("Email to send does not have a ""To"" field:" & rzEmailItem.ToString, , Nothing)
                Return PROC_CANCELLED
            Else
                zstrTo = rzEmailItem.Fields(mcstrFLDEmailTo).Value
            End If
        End If
        If rzEmailItem.Fields.Exists(mcstrFLDEmailSubject) = False Then
            MsgBox("Email to send does not have a ""Subject"" field:" & rzEmailItem.ToString, , Nothing)
            Return PROC_CANCELLED
        Else
            zstrSubject = rzEmailItem.Fields(mcstrFLDEmailSubject).Value
        End If
        If rzEmailItem.Fields.Exists(mcstrFLDEmailBody) = False Then
            MsgBox("Email to send does not have a ""Body"" field:" & rzEmailItem.ToString, , Nothing)
            Return PROC_CANCELLED
        Else
            zstrBody = rzEmailItem.Fields(mcstrFLDEmailBody).Value
        End If

        zMsg = New CimeraMailMessage
        zMsg.From = zstrFrom
        zMsg.To = zstrTo
        zMsg.Subject = zstrSubject
        zMsg.BodyFormat = MailFormat.Html
        zMsg.Body = zstrBody

        ' The link is made before sending, so an existing link between this email and the
        ' recipient stops the send entirely, and a link failure above RTN_WARNING also means no
        ' email goes out.
        intRet = CreateLink(rzEmailItem.ObjectID, rzCimeraObject.ObjectID, mcstrVLKCommunication, _
        ValidLink.eDirection.REVERSE, True, _
        zblnLinkExists, rzErr)

        If zblnLinkExists Then
            MsgBox("There is already a link between" & vbCrLf & _
               gzSession.Cache.ResolveObjectReferences(rzEmailItem.ToString) & vbCrLf & _
               "and" & vbCrLf & _
               gzSession.Cache.ResolveObjectReferences(rzCimeraObject.ToString), , Nothing)
            Return PROC_CANCELLED
        ElseIf intRet > RTN_SUCCESS Then
            'output to screen
            Call Form_ErrorDisplay.Display(rzErr)

            If intRet > RTN_WARNING Then
                Return PROC_FAILURE
            End If
        End If

        ' Sending is handed to the session; the email item stays linked to the recipient even if
        ' this step fails.
        intRet = gzSession.EmailCustomRequest(zMsg, rzErr)
        If intRet > RTN_SUCCESS Then
            'output to screen
            Call Form_ErrorDisplay.Display(rzErr)

            If intRet > RTN_WARNING Then
                Return PROC_FAILURE
            End If
        End If

    End Function
    ''' <summary>
    ''' True only when the selection is non-empty and every item is a NonVersionableCI carrying at
    ''' least one of the two address fields; one failing item rejects the whole selection. Only
    ''' field presence is checked, not content, so an empty address passes here and is caught later
    ''' in CreateEmailFromEmailTemplateAndItem.
    ''' </summary>
    Friend Shared Function CanSendEmailsTo( _
                                            ByVal rzUser As User, _
                                            ByVal rzPrivileges As MemberPrivileges, _
                                            ByVal rzCimeraObjects As CimeraObjects) As Boolean

        If rzCimeraObjects.Count = 0 Then Return False

        Dim intCounter As Integer
        Dim zCO As CimeraObject
        Dim zNVCI As NonVersionableCI

        For intCounter = 1 To rzCimeraObjects.Count
            zCO = rzCimeraObjects.Item(intCounter)

            If TypeOf zCO Is NonVersionableCI Then
                zNVCI = zCO
                If zNVCI.Fields.Exists(mcstrFLDCompanyEmail) = False AndAlso _
                    zNVCI.Fields.Exists(mcstrFLDPersonEmail1) = False Then
                    'we do not know where to send to
                    'there are no email fields
                    Return False
                End If
            Else
                Return False
            End If
        Next

        Return True

    End Function
    ''' <summary>
    ''' The company email field wins whenever it exists, even if it is empty, so the person email is
    ''' read only when the company field is absent; returns "" when neither field exists.
    ''' </summary>
    Friend Shared Function GetEmailAddress(ByVal zNVCIToEmailTo As NonVersionableCI) As String
        Dim zstrEmailAddress As String

        If zNVCIToEmailTo.Fields.Exists(mcstrFLDCompanyEmail) = True Then
            zstrEmailAddress = zNVCIToEmailTo.Fields(mcstrFLDCompanyEmail).Value

        ElseIf zNVCIToEmailTo.Fields.Exists(mcstrFLDPersonEmail1) = True Then
            zstrEmailAddress = zNVCIToEmailTo.Fields(mcstrFLDPersonEmail1).Value
        Else
            zstrEmailAddress = ""
        End If

        Return zstrEmailAddress

    End Function
End Class
