' Holds the string keys for the build type: its type key, the fields of a build item and of its
' versions, the link keys, and the status keys. Each key is a Const in a Friend partial module, so
' any file in the assembly can use it without qualifying it. Each name must be unique across every
' partial file of GlobalConstants. Where two constants hold the same text, such as the item and
' version notes fields, code that receives the value cannot tell which constant produced it.
Partial Friend Module GlobalConstants
#Region "TYP:@BUILD"
    Public Const gcstr_TYP_Build As String = "TYP:@BUILD"
#Region "FLD:@BUILD"
    Public Const gcstr_FLD_Build_CI_ciname As String = "FLD:A$CINAME"
    Public Const gcstr_FLD_Build_CI_ciowner As String = "FLD:O$CIOWNER"
    Public Const gcstr_FLD_Build_CI_cidescription As String = "FLD:A$CIDESCRIPTION"
    Public Const gcstr_FLD_Build_CI_ciobjid As String = "FLD:A$CIOBJID"
    Public Const gcstr_FLD_Build_CI_ciuid As String = "FLD:A$CIUID"
    Public Const gcstr_FLD_Build_CI_citype As String = "FLD:O$CITYPE"
    Public Const gcstr_FLD_Build_CI_cibucket As String = "FLD:O$CIBUCKET"
    Public Const gcstr_FLD_Build_CI_cicreated As String = "FLD:A$CICREATED"
    Public Const gcstr_FLD_Build_CI_ciupdated As String = "FLD:A$CIUPDATED"
    Public Const gcstr_FLD_Build_CI_notes As String = "FLD:T@NOTES"
#End Region
#Region "VLK:@BUILD"
    Public Const gcstr_VLK_Build_CI_ReportedIncidents As String = "VLK:@IRASSOCIATEDITEM:F"
#End Region
#Region "FLD:@BUILDVERSION"
    ''' <summary>
    ''' Most version fields use CIVERSION names, but ItemID and Notes repeat the item-level strings,
    ''' so the same field text serves both levels.
    ''' </summary>
    Public Const gcstr_FLD_Build_CIV_ReleaseBuild As String = "FLD:A$CIVERSIONNAME"
    Public Const gcstr_FLD_Build_CIV_ParentCI As String = "FLD:A$CIVCIID"
    Public Const gcstr_FLD_Build_CIV_Status As String = "FLD:O$CISTATUS"
    Public Const gcstr_FLD_Build_CIV_Description As String = "FLD:A$CIVERSIONDESCRIPTION"
    Public Const gcstr_FLD_Build_CIV_ItemID As String = "FLD:A$CIOBJID"
    Public Const gcstr_FLD_Build_CIV_Created As String = "FLD:A$CIVERSIONCREATED"
    Public Const gcstr_FLD_Build_CIV_LastUpdated As String = "FLD:A$CIVERSIONUPDATED"
    Public Const gcstr_FLD_Build_CIV_Notes As String = "FLD:T@NOTES"
    Public Const gcstr_FLD_Build_CIV_ReleaseDate As String = "FLD:A@BUILD_RELEASEDATE"
    Public Const gcstr_FLD_Build_CIV_BuildReleaseNote As String = "FLD:X@BUILD_BRN"
    Public Const gcstr_FLD_Build_CIV_InstallationFilesandPackages As String = "FLD:X@INSTALLATIONFILES"
    Public Const gcstr_FLD_Build_CIV_LocationofPackages As String = "FLD:A@DSL"
#End Region
#Region "VLK:@BUILDVERSION"
    Public Const gcstr_VLK_Build_CIV_Previousversions As String = "VLK:$HISTORY:F"
    ''' <summary>
    ''' This has the same text as the item-level ReportedIncidents link and the Computer,
    ''' NetworkDevice and Product ones. Incident holds this link name with ':R' instead.
    ''' </summary>
    Public Const gcstr_VLK_Build_CIV_ReportedIncidents As String = "VLK:@IRASSOCIATEDITEM:F"
    Public Const gcstr_VLK_Build_CIV_ReportedProblems As String = "VLK:@AFFBYPR:F"
    Public Const gcstr_VLK_Build_CIV_TechnicalChangesimplementedbythisProductBuild As String = "VLK:@PRODUCTER:F"
    Public Const gcstr_VLK_Build_CIV_ProblemsresolvedbythisProductBuild As String = "VLK:@PRODUCT_RESOLVES_PROBLEM:F"
    ''' <summary>
    ''' This ends in ':R' here, while Product's CandidateBuilds holds the same link name with ':F'.
    ''' DeliversRelease pairs the same way in reverse, so a changed link name has to change in both
    ''' files.
    ''' </summary>
    Public Const gcstr_VLK_Build_CIV_CandidateforProductRelease As String = "VLK:@RELEASE_CANDIDATE:R"
    Public Const gcstr_VLK_Build_CIV_DeliversRelease As String = "VLK:@BUILD_DELIVERS_PRODUCT:F"
    Public Const gcstr_VLK_Build_CIV_Included As String = "VLK:@BUILD_INCLUDES:F"
    Public Const gcstr_VLK_Build_CIV_Required As String = "VLK:@BUILD_REQUIRES:F"
    ''' <summary>
    ''' Computer and Environment hold COMPUTERHOSTSREL with ':F', and Product versions hold it with
    ''' ':R' as here.
    ''' </summary>
    Public Const gcstr_VLK_Build_CIV_InstalledOn As String = "VLK:@COMPUTERHOSTSREL:R"
    Public Const gcstr_VLK_Build_CIV_BuildupgradesEnvironmentsviaEURs As String = "VLK:@BUILD_UPGRADESVIA_EUR:F"
#End Region
#Region "STA: Build"
    ''' <summary>
    ''' Proposed, Withdrawn and Planned have the same text as Product's statuses of those names, and
    ''' Withdrawn also matches TechnicalChange's, so a test against one of these values matches all
    ''' of them.
    ''' </summary>
    Public Const gcstr_STA_Build_Proposed As String = "STA:@15"
    Public Const gcstr_STA_Build_Withdrawn As String = "STA:@6"
    Public Const gcstr_STA_Build_Planned As String = "STA:@16"
    Public Const gcstr_STA_Build_Built As String = "STA:@21"
    Public Const gcstr_STA_Build_In_Test As String = "STA:@22"
    Public Const gcstr_STA_Build_Failed As String = "STA:@24"
    ''' <summary>
    ''' Unlike the other build statuses, this value has no '@' after 'STA:', so it must be used
    ''' exactly as written.
    ''' </summary>
    Public Const gcstr_STA_Build_Superceded As String = "STA:9"
    Public Const gcstr_STA_Build_SignedOff As String = "STA:@23"
#End Region
#End Region
End Module
