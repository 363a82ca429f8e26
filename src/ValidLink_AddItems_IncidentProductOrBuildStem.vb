Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls
Imports System.Windows.Forms

''' <summary>
''' Return all the Stems of the Products or Builds
''' </summary>
Public Class ValidLink_AddItems_IncidentProductOrBuildStem
    Inherits PropelSystems.Cimera.Controls.CimeraPlugInValidLinkAddItemsListAllowed

    Private mcstrErrorPrefix As String = "Error in PlugIn 'ValidLink_AddItems_IncidentProductOrBuildStem'" & ControlChars.CrLf

    Public Overrides Function GetDescription() As String
        Return "Example Plugin to get all Stems of a Build or Product"
    End Function
    ''' <summary>
    ''' Offers every stem of the requested type, Build or Product. The incident's links are not
    ''' used to narrow the list.
    ''' </summary>
    Public Overrides Function Execute(ByVal rzIncident As CIObject, ByVal rzTargetItemsValidTypeCriteria As ValidTypeCriteria, ByRef rzPotentialTargetItems_CIObjects As LiveObjects) As PluginReturnStatus

        Application.DoEvents()

        rzPotentialTargetItems_CIObjects = New LiveObjects

        ' Any request other than Build or Product stems returns Cancel, where the other
        ' add-ins here return the standard functionality.
        If (rzTargetItemsValidTypeCriteria.CITypeID = "TYP:@BUILD") OrElse (rzTargetItemsValidTypeCriteria.CITypeID = "TYP:@PRODUCT") Then
            If rzTargetItemsValidTypeCriteria.CIObjType = CIObject.CIObjectType.eCIStem Then
            Else
                Return PluginReturnStatus.CancelStandardCimeraFunctionality
            End If

        Else
            Return PluginReturnStatus.CancelStandardCimeraFunctionality
        End If

        '* Make sure that the Preset Incident Object is actually an Incident !!
        If rzIncident.CIType <> "TYP:@IR" Then
            MsgBox(mcstrErrorPrefix & "The supplied item is not an Incident " & ControlChars.CrLf & "Item: " & rzIncident.ToString)
            Return PluginReturnStatus.CancelStandardCimeraFunctionality
        End If

        Dim lzIncident As NonVersionableCI = CType(rzIncident, NonVersionableCI)

        Dim lintRC As Integer

        '* Query the database 
        Dim lzCIQuery As CIQuery

        '* Query to get all the BuildStems / Product Stems
        Dim lzCIQueryCondition_TypeCondition As New QueryCondition( _
             "FLD:O$CITYPE", QueryCondition.QueryOperator.eIsEqualTo, _
             rzTargetItemsValidTypeCriteria.CITypeID)

        ' The only condition is the item type, so all stems of that type are returned.
        lzCIQuery = New CIQuery(CIObject.CIObjectType.eCIStem, ge_CIDetail.eUser3, ge_CIDetail.eNoCIDetail, ge_CIDetail.eNoCIDetail, lzCIQueryCondition_TypeCondition)

        '****** Run the query
        Dim lzErr As ErrorInfo
        Dim lzLiveObjColl As LiveObjects

        lzErr = New ErrorInfo
        lintRC = gzSession.Query(lzCIQuery, lzLiveObjColl, lzErr)

        '*  Return code = 4 is a warning that the data returned is limited;
        '*               the design of your user class should be changed.
        '*  Therefore, 4 is not really an error condition and should
        '*  not cause the retrieve to be cancelled.  Codes less than 4
        '*  are normal processing conditions, so you can continue as
        '*  normal - for example, a code of 1 indicates that no data
        '*  was retrieved. Codes above 4 indicate processing errors
        '*  and should stop processing.
        If lintRC > 0 Then
            ' Codes 1 to 4 show the message but the results are still used. Only codes above 4
            ' cancel.
            Form_ErrorDisplay.Display(lzErr)
            If lintRC > 4 Then
                Return PluginReturnStatus.CancelStandardCimeraFunctionality
            End If
        End If

        '* Store the Live Objects obtained
        rzPotentialTargetItems_CIObjects = lzLiveObjColl

        If rzPotentialTargetItems_CIObjects.Count = 0 Then

        End If

        ' The stem list from the query is returned with Suppress, even when it is empty.
        Return PluginReturnStatus.SuppressStandardCimeraFunctionality

    End Function
End Class
