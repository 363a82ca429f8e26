' Holds the keys for the problem type ('@PR'). Its fields cover description, workaround and
' progress, each with a file field. Its links reach affected items, incidents, other problems,
' technical changes and product versions, and it also holds its statuses.
Partial Friend Module GlobalConstants
#Region "TYP:@PR (Problem)"
    Public Const gcstr_TYP_Problem As String = "TYP:@PR"
#Region "FLD:@PR"
    Public Const gcstr_FLD_Problem_CI_ciname As String = "FLD:A$CINAME"
    Public Const gcstr_FLD_Problem_CI_title As String = "FLD:A@TITLE"   'Primary short description
    Public Const gcstr_FLD_Problem_CI_ciowner As String = "FLD:O$CIOWNER"
    Public Const gcstr_FLD_Problem_CI_cistatus As String = "FLD:O$CISTATUS"
    Public Const gcstr_FLD_Problem_CI_ciobjid As String = "FLD:A$CIOBJID"
    Public Const gcstr_FLD_Problem_CI_ciuid As String = "FLD:A$CIUID"
    Public Const gcstr_FLD_Problem_CI_citype As String = "FLD:O$CITYPE"
    Public Const gcstr_FLD_Problem_CI_cibucket As String = "FLD:O$CIBUCKET"
    Public Const gcstr_FLD_Problem_CI_cicreated As String = "FLD:A$CICREATED"
    Public Const gcstr_FLD_Problem_CI_ciupdated As String = "FLD:A$CIUPDATED"
    Public Const gcstr_FLD_Problem_CI_ciassignee As String = "FLD:O$CIASSIGNEE"
    Public Const gcstr_FLD_Problem_CI_pr_Priority As String = "FLD:A@PROBLEMPRIORITY"   'Primary
    Public Const gcstr_FLD_Problem_CI_pr_raisedby As String = "FLD:O@PR_RAISEDBY"
    ''' <summary>
    ''' This is the only field key in these files with a 'B' after 'FLD:'.
    ''' </summary>
    Public Const gcstr_FLD_Problem_CI_pr_isworkaround As String = "FLD:B@PR_ISWORKAROUND"
    Public Const gcstr_FLD_Problem_CI_pr_fulldesc As String = "FLD:T@PR_FULLDESC"
    Public Const gcstr_FLD_Problem_CI_pr_probfiles As String = "FLD:X@PR_PROBFILES"
    ''' <summary>
    ''' This shares the 'H' form with IR's investigation field and TechnicalChange's progress field.
    ''' </summary>
    Public Const gcstr_FLD_Problem_CI_pr_progress As String = "FLD:H@PR_PROGRESS"
    Public Const gcstr_FLD_Problem_CI_pr_progressfiles As String = "FLD:X@PR_PROGRESSFILES"
    Public Const gcstr_FLD_Problem_CI_pr_workaround As String = "FLD:T@PR_WORKAROUND"
    Public Const gcstr_FLD_Problem_CI_pr_workfiles As String = "FLD:X@PR_WORKFILES"
#End Region
#Region "VLK:@PR"
    Public Const gcstr_VLK_Problem_CI_AffectedItems As String = "VLK:@AFFBYPR:R"
    Public Const gcstr_VLK_Problem_CI_AssociatedIncidents As String = "VLK:@IRPR:R"
    Public Const gcstr_VLK_Problem_CI_RelatedProblems As String = "VLK:@PRPR:N"
    ''' <summary>
    ''' This has the same text as IR's CausesTechnicalChange and TechnicalChange's
    ''' ImplementsTechnicalChanges. TechnicalChange holds the name with ':R' as Raisedinreponseto.
    ''' </summary>
    Public Const gcstr_VLK_Problem_CI_ERs_raised As String = "VLK:@ERDRIVER:F"
    ''' <summary>
    ''' Build and Product versions hold this link name with ':F'.
    ''' </summary>
    Public Const gcstr_VLK_Problem_CI_Problemplannedforresolutionin As String = "VLK:@PRODUCT_RESOLVES_PROBLEM:R"
#End Region
#Region "STA:PR"
    ''' <summary>
    ''' Open, Assigned, Awaiting_Testing and Closed have the same text as TechnicalChange's keys,
    ''' and Open and Closed also match IR's.
    ''' </summary>
    Public Const gcstr_STA_Problem_Open As String = "STA:@1"
    Public Const gcstr_STA_Problem_Assigned As String = "STA:@7"
    Public Const gcstr_STA_Problem_Awaiting_Testing As String = "STA:@44"
    Public Const gcstr_STA_Problem_On_Hold As String = "STA:@45"
    Public Const gcstr_STA_Problem_Closed As String = "STA:@5"
    Public Const gcstr_STA_Problem_In_Testing As String = "STA:@43"
    Public Const gcstr_STA_Problem_Diagnosed As String = "STA:@10"
    Public Const gcstr_STA_Problem_Accepted As String = "STA:@8"
    Public Const gcstr_STA_Problem_Rejected As String = "STA:@9"
#End Region
#End Region
End Module
