' Decides whether each bill-of-materials assembly instruction is kept or removed, based on the
' current window's configuration answers, series ID and product type. Each
' CSAssemblyInstructionFiltering_Case function wraps SourceWindow in its own WindowInfo_WNAIE
' reader and starts with allowExecution = True. For every rule that fails, it sets the flag and
' passes the rule number, the new flag, the assembly and instruction IDs, -1 twice, an action code
' and TRG_INSTRUCTION to AddHistoryLogEntryFilterRule. The functions share no fields, so call
' order does not matter, and each returns the flag as it stands after its last rule.
#Region " Imports "

Imports System
Imports System.Math
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports WeltaRia
Imports ZALDETIA.Services.FinancialTransfer.DataAccess
Imports SettingInfo = WeltaRia.Interface.SettingInfo
Imports WindowInfo = WeltaRia.Interface.WindowInfo
Imports System.Runtime.InteropServices


#End Region 'Imports

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Assembly Instruction Filtering Scripts"

	''' <summary>
	''' Keeps the instruction only when the base product type name contains "Sliding" in any letter
	''' case, for example "Horizontal Sliding". A type such as "Casement", or an empty one, removes
	''' it.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case632(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_NO_SLIDERS As Int32 = 68796
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	' The With block scopes a fresh reader over SourceWindow, so every dotted member below reads
	' this window's values.
	With New WindowInfo_WNAIE632(SourceWindow)

		' The IsNullOrEmpty test runs first and short-circuits OrElse, so IndexOf is never called
		' on Nothing. A missing base type counts as not sliding.
		If String.IsNullOrEmpty(.sBasePType) _
		   OrElse .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_NO_SLIDERS, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Same sliding-only rule as Case632, but it reports rule 68797 and reads through
	''' WindowInfo_WNAIE789.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case789(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_NO_SLIDERS As Int32 = 68797
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE789(SourceWindow)

		If String.IsNullOrEmpty(.sBasePType) _
		   OrElse .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_NO_SLIDERS, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Keeps the instruction only when the security bar answer is one of the three listed bar
	''' choices. A Nothing answer compares equal to an empty string under Visual Basic string
	''' operators, so it differs from all three and the instruction is removed.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case915(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_HARDWARE_SECURITY_BAR_BOM_ITEMNO As Int32 = 71705
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE915(SourceWindow)

		' All three inequalities must hold before removal. Matching any single listed answer, for
		' example "Adjustable Security Bar Black", leaves allowExecution True.
		If (.QV2_Hardware_SecurityBarAnswer <> "Security Bar") AndAlso (.QV2_Hardware_SecurityBarAnswer <> "Adjustable Security Bar White") AndAlso (.QV2_Hardware_SecurityBarAnswer <> "Adjustable Security Bar Black") Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_HARDWARE_SECURITY_BAR_BOM_ITEMNO, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)

		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Mirrors Case915 with the same three accepted answers, but it reports rule 71696 through
	''' WindowInfo_WNAIE914.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case914(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_HARDWARE_SECURITY_BAR_BOM_ITEMNO_JAMB As Int32 = 71696
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE914(SourceWindow)

		If (.QV2_Hardware_SecurityBarAnswer <> "Security Bar") AndAlso (.QV2_Hardware_SecurityBarAnswer <> "Adjustable Security Bar White") AndAlso (.QV2_Hardware_SecurityBarAnswer <> "Adjustable Security Bar Black") Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_HARDWARE_SECURITY_BAR_BOM_ITEMNO_JAMB, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)

		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Removes the instruction for series 1 or 18, or when the operating panel answer is either
	''' center-panel choice. One combined test gives a single log call. For example, series 5 with
	''' "Center Panel Operating Left" is removed, while series 5 with "Left Operating Panel
	''' (Exterior View)" is kept.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case885(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_75SL2L_W_MULLIONS_UNITTYPE_TRASNOM As Int32 = 85533
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE885(SourceWindow)

		If (.iSeriesID = 1) OrElse (.iSeriesID = 18) OrElse (.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") OrElse (.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_75SL2L_W_MULLIONS_UNITTYPE_TRASNOM, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)

		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Runs two independent rules without Else. When both fail, AddHistoryLogEntryFilterRule is
	''' called twice, once with each rule number, and the result is False.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case883(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_75SL2L_W_MULLIONS_UNITTYPE As Int32 = 70429
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE883(SourceWindow)

		If (.iSeriesID = 1) OrElse (.iSeriesID = 18) Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_75SL2L_W_MULLIONS_UNITTYPE, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

		' FixedPanel base types skip this rule entirely. Any other type is removed unless its
		' panel answer is the left operating panel or a center panel. The rule number is passed as
		' the literal 85502, not as a named constant.
		If (.iBasePType <> ProductTypes.FixedPanel) AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(85502, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)

		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Right-hand counterpart of Case883, with the same series 1/18 rule and the same two-rule
	''' structure.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case884(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_75SL2L_W_MULLIONS_UNITTYPE_TRASOP As Int32 = 70430
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE884(SourceWindow)

		If (.iSeriesID = 1) OrElse (.iSeriesID = 18) Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_75SL2L_W_MULLIONS_UNITTYPE_TRASOP, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

		' Accepts "Right Operating Panel (Exterior View)" where Case883 accepts the left one. It
		' reports the literal rule 85504.
		If (.iBasePType <> ProductTypes.FixedPanel) AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(85504, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)

		End If


	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Keeps the instruction only when the sill extension answer is one of the two 1 1/4" choices,
	''' fixed or loose. The doubled quote inside each literal is one inch mark.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case866(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_FRAME_1_1_4_ANODIZED_SILL_EXTENSION As Int32 = 70217
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE866(SourceWindow)

		If (.QV2_Frame_AnodizedSillExtensionAnswer <> "1 1/4"" Anodized Sill Extension") AndAlso (.QV2_Frame_AnodizedSillExtensionAnswer <> "1 1/4"" Anodized Sill Extension - Loose") Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_FRAME_1_1_4_ANODIZED_SILL_EXTENSION, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)

		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' The second rule can overturn the first. For example, with sBasePType "Casement" and iPType
	''' PKW, the sliding rule logs rule 68783 with ACT_REMOVE and False. The PKW rule then logs rule
	''' 74640 with ACT_KEEP and True, and the function returns True after two log calls.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case752(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_LOCKPIECE_BOM_ITEMNO As Int32 = 68783
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE752(SourceWindow)

		If String.IsNullOrEmpty(.sBasePType) _
		   OrElse .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_LOCKPIECE_BOM_ITEMNO, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

		' This test reads iPType, not iBasePType or sBasePType, so it is decided independently of
		' the sliding check above.
		If .iPType = ProductTypes.PKW Then
			Const INS_INTERLOCK_PKW_LOCKING_PIECE As Int32 = 74640
			Const ACT_KEEP As Int32 = 9
			' This assignment sets the flag back to True even if the sliding rule already cleared
			' it. Any rule added after this block would need to respect that order.
			allowExecution = True
			AddHistoryLogEntryFilterRule(INS_INTERLOCK_PKW_LOCKING_PIECE, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_KEEP, TRG_INSTRUCTION)
		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Same remove-then-keep pattern as Case752, reporting rules 72045 and 74641. A PKW product is
	''' kept whatever its base type name.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case832(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_LOCK_PIECE_FOR_SASH_WIDTH_LESS_THAN_30 As Int32 = 72045
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE832(SourceWindow)

		If String.IsNullOrEmpty(.sBasePType) _
		   OrElse .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_LOCK_PIECE_FOR_SASH_WIDTH_LESS_THAN_30, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If
		' Runs after the sliding rule so that ACT_KEEP is logged last and its True is the value
		' returned.
		If .iPType = ProductTypes.PKW Then
			Const INS_INTERLOCK_PKW_LOCKING_PIECE As Int32 = 74641
			Const ACT_KEEP As Int32 = 9
			allowExecution = True
			AddHistoryLogEntryFilterRule(INS_INTERLOCK_PKW_LOCKING_PIECE, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_KEEP, TRG_INSTRUCTION)
		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Applies only the sliding rule, reporting 72044. It has no PKW override, so a PKW window
	''' whose base type lacks "Sliding" stays removed.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case921(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_LOCK_PIECE_FOR_SASH_WIDTH_LESS_THAN_30_JAMB As Int32 = 72044
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE921(SourceWindow)

		If String.IsNullOrEmpty(.sBasePType) _
		   OrElse .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_LOCK_PIECE_FOR_SASH_WIDTH_LESS_THAN_30_JAMB, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Series 1 or 18 fails the first rule. The second rule keeps a non-FixedPanel unit only for
	''' the five listed panel answers; of the two center choices, only "Center Panel Operating
	''' Right" is accepted here.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case889(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_75SL2LF_W_MULLIONS_JAMB_LFT As Int32 = 70431
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE889(SourceWindow)

		If (.iSeriesID = 1) OrElse (.iSeriesID = 18) Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_75SL2LF_W_MULLIONS_JAMB_LFT, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

		' Removal requires all five inequalities plus a non-FixedPanel base type, so a FixedPanel
		' unit passes this rule whatever its panel answer.
		If (.iBasePType <> ProductTypes.FixedPanel) AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(70437, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Right-jamb counterpart of Case889. It accepts the right and both-panel answers plus "Center
	''' Panel Operating Left", and reports rules 70432 and 70440.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case890(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_75SL2LF_W_MULLIONS_JAMB_RT As Int32 = 70432
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE890(SourceWindow)

		If (.iSeriesID = 1) OrElse (.iSeriesID = 18) Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_75SL2LF_W_MULLIONS_JAMB_RT, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

		' Same structure as the left-jamb test, with "Center Panel Operating Left" taking the
		' place of the right-center choice.
		If (.iBasePType <> ProductTypes.FixedPanel) AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(70440, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Series 5, 21, 6, 1 and 18 all fail the first rule. A non-FixedPanel unit is then kept only
	''' with a center-panel answer.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case888(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_75SL2LF_W_MULLIONS_TRASOP_LFT As Int32 = 70433
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE888(SourceWindow)

		If (.iSeriesID = 5) OrElse (.iSeriesID = 21) OrElse (.iSeriesID = 6) OrElse (.iSeriesID = 1) OrElse (.iSeriesID = 18) Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_75SL2LF_W_MULLIONS_TRASOP_LFT, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

		' For example, a non-FixedPanel unit with "Left Operating Panel (Exterior View)" fails
		' here and logs rule 86188.
		If (.iBasePType <> ProductTypes.FixedPanel) AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(86188, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' The second rule's condition groups differently from the similar rules above, so FixedPanel
	''' units are removed rather than exempted.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case886(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_75SL2LF_W_MULLIONS_UNITTYPE_TRASOP_LFT As Int32 = 70434
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE886(SourceWindow)

		If (.iSeriesID = 5) OrElse (.iSeriesID = 21) OrElse (.iSeriesID = 6) OrElse (.iSeriesID = 1) OrElse (.iSeriesID = 18) Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_75SL2LF_W_MULLIONS_UNITTYPE_TRASOP_LFT, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

		' AndAlso binds tighter than OrElse, so this reads (all three answers differ) OrElse
		' FixedPanel. For example, a FixedPanel unit with "Left Operating Panel (Exterior View)"
		' still fails and logs rule 70438. In Case883, by contrast, FixedPanel skips removal.
		If (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") OrElse (.iBasePType = ProductTypes.FixedPanel) Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(70438, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Right-side counterpart of Case886, with the same series list and the same operator grouping;
	''' it reports rules 70435 and 70441.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case887(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_75SL2LF_W_MULLIONS_UNITTYPE_TRASOP_RT As Int32 = 70435
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE887(SourceWindow)

		If (.iSeriesID = 5) OrElse (.iSeriesID = 21) OrElse (.iSeriesID = 6) OrElse (.iSeriesID = 1) OrElse (.iSeriesID = 18) Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_75SL2LF_W_MULLIONS_UNITTYPE_TRASOP_RT, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

			' As in Case886, this groups as (none of the three right or both-panel answers) OrElse
			' FixedPanel, so a FixedPanel unit is always removed here.
			If (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)") AndAlso (.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") OrElse (.iBasePType = ProductTypes.FixedPanel) Then
				allowExecution = False
				AddHistoryLogEntryFilterRule(70441, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)
		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Inverts the series test used by Case883 and the others: only series 1 or 18 keeps the
	''' instruction. For example, series 5 removes it and logs rule 67777.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case746(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_DDVBNDRY_FRONT_INCH_DIM As Int32 = 67777
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE746(SourceWindow)

		If (.iSeriesID <> 1) AndAlso (.iSeriesID <> 18) Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_DDVBNDRY_FRONT_INCH_DIM, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)

		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Same series 1/18-only rule as Case746, reporting 67717.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case749(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_75SL2LF_W_MULLIONS_TRUNNOM_LFT As Int32 = 67717
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE749(SourceWindow)

		If (.iSeriesID <> 1) AndAlso (.iSeriesID <> 18) Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_75SL2LF_W_MULLIONS_TRUNNOM_LFT, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)

		End If

	End With

	Return allowExecution

	End Function

	''' <summary>
	''' Same series 1/18-only rule as Case746, reporting 67718. With one rule, the function returns
	''' False exactly when that single log call was made.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case748(ByVal SourceWindow As AWindow, ByVal AssemblyID As Int32, ByVal InstructionID As Int32) As Boolean
	Dim allowExecution As Boolean = True
	Const INS_75SL2LF_W_MULLIONS_TRUNOP_LFT As Int32 = 67718
	Const ACT_REMOVE As Int32 = 8
	Const TRG_INSTRUCTION As Int32 = 2

	With New WindowInfo_WNAIE748(SourceWindow)

		If (.iSeriesID <> 1) AndAlso (.iSeriesID <> 18) Then
			allowExecution = False
			AddHistoryLogEntryFilterRule(INS_75SL2LF_W_MULLIONS_TRUNOP_LFT, allowExecution, AssemblyID, InstructionID, -1, -1, ACT_REMOVE, TRG_INSTRUCTION)

		End If

	End With

	Return allowExecution

	End Function

#End Region 'Generated Instruction Filtering Scripts

#Region "Code Tree Scripts"


#End Region 'Generated Code Tree Scripts

End Class 'GeneratedScript_BillOfMaterials
