' Decides, one assembly at a time, whether it passes a set of door-panel glass rules, with one
' private function per case number. Each function wraps the given window in its own case-specific
' info object. It reads the glass-family answer and, in every case but Case230, the glass-quantity
' answer, starting from True. Any matching rule turns the result False and writes one filter-rule
' history entry with that rule's number, the assembly ID and the already-False result. The rules
' are checked independently, so a window that matches both writes two entries; the functions share
' no state apart from the history log they write to.
Option Strict Off
Option Explicit On

Imports ZALDETIA.DataServices.DataAccess.DataServicesInterface
Imports ZALDETIA.DataServices.DataAccess.DataAccessInterface
Imports ZALDETIA.DataServices.DataSource.AutoShopInterface
Imports ZALDETIA.DataServices.DataAccess.Error
Imports ZALDETIA.DataServices.DataServicesInterface
Imports ZALDETIA.DataServices.BusinessObject.Interface.Infobase
Imports ZALDETIA.DataServices.BusinessObject.Interface.Catalog
Imports ZALDETIA.DataServices.Common.Interface
Imports ZALDETIA.DataServices.DataServicesInterface.Enums
Imports ZALDETIA.DataServices.ICatalogUpgrade
Imports ZALDETIA.DataServices.Catalog.Interface
Imports ZALDETIA.DataServices.Scripting.Interface

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials
#Region " CS Assembly Filtering "
	'GENERATED_CODE
	Private Function CSAssemblyFiltering_Case344(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

		Dim WindowInfo As WindowInfo_WNAE344
		' Defaulting to True means the assembly passes unless a rule below matches; a rule can
		' only move the result to False, never back to True.
		Dim ReturnValue As Boolean = True

		' A new info object is built from SourceWindow on every call, so the answers are read
		' fresh for each assembly rather than carried over from an earlier call.
		WindowInfo = New WindowInfo_WNAE344(SourceWindow)

		' Answers are compared as strings with =, which under VB's default binary comparison is
		' case-sensitive, so "no glass" or a value with extra spaces does not match. A Nothing
		' answer compares equal only to an empty string, so it matches none of these three values
		' and leaves the result True.
		If (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
			ReturnValue = False
			' The logged result is always False here because it is assigned just above; the three
			' -1 arguments are the same in every history call in this file.
			AddHistoryLogEntryFilterRule(80872, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		' Quantity is matched as text, not as a number, so "01" or " 2" do not trigger this rule.
		' Example: family "Clear" with quantity "2" skips the first rule, matches here, and
		' returns False with a single entry 81001.
		If (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(81001, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		' Both If blocks run whatever the first one decided, so family "No Glass" with quantity
		' "1" logs 80872, then 81001, and returns False.
		Return ReturnValue
	End Function

	''' <summary>
	''' Same shape as Case344, but its quantity rule covers only "1", so quantity "2" passes here
	''' where Case344 would reject it.
	''' </summary>
	Private Function CSAssemblyFiltering_Case343(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

		Dim WindowInfo As WindowInfo_WNAE343
		Dim ReturnValue As Boolean = True

		WindowInfo = New WindowInfo_WNAE343(SourceWindow)

		If (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80873, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		' Example: family "Clear" with quantity "2" matches neither rule and returns True with no
		' entry; quantity "1" returns False and logs 81017.
		If (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(81017, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		Return ReturnValue
	End Function

	''' <summary>
	''' Only the glass-family rule applies in this case; the glass-quantity answer is never read, so
	''' any quantity passes once the family is not one of the three listed values.
	''' </summary>
	Private Function CSAssemblyFiltering_Case230(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

		Dim WindowInfo As WindowInfo_WNAE230
		Dim ReturnValue As Boolean = True

		WindowInfo = New WindowInfo_WNAE230(SourceWindow)

		If (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80874, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		' True here means the family answer was something other than the three listed strings,
		' which includes an empty or Nothing answer.
		Return ReturnValue
	End Function

	''' <summary>
	''' Case341 rejects quantities "1" through "8"; the sibling cases below differ only in how far
	''' this range runs and in the rule numbers they log.
	''' </summary>
	Private Function CSAssemblyFiltering_Case341(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

		Dim WindowInfo As WindowInfo_WNAE341
		Dim ReturnValue As Boolean = True

		WindowInfo = New WindowInfo_WNAE341(SourceWindow)

		If (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80876, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		' The values are listed one by one, so "9", "10" or any non-digit text falls outside the
		' rule. Example: quantity "8" logs 80981 and returns False, while quantity "9" with family
		' "Clear" returns True.
		If (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "5") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "6") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "7") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "8") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80981, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		Return ReturnValue
	End Function

	''' <summary>
	''' Case340 applies the quantity rule to "1" through "7", one value fewer than Case341.
	''' </summary>
	Private Function CSAssemblyFiltering_Case340(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

		Dim WindowInfo As WindowInfo_WNAE340
		Dim ReturnValue As Boolean = True

		WindowInfo = New WindowInfo_WNAE340(SourceWindow)

		If (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80877, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		' Example: quantity "8" is not in this list, so with family "Clear" the result stays True
		' here, whereas Case341 would reject it.
		If (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "5") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "6") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "7") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80985, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		Return ReturnValue
	End Function

	''' <summary>
	''' Case339 narrows the quantity rule further, to "1" through "6".
	''' </summary>
	Private Function CSAssemblyFiltering_Case339(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

		Dim WindowInfo As WindowInfo_WNAE339
		Dim ReturnValue As Boolean = True

		WindowInfo = New WindowInfo_WNAE339(SourceWindow)

		If (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80878, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		If (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "5") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "6") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80988, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		Return ReturnValue
	End Function

	''' <summary>
	''' Case350 has the same "1" through "8" quantity range as Case341 but logs its own rule
	''' numbers, 80866 and 80980.
	''' </summary>
	Private Function CSAssemblyFiltering_Case350(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

		Dim WindowInfo As WindowInfo_WNAE350
		Dim ReturnValue As Boolean = True

		WindowInfo = New WindowInfo_WNAE350(SourceWindow)

		If (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80866, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		If (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "5") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "6") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "7") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "8") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80980, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		Return ReturnValue
	End Function

	''' <summary>
	''' Case349 has the same "1" through "7" range as Case340, with rule numbers 80867 and 80984.
	''' </summary>
	Private Function CSAssemblyFiltering_Case349(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

		Dim WindowInfo As WindowInfo_WNAE349
		Dim ReturnValue As Boolean = True

		WindowInfo = New WindowInfo_WNAE349(SourceWindow)

		If (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80867, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		If (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "5") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "6") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "7") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80984, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		Return ReturnValue
	End Function

	''' <summary>
	''' Case348 has the same "1" through "6" range as Case339, with rule numbers 80868 and 80989.
	''' </summary>
	Private Function CSAssemblyFiltering_Case348(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

		Dim WindowInfo As WindowInfo_WNAE348
		Dim ReturnValue As Boolean = True

		WindowInfo = New WindowInfo_WNAE348(SourceWindow)

		If (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80868, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		If (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "5") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "6") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80989, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		Return ReturnValue
	End Function

	''' <summary>
	''' Case347 rejects quantities "1" through "5" and logs 80869 or 80993 depending on which rule
	''' fires.
	''' </summary>
	Private Function CSAssemblyFiltering_Case347(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

		Dim WindowInfo As WindowInfo_WNAE347
		Dim ReturnValue As Boolean = True

		WindowInfo = New WindowInfo_WNAE347(SourceWindow)

		If (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80869, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		' Example: quantity "6" is outside this list, so family "Clear" with quantity "6" returns
		' True here but False in Case348 or Case339.
		If (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "5") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80993, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		Return ReturnValue
	End Function

	''' <summary>
	''' Case346 rejects quantities "1" through "4" and logs 80870 or 80977.
	''' </summary>
	Private Function CSAssemblyFiltering_Case346(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

		Dim WindowInfo As WindowInfo_WNAE346
		Dim ReturnValue As Boolean = True

		WindowInfo = New WindowInfo_WNAE346(SourceWindow)

		If (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80870, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		If (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80977, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		Return ReturnValue
	End Function

	''' <summary>
	''' Case345 rejects quantities "1" through "3" and logs 80871 or 81010.
	''' </summary>
	Private Function CSAssemblyFiltering_Case345(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

		Dim WindowInfo As WindowInfo_WNAE345
		Dim ReturnValue As Boolean = True

		WindowInfo = New WindowInfo_WNAE345(SourceWindow)

		If (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(80871, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		' Example: family "Bore No Glass" with quantity "3" matches both rules, so it logs 80871,
		' then 81010, and returns False.
		If (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2") OrElse (WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3") Then
			ReturnValue = False
			AddHistoryLogEntryFilterRule(81010, ReturnValue, AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
		End If

		' A True result means neither rule matched and no history entry was written for this
		' assembly during the call.
		Return ReturnValue
	End Function

#End Region

End Class
