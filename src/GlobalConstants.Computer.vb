' Holds the keys for the computer type: the shared CI fields, the hardware and network fields, and
' the links. Most field and link strings are identical to NetworkDevice's. This type adds
' processor, memory and disk fields and the installed-software link.
Partial Friend Module GlobalConstants
#Region "TYP:@COMPUTER"
Public Const gcstr_TYP_Computer As String = "TYP:@COMPUTER"
#Region "FLD:@COMPUTER"
Public Const gcstr_FLD_Computer_ciname As String = "FLD:A$CINAME"
Public Const gcstr_FLD_Computer_ciowner As String = "FLD:O$CIOWNER" 'Team
Public Const gcstr_FLD_Computer_cistatus As String = "FLD:O$CISTATUS"   'Primary
Public Const gcstr_FLD_Computer_cidescription As String = "FLD:A$CIDESCRIPTION"   'Primary
Public Const gcstr_FLD_Computer_ciobjid As String = "FLD:A$CIOBJID"
Public Const gcstr_FLD_Computer_ciuid As String = "FLD:A$CIUID"
Public Const gcstr_FLD_Computer_citype As String = "FLD:O$CITYPE"
Public Const gcstr_FLD_Computer_cibucket As String = "FLD:O$CIBUCKET"
Public Const gcstr_FLD_Computer_cicreated As String = "FLD:A$CICREATED"
Public Const gcstr_FLD_Computer_ciupdated As String = "FLD:A$CIUPDATED"
Public Const gcstr_FLD_Computer_notes As String = "FLD:T@NOTES" 'Notes
''' <summary>
''' This has the same text as NetworkDevice's asset number field, as do the IP address and NetBIOS
''' fields after it.
''' </summary>
Public Const gcstr_FLD_Computer_assetnumber As String = "FLD:A@ASSETNUMBER"   'Primary
Public Const gcstr_FLD_Computer_ipaddress As String = "FLD:A@IPADDRESS"
Public Const gcstr_FLD_Computer_netbios As String = "FLD:A@NETBIOS"
Public Const gcstr_FLD_Computer_processor As String = "FLD:A@PROCESSOR"   'Primary
Public Const gcstr_FLD_Computer_memory As String = "FLD:A@MEMORY"   'Primary
Public Const gcstr_FLD_Computer_harddisk As String = "FLD:A@HARDDISK"   'Primary
Public Const gcstr_FLD_Computer_otherdisk As String = "FLD:A@OTHERDISK"   'Primary
Public Const gcstr_FLD_Computer_attachment As String = "FLD:X@ATTACHMENT"
#End Region
#Region "VLK:@COMPUTER"
Public Const gcstr_VLK_Computer_ReportedIncidents As String = "VLK:@IRASSOCIATEDITEM:F"
Public Const gcstr_VLK_Computer_ReportedProblems As String = "VLK:@AFFBYPR:F"
Public Const gcstr_VLK_Computer_HardwareType As String = "VLK:@HWINSTANCE:R"
Public Const gcstr_VLK_Computer_Location As String = "VLK:@LOCATION_HOSTS_HARDWARE:R"
Public Const gcstr_VLK_Computer_Allocatedto As String = "VLK:@ALLOCATED_HARDWARE:R"
Public Const gcstr_VLK_Computer_RequiredforServices As String = "VLK:@SVC_REQ_HW:R"
''' <summary>
''' These numeric link keys are identical in NetworkDevice.
''' </summary>
Public Const gcstr_VLK_Computer_IPAddresses As String = "VLK:1008:F"
Public Const gcstr_VLK_Computer_DNSName_derivable As String = "VLK:1009:F"
Public Const gcstr_VLK_Computer_NetworkConnections As String = "VLK:@NETWORKCONNECTION:N"
''' <summary>
''' Environment's NetworkDevices link holds this same link name with ':F'.
''' </summary>
Public Const gcstr_VLK_Computer_Environment As String = "VLK:@OPERENV_COMPRISES_NETWORKDEVICE:R"
''' <summary>
''' This has the same string as Environment's InstalledSoftware link. Build and Product versions
''' hold the name with ':R'.
''' </summary>
Public Const gcstr_VLK_Computer_InstalledSoftware As String = "VLK:@COMPUTERHOSTSREL:F"
#End Region
#End Region
End Module
