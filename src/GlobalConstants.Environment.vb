' Holds the keys for the operating-environment type: the shared CI field strings under shorter
' constant names, and its three links.
Partial Friend Module GlobalConstants
#Region "TYP:@OPER_ENV"
    Public Const gcstr_TYP_Environment As String = "TYP:@OPER_ENV"
#Region "FLD:@OPER_ENV"
    Public Const gcstr_FLD_Environment_name As String = "FLD:A$CINAME"
    Public Const gcstr_FLD_Environment_owner As String = "FLD:O$CIOWNER"
    Public Const gcstr_FLD_Environment_status As String = "FLD:O$CISTATUS"
    Public Const gcstr_FLD_Environment_description As String = "FLD:A$CIDESCRIPTION"
    Public Const gcstr_FLD_Environment_objid As String = "FLD:A$CIOBJID"
    Public Const gcstr_FLD_Environment_uid As String = "FLD:A$CIUID"
    Public Const gcstr_FLD_Environment_type As String = "FLD:O$CITYPE"
    Public Const gcstr_FLD_Environment_bucket As String = "FLD:O$CIBUCKET"
    Public Const gcstr_FLD_Environment_created As String = "FLD:A$CICREATED"
    Public Const gcstr_FLD_Environment_updated As String = "FLD:A$CIUPDATED"
#End Region
#Region "VLK:@OPER_ENV"
    ''' <summary>
    ''' Computer and NetworkDevice each hold this link name with ':R'.
    ''' </summary>
    Public Const gcstr_VLK_Environment_NetworkDevices As String = "VLK:@OPERENV_COMPRISES_NETWORKDEVICE:F"
    Public Const gcstr_VLK_Environment_Upgradedvia As String = "VLK:@EUR_UPGRADES_ENV:R"
    Public Const gcstr_VLK_Environment_InstalledSoftware As String = "VLK:@COMPUTERHOSTSREL:F"
#End Region
#End Region
End Module
