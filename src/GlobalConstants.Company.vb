' Holds the keys for the customer type, whose type string is '@CUSTOMER' although the constants
' are named Company. It covers the shared CI fields, the contact, account and mailshot fields, and
' the links, and it declares no status keys. The common CI field strings are the same text used by
' every other type in GlobalConstants, while the rest belong to this type alone.
Partial Friend Module GlobalConstants
#Region "TYP:@Customer"
Public Const gcstr_TYP_Company As String = "TYP:@CUSTOMER"
#Region "FLD:@Customer"
Public Const gcstr_FLD_Company_ciname As String = "FLD:A$CINAME"
Public Const gcstr_FLD_Company_cidescription As String = "FLD:A$CIDESCRIPTION"
Public Const gcstr_FLD_Company_account_name As String = "FLD:A@ACCOUNT_NAME"   'Primary
Public Const gcstr_FLD_Company_account_sortcode As String = "FLD:A@ACCOUNT_SORTCODE"   'Primary
Public Const gcstr_FLD_Company_ciobjid As String = "FLD:A$CIOBJID"
Public Const gcstr_FLD_Company_ciuid As String = "FLD:A$CIUID"
Public Const gcstr_FLD_Company_citype As String = "FLD:O$CITYPE"
Public Const gcstr_FLD_Company_cibucket As String = "FLD:O$CIBUCKET"
Public Const gcstr_FLD_Company_cicreated As String = "FLD:A$CICREATED"
Public Const gcstr_FLD_Company_ciupdated As String = "FLD:A$CIUPDATED"
Public Const gcstr_FLD_Company_customernotes As String = "FLD:T@CUSTOMERNOTES"
Public Const gcstr_FLD_Company_address As String = "FLD:A@ADDRESS"
Public Const gcstr_FLD_Company_postcode As String = "FLD:A@POSTCODE"
Public Const gcstr_FLD_Company_telno As String = "FLD:A@TELNO"
Public Const gcstr_FLD_Company_mobilephone As String = "FLD:A@MOBILEPHONE"
Public Const gcstr_FLD_Company_email As String = "FLD:A@EMAIL"
Public Const gcstr_FLD_Company_EmailSubjectPrefix As String = "FLD:A@EMAILSUBJECTPREFIX"
Public Const gcstr_FLD_Company_faxno As String = "FLD:A@FAXNO"
Public Const gcstr_FLD_Company_web As String = "FLD:A@WEB"
Public Const gcstr_FLD_Company_Web2 As String = "FLD:A@WEB2"
Public Const gcstr_FLD_Company_primarycontact As String = "FLD:A@PRIMARYCONTACT"
Public Const gcstr_FLD_Company_contact1role As String = "FLD:A@CONTACT1ROLE"
#Region "hidden fields"
Public Const gcstr_FLD_Company_ciowner As String = "FLD:O$CIOWNER"

''' <summary>
''' This key has no '@' after the 'A', unlike most of its neighbours, so it must stay exactly as
''' written.
''' </summary>
Public Const gcstr_FLD_Company_3rdPartySalutation As String = "FLD:A3RDPARTYSALUTATION"
Public Const gcstr_FLD_Company_ciassignee As String = "FLD:O$CIASSIGNEE"
Public Const gcstr_FLD_Company_CompletedMailshots As String = "FLD:X@MAILSHOTS"
Public Const gcstr_FLD_Company_UKStaffCount As String = "FLD:A@UKSTAFF"
Public Const gcstr_FLD_Company_ITStaffCount As String = "FLD:A@ITSTAFF"
''' <summary>
''' This is the only field key in these files with an 'I' after 'FLD:'.
''' </summary>
Public Const gcstr_FLD_Company_ComputerCount As String = "FLD:I@COMPUTERS"
Public Const gcstr_FLD_Company_cistatus As String = "FLD:O$CISTATUS"
Public Const gcstr_FLD_Company_attachment As String = "FLD:X@ATTACHMENT"
Public Const gcstr_FLD_Company_contactscontinued As String = "FLD:T@CONTACTSCONTINUED"
Public Const gcstr_FLD_Company_account_number As String = "FLD:A@ACCOUNT_NUMBER"
#End Region 'hidden fields used to create field masters for Kbase tables and maintained by the scheduler object
#End Region
#Region "VLK:@Customer"
''' <summary>
''' This has the same text as the IR and PersonExternal Communications links, and the Communication
''' type holds the name with ':R'.
''' </summary>
Public Const gcstr_VLK_Company_Communications As String = "VLK:@COMMUNICATION:F"
Public Const gcstr_VLK_Company_Notes As String = "VLK:@HASNOTES:F"
Public Const gcstr_VLK_Company_Tasks As String = "VLK:@HASTASKS:F"
''' <summary>
''' PersonExternal's EmployedbyOrganisation holds this link name with ':R'.
''' </summary>
Public Const gcstr_VLK_Company_ContactswithintheOrganisation As String = "VLK:@ORGANISATION_EMPLOYS_PERSON:F"
Public Const gcstr_VLK_Company_ConsumedServices As String = "VLK:@SERVICECONSUMER:F"
Public Const gcstr_VLK_Company_Sales As String = "VLK:@SALES_TO_CUST:F"
''' <summary>
''' This has the same text as PersonExternal's marketing-campaign link, so both types share one key.
''' </summary>
Public Const gcstr_VLK_Company_Campaign As String = "VLK:1:R"
Public Const gcstr_VLK_Company_Incidentsraisedbythiscompany As String = "VLK:CUSTOMER:F"
#End Region
#End Region
End Module
