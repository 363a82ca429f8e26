' Holds the keys for the technical-change type ('@ER'). Its fields cover requirement, impact,
' approval, implementation, backout and progress, and most are paired with a file field. It also
' holds the links and the statuses.
Partial Friend Module GlobalConstants
#Region "TYP:@ER"
    Public Const gcstr_TYP_TechnicalChange As String = "TYP:@ER"
#Region "FLD:@ER"
    Public Const gcstr_FLD_TechnicalChange_CI_ciname As String = "FLD:A$CINAME"
    Public Const gcstr_FLD_TechnicalChange_CI_title As String = "FLD:A@TITLE"   'Primary short description
    Public Const gcstr_FLD_TechnicalChange_CI_ciowner As String = "FLD:O$CIOWNER"
    Public Const gcstr_FLD_TechnicalChange_CI_cistatus As String = "FLD:O$CISTATUS"
    Public Const gcstr_FLD_TechnicalChange_CI_ciobjid As String = "FLD:A$CIOBJID"
    Public Const gcstr_FLD_TechnicalChange_CI_ciuid As String = "FLD:A$CIUID"
    Public Const gcstr_FLD_TechnicalChange_CI_citype As String = "FLD:O$CITYPE"
    Public Const gcstr_FLD_TechnicalChange_CI_cibucket As String = "FLD:O$CIBUCKET"
    Public Const gcstr_FLD_TechnicalChange_CI_cicreated As String = "FLD:A$CICREATED"
    Public Const gcstr_FLD_TechnicalChange_CI_ciupdated As String = "FLD:A$CIUPDATED"
    Public Const gcstr_FLD_TechnicalChange_CI_raisedby As String = "FLD:O@RAISEDBY"
    Public Const gcstr_FLD_TechnicalChange_CI_ciassignee As String = "FLD:O$CIASSIGNEE"
    Public Const gcstr_FLD_TechnicalChange_CI_appnotes As String = "FLD:T@APPNOTES"
    Public Const gcstr_FLD_TechnicalChange_CI_appdocs As String = "FLD:X@APPDOCS"
    Public Const gcstr_FLD_TechnicalChange_CI_backoutnotes As String = "FLD:T@BACKOUTNOTES"
    Public Const gcstr_FLD_TechnicalChange_CI_backoutdocs As String = "FLD:X@BACKOUTDOCS"
    ''' <summary>
    ''' The impact field and its docs field differ only in the letter after 'FLD:', 'T' against 'X',
    ''' and the requirement pair below does the same, so that letter alone tells each pair apart.
    ''' </summary>
    Public Const gcstr_FLD_TechnicalChange_CI_impact As String = "FLD:T@IMPACT"
    Public Const gcstr_FLD_TechnicalChange_CI_impactdocs As String = "FLD:X@IMPACT"
    Public Const gcstr_FLD_TechnicalChange_CI_implnotes As String = "FLD:T@IMPLNOTES"
    Public Const gcstr_FLD_TechnicalChange_CI_impldocs As String = "FLD:X@IMPLDOCS"
    Public Const gcstr_FLD_TechnicalChange_CI_requirement As String = "FLD:T@REQUIREMENT"
    Public Const gcstr_FLD_TechnicalChange_CI_requirementdocs As String = "FLD:X@REQUIREMENT"
    Public Const gcstr_FLD_TechnicalChange_CI_requireddate As String = "FLD:A@REQUIREDDATE"
    Public Const gcstr_FLD_TechnicalChange_CI_progress As String = "FLD:H@PROGRESS"
    Public Const gcstr_FLD_TechnicalChange_CI_progressfiles As String = "FLD:X@PROGRESSFILES"
#End Region
#Region "VLK:@ER"
    Public Const gcstr_VLK_TechnicalChange_CI_Release As String = "VLK:@RELEASE_INCLUDES:R"
    Public Const gcstr_VLK_TechnicalChange_CI_Raisedinreponseto As String = "VLK:@ERDRIVER:R"
    Public Const gcstr_VLK_TechnicalChange_CI_ImplementsTechnicalChanges As String = "VLK:@ERDRIVER:F"
    Public Const gcstr_VLK_TechnicalChange_CI_ImplementedbyProductRelease_ProductBuild As String = "VLK:@PRODUCTER:R"
#End Region
#Region "STA:ER"
    Public Const gcstr_STA_TechnicalChange_Open As String = "STA:@1"
    Public Const gcstr_STA_TechnicalChange_Withdrawn As String = "STA:@6"
    Public Const gcstr_STA_TechnicalChange_Assessed As String = "STA:@2"
    Public Const gcstr_STA_TechnicalChange_Awaiting_Testing As String = "STA:@44"
    Public Const gcstr_STA_TechnicalChange_Assigned As String = "STA:@7"
    Public Const gcstr_STA_TechnicalChange_Approved As String = "STA:@3"
    Public Const gcstr_STA_TechnicalChange_Implemented_In_Testing As String = "STA:@4"
    Public Const gcstr_STA_TechnicalChange_Closed As String = "STA:@5"
#End Region
#End Region
End Module
