' Two menu plug-ins built on CylaTotandard, each exposing a description, tooltip, category and
' support check to the host, and opening its own dashboard form when Execute is called. Any
' exception raised while opening the form is caught and shown in the error display, tagged with
' the plug-in's name.
Option Strict On
Option Explicit On

Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls
Imports PropelSystems.Cimera.UI

Public Class CimeraDashboard_IT_Dev_PlugIn3
    Inherits CylaTotandard

    Public Overrides Function GetDescription() As String
        Return "Project Dashboard"
    End Function

    Public Overrides Function ToolTipText() As String
        ' The tooltip is read from GetDescription, so changing the description changes both.
        Return GetDescription()
    End Function

    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges) As Boolean
        ' Both parameters are ignored, so the plug-in is offered to every user whatever their
        ' privileges.
        Return True
    End Function

    Public Overrides ReadOnly Property Category As String
        Get
            Return "Project Management"
        End Get
    End Property

    Public Overrides Function Execute() As Integer
        Try
            Form_Dashboard_IT_Dev3.Display()

        Catch ex As Exception
            ' ex.ToString passes the message together with the stack trace, and PluginName
            ' identifies which plug-in failed.
            Form_ErrorDisplay.Display(CimeraPlugInError.CIP001("Unexpected Error in Cimera Plugin " & PluginName(), ex.ToString, 8, 0))
        End Try
    End Function

    Function PluginName() As String
        Return "Cimera_Dashboard_IT_Dev_Plugin3"
    End Function

End Class


''' <summary>
''' Matches PlugIn3 except for its description, category, form and plug-in name.
''' </summary>
Public Class CimeraDashboard_IT_Dev_PlugIn4
    Inherits CylaTotandard

    Public Overrides Function GetDescription() As String
        Return "Problems Raised"
    End Function

    Public Overrides Function ToolTipText() As String
        Return GetDescription()
    End Function

    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges) As Boolean
        Return True
    End Function

    Public Overrides ReadOnly Property Category As String
        Get
            Return "Problem Management"
        End Get
    End Property

    Public Overrides Function Execute() As Integer
        Try
            Form_Dashboard_IT_Dev4.Display()

        Catch ex As Exception
            Form_ErrorDisplay.Display(CimeraPlugInError.CIP001("Unexpected Error in Cimera Plugin " & PluginName(), ex.ToString, 8, 0))
        End Try
    End Function

    Function PluginName() As String
        Return "Cimera_Dashboard_IT_Dev_Plugin4"
    End Function

End Class
