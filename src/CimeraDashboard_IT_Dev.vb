' Two plug-ins that each open one dashboard window when executed: the first opens the hardware
' dashboard under asset management, and the second opens the problem dashboard under problem
' management. Both use their description as tooltip text. Both are offered to every user
' regardless of privileges. An exception raised while opening the form is caught and shown in the
' error window, so it does not propagate out of Execute.
Imports System
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls

Public Class CimeraDashboard_IT_Dev_PlugIn1
    Inherits CylaTotandard

    Public Overrides Function GetDescription() As String
        Return "Hardware Dashboard"
    End Function

    Public Overrides Function ToolTipText() As String
        Return GetDescription()
    End Function

    ''' <summary>
    ''' Ignores both arguments, so the plug-in is available to any user with any privilege set.
    ''' </summary>
    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges) As Boolean
        Return True
    End Function

    Public Overrides ReadOnly Property Category() As String
        Get
            Return "Asset Management"
        End Get
    End Property

    Public Overrides Function Execute() As Integer

        Try
            Form_Dashboard_IT_Dev.Display()
        Catch ex As Exception
            ' The message joins a fixed prefix with PluginName so the error window names which
            ' plug-in failed, and the full exception text is passed alongside it.
            Form_ErrorDisplay.Display(CimeraPlugInError.CIP001("Unexpected Error in Cimera Plugin " & Me.PluginName, ex.ToString, 8, 0))
        End Try

    End Function

    Function PluginName() As String
        Return "Cimera_Dashboard_IT_Dev_Plugin1"
    End Function

End Class

Public Class CimeraDashboard_IT_Dev_PlugIn2
    Inherits CylaTotandard

    Public Overrides Function GetDescription() As String
        Return "Problem Dashboard"
    End Function

    Public Overrides Function ToolTipText() As String
        Return GetDescription()
    End Function

    Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges) As Boolean
        Return True
    End Function

    Public Overrides ReadOnly Property Category() As String
        Get
            Return "Problem Management"
        End Get
    End Property

    Public Overrides Function Execute() As Integer

        Try
            Form_Dashboard_IT_Dev2.Display()
        Catch ex As Exception
            Form_ErrorDisplay.Display(CimeraPlugInError.CIP001("Unexpected Error in Cimera Plugin " & Me.PluginName, ex.ToString, 8, 0))
        End Try

    End Function

    Function PluginName() As String
        Return "Cimera_Dashboard_IT_Dev_Plugin2"
    End Function

End Class
