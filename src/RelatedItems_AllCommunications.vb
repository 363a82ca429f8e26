' Lists the communications linked to a customer CI, and those linked to the external persons it
' employs, and adds them to the caller's related-items list. IsSupporting limits the plug-in to
' TYP:@CUSTOMER objects. Execute builds three related queries in one collection, where the third
' runs from the results of the second, intermediary one. It then calls GetItems once from the
' customer's ID. The gathered results are filtered to communication types and merged into the
' caller's list without duplicates.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls

Public Class RelatedItems_AllCommunications
    Inherits CimeraPlugInRelatedItems

    ''' <summary>
    ''' Keys of the related queries in the collection; the PersonExternal key is also used to look
    ''' that query up and as the starting point of the third query.
    ''' </summary>
    Private mcstr_Company_Communications As String = "Company_Communications"

    Private mcstr_Company_PersonExternal As String = "Company_PersonExternal"
    Private mcstr_PersonExternal_Communication As String = "PersonExternal_Communication"

    Public Overrides Function GetDescription() As String
        'this is the text that will be displayed with tries to execute the plug in:
        Return "List all Communications for all of the Company's employees"

    End Function

    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges, ByVal rzCIObject As CIObject) As Boolean

        ' Only an exact type match counts; the user and privileges are not checked.
        If rzCIObject.CIType = "TYP:@CUSTOMER" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns 0 after adding results, or 12 when GetItems fails worse than a warning; warnings are
    ''' shown but the results are still used.
    ''' </summary>
    Public Overrides Function Execute(ByVal rzCIObject As CIObject, ByRef rzRelatedItems_CIObjects_PartialLinks As LiveObjects) As Integer

        Dim lintReturn As Integer


        Dim lstrorgId As String = rzCIObject.ObjectID

        Dim lzCommunication_CITypeKeyList As KeyList

        Dim lzRelatedQueryParameters_Collection As RelatedQueryParametersCollection

        Dim lzInfo As ErrorInfo
        Dim lzResult As LiveObjects

        Dim lzLOBJ As LiveObject

        lzRelatedQueryParameters_Collection = New RelatedQueryParametersCollection()

        ' Direct communications, followed forward from the customer; unlike the third query, it
        ' names no other query as its start.
        lzRelatedQueryParameters_Collection.Add(New RelatedQueryParameters(mcstr_Company_Communications, "", CIObject.CIObjectType.LiveObject, _
           ge_CIDetail.Links, ge_CIDetail.None, ge_CIDetail.None, _
           New KeyList("VLK:@COMMUNICATION:F"), Nothing, Nothing))
        'search for PersonExternal
        lzRelatedQueryParameters_Collection.Add(New RelatedQueryParameters(mcstr_Company_PersonExternal, "", CIObject.CIObjectType.LiveObject, _
           ge_CIDetail.Links, ge_CIDetail.None, ge_CIDetail.None, _
           New KeyList("VLK:@ORGANISATION_EMPLOYS_PERSON:F"), New KeyList("TYP:@PERSON_EXTERNAL"), Nothing))
        'make it an intermediary
        lzRelatedQueryParameters_Collection(mcstr_Company_PersonExternal).IsIntermediary_DoNotReturnResults = True
        'search for all Communications attached to that PersonExternal
        lzRelatedQueryParameters_Collection.Add(New RelatedQueryParameters(mcstr_PersonExternal_Communication, mcstr_Company_PersonExternal, CIObject.CIObjectType.LiveObject, _
           ge_CIDetail.AllFields, ge_CIDetail.None, ge_CIDetail.None, _
           New KeyList("VLK:@COMMUNICATION:F"), Nothing, Nothing))


        'add query parameters to be used in Diagnostics
        Me.IfDebugging_DiagnosticsPreQuery(gzSession.IsAdminMode, lzRelatedQueryParameters_Collection)

        lzInfo = New ErrorInfo()
        lintReturn = gzSession.GetItems(New KeyList(lstrorgId), _
           ge_CIDetail.Links, ge_CIDetail.None, ge_CIDetail.None, _
           lzRelatedQueryParameters_Collection, lzResult, Nothing, lzInfo)

        If lintReturn > PropelSystems.Cimera.Common.Query.ge_QueryReturnCode.OK Then
            Form_ErrorDisplay.Display(lzInfo)
            If lintReturn > PropelSystems.Cimera.Common.Query.ge_QueryReturnCode.Warning Then
                Return 12
            End If
        End If

        'add details of results of GetItems to Diagnostics
        Me.IfDebugging_DiagnosticsPostQuery(gzSession.IsAdminMode, lzResult, lzRelatedQueryParameters_Collection, "RelatedItems_AllCommunications", "RelatedItem_Communications", True)


        'Note: because it wasn't totally specified in RelatedQueryParameters results for Company_PersonExternal will not necessarily be returned.
        'So now "Get" then from related items
        lzCommunication_CITypeKeyList = gzSession.Cache.CITypes.GetDescendents("TYP:@COMMUNICATION")

        ' Results are taken from every related query in the collection, not from lzResult, and
        ' AddIfNotPresent keeps a communication reached both directly and through a person from
        ' being added twice.
        For Each lzLOBJ In lzRelatedQueryParameters_Collection.GetAllRelatedQueryResults

            'only add  if CIType = "TYP:@COMMUNICATION" 
            If TypeOf lzLOBJ Is NonVersionableCI Then
                ' A type matches when it is in the list GetDescendents returned for
                ' TYP:@COMMUNICATION; the TypeOf test above keeps this cast from failing on other
                ' object kinds.
                If lzCommunication_CITypeKeyList.Contains(CType(lzLOBJ, CIObject).CIType) Then
                    rzRelatedItems_CIObjects_PartialLinks.AddIfNotPresent(lzLOBJ)
                End If
            End If
        Next



        Return 0


    End Function

End Class
