' Repeatedly rewrites the description of every computer item as a running count, to generate
' update load. Execute calls UpdateEveryComputer, which asks for a pass count. On each pass it
' re-runs the computer query from Testing_MultipleQuery.CreateQuery_Computers, fetches each result
' for update, increments its description and saves it. Session failures above 4 end the run with
' 12 and bad input ends it with 8; Execute shows the error form for any positive code.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls


Public Class Testing_MultipleUpdating
    Inherits PropelSystems.Cimera.Controls.CylaTotandard

    Private Const mcstrTYPComputer As String = "TYP:@COMPUTER"
    Private Const mcstrFLDDESCRIPTION As String = "FLD:A$CINAME"

    Public Overrides Function GetDescription() As String
        Return "Update every computer"
    End Function
    Public Overrides Function ToolTipText() As String
        Return "Used for volumn testing"
    End Function
    Public Overrides Function IsSupporting(ByVal rzUser As PropelSystems.Cimera.Common.User, ByVal rzPrivileges As PropelSystems.Cimera.Common.MemberPrivileges) As Boolean
        Return True
    End Function
    Public Overrides ReadOnly Property Category() As String
        Get
            Return "Test"
        End Get
    End Property
    Public Overrides Function Execute() As Integer
        Dim RC As Integer
        Dim lzErr As ErrorInfo
        RC = Me.UpdateEveryComputer(lzErr)
        ' Only positive codes show the error form; a finished, interrupted or exception-ended run
        ' returns 0.
        If RC > 0 Then
            PropelSystems.Cimera.Controls.Form_ErrorDisplay.Display(lzErr)
        End If
        Return RC
    End Function

    Public Function UpdateEveryComputer(ByRef rzErr As ErrorInfo) As Integer
        Dim lzFrmProgress As New PropelSystems.Cimera.Controls.Form_Progress
        Try
            Dim lzCI As CIObject

            Dim lstrLoopAmount As String
            Dim lintLoopAmount As Integer
            lstrLoopAmount = InputBox("How many times do you want to update desc for all Computers", "Number of times to Update", "10")
            ' Non-numeric input returns 8; jumping to ErrorReturn still runs Finally, which closes
            ' the progress form.
            If Not IsNumeric(lstrLoopAmount) Then
                MsgBox("Must be numeric")
                UpdateEveryComputer = 8
                GoTo ErrorReturn
            End If
            ' CInt rounds the typed value; zero or a negative count means no passes and a result
            ' of 0.
            lintLoopAmount = CInt(lstrLoopAmount)

            lzFrmProgress.Initialise("Updating all computers " & lintLoopAmount & " times", "Bulk Updating", True, FormStartPosition.WindowsDefaultLocation)

            For J As Integer = 1 To lintLoopAmount
                ' J = 5 of 20 shows CInt(0.25 * 100) = 25 percent.
                lzFrmProgress.DisplayProgress(CInt((J / lintLoopAmount) * 100))
                Application.DoEvents()
                If lzFrmProgress.ProcessInterrupted Then Exit For

                Dim lzQuery As CIQuery
                ' The query is rebuilt and re-run on every pass, so each pass works on the
                ' computers that exist at that moment.
                lzQuery = Testing_MultipleQuery.CreateQuery_Computers()

                Dim lzCIs As New LiveObjects
                Dim lintRC As Integer
                lintRC = gzSession.Query(lzQuery, lzCIs, rzErr)
                ' Codes of 4 or below let the pass continue; any higher code from the query, fetch
                ' or save becomes 12.
                If lintRC > 4 Then
                    UpdateEveryComputer = 12
                    GoTo ErrorReturn
                End If

                For Each lzLiveObj As LiveObject In lzCIs
                    Application.DoEvents()
                    ' lzCI receives the item fetched for update and is then cast to
                    ' NonVersionableCI to reach its description.
                    lintRC = gzSession.GetCIForUpdate(lzLiveObj.ObjectID, lzCI, rzErr)
                    If lintRC > 4 Then
                        UpdateEveryComputer = 12
                        GoTo ErrorReturn
                    End If

                    '* Change the Desc
                    Dim lzComputer As NonVersionableCI = CType(lzCI, NonVersionableCI)

                    ' A non-numeric description is reset to "0" so the CInt below always has a
                    ' number: "abc" becomes "1", and "41" becomes "42".
                    If Not (IsNumeric(lzComputer.CIDescription)) Then lzComputer.CIDescription = "0"

                    Dim lintValue As Integer
                    lintValue = CInt(lzComputer.CIDescription) + 1
                    lzComputer.CIDescription = lintValue.ToString

                    ' Each computer is saved once per pass, so ten passes raise a description of
                    ' "0" to "10".
                    lintRC = gzSession.UpdateCI(lzComputer, Nothing, rzErr)
                    If lintRC > 4 Then
                        UpdateEveryComputer = 12
                        GoTo ErrorReturn
                    End If
                Next
            Next
        Catch e As Exception
            '* Arbitrary Catch can be added to handle errors at your discretion
            MsgBox(e.ToString())
        Finally
            ' Runs on every exit path, including GoTo ErrorReturn and a caught exception.
            lzFrmProgress.Close()
            lzFrmProgress.Dispose()
            lzFrmProgress = Nothing
        End Try
Normal:
        Exit Function
ErrorReturn:
        Exit Function

    End Function

End Class
