' Holds the keys for the product type at two levels, the product item and its versions, each with
' fields and links, plus the release statuses. Version fields and links mostly carry the same
' strings as Build's version constants, so the two version kinds share one set of keys. They
' differ in their release-date, release-note and source fields. They also differ in which suffix
' they hold on the build links.
Partial Friend Module GlobalConstants
#Region "TYP:@PRODUCT"
    Public Const gcstr_TYP_Product As String = "TYP:@PRODUCT"
#Region "FLD:@PRODUCT"
    Public Const gcstr_FLD_Product_CI_ciname As String = "FLD:A$CINAME"
    Public Const gcstr_FLD_Product_CI_ciowner As String = "FLD:O$CIOWNER"
    Public Const gcstr_FLD_Product_CI_cidescription As String = "FLD:A$CIDESCRIPTION"
    Public Const gcstr_FLD_Product_CI_ciobjid As String = "FLD:A$CIOBJID"
    Public Const gcstr_FLD_Product_CI_ciuid As String = "FLD:A$CIUID"
    Public Const gcstr_FLD_Product_CI_citype As String = "FLD:O$CITYPE"
    Public Const gcstr_FLD_Product_CI_cibucket As String = "FLD:O$CIBUCKET"
    Public Const gcstr_FLD_Product_CI_cicreated As String = "FLD:A$CICREATED"
    Public Const gcstr_FLD_Product_CI_ciupdated As String = "FLD:A$CIUPDATED"
    Public Const gcstr_FLD_Product_CI_notes As String = "FLD:T@NOTES"
#End Region
#Region "VLK:@PRODUCT"
    Public Const gcstr_VLK_Product_CI_ReportedIncidents As String = "VLK:@IRASSOCIATEDITEM:F"
    Public Const gcstr_VLK_Product_CI_ServicesrequiringthisProduct As String = "VLK:@SVC_REQ_SW:R"
    Public Const gcstr_VLK_Product_CI_ProductInterfaces As String = "VLK:@PRODUCT_INTERFACES:N"
#End Region
#Region "FLD:@PRODUCTVERSION"
    Public Const gcstr_FLD_Product_CIV_Release As String = "FLD:A$CIVERSIONNAME"
    Public Const gcstr_FLD_Product_CIV_ParentCI As String = "FLD:A$CIVCIID"
    Public Const gcstr_FLD_Product_CIV_Status As String = "FLD:O$CISTATUS"
    Public Const gcstr_FLD_Product_CIV_Description As String = "FLD:A$CIVERSIONDESCRIPTION"
    ''' <summary>
    ''' ItemID repeats the item-level object-id string, and Notes after it does the same, rather
    ''' than using version-specific keys.
    ''' </summary>
    Public Const gcstr_FLD_Product_CIV_ItemID As String = "FLD:A$CIOBJID"
    Public Const gcstr_FLD_Product_CIV_Created As String = "FLD:A$CIVERSIONCREATED"
    Public Const gcstr_FLD_Product_CIV_LastUpdated As String = "FLD:A$CIVERSIONUPDATED"
    Public Const gcstr_FLD_Product_CIV_Notes As String = "FLD:T@NOTES"
    ''' <summary>
    ''' Build versions have no matching assignee constant.
    ''' </summary>
    Public Const gcstr_FLD_Product_CIV_Assignee As String = "FLD:O$CIASSIGNEE"
    Public Const gcstr_FLD_Product_CIV_ReleaseDate As String = "FLD:A@PRODUCT_RELEASEDATE"
    Public Const gcstr_FLD_Product_CIV_ProductReleaseNote As String = "FLD:X@PRODUCT_PRN"
    ''' <summary>
    ''' This is a short numeric key, in the same form as PersonExternal's 'FLD:A3' and 'FLD:A4'.
    ''' </summary>
    Public Const gcstr_FLD_Product_CIV_SourceLocation As String = "FLD:A2"
#End Region
#Region "VLK:@PRODUCTVERSION"
    ''' <summary>
    ''' This has the same string as Build's Previousversions link.
    ''' </summary>
    Public Const gcstr_VLK_Product_CIV_Previousversions As String = "VLK:$HISTORY:F"
    Public Const gcstr_VLK_Product_CIV_ReportedIncidents As String = "VLK:@IRASSOCIATEDITEM:F"
    Public Const gcstr_VLK_Product_CIV_ReportedProblems As String = "VLK:@AFFBYPR:F"
    Public Const gcstr_VLK_Product_CIV_TechnicalChangesimplementedbythisProductRelease As String = "VLK:@PRODUCTER:F"
    Public Const gcstr_VLK_Product_CIV_ProblemsresolvedbythisProductRelease As String = "VLK:@PRODUCT_RESOLVES_PROBLEM:F"
    ''' <summary>
    ''' Build's CandidateforProductRelease holds this link name with ':R'. On the next link the
    ''' suffixes swap, with Build's DeliversRelease holding ':F'.
    ''' </summary>
    Public Const gcstr_VLK_Product_CIV_CandidateBuilds As String = "VLK:@RELEASE_CANDIDATE:F"
    Public Const gcstr_VLK_Product_CIV_DeliveredbyBuild As String = "VLK:@BUILD_DELIVERS_PRODUCT:R"
    Public Const gcstr_VLK_Product_CIV_InstalledOn As String = "VLK:@COMPUTERHOSTSREL:R"
    ''' <summary>
    ''' This has the same string as the item-level ProductInterfaces link, and both end in ':N'.
    ''' </summary>
    Public Const gcstr_VLK_Product_CIV_ProductInterfaces As String = "VLK:@PRODUCT_INTERFACES:N"
#End Region
#Region "STA: Product"
    ''' <summary>
    ''' Proposed, Withdrawn and Planned have the same text as Build's statuses, while the
    ''' pending-approval, approved, released and retired keys occur only here.
    ''' </summary>
    Public Const gcstr_STA_Product_Proposed As String = "STA:@15"
    Public Const gcstr_STA_Product_Withdrawn As String = "STA:@6"
    Public Const gcstr_STA_Product_Planned As String = "STA:@16"
    Public Const gcstr_STA_Product_Pending_Approval As String = "STA:@17"
    Public Const gcstr_STA_Product_Release_Approved As String = "STA:@18"
    Public Const gcstr_STA_Product_Released As String = "STA:@19"
    Public Const gcstr_STA_Product_Retired As String = "STA:@20"
#End Region
#End Region
End Module
