#Region " Imports "

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls

#End Region

Partial Public Class Form_CustomAction1

#Region " Form Management Code "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

#End Region

#Region " Form Life Cycle Code "

    ''' <summary>
    ''' Builds, initializes and shows the form modelessly. Show returns at once, so the caller gets
    ''' the form back while it is still open.
    ''' </summary>
    Public Shared Function Display() As Form_CustomAction1

        Dim loForm As Form_CustomAction1

        loForm = New Form_CustomAction1()

        loForm.Initialize()
        loForm.Show()

        Return loForm

    End Function

    ''' <summary>
    ''' Runs after InitializeComponent in the constructor and before Show, so the controls already
    ''' exist here.
    ''' </summary>
    Private Sub Initialize()
        ' Use this method to add any code that is to be run after the window controls
        ' are initialized but before the window is displayed.
    End Sub

#End Region

#Region " Button and Menu Code "

    Private Sub cmdCalculator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalculator.Click

        LaunchCalculator()

    End Sub

    ''' <summary>
    ''' The picture and the button both launch the calculator.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

        LaunchCalculator()
    End Sub

#End Region

    ''' <summary>
    ''' Calc.exe is given by bare name, so it is found through the normal executable search. A
    ''' failure to start is reported on the error form and is not passed up to the click handler.
    ''' </summary>
    Private Sub LaunchCalculator()

        Dim exeName As String = "Calc.exe"

        Try

            ' Start using process object
            Using prc As New System.Diagnostics.Process()
                prc.StartInfo.FileName = exeName
                ' Start the process
                prc.Start()
            End Using

        Catch ex As Exception
            Form_ErrorDisplay.Display(CimeraError.CIM001(ex))
        End Try

    End Sub

End Class
