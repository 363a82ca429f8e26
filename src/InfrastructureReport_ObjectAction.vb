' Offers a report action on selected objects. It is offered only when every selected object is a
' non-versionable CI with the operating environment type key. Running it forwards the selected
' object IDs to the shared infrastructure report, whose return code becomes the action's result.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls

Public Class InfrastructureReport_ObjectAction
    Inherits CimeraPlugInObjectAction

#Region "Public Functions"

    Public Overrides Function GetDescription() As String

        Return "Infrastructure (Environment) Report"

    End Function

    ''' <summary>
    ''' This passes the IDs of all selected objects, in selection order, to the standard
    ''' infrastructure report and returns its code.
    ''' </summary>
    Public Overloads Overrides Function Execute(ByVal rzCimeraObjects As CimeraObjects) As Integer

        Dim zNVCIs As New KeyList
        For iIndex As Integer = 1 To rzCimeraObjects.Count
            zNVCIs.Add(rzCimeraObjects.Item(iIndex).ObjectID)
        Next

        Return InfrastructureReport_Standard.InfrastructureReport(zNVCIs)

    End Function

    ''' <summary>
    ''' Rejects the selection as soon as any object is not a NonVersionableCI or has another CI
    ''' type. An empty selection skips the loop and returns True.
    ''' </summary>
    Public Overloads Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges, ByVal rzCimeraObjects As CimeraObjects) As Boolean

        For iIndex As Integer = 1 To rzCimeraObjects.Count
            Dim oObject As CimeraObject = rzCimeraObjects.Item(iIndex)
            If TypeOf oObject Is NonVersionableCI Then
                If CType(oObject, NonVersionableCI).CIType <> "TYP:@OPER_ENV" Then Return False
            Else
                Return False
            End If
        Next

        Return True

    End Function

#End Region

End Class
