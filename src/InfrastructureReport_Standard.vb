' Builds and shows a grid that pairs each network device with its environments, locations and
' hosted software. One session query fetches every device whose type descends from the
' network-device type. Named related-query parameter sets fetch the linked environments, locations
' and software in the same call. The row loop then reads each device's link targets and looks up
' each related object by key in those related results. SetUpGridDefinition supplies the columns,
' keyed by the same field and type pairs that the row cells use.
Imports PropelSystems.Cimera.Common
Imports PropelSystems.Cimera.Controls
Imports PropelSystems.Cimera.Controls.GridClasses
Imports PropelSystems.Cimera.UI

Public Class InfrastructureReport_Standard
	Inherits CylaTotandard

	''' <summary>
	''' These names identify the related-query parameter sets. The Software and Location names also
	''' serve as lookup types for grid columns, so they must match in InfrastructureReport and
	''' SetUpGridDefinition.
	''' </summary>
	Const mcstr_Software As String = "Software"
	Const mcstr_Location As String = "Location"
	Const mcstr_Computer_Software As String = "Computer-Software"
	Const mcstr_NetworkDevice_Env As String = "NetworkDevice-Env"
	Const mcstr_NetworkDevice_Location As String = "NetworkDevice-Location"

	Public Overrides Function GetDescription() As String
		Return "Infrastructure Report"
	End Function

	Public Overrides Function ToolTipText() As String
		Return "List Environments with their PCs/Laptops/Server that are in them, with the software installed on them."
	End Function

	Public Overrides ReadOnly Property Category() As String
		Get
			Return "Environment Management"
		End Get
	End Property

	''' <summary>
	''' No environment limit is passed, so every device-environment pair is reported.
	''' </summary>
	Public Overrides Function Execute() As Integer
		Return InfrastructureReport()
	End Function

	''' <summary>
	''' rzLimitToEnvironments holds environment keys. When it is Nothing or empty, rows for all
	''' environments are kept; otherwise only rows whose environment key is in the list are kept.
	''' Returns 12 on a severe query error and 0 otherwise.
	''' </summary>
	Public Shared Function InfrastructureReport(Optional ByVal rzLimitToEnvironments As KeyList = Nothing) As Integer

		If rzLimitToEnvironments Is Nothing Then rzLimitToEnvironments = New KeyList
		Dim lzGridDef As GridDefinition = SetUpGridDefinition()
		Dim lzGridDT As New GridDataTable(lzGridDef)
		Dim lzResults As LiveObjects = Nothing

		' Matches devices whose type is any descendant of the network-device type in the session
		' cache.
		Dim lzQueryBlock As New QueryCondition("FLD:O$CITYPE", QueryCondition.QueryOperator.ContainsAtLeastOneOf, CimeraGlobal.gzSession.Cache.CITypes.GetDescendents("TYP:@NETWORKDEVICE"))
		Dim lzQuery As New CIQuery(CIObject.CIObjectType.NonVersionable, ge_CIDetail.CINameAndCIDesc, ge_CIDetail.None, ge_CIDetail.None, lzQueryBlock)

		Dim lzRQPC As New RelatedQueryParametersCollection
		Dim lzRQP_PC As RelatedQueryParameters
		Dim lzRQP_Computer_Software As RelatedQueryParameters
		' environments in which the network devices are defined
		lzRQP_PC = New RelatedQueryParameters(mcstr_NetworkDevice_Env, "", CIObject.CIObjectType.NonVersionable, ge_CIDetail.CIName, ge_CIDetail.None, ge_CIDetail.None, _
			New KeyList("VLK:@OPERENV_COMPRISES_NETWORKDEVICE:R"), Nothing, Nothing)
		lzRQPC.Add(lzRQP_PC)
		' locations that host the network devices
		lzRQP_PC = New RelatedQueryParameters(mcstr_NetworkDevice_Location, "", CIObject.CIObjectType.NonVersionable, ge_CIDetail.CIName, ge_CIDetail.None, ge_CIDetail.None, _
			New KeyList("VLK:@LOCATION_HOSTS_HARDWARE:R"), Nothing, Nothing)
		lzRQPC.Add(lzRQP_PC)
		' software hosted on the network devices
		lzRQP_Computer_Software = New RelatedQueryParameters(mcstr_Computer_Software, "", CIObject.CIObjectType.Versionable, ge_CIDetail.None, ge_CIDetail.CIName, ge_CIDetail.CIName, _
			New KeyList("VLK:@COMPUTERHOSTSREL:F"), Nothing, Nothing)
		lzRQPC.Add(lzRQP_Computer_Software)


		Dim lzErrs As New ErrorInfo()
		Dim llRow As Integer
		' The related results are read later through lzRQPC.Item(name).RelatedQueryResults, so
		' each parameter set added above needs its own name.
		Dim llRC As Integer = CimeraGlobal.gzSession.Query(lzQuery, lzRQPC, lzResults, Nothing, lzErrs)

		' Return codes from 1 to 4 are shown but the report continues. Above 4 it stops with 12
		' before any grid is built.
		If llRC > 0 Then
			Form_ErrorDisplay.Display(lzErrs)
			If llRC > 4 Then Return 12
		End If
		' Lets the UI handle pending messages after the error dialog and the query.
		Application.DoEvents()

		Dim lzEnvs As New Strings
		For llRow = 1 To lzResults.Count
			Dim lzCI As NonVersionableCI = lzResults.GetNonVersionableCI(llRow)

			' get list of environments related to this network device
			Dim lzEnvKeys As New Strings
			Dim lzEnvNames As New Strings
			Dim llEnv As Integer
			For llEnv = 0 To lzCI.LinkSets.GetLinkTargets("VLK:@OPERENV_COMPRISES_NETWORKDEVICE:R").Count - 1
				Dim lzEnvKey As String = lzCI.LinkSets.GetLinkTargets("VLK:@OPERENV_COMPRISES_NETWORKDEVICE:R")(llEnv)
				lzEnvKeys.Add(lzEnvKey)
				Dim lzEnvCI As NonVersionableCI = lzRQPC.Item(mcstr_NetworkDevice_Env).RelatedQueryResults.GetNonVersionableCI(lzEnvKey)
				lzEnvNames.Add(CimeraCommonFunctions.GetValueUnFormattedFromLiveObject(lzEnvCI, "FLD:A$CINAME"))
			Next
			' An empty placeholder keeps a device with no environment as one row with blank
			' environment cells. Without it the environment loop would run zero times and the
			' device would vanish from the report.
			If lzEnvKeys.Count = 0 Then
				lzEnvKeys.Add("")
				lzEnvNames.Add("")
			End If

			' get list of locations related to this network device
			Dim lzLocKeys As New Strings
			Dim lzLocNames As New Strings
			Dim llLoc As Integer
			For llLoc = 0 To lzCI.LinkSets.GetLinkTargets("VLK:@LOCATION_HOSTS_HARDWARE:R").Count - 1
				Dim lzLocKey As String = lzCI.LinkSets.GetLinkTargets("VLK:@LOCATION_HOSTS_HARDWARE:R")(llLoc)
				lzLocKeys.Add(lzLocKey)
				Dim lzNDLocCI As NonVersionableCI = lzRQPC.Item(mcstr_NetworkDevice_Location).RelatedQueryResults.GetNonVersionableCI(lzLocKey)
				lzLocNames.Add(CimeraCommonFunctions.GetValueUnFormattedFromLiveObject(lzNDLocCI, "FLD:A$CINAME"))
			Next

			' get list of software hosted on this network device
			Dim lzSWKeys As New Strings
			Dim lzSWNames As New Strings
			Dim llSW As Integer
			For llSW = 0 To lzCI.LinkSets.GetLinkTargets("VLK:@COMPUTERHOSTSREL:F").Count - 1
				Dim lzSWKey As String = lzCI.LinkSets.GetLinkTargets("VLK:@COMPUTERHOSTSREL:F")(llSW)
				lzSWKeys.Add(lzSWKey)
				Dim lzSW As CIVersion = lzRQPC.Item(mcstr_Computer_Software).RelatedQueryResults.GetCIVersion(lzSWKey)
				lzSWNames.Add(CimeraGlobal.gzSession.Cache.ResolveObjectReferences(lzSW.ToObjectSpec.ToString))
			Next
			' Likewise, a device with no hosted software still gets a row for each environment.
			If lzSWKeys.Count = 0 Then
				lzSWKeys.Add("")
				lzSWNames.Add("")
			End If

			' Rows are the cross product of environments and software. For example, 2 environments
			' and 3 software items give 6 rows.
			For llEnv = 0 To lzEnvKeys.Count - 1
				' When a limit is given, the empty placeholder key is skipped unless the list
				' itself contains it.
				If rzLimitToEnvironments.Count <> 0 Then
					If Not rzLimitToEnvironments.Contains(lzEnvKeys(llEnv)) Then Continue For
				End If
				' With an empty limit this test is false, so environment names are collected, and
				' the title extended, only for limited reports.
				If rzLimitToEnvironments.Contains(lzEnvKeys(llEnv)) Then
					lzEnvs.AddIfNotPresent(lzEnvNames(llEnv))
				End If

				' add to grid datatable
				For llSW = 0 To lzSWKeys.Count - 1
					Dim lzrGRow As GridDataRow = lzGridDT.Add
					lzrGRow.AddCell_ItemLookup("FLD:A$CINAME", "TYP:@OPER_ENV", lzEnvNames(llEnv), lzEnvKeys(llEnv))
					' All of a device's locations go into one cell, so locations never multiply
					' the row count.
					lzrGRow.AddCell_ItemLookup("FLD:A$CINAME", mcstr_Location, lzLocNames.ToString, lzLocKeys.ToString)
					lzrGRow.AddCell_ItemLookup("FLD:A$CINAME", "TYP:@NETWORKDEVICE", CimeraGlobal.gzSession.Cache.ResolveObjectReferences(lzCI.ToObjectSpec.ToString), lzCI.CIObjID)
					lzrGRow.AddCell_ItemLookup("FLD:A$CINAME", mcstr_Software, lzSWNames(llSW), lzSWKeys(llSW))
				Next
			Next

		Next
		' The names are already de-duplicated by AddIfNotPresent. They are sorted before being
		' appended to the title.
		If lzEnvs.Count > 0 Then
			lzEnvs.Sort()
			lzGridDT.GridDefinition.Title &= " for Environments: " & lzEnvs.ToStringDelim(", ")
		End If
		' display the existing grid
		Form_Grid.Display(lzGridDT, "Infrastructure Report")

		Return 0
	End Function

	Private Shared Function SetUpGridDefinition() As GridDefinition
		Dim lzRetVal As New GridDefinition
		lzRetVal.Title = "Infrastructure Report"
		lzRetVal.FormTitle = "Infrastructure Report"
		' Column widths fit all displayed rows, including fixed ones. Rows grow to at most two
		' lines.
		lzRetVal.WhichRowsAreUsedWhenAutoResizingColumnWidths = ePerformAutoSizeType.UseAllDisplayedRowsIncludingFixed
		lzRetVal.RowSizingAutoMaxLines = 2

		lzRetVal.GridColumns.AddColumn("FLD:A$CINAME", "TYP:@NETWORKDEVICE", "Network Device")
		lzRetVal.GridColumns.AddColumn("FLD:A$CINAME", "TYP:@OPER_ENV", "Environment")
		lzRetVal.GridColumns.AddColumn("FLD:A$CINAME", mcstr_Software, "Installed Software")
		lzRetVal.GridColumns.AddColumn("FLD:A$CINAME", mcstr_Location, mcstr_Location)

		Return lzRetVal
	End Function

	''' <summary>
	''' The report is offered regardless of user or privileges.
	''' </summary>
	Public Overrides Function IsSupporting(ByVal rzUser As User, ByVal rzPrivileges As MemberPrivileges) As Boolean
		Return True
	End Function

End Class
