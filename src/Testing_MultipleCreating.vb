' Bulk-creates linked test data: for a count the user types in, each pass makes a Person External
' and a Company with the same generated name in the potential-customers bucket, then links them
' with the employs link. Execute runs CreateAndLinkThePersonsAndCompanies, which takes every pair
' through GetNewCI, setting the name field, CreateCI and finally CreateLink. The same ErrorInfo is
' passed by reference to each session call. Any call returning above 4 stops the run with a
' positive code, and Execute then shows the error form. A progress form that can be interrupted is
' opened before the loop and closed and disposed in Finally.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls

Public Class Testing_MultipleCreating
       Inherits PropelSystems.Cimera.Controls.CylaTotandard

       ''' <summary>
       ''' Type, bucket, field and link identifiers passed to the session; both new items share the
       ''' bucket and get their name through the same field key.
       ''' </summary>
       Private Const mcstrTYPPersonExternal As String = "TYP:@PERSON_EXTERNAL"
       Private Const mcstrTYPCompany As String = "TYP:@CUSTOMER"
       Private Const mcstrBKTCustomersPotential As String = "BKT:@POTCUST"
       Private Const mcstrFLDCINAME As String = "FLD:A$CINAME"
       Private Const mcstrVLKEmploys As String = "VLK:@ORGANISATION_EMPLOYS_PERSON"

       Public Overrides Function GetDescription() As String
           Return "Create a load of People & Companies"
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
           RC = Me.CreateAndLinkThePersonsAndCompanies(lzErr)
           ' The error form appears only when an ErrorInfo came back and either this method's code
           ' or the code stored in it is positive; a finished or interrupted run returns 0.
           If lzErr IsNot Nothing AndAlso (RC > 0 Or lzErr.RC > 0) Then
               PropelSystems.Cimera.Controls.Form_ErrorDisplay.Display(lzErr)
           End If
           Return RC
       End Function

       Public Function CreateAndLinkThePersonsAndCompanies(ByRef rzErr As ErrorInfo) As Integer
           Dim lzFrmProgress As New PropelSystems.Cimera.Controls.Form_Progress
           Try
               Dim lzCompany As CIObject
               Dim lzPersonExternal As CIObject

               Dim lstrPeopleToCreate As String
               Dim lintPeopleToCreate As Integer
               ' "10" is offered as the default; input that IsNumeric rejects returns 8 through
               ' ErrorReturn, and the jump out of Try still runs Finally, so the progress form is
               ' closed.
               lstrPeopleToCreate = InputBox("How many Person Externals & Companies do you want to create (and link)", "Number of Persons to create", "10")

               Dim I As Integer
               Dim lintRC As Integer
               If IsNumeric(lstrPeopleToCreate) Then
                   ' CInt rounds, so "2.5" gives 2 and "3.5" gives 4; zero or a negative count
                   ' skips the loop and returns 0.
                   lintPeopleToCreate = CInt(lstrPeopleToCreate)
               Else
                   MsgBox("Must be numeric")
                   CreateAndLinkThePersonsAndCompanies = 8
                   GoTo ErrorReturn
               End If

               Dim lstrID As String
               ' The ID only goes into the generated names to tell runs apart; any text is
               ' accepted, including an empty reply.
               lstrID = InputBox("Optionally add an ID to identify the items added by this run", "ID", "1")

               lzFrmProgress.Initialise("Creating " & lintPeopleToCreate & " Person Externals and Companies", "Bulk Creating", True, FormStartPosition.WindowsDefaultLocation)


               For I = 1 To lintPeopleToCreate
                   ' The percentage comes from the pass number, e.g. I = 3 of 10 gives CInt(0.3 *
                   ' 100) = 30, and the last pass shows 100.
                   lzFrmProgress.DisplayProgress(CInt((I / lintPeopleToCreate) * 100))
                   ' DoEvents lets the form repaint and register an interrupt click; leaving
                   ' through Exit For keeps the function value at 0.
                   Application.DoEvents()
                   If lzFrmProgress.ProcessInterrupted Then Exit For

                   '---------------------------------
                   '* Create the Person External
                   lintRC = gzSession.GetNewCI(mcstrTYPPersonExternal, mcstrBKTCustomersPotential, lzPersonExternal, rzErr)
                   ' Session codes of 4 or below let the run continue; anything higher is returned
                   ' unchanged as the method's result.
                   If lintRC > 4 Then
                       CreateAndLinkThePersonsAndCompanies = lintRC
                       GoTo ErrorReturn
                   End If

                   Dim lstrName As String
                   ' With ID "1" on pass 3 the name is "zz-", the formatted current timestamp,
                   ' then "-1-3".
                   lstrName = "zz-" & Format(Now, "MMdd HH mm ss") & "-" & lstrID & "-" & I
                   lzPersonExternal.Fields(mcstrFLDCINAME).Value = lstrName

                   lintRC = gzSession.CreateCI(lzPersonExternal, Nothing, rzErr)
                   If lintRC > 4 Then
                       CreateAndLinkThePersonsAndCompanies = lintRC
                       GoTo ErrorReturn
                   End If

                   Application.DoEvents()

                   '---------------------------------
                   '* Create the Company
                   lintRC = gzSession.GetNewCI(mcstrTYPCompany, mcstrBKTCustomersPotential, lzCompany, rzErr)
                   If lintRC > 4 Then
                       CreateAndLinkThePersonsAndCompanies = lintRC
                       GoTo ErrorReturn
                   End If

                   ' The company reuses the person's name so each linked pair can be matched by
                   ' name.
                   lzCompany.Fields(mcstrFLDCINAME).Value = lstrName

                   lintRC = gzSession.CreateCI(lzCompany, Nothing, rzErr)
                   If lintRC > 4 Then
                       CreateAndLinkThePersonsAndCompanies = lintRC
                       GoTo ErrorReturn
                   End If

                   Application.DoEvents()

                   '---------------------------------
                   '* Create the Link between the Person & Company

                   lintRC = CimeraCommonFunctions.CreateLink(lzPersonExternal.ObjectID, lzCompany.ObjectID, mcstrVLKEmploys, ValidLink.eDirection.Forward, True, False, rzErr)
                   ' Any link failure above 4 is reported as 12, not as the link's own code;
                   ' nothing here removes the person and company already created in this pass.
                   If lintRC > 4 Then
                       CreateAndLinkThePersonsAndCompanies = 12
                       GoTo ErrorReturn
                   End If
               Next
           Catch e As Exception
               '* Arbitrary Catch can be added to handle errors at your discretion
               MsgBox(e.ToString())
           Finally
               ' Finally runs on a normal end, after a GoTo out of Try and after a caught
               ' exception.
               lzFrmProgress.Close()
               lzFrmProgress.Dispose()
               lzFrmProgress = Nothing
           End Try
' Both labels just exit; the result is whatever was last assigned to the function name, or 0 if
' nothing was.
Normal:
           Exit Function
ErrorReturn:
           Exit Function

       End Function

   End Class
