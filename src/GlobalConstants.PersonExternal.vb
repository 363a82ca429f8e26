' Holds the keys for the external-person type: the shared CI fields, the contact fields, the
' links, and the statuses. The region is labelled without an underscore, but the type value is
' '@PERSON_EXTERNAL'. Two fields sit in the hidden-fields region. The salutation, company, role
' and attachment fields come after that region closes, so they lie outside it.
Partial Friend Module GlobalConstants
#Region "TYP:@PERSONEXTERNAL"
    Public Const gcstr_TYP_PersonExternal As String = "TYP:@PERSON_EXTERNAL"
#Region "FLD:@PERSONEXTERNAL"
    Public Const gcstr_FLD_PersonExternal_ciname As String = "FLD:A$CINAME"
    Public Const gcstr_FLD_PersonExternal_ciobjid As String = "FLD:A$CIOBJID"
    Public Const gcstr_FLD_PersonExternal_ciuid As String = "FLD:A$CIUID"
    Public Const gcstr_FLD_PersonExternal_citype As String = "FLD:O$CITYPE"
    Public Const gcstr_FLD_PersonExternal_cibucket As String = "FLD:O$CIBUCKET"
    Public Const gcstr_FLD_PersonExternal_cicreated As String = "FLD:A$CICREATED"
    Public Const gcstr_FLD_PersonExternal_ciupdated As String = "FLD:A$CIUPDATED"
    Public Const gcstr_FLD_PersonExternal_person_address As String = "FLD:A@PERSON_ADDRESS"
    Public Const gcstr_FLD_PersonExternal_person_postcode As String = "FLD:A@PERSON_POSTCODE"
    Public Const gcstr_FLD_PersonExternal_person_phoneno As String = "FLD:A@PERSON_PHONENO"
    Public Const gcstr_FLD_PersonExternal_person_phoneNoOther As String = "FLD:A@PERSON_PHONENO2"
    ''' <summary>
    ''' This key, like the web2, salutation, company and role keys below, has no '@' after the 'A',
    ''' so each must be written exactly as shown.
    ''' </summary>
    Public Const gcstr_FLD_PersonExternal_person_phoneNoOtherDesc As String = "FLD:APERSON_PHONENO2DESC"
    Public Const gcstr_FLD_PersonExternal_person_mobile As String = "FLD:A@PERSON_MOBILE"
    Public Const gcstr_FLD_PersonExternal_person_email1 As String = "FLD:A@PERSON_EMAIL1"
    Public Const gcstr_FLD_PersonExternal_person_email2 As String = "FLD:A@PERSON_EMAIL2"
    Public Const gcstr_FLD_PersonExternal_person_email3 As String = "FLD:A@PERSON_EMAIL3"
    Public Const gcstr_FLD_PersonExternal_person_web As String = "FLD:A@PERSON_WEB"
    Public Const gcstr_FLD_PersonExternal_person_web2 As String = "FLD:APERSON_WEB2"
    Public Const gcstr_FLD_PersonExternal_person_faxno As String = "FLD:A@PERSON_FAXNO"
    Public Const gcstr_FLD_PersonExternal_person_notes As String = "FLD:T@PERSON_NOTES"
#Region "hidden fields"
    Public Const gcstr_FLD_PersonExternal_cistatus As String = "FLD:O$CISTATUS"
    Public Const gcstr_FLD_PersonExternal_ciowner As String = "FLD:O$CIOWNER"
#End Region 'hidden fields used to create field masters for Kbase tablues and maintained by the scheduler object
    Public Const gcstr_FLD_PersonExternal_PersonSalutation As String = "FLD:APERSONSALUTATION"
    ''' <summary>
    ''' These are short numeric keys, and Product's SourceLocation uses 'FLD:A2' in the same form.
    ''' </summary>
    Public Const gcstr_FLD_PersonExternal_CompanyorOrganisation As String = "FLD:A3"
    Public Const gcstr_FLD_PersonExternal_RoleInCompany As String = "FLD:A4"
    Public Const gcstr_FLD_PersonExternal_attachment As String = "FLD:X@ATTACHMENT"
#End Region
#Region "VLK:@PERSON_EXTERNAL"
    Public Const gcstr_VLK_PersonExternal_Communications As String = "VLK:@COMMUNICATION:F"
    Public Const gcstr_VLK_PersonExternal_Notes As String = "VLK:@HASNOTES:F"
    Public Const gcstr_VLK_PersonExternal_Tasks As String = "VLK:@HASTASKS:F"
    ''' <summary>
    ''' Company's ContactswithintheOrganisation holds this link name with ':F'.
    ''' </summary>
    Public Const gcstr_VLK_PersonExternal_EmployedbyOrganisation As String = "VLK:@ORGANISATION_EMPLOYS_PERSON:R"
    ''' <summary>
    ''' This has the same string as Company's campaign link.
    ''' </summary>
    Public Const gcstr_VLK_PersonExternal_Marketingcampaignthispersonwascontactedvia As String = "VLK:1:R"
    Public Const gcstr_VLK_PersonExternal_Incidentsraisedbythisperson As String = "VLK:@IRCUSTOMER:F"
#End Region
#Region "STA:PersonExternal"
    Public Const gcstr_STA_PersonExternal_Current As String = "STA:1"
    Public Const gcstr_STA_PersonExternal_Unable_to_contact As String = "STA:5"
    Public Const gcstr_STA_PersonExternal_Do_not_contact As String = "STA:6"
    Public Const gcstr_STA_PersonExternal_Waiting_to_Contact As String = "STA:1014"
    Public Const gcstr_STA_PersonExternal_No_further_action_required As String = "STA:1015"
    Public Const gcstr_STA_PersonExternal_Task_Pending As String = "STA:1016"
#End Region
#End Region
End Module
