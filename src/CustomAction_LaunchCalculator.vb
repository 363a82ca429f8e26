' Custom action that ignores the object it is given, opens the calculator-launcher window and
' returns 0.
#Region	" Imports "

Imports System
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls

#End Region

Public Class CustomAction_LaunchCalculator
	Inherits CimeraPlugInCustomAction

	Public Overrides Function Execute(ByVal rzCimeraObject As CimeraObject) As Integer

        ' Standard CimeraObjectAction Code
        Form_CustomAction1.Display()
        Return 0

    End Function

    Public Overrides Function GetDescription() As String
        Return "Custom Action example - launch the calculator from an Expense"
    End Function

End Class
