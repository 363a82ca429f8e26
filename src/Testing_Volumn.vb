' Holds three plug-in actions. Two of them repeat a server call a user-chosen number of times for
' volume testing: one runs a query for all computers, and the other fetches one item. The third
' sends an existing 'Email Out' item to each selected object. The two test classes share one
' pattern. They prompt for a count, then drive a cancellable Form_Progress loop that calls the
' global gzSession on each pass. They append a timestamped line per call to a log string and write
' that string to a temp file at the end. Return codes follow one convention: above 0 triggers
' Form_ErrorDisplay, and above 4 aborts.
Imports PropelSystems
Imports PropelSystems.Cimera.Controls
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls.CimeraGlobal
Imports PropelSystems.Utilities
Imports PropelSystems.Utilities.FileOperations
Imports PropelSystems.Utilities.StringFunctions

Public Class Testing_MultipleQuery
	Inherits CylaTotandard

	Private Const mcstrTYPComputer As String = "TYP:@COMPUTER"

	Public Overrides Function GetDescription() As String
		Return "Get all computers"
	End Function

	Public Overrides Function ToolTipText() As String
		Return "Used for volumn testing"
	End Function

	''' <summary>
	''' Always True, so the action is offered to every user whatever their privileges.
	''' </summary>
	Public Overloads Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges) As Boolean
		Return True
		' This method must return True if this object is Supporting the passed User of Administrator Privilege
	End Function

	Public Overrides ReadOnly Property Category() As String
		Get
			Return "Test"
		End Get
	End Property

	''' <summary>
	''' Any non-zero result, including 8 for a non-numeric count, shows rzErr through
	''' Form_ErrorDisplay.
	''' </summary>
	Public Overrides Function Execute() As Integer

		Dim lngReturn As Integer
		Dim rzErr As ErrorInfo

		lngReturn = QueryForAllComputers(rzErr)
		If lngReturn > 0 Then Form_ErrorDisplay.Display(rzErr)
		Return lngReturn

	End Function

	''' <summary>
	''' Returns 8 for a non-numeric count and 12 when a query returns above 4. Otherwise it reaches
	''' End Function without a Return and yields the Integer default 0; this also happens after a
	''' caught exception, so Execute shows no error display in that case.
	''' </summary>
	Public Function QueryForAllComputers(ByRef rzErr As ErrorInfo) As Integer

		Const PROGRESSTITLE As String = "Bulk Querying"

		Dim n As Integer
		Dim lngReturn As Integer
		Dim strInput As String
		Dim e As System.Exception
		Dim rzLiveObjects As LiveObjects
		Dim rzCIQuery As CIQuery
		Dim strLog As String
		Dim frmProgress As New Cimera.Controls.Form_Progress

		Try
			strInput = InputBox("How many times would you like to get all computers", "Number of times to query", "10")
			If IsNumeric(strInput) = True Then
				' A count of 0 or less skips the loop entirely, so no division by n happens and an
				' empty log is written.
				n = CInt(strInput)
			Else
				MsgBox("Must be numeric")
				Return 8
			End If

			' The third argument True is passed together with the loop's check of
			' ProcessInterrupted, which is how the Cancel button stops the run.
			frmProgress.Initialise("Querying " & n & " times", PROGRESSTITLE, True, FormStartPosition.CenterScreen)

			For i = 1 To n
				' Update the progress display/control to indicate the new percentage complete
				frmProgress.DisplayProgress((i / n) * 100)
				' Without pumping messages here, a Cancel click would not be processed until the
				' loop ends, and ProcessInterrupted would never become True mid-run.
				System.Windows.Forms.Application.DoEvents()
				' If the user has pressed the Cancel button then exit the processing loop now
				If frmProgress.ProcessInterrupted = True Then
					Exit For
				End If


				' The query is rebuilt on every pass, so each iteration also re-reads the CI type
				' descendants from the session cache.
				rzCIQuery = CreateQuery_Computers()

				rzLiveObjects = New LiveObjects
				lngReturn = gzSession.Query(rzCIQuery, rzLiveObjects, rzErr)

				' Results 1 to 4 are treated as warnings and the loop carries on; anything higher
				' ends the run with 12, and the Finally block still closes the progress form.
				If lngReturn > 4 Then
					Return 12
				End If

				' strLog starts as Nothing, which & treats as an empty string. Each pass adds one
				' line with the object count and the current time.
				strLog = strLog & "Retrieved : " & rzLiveObjects.Count & "    " & Now() & vbCrLf
			Next

			String_To_Tempfile(strLog, , "PluginLog-")

		Catch e
			MsgBox(e.ToString)
		Finally
			' Runs on every exit path, including the early Return 8 and Return 12, so the progress
			' form never stays open.
			frmProgress.Close()
			frmProgress.Dispose()
			frmProgress = Nothing
		End Try


	End Function

	''' <summary>
	''' Shared, so it can be called without an instance. It builds an AND of two conditions: the
	''' type must be among the descendants of the computer type, and the status must not be either
	''' of the two listed statuses.
	''' </summary>
	Shared Function CreateQuery_Computers() As Cimera.Common.CIQuery

		' An upper bound of 1 gives exactly two slots, 0 and 1, matching the two conditions below.
		Dim rzBlocks(1) As Cimera.Common.QueryBlock
		Dim rzCITypeBlock As Cimera.Common.QueryCondition
		Dim rzCIStatusBlock As Cimera.Common.QueryCondition

		rzCITypeBlock = New Cimera.Common.QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.qoIncludes, Cimera.Controls.CimeraGlobal.gzSession.Cache.CITypes.GetDescendents(mcstrTYPComputer))
		rzCIStatusBlock = New Cimera.Common.QueryCondition("FLD:O$CISTATUS", QueryCondition.QueryOperator.NOTINCLUSIVE, New Cimera.Common.Strings("STA:@QQQ,STA:@ZZZ"))
		rzBlocks(0) = rzCITypeBlock
		rzBlocks(1) = rzCIStatusBlock

		Return New Cimera.Common.CIQuery(Cimera.Common.CIObject.CIObjectType.CIObjectTypeDataItem, ge_CIDetail.ciDetailFull, ge_CIDetail.ciDetailID, ge_CIDetail.ciDetailSummary, New Cimera.Common.QueryAND(rzBlocks))

	End Function

End Class

Public Class Testing_MultipleGet
	Inherits CylaTotandard

	Private Const mcstrTYPComputer As String = "TYP:@COMPUTER"


	Public Overrides Function GetDescription() As String
		Return "Get an Item Lots of times"
	End Function

	Public Overrides Function ToolTipText() As String
		Return "Used for volumn testing"
	End Function

	Public Overloads Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges) As Boolean
		Return True
		' This method must return True if this object is Supporting the passed User of Administrator Privilege
	End Function

	Public Overrides ReadOnly Property Category() As String
		Get
			Return "Test"
		End Get
	End Property

	''' <summary>
	''' Same flow as the query test's Execute, delegating to GetItem.
	''' </summary>
	Public Overrides Function Execute() As Integer

		Dim lngReturn As Integer
		Dim rzErr As ErrorInfo

		lngReturn = GetItem(rzErr)
		If lngReturn > 0 Then Form_ErrorDisplay.Display(rzErr)
		Return lngReturn

	End Function


	''' <summary>
	''' Mirrors QueryForAllComputers, but each pass calls GetCI for the single ID the user typed.
	''' The default count is 100, and the ID text is passed on without any check.
	''' </summary>
	Function GetItem(ByRef rzErr As ErrorInfo) As Integer

		Const PROGRESSTITLE As String = "Bulk Getting"

		Dim n As Integer
		Dim lngReturn As Integer
		Dim strInput_Times As String
		Dim strInput_CI As String
		Dim e As System.Exception
		Dim rzCI As CIObject
		Dim strLog As String
		Dim frmProgress As New Cimera.Controls.Form_Progress

		Try
			strInput_CI = InputBox("Which Item to get", "Item ID", "CI:")
			strInput_Times = InputBox("How many times would you like to get all computers", "Number of times to query", "100")
			If IsNumeric(strInput_Times) = True Then
				n = CInt(strInput_Times)
			Else
				MsgBox("Must be numeric")
				Return 8
			End If

			frmProgress.Initialise("Getting item " & strInput_CI & "  " & n & " times", PROGRESSTITLE, True, FormStartPosition.CenterScreen)

			For i = 1 To n
				' Update the progress display/control to indicate the new percentage complete
				frmProgress.DisplayProgress((i / n) * 100)
				System.Windows.Forms.Application.DoEvents()
				' If the user has pressed the Cancel button then exit the processing loop now
				If frmProgress.ProcessInterrupted = True Then
					Exit For
				End If


				' ciDetailCompound is requested each time, and rzCI is overwritten on every pass.
				lngReturn = Cimera.Controls.CimeraGlobal.gzSession.GetCI(strInput_CI, ge_CIDetail.ciDetailCompound, rzCI, rzErr)

				If lngReturn > 4 Then
					Return 12
				End If

				' The log records the spec of whatever object came back, with the time of each
				' fetch.
				strLog = strLog & "Got : " & rzCI.ToObjectSpec.ToString & "    " & Now() & vbCrLf
			Next

			String_To_Tempfile(strLog, , "PluginLog-")

		Catch e
			MsgBox(e.ToString)
		Finally
			frmProgress.Close()
			frmProgress.Dispose()
			frmProgress = Nothing
		End Try


	End Function

End Class

Public Class SendExistingEmail
	Inherits CimeraPlugInObjectAction

	Private Const mcstrTYPEmailOutID As String = "TYP:$EMAIL_OUT"

	Public Overrides Function GetDescription() As String
		Return "Send an Existing 'Email Out'"
	End Function

	''' <summary>
	''' Defers to SendEmailFromTemplate.CanSendEmailsTo, so availability depends on the selection as
	''' well as on the user.
	''' </summary>
	Public Overloads Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges, ByVal rzCimeraObjects As CimeraObjects) As Boolean
		' This method must return True if this object is Supporting the passed User and User Privilege, and this Object
		Return SendEmailFromTemplate.CanSendEmailsTo(rzUser, rzPrivileges, rzCimeraObjects)
	End Function

	''' <summary>
	''' Cancelling the prompt returns 0. A failed load above 4 returns 12, and a wrong item type
	''' returns 4. After that, each selected object is mailed in turn.
	''' </summary>
	Public Overloads Overrides Function Execute(ByVal rzCimeraObjects As CimeraObjects) As Integer

		Dim i As Integer
		Dim lngReturn As Integer
		Dim strEmailOutID As String
		Dim rzEmail_Out_CI As CIObject
		Dim rzErr As New ErrorInfo

		strEmailOutID = InputBox("What is the Object ID of the email to send (must be of Item Type 'Email Out') to the selected Objects?", "Email Out Object ID", "CI:")
		If strEmailOutID = "" Then Return 0

		lngReturn = gzSession.GetCI(strEmailOutID, ge_CIDetail.ciDetailCompound, rzEmail_Out_CI, rzErr)
		' Warnings (1 to 4) are shown but do not stop; only codes above 4 abort before the type
		' check.
		If lngReturn > 0 Then
			Form_ErrorDisplay.Display(rzErr)
			If lngReturn > 4 Then Return 12
		End If
		' Compares the type ID exactly against the 'Email Out' type constant before any sending
		' starts.
		If rzEmail_Out_CI.CIType <> mcstrTYPEmailOutID Then
			MsgBox(rzEmail_Out_CI.ObjectID & " is not the ID of an Item of Item Type 'Email Out'")
			Return 4
		End If

		' Implicit narrowing assignment; it throws InvalidCastException if the loaded object is
		' not a NonVersionableCI.
		Dim rzEmail_Out As NonVersionableCI = rzEmail_Out_CI
		' The collection is read with 1-based indexes from 1 to Count.
		For i = 1 To rzCimeraObjects.Count

			Dim rzItem As NonVersionableCI = rzCimeraObjects(i)
			Dim strEmailAddress As String = SendEmailFromTemplate.GetEmailAddress(rzItem)
			' rzErr is reused across items. A failure above 4 returns that code unchanged, rather
			' than 12, and stops the remaining items; lower codes are shown and the loop moves on.
			lngReturn = SendEmailFromTemplate.SendEmailToItem(rzItem, rzEmail_Out, strEmailAddress, rzErr)
			If lngReturn > 0 Then
				Form_ErrorDisplay.Display(rzErr)
				If lngReturn > 4 Then Return lngReturn
			End If
		Next i

		Return 0

	End Function

	''' <summary>
	''' Loads the chosen object the same way as Execute but without the type check. It then reads
	''' the text of its FLD:T@COMMTEXT field and passes it to ParseVar with the "#SUBJECT#" markers,
	''' strVariable and strTemplate.
	''' </summary>
	Public Function Execute_Original(ByVal rzCimeraObjects As CimeraObjects) As Integer

		Dim i As Integer
		Dim lngReturn As Integer
		Dim strEmailOutID As String
		Dim strTemplate As String
		Dim strVariable As String
		Dim rzEmail_Out_CI As CIObject
		Dim rzErr As New ErrorInfo

		strEmailOutID = InputBox("What is the CI Object ID of the existing email to send to the selected Items?", "Email Object ID", "CIV:696")
		If strEmailOutID = "" Then Return 0


		lngReturn = gzSession.GetCI(strEmailOutID, ge_CIDetail.ciDetailCompound, rzEmail_Out_CI, rzErr)
		If lngReturn > 0 Then
			Form_ErrorDisplay.Display(rzErr)
			If lngReturn > 4 Then Return 12
		End If

		Dim rzEmail_Out As NonVersionableCI = rzEmail_Out_CI
		Dim strEmailBody As String = rzEmail_Out.Fields("FLD:T@COMMTEXT").Value

		ParseVar(strEmailBody, vbNullString, "#SUBJECT#", strVariable, "#SUBJECT#", strTemplate)

		For i = 1 To rzCimeraObjects.Count

			If lngReturn > 4 Then
				Return lngReturn
			End If

		Next i

		' rzErr is replaced with a fresh ErrorInfo before the final code check.
		rzErr = New Cimera.Common.ErrorInfo
		If lngReturn > 0 Then
			Form_ErrorDisplay.Display(rzErr)
			If lngReturn > 4 Then
				Return 12
			End If
		End If

		Return 0

	End Function

End Class
