' Holds the keys for the incident type ('@IR'): its fields, its links to customers, affected
' items, problems, technical changes and communications, and its statuses.
Partial Friend Module GlobalConstants
#Region "TYP:@IR"
    Public Const gcstr_TYP_Incident As String = "TYP:@IR"
#Region "FLD:@IR"
    Public Const gcstr_FLD_IR_ciname As String = "FLD:A$CINAME"
    Public Const gcstr_FLD_IR_title As String = "FLD:A@TITLE"   'Primary short description
    Public Const gcstr_FLD_IR_ciowner As String = "FLD:O$CIOWNER"
    Public Const gcstr_FLD_IR_cistatus As String = "FLD:O$CISTATUS"
    Public Const gcstr_FLD_IR_ciobjid As String = "FLD:A$CIOBJID"
    Public Const gcstr_FLD_IR_ciuid As String = "FLD:A$CIUID"
    Public Const gcstr_FLD_IR_citype As String = "FLD:O$CITYPE"
    Public Const gcstr_FLD_IR_cibucket As String = "FLD:O$CIBUCKET"
    Public Const gcstr_FLD_IR_cicreated As String = "FLD:A$CICREATED"
    Public Const gcstr_FLD_IR_ciupdated As String = "FLD:A$CIUPDATED"
    Public Const gcstr_FLD_IR_raisedby As String = "FLD:O@RAISEDBY"
    Public Const gcstr_FLD_IR_ciassignee As String = "FLD:O$CIASSIGNEE"
    Public Const gcstr_FLD_IR_desc As String = "FLD:T@IR_DESC"
    Public Const gcstr_FLD_IR_supportingfiles As String = "FLD:X@IR_SUPPORTINGFILES"
    Public Const gcstr_FLD_IR_impact As String = "FLD:A@IR_IMPACT"
    Public Const gcstr_FLD_IR_urgency As String = "FLD:A@IR_URGENCY"
    Public Const gcstr_FLD_IR_priority As String = "FLD:A@IR_PRIORITY"
    Public Const gcstr_FLD_IR_category As String = "FLD:A@IR_CATEGORY"
    ''' <summary>
    ''' This is one of three fields with 'H' after 'FLD:', along with Problem's and
    ''' TechnicalChange's progress fields.
    ''' </summary>
    Public Const gcstr_FLD_IR_investigation As String = "FLD:H@INVESTIGATION"
    Public Const gcstr_FLD_IR_resulotion As String = "FLD:T@IR_RESULOTION"
    Public Const gcstr_FLD_IR_resolvedby As String = "FLD:O@IR_RESOLVEDBY"
    Public Const gcstr_FLD_IR_notes As String = "FLD:T@NOTES"
#End Region
#Region "VLK:@IR"
    Public Const gcstr_VLK_IR_CustomerwhoRaisedtheIR As String = "VLK:@IRCUSTOMER:R"
    ''' <summary>
    ''' Build, Computer, NetworkDevice and Product hold this link name with ':F'.
    ''' </summary>
    Public Const gcstr_VLK_IR_AffectedItem As String = "VLK:@IRASSOCIATEDITEM:R"
    Public Const gcstr_VLK_IR_InvestigatedbyProblem As String = "VLK:@IRPR:F"
    Public Const gcstr_VLK_IR_CausesTechnicalChange As String = "VLK:@ERDRIVER:F"
    Public Const gcstr_VLK_IR_Communications As String = "VLK:@COMMUNICATION:F"
#End Region
#Region "STA:IR"
    ''' <summary>
    ''' Open and Closed have the same text as Problem's and TechnicalChange's keys of those names.
    ''' The numbers are not in declared order, so nothing here implies a sequence between statuses.
    ''' </summary>
    Public Const gcstr_STA_IR_Open As String = "STA:@1"
    Public Const gcstr_STA_IR_In_Investigation As String = "STA:@12"
    Public Const gcstr_STA_IR_Resolved As String = "STA:@11"
    Public Const gcstr_STA_IR_Closed As String = "STA:@5"
    Public Const gcstr_STA_IR_Pending As String = "STA:@14"
    Public Const gcstr_STA_IR_Awaiting_Resolution As String = "STA:@13"
#End Region
#End Region
End Module
