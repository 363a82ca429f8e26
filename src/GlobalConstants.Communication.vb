Partial Friend Module GlobalConstants
#Region "TYP:@COMMUNICATION"
    Public Const gcstr_TYP_Communication As String = "TYP:@COMMUNICATION"
#Region "FLD:@COMMUNICATION"
    Public Const gcstr_FLD_Communication_ciname As String = "FLD:A$CINAME"
    Public Const gcstr_FLD_Communication_title As String = "FLD:A@TITLE"   'Subject
    Public Const gcstr_FLD_Communication_cistatus As String = "FLD:O$CISTATUS"   'Whether the email exists in OUTLOOK or has been deleted (whilst awaiting synch)
    Public Const gcstr_FLD_Communication_ciobjid As String = "FLD:A$CIOBJID"
    Public Const gcstr_FLD_Communication_ciuid As String = "FLD:A$CIUID"
    Public Const gcstr_FLD_Communication_citype As String = "FLD:O$CITYPE"
    Public Const gcstr_FLD_Communication_cibucket As String = "FLD:O$CIBUCKET"
    ''' <summary>
    ''' Time the CI was created as a definitive CI (this is the communication CI creation date: not necessarily when its life cycle began in another software application, such as Outlook)
    ''' </summary>
    Public Const gcstr_FLD_Communication_cicreated As String = "FLD:A$CICREATED"
    ''' <summary>
    ''' Time the CI was updated: this coincides with the CI's life cycle start date
    ''' </summary>
    Public Const gcstr_FLD_Communication_ciupdated As String = "FLD:A$CIUPDATED"

    ''' <summary>
    ''' Date and time the communication occurred: this coincides with the CI's life cycle start date
    ''' </summary>
    Public Const gcstr_FLD_Communication_When As String = "FLD:A@COMMDATETIME"
    Public Const gcstr_FLD_Communication_RecordedBy As String = "FLD:O@RECORDEDBY"

    ''' <summary>
    ''' Unlike the NOTES key shared by other types, this text field key is used only here.
    ''' </summary>
    Public Const gcstr_FLD_Communication_CommunicationText As String = "FLD:T@COMMTEXT"   'Body
    Public Const gcstr_FLD_Communication_attachment As String = "FLD:X@ATTACHMENT" 'Attachment: also used by the sync process 
#Region "hidden fields"
    Public Const gcstr_FLD_Communication_ciowner As String = "FLD:O$CIOWNER"
#End Region 'hidden fields used to create field masters for Kbase tablues and maintained by the scheduler object
#End Region
#Region "VLK:@COMMUNICATION"
    ''' <summary>
    ''' The :R side of the relation that incidents, companies and external persons hold with :F;
    ''' only the suffix differs.
    ''' </summary>
    Public Const gcstr_VLK_Communication_CommunicationWith As String = "VLK:@COMMUNICATION:R"
#End Region
#Region "STA:Communication"
    ''' <summary>
    ''' The only status listed for this type, and the only one in this set whose value is a name
    ''' rather than a number.
    ''' </summary>
    Public Const gcstr_STA_Communication_Exists As String = "STA:$EXISTS"
#End Region
#End Region
End Module
