' Narrows the Person Externals offered when linking to an Incident to the people employed by the
' Companies already linked to that Incident as customers. Execute checks the target type and the
' incident type, reads the company IDs from the incident's customer links, and builds a related
' query that follows the employs link forward from those companies to Person Externals. GetItems
' runs the base fetch on the companies with that related query attached, and the people are read
' back from the parameter collection, not from the fetch result. Every early exit returns
' StandardCimeraFunctionality; only a completed query returns SuppressStandardCimeraFunctionality.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls
Imports System.Windows.Forms

''' <summary>
''' Return all the Person Externals that are employed by a Company
''' </summary>
Public Class ValidLink_AddItems_IncidentPerson

    Inherits PropelSystems.Cimera.Controls.CimeraPlugInValidLinkAddItemsListAllowed

    ''' <summary>
    ''' Key that names the related query parameters, both when they are added and when they are
    ''' looked up again below.
    ''' </summary>
    Private mcstr_Company_PersonExt As String = "Company_PersonExternal"

    Private mcstrErrorPrefix As String = "Error in PlugIn 'ValidLink_AddItems_IncidentPerson'" & ControlChars.CrLf & ControlChars.CrLf
    Private mcstrWarningPrefix As String = "Warning Message in PlugIn 'ValidLink_AddItems_IncidentPerson'" & ControlChars.CrLf & ControlChars.CrLf

    Public Overrides Function GetDescription() As String
        Return "Return a list of all the People employed by the Companies linked to an Incident"
    End Function


    Public Overrides Function Execute(ByVal rzIncident As CIObject, ByVal rzTargetItemsValidTypeCriteria As ValidTypeCriteria, ByRef rzPotentialTargetItems_CIObjects As LiveObjects) As PluginReturnStatus
        Application.DoEvents()

        ' Set before any check, so every early return leaves the caller a non-null, empty
        ' collection.
        rzPotentialTargetItems_CIObjects = New LiveObjects

        '* Only handle lists of Person Externals
        If rzTargetItemsValidTypeCriteria.CITypeID <> "TYP:@PERSON_EXTERNAL" Then
            Return PluginReturnStatus.StandardCimeraFunctionality
        End If


        ' Anything that is not TYP:@IR gets an error message box and falls back to
        ' StandardCimeraFunctionality.
        If rzIncident.CIType <> "TYP:@IR" Then
            MsgBox(mcstrErrorPrefix & "The supplied item is not an Incident" & ControlChars.CrLf & "Item: " & rzIncident.ToString)
            Return PluginReturnStatus.StandardCimeraFunctionality
        End If

        Dim lzIncident As NonVersionableCI = CType(rzIncident, NonVersionableCI)

        Dim lintRC As Integer

        '* Construct the Related Query parameters that need adding to the standard query
        Dim lzRelQuery_Allowed_RelParamsColl As New RelatedQueryParametersCollection



        '* ---------------------------------------------------------
        '* Only allow 'Person Externals that are employed by Companies' linked to the Incident


        '* Get the Company Target Links
        Dim lzCompanyIDs As KeyList
        ' The company IDs are the targets of the incident's customer link; an empty KeyList leads
        ' to the warning below.
        lzCompanyIDs = lzIncident.LinkSets.GetLinkTargets("VLK:@IRCUSTOMER:R")

        '* If there are no Incident Customers linked, then 
        If lzCompanyIDs.Count = 0 Then

            MsgBox(mcstrWarningPrefix & "No Company has been specified for this incident so please select from the list of all 'Person Externals', not a subset of those employed by a company")

            Return PluginReturnStatus.StandardCimeraFunctionality
        End If

        ' The related query returns non-versionable items reached from the companies over
        ' "VLK:@ORGANISATION_EMPLOYS_PERSON:F", kept only if they are TYP:@PERSON_EXTERNAL.
        lzRelQuery_Allowed_RelParamsColl.Add( _
            New RelatedQueryParameters(mcstr_Company_PersonExt, _
                "", CIObject.CIObjectType.eCINonVersionable, _
                ge_CIDetail.eUser2, ge_CIDetail.eNoCIDetail, ge_CIDetail.eNoCIDetail, _
                New KeyList("VLK:@ORGANISATION_EMPLOYS_PERSON:F"), _
                New KeyList("TYP:@PERSON_EXTERNAL"), Nothing))

        ' Marks the companies as intermediate, so only the people reached from them are collected
        ' as results.
        lzRelQuery_Allowed_RelParamsColl(mcstr_Company_PersonExt).BaseQueryResultsAreIntermediary_DoNotReturnResults = True

        Me.IfDebugging_DiagnosticsPreQuery(gzSession.IsAdminMode, lzRelQuery_Allowed_RelParamsColl)

        Dim lzRelatedQueryError As New ErrorInfo
        Dim lzLiveObjColl As LiveObjects

        ' Codes 1 to 4 show the error but continue; above 4 the plugin falls back to
        ' StandardCimeraFunctionality.
        lintRC = gzSession.GetItems(lzCompanyIDs, ge_CIDetail.eDefaultDetail, ge_CIDetail.eNoCIDetail, ge_CIDetail.eNoCIDetail, lzRelQuery_Allowed_RelParamsColl, lzLiveObjColl, Nothing, lzRelatedQueryError)
        If lintRC > 0 Then
            Form_ErrorDisplay.Display(lzRelatedQueryError)
            If lintRC > 4 Then
                Return PluginReturnStatus.StandardCimeraFunctionality
            End If
        End If

        Me.IfDebugging_DiagnosticsPostQuery(gzSession.IsAdminMode, lzLiveObjColl, lzRelQuery_Allowed_RelParamsColl, "ValidLink_AddItems_IncidentPerson", "VLKIncidentPerson", True)

        '* Store the Related Query Result
        rzPotentialTargetItems_CIObjects = lzRelQuery_Allowed_RelParamsColl.GetAllRelatedQueryResults()

        If rzPotentialTargetItems_CIObjects.Count = 0 Then

        End If

        ' Reached only after the query has run, so this status is returned even when the related
        ' query found no people and the list is empty.
        Return PluginReturnStatus.SuppressStandardCimeraFunctionality

    End Function


End Class
