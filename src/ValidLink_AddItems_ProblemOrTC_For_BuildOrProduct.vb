Imports PropelSystems.Cimera
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls
Imports System.Windows.Forms

''' <summary>
''' For the current Problem or TC: Return the Live or in-progress Builds or Products for linking
''' </summary>
Public Class ValidLink_AddItems_ProblemOrTC_For_BuildOrProduct
    Inherits PropelSystems.Cimera.Controls.CimeraPlugInValidLinkAddItemsListAllowed

    Private mcstr_Company_PersonExt As String = "Company_PersonExternal"

    Private mcstrErrorPrefix As String = "Error in PlugIn 'ValidLink_AddItems_ProblemBuildOrProduct'" & ControlChars.CrLf

    Public Overrides Function GetDescription() As String
        Return "Return a list of all in-progress Builds or Products that could be used to resolve this problem/TC"
    End Function


    ''' <summary>
    ''' Limits the Builds or Products offered for a Problem or Technical Change to items in the
    ''' statuses listed below. Other cases fall back to the standard list.
    ''' </summary>
    Public Overrides Function Execute(ByVal rzProblemOrTC As CIObject, ByVal rzTargetItemsValidTypeCriteria As ValidTypeCriteria, ByRef rzPotentialTargetItems_CIObjects As LiveObjects) As PluginReturnStatus
        Application.DoEvents()

        rzPotentialTargetItems_CIObjects = New LiveObjects

        '* Make sure that the target items are Builds or Products
        If rzTargetItemsValidTypeCriteria.CITypeID <> "TYP:@BUILD" AndAlso rzTargetItemsValidTypeCriteria.CITypeID <> "TYP:@PRODUCT" Then
            Return PluginReturnStatus.StandardCimeraFunctionality
        End If


        '* Make sure that the Preset item is actually a Problem or a Technical Change, if so cast it as 'Non- Versionable'
        If rzProblemOrTC.CIType <> "TYP:@PR" AndAlso rzProblemOrTC.CIType <> "TYP:@ER" Then
            MsgBox(mcstrErrorPrefix & "The supplied item is not a Problem or a Technical Change" & ControlChars.CrLf & "Item: " & rzProblemOrTC.ToString)
            Return PluginReturnStatus.StandardCimeraFunctionality
        End If

        Dim lzProblemOrTC As NonVersionableCI = CType(rzProblemOrTC, NonVersionableCI)

        '* Declarations
        Dim lintRC As Integer

        Dim lzCIQuery As CIQuery

        '***** Query the database
        '* Include logic to ensure that the search returns Product or in-pregress builds
        Dim lzCIQueryCondition_Status As Common.QueryCondition
        Dim lzCIQueryCondition_Type As Common.QueryCondition

        lzCIQueryCondition_Type = New QueryCondition( _
             "FLD:O$CITYPE", QueryCondition.QueryOperator.eIsEqualTo, _
             rzTargetItemsValidTypeCriteria.CITypeID)

        ' The values are added per target type below. eInTheList matches an item whose status
        ' is any one of them.
        lzCIQueryCondition_Status = New Common.QueryCondition( _
            "FLD:O$CISTATUS", Common.QueryCondition.QueryOperator.eInTheList)

        ' Builds and Products share statuses 15 and 16 but add different extras. A status
        ' added in one case widens the choices for that type only.
        Select Case rzTargetItemsValidTypeCriteria.CITypeID
            Case "TYP:@BUILD"
                lzCIQueryCondition_Status.AddValue("STA:@15") '* live
                lzCIQueryCondition_Status.AddValue("STA:@16") '* Test Ready
                lzCIQueryCondition_Status.AddValue("STA:@21") '* Live - AllOK
            Case "TYP:@PRODUCT"
                lzCIQueryCondition_Status.AddValue("STA:@16") '* Under Test
                lzCIQueryCondition_Status.AddValue("STA:@15") '* Live
                lzCIQueryCondition_Status.AddValue("STA:@17") '* Beta
                lzCIQueryCondition_Status.AddValue("STA:@18") '* Available

            Case Else
                Return PluginReturnStatus.StandardCimeraFunctionality
        End Select

        ' Both conditions must hold: the requested type and one of the listed statuses. Only
        ' live items are searched, not stems.
        lzCIQuery = New Common.CIQuery(CIObject.CIObjectType.eCILive, ge_CIDetail.eNoCIDetail, ge_CIDetail.eUser3, ge_CIDetail.eUser1, New Common.QueryAND(lzCIQueryCondition_Type, lzCIQueryCondition_Status))

        '****** Run the query
        Dim lzErr As ErrorInfo
        Dim lzLiveObjColl As LiveObjects

        lzErr = New ErrorInfo
        lintRC = gzSession.Query(lzCIQuery, lzLiveObjColl, lzErr)

        '*  Return code = 4 is a warning that the data returned is limited;
        '*               the design of your user class should be changed.
        '*  Therefore, 4 is not really and error condition and should
        '*  not cause the retrieve to be cancelled.  Codes less than 4
        '*  are normal processing conditions, so you can continue as
        '*  normal - for example, a code of 1 indicates that no data
        '*  was retrieved. Codes above 4 indicate processing errors
        '*  and should stop processing.
        If lintRC > 0 Then
            ' Codes 1 to 4 show the message but keep the results. Codes above 4 fall back to
            ' the standard list.
            Form_ErrorDisplay.Display(lzErr)
            If lintRC > 4 Then
                Return PluginReturnStatus.StandardCimeraFunctionality
            End If
        End If

        '* Store the Live Objects obtained
        rzPotentialTargetItems_CIObjects = lzLiveObjColl

        If rzPotentialTargetItems_CIObjects.Count = 0 Then
        End If

        ' The filtered list is returned with Suppress, also when no item matched.
        Return PluginReturnStatus.SuppressStandardCimeraFunctionality

    End Function


End Class
