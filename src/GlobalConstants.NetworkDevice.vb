' Holds the keys for the network-device type. Its field values match Computer's shared CI and
' network fields under shorter constant names, and every link value here also appears in Computer.
Partial Friend Module GlobalConstants
#Region "TYP:@NETWORKDEVICE"
Public Const gcstr_TYP_NetworkDevice As String = "TYP:@NETWORKDEVICE"
#Region "FLD:@NETWORKDEVICE"
''' <summary>
''' The constant names drop the 'ci' prefix, but the strings are the same CI field keys used by the
''' other types.
''' </summary>
Public Const gcstr_FLD_NetworkDevice_name As String = "FLD:A$CINAME"
Public Const gcstr_FLD_NetworkDevice_owner As String = "FLD:O$CIOWNER" 'Team
Public Const gcstr_FLD_NetworkDevice_status As String = "FLD:O$CISTATUS"   'Primary
Public Const gcstr_FLD_NetworkDevice_description As String = "FLD:A$CIDESCRIPTION"   'Primary
Public Const gcstr_FLD_NetworkDevice_objid As String = "FLD:A$CIOBJID"
Public Const gcstr_FLD_NetworkDevice_uid As String = "FLD:A$CIUID"
Public Const gcstr_FLD_NetworkDevice_type As String = "FLD:O$CITYPE"
Public Const gcstr_FLD_NetworkDevice_bucket As String = "FLD:O$CIBUCKET"
Public Const gcstr_FLD_NetworkDevice_created As String = "FLD:A$CICREATED"
Public Const gcstr_FLD_NetworkDevice_updated As String = "FLD:A$CIUPDATED"
Public Const gcstr_FLD_NetworkDevice_notes As String = "FLD:T@NOTES" 'Notes
Public Const gcstr_FLD_NetworkDevice_assetnumber As String = "FLD:A@ASSETNUMBER"   'Primary
Public Const gcstr_FLD_NetworkDevice_ipaddress As String = "FLD:A@IPADDRESS"
Public Const gcstr_FLD_NetworkDevice_netbios As String = "FLD:A@NETBIOS"
Public Const gcstr_FLD_NetworkDevice_attachment As String = "FLD:X@ATTACHMENT"
#End Region
#Region "VLK:@NETWORKDEVICE"
Public Const gcstr_VLK_NetworkDevice_ReportedIncidents As String = "VLK:@IRASSOCIATEDITEM:F"
Public Const gcstr_VLK_NetworkDevice_ReportedProblems As String = "VLK:@AFFBYPR:F"
Public Const gcstr_VLK_NetworkDevice_HardwareType As String = "VLK:@HWINSTANCE:R"
Public Const gcstr_VLK_NetworkDevice_Location As String = "VLK:@LOCATION_HOSTS_HARDWARE:R"
Public Const gcstr_VLK_NetworkDevice_Allocatedto As String = "VLK:@ALLOCATED_HARDWARE:R"
Public Const gcstr_VLK_NetworkDevice_RequiredforServices As String = "VLK:@SVC_REQ_HW:R"
Public Const gcstr_VLK_NetworkDevice_IPAddresses As String = "VLK:1008:F"
Public Const gcstr_VLK_NetworkDevice_DNSName_derivable As String = "VLK:1009:F"
''' <summary>
''' This ends in ':N', as do Problem's RelatedProblems and Product's ProductInterfaces links, rather
''' than ':F' or ':R'.
''' </summary>
Public Const gcstr_VLK_NetworkDevice_NetworkConnections As String = "VLK:@NETWORKCONNECTION:N"
''' <summary>
''' Environment's NetworkDevices link holds this same link name with ':F'.
''' </summary>
Public Const gcstr_VLK_NetworkDevice_Environment As String = "VLK:@OPERENV_COMPRISES_NETWORKDEVICE:R"
#End Region
#End Region
End Module
