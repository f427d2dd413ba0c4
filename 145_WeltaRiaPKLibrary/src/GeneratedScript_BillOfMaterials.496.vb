' Builds a window part-number string for product case 193 by running a fixed sequence of rules
' against the answers held in a WindowInfo_WNPC193 object. The main routine first picks a
' two-letter color code, and each later matching color rule overwrites the earlier one. It then
' may pass the string to helper routines that prefix or extend it, and finally appends suffix
' letters chosen from base type, assembly and series. Each change made here is recorded through
' AddHistoryLogEntryStandardValueRule with a rule number and the resulting value. Custom
' conditions are cached on the winProps object, so repeated calls with the same object evaluate
' each condition once.
Option Strict Off
Option Explicit On

Imports WeltaRia.ProductTypes
Imports WeltaRia.BOMChoiceInfo
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials
#Region "WNPC145GetPartIDValue"
	''' <summary>
	''' Returns the assembled part number. The incoming rc is replaced by the unconditional "VW"
	''' default below, so its value never reaches the result. Color rules run in a fixed order and
	''' only the last match survives: for example, a unit whose aluminum base color is "Clear
	''' Anodized" ends with "AN" even if an earlier rule chose "WH". The suffix rules then only
	''' append to that code.
	''' </summary>
	Private Function GetWindowPartIDValue_Case193_R72530(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC193, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim val As String = String.Empty
		Dim boolResult As Boolean
		
		' The default rule always fires, so rc holds "VW" whenever no later color rule matches.
		boolResult = True
		If boolResult = True Then
			val = "VW"
			rc = val 'Mark: Inital assignment
            ' Logged after the assignment, so the history entry records the new rc value rather
            ' than the previous one.
            AddHistoryLogEntryStandardValueRule(71982, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Init, BomHistoryTargets.PartNumber, "VW") 'Mark: Inital assignment
		End If

        ' The first argument of SetMainProperties matches the rule number later passed to the
        ' history log for this rule, and the call comes before this rule's CSRuleVariableValue
        ' lookups.
        oRule.SetMainProperties(89940, 0, 0, 193, 0, 0)
        ' White applies only to series 24. AndAlso short-circuits, so for any other series the
        ' base-color answer is not looked up at all.
        boolResult = winProps.iSeriesID = 24 AndAlso ( _
CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", _
RuleVariableTypes.Part, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, _
RuleSections.RS_Base_Color, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)")


        ' These three checks exclude every listed painted answer. A unit whose paint answer is
        ' "Exterior", "Yes (Exterior and Interior Same)" or "Yes (Exterior and Interior
        ' Different)" never gets "WH".
        boolResult = boolResult AndAlso _
( _
CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", _
RuleVariableTypes.Part, winProps.QV4_ColorFinish_PaintAnswer, _
RuleSections.RS_Color_Finish, "Color / Finish", "Paint")) <> "Exterior")
        boolResult = boolResult AndAlso _
( _
CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", _
RuleVariableTypes.Part, winProps.QV4_ColorFinish_PaintAnswer, _
RuleSections.RS_Color_Finish, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)")
        boolResult = boolResult AndAlso _
( _
CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", _
RuleVariableTypes.Part, winProps.QV4_ColorFinish_PaintAnswer, _
RuleSections.RS_Color_Finish, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)")
		' Overwrites "VW", so a series-24 unpainted white aluminum unit carries "WH" unless a
		' later color rule matches.
		If boolResult = True Then
			val = "WH"
			rc = val 'Mark: Inital assignment
            AddHistoryLogEntryStandardValueRule(89940, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Init, BomHistoryTargets.PartNumber, "WH") 'Mark: Inital assignment
		End If

        oRule.SetMainProperties(89541, 0, 0, 193, 0, 0)
        ' The first route to "VC" requires the base color "Cream White #137" plus the same three
        ' paint exclusions used by the white rule.
        boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_BaseColorAnswer", _
RuleVariableTypes.Part, winProps.QV5_BaseColor_BaseColorAnswer, _
RuleSections.RS_Base_Color, "Base Color", "Base Color")) = "Cream White #137"

        boolResult = boolResult AndAlso _
( _
CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", _
RuleVariableTypes.Part, winProps.QV4_ColorFinish_PaintAnswer, _
RuleSections.RS_Color_Finish, "Color / Finish", "Paint")) <> "Exterior")
        boolResult = boolResult AndAlso _
( _
CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", _
RuleVariableTypes.Part, winProps.QV4_ColorFinish_PaintAnswer, _
RuleSections.RS_Color_Finish, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)")
        boolResult = boolResult AndAlso _
( _
CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", _
RuleVariableTypes.Part, winProps.QV4_ColorFinish_PaintAnswer, _
RuleSections.RS_Color_Finish, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)")
        ' The fallback route is tried only when the first route failed. It needs a non-sliding
        ' base type, the frame-options color "Cream White (#137)" (a different spelling from the
        ' base-color answer), and the paint exclusions checked again.
        If Not (boolResult) Then
            ' True when sBasePType is null, empty or lacks "Sliding" in any letter case. For
            ' example, "Casement" or an empty value gives True, while "Double SLIDING" gives
            ' False.
            boolResult = Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)


            boolResult = boolResult AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_FrameOptionsColorAnswer", _
            RuleVariableTypes.Part, winProps.QV6_ColorFinish_FrameOptionsColorAnswer, _
            RuleSections.RS_Color_Finish, "Color / Finish", "Frame Options Color")) = "Cream White (#137)"

            boolResult = boolResult AndAlso _
            ( _
            CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", _
            RuleVariableTypes.Part, winProps.QV4_ColorFinish_PaintAnswer, _
            RuleSections.RS_Color_Finish, "Color / Finish", "Paint")) <> "Exterior")
            boolResult = boolResult AndAlso _
            ( _
            CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", _
            RuleVariableTypes.Part, winProps.QV4_ColorFinish_PaintAnswer, _
            RuleSections.RS_Color_Finish, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)")
            boolResult = boolResult AndAlso _
            ( _
            CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", _
            RuleVariableTypes.Part, winProps.QV4_ColorFinish_PaintAnswer, _
            RuleSections.RS_Color_Finish, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)")
        End If
        If boolResult = True Then
            val = "VC"
            rc = val 'Mark: Inital assignment
            AddHistoryLogEntryStandardValueRule(89541, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Init, BomHistoryTargets.PartNumber, "VC") 'Mark: Inital assignment
        End If

		oRule.SetMainProperties(89555, 0, 0, 193, 0, 0)
        ' Black is chosen when any one of several answers names it. Each If Not below tries the
        ' next answer only while no earlier one has matched.
        boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", _
RuleVariableTypes.Part, winProps.QV7_ColorFinish_PaintColorAnswer, _
RuleSections.RS_Color_Finish, "Color / Finish", "Paint Color")) = "A-23 gentek black"


        If Not (boolResult) Then
            boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", _
            RuleVariableTypes.Part, winProps.QV8_ColorFinish_ExteriorColorAnswer, _
            RuleSections.RS_Color_Finish, "Color / Finish", "Exterior Color")) = "A-23 gentek black"
        End If
        If Not (boolResult) Then
            boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", _
            RuleVariableTypes.Part, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, _
            RuleSections.RS_Base_Color, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"
        End If
        If Not (boolResult) Then
            boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", _
            RuleVariableTypes.Part, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, _
            RuleSections.RS_Base_Color, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)"
        End If


        ' The last alternative needs two answers together: the exterior paint marked as painted
        ' different colors and a black screen color. The AndAlso leaves this pair False if either
        ' answer fails.
        If Not (boolResult) Then
            boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", _
            RuleVariableTypes.Part, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, _
            RuleSections.RS_Color_Finish, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors"

            boolResult = boolResult AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", _
            RuleVariableTypes.Part, winProps.QV10_ColorFinish_ScreenColorAnswer, _
            RuleSections.RS_Color_Finish, "Color / Finish", "Screen Color")) = "A-23 gentek black"
        End If

		' Overwrites any earlier "VW", "WH" or "VC", so black wins over those when both match.
		If boolResult = True Then
            val = "BK"
            rc = val 'Mark: Inital assignment
            AddHistoryLogEntryStandardValueRule(89555, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Init, BomHistoryTargets.PartNumber, "BK") 'Mark: Inital assignment
		End If

        oRule.SetMainProperties(89556, 0, 0, 193, 0, 0)
        ' Same pattern as the black rule, with the brown answer strings. Both the A19 and K-7390
        ' base-color spellings are accepted.
        boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", _
RuleVariableTypes.Part, winProps.QV7_ColorFinish_PaintColorAnswer, _
RuleSections.RS_Color_Finish, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown"


        If Not (boolResult) Then
            boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", _
            RuleVariableTypes.Part, winProps.QV8_ColorFinish_ExteriorColorAnswer, _
            RuleSections.RS_Color_Finish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"
        End If
        If Not (boolResult) Then
            boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", _
            RuleVariableTypes.Part, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, _
            RuleSections.RS_Base_Color, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)"
        End If

        If Not (boolResult) Then
            boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", _
            RuleVariableTypes.Part, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, _
            RuleSections.RS_Base_Color, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)"
        End If

        If Not (boolResult) Then
            boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", _
            RuleVariableTypes.Part, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, _
            RuleSections.RS_Color_Finish, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors"

            boolResult = boolResult AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", _
            RuleVariableTypes.Part, winProps.QV10_ColorFinish_ScreenColorAnswer, _
            RuleSections.RS_Color_Finish, "Color / Finish", "Screen Color")) = "A-19 gentek commercial brown"
        End If

        ' Placed after black, so a unit matching both the black and brown conditions ends with
        ' "BR".
        If boolResult = True Then
            val = "BR"
            rc = val 'Mark: Inital assignment
            AddHistoryLogEntryStandardValueRule(89556, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Init, BomHistoryTargets.PartNumber, "BR") 'Mark: Inital assignment
        End If

		oRule.SetMainProperties(89557, 0, 0, 193, 0, 0)
        ' Slate follows the same pattern but accepts only one aluminum base-color spelling, "Slate
        ' (A33)".
        boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", _
RuleVariableTypes.Part, winProps.QV7_ColorFinish_PaintColorAnswer, _
RuleSections.RS_Color_Finish, "Color / Finish", "Paint Color")) = "A-33 gentek slate"


        If Not (boolResult) Then
            boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", _
            RuleVariableTypes.Part, winProps.QV8_ColorFinish_ExteriorColorAnswer, _
            RuleSections.RS_Color_Finish, "Color / Finish", "Exterior Color")) = "A-33 gentek slate"
        End If
        If Not (boolResult) Then
            boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", _
            RuleVariableTypes.Part, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, _
            RuleSections.RS_Base_Color, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)"
        End If

        If Not (boolResult) Then
            boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", _
            RuleVariableTypes.Part, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, _
            RuleSections.RS_Color_Finish, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors"

            boolResult = boolResult AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", _
            RuleVariableTypes.Part, winProps.QV10_ColorFinish_ScreenColorAnswer, _
            RuleSections.RS_Color_Finish, "Color / Finish", "Screen Color")) = "A-33 gentek slate"
        End If

		If boolResult = True Then
			val = "SL"
			rc = val 'Mark: Inital assignment
            AddHistoryLogEntryStandardValueRule(89557, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Init, BomHistoryTargets.PartNumber, "SL") 'Mark: Inital assignment
		End If

		' Clear anodized aluminum is the last color rule. A match overrides every color code
		' chosen above.
		oRule.SetMainProperties(71976, 0, 0, 193, 0, 0)
        boolResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", _
        RuleVariableTypes.Part, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, _
        RuleSections.RS_Base_Color, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized"


        If boolResult = True Then
			val = "AN"
			rc = val 'Mark: Inital assignment
            AddHistoryLogEntryStandardValueRule(71976, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Init, BomHistoryTargets.PartNumber, "AN") 'Mark: Inital assignment
		End If


        ' CFNotSet_ acts as a first-use flag. The custom condition is evaluated and stored in
        ' CF_isInstMid24111S only once per winProps object, and later calls reuse the cached
        ' Boolean.
        If winProps.CFNotSet_isInstMid24111S Then winProps.CF_isInstMid24111S = CustomCondition("isInstMid(241,1,1)=S", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isInstMid24111S = False
        boolResult = winProps.CF_isInstMid24111S


        ' When the condition holds, the color code is wrapped by the helper below. For example,
        ' "BK" becomes "SV__BKLVC" before any suffix letters are appended.
        If boolResult = True Then
            rc = GetWindowPartIDValue_Case193_R72532(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Cached in the same way as the S condition, with its own flag and field pair.
        If winProps.CFNotSet_isInstMid24111R Then winProps.CF_isInstMid24111R = CustomCondition("isInstMid(241,1,1)=R", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isInstMid24111R = False
        boolResult = winProps.CF_isInstMid24111R
        ' The sliding check runs only when the cached R condition is False, so either a True R
        ' condition or a non-sliding base type sends rc through the next helper.
        If Not (boolResult) Then boolResult = Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)

        If boolResult = True Then
            rc = GetWindowPartIDValue_Case193_R72534(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

		oRule.SetMainProperties(89496, 0, 0, 193, 0, 0)
        ' The "-" separator is appended when any of several cases holds, tried in order. Base type
        ' 24 needs a panel other than the left operating panel. Base type 25 needs one sliding
        ' screen that is not on the left side. Assembly 39 with type 25 needs two sliding screens.
        ' Assembly 24 needs type 26. Failing all of these, a non-sliding base type still
        ' qualifies.
        boolResult = winProps.iBasePType = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV12_UnitType_OperatingPanelExteriorViewAnswer", _
RuleVariableTypes.Part, winProps.QV12_UnitType_OperatingPanelExteriorViewAnswer, _
RuleSections.RS_Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) <> "Left Operating Panel (Exterior View)"


        If Not (boolResult) Then
            boolResult = winProps.iBasePType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", _
            RuleVariableTypes.Part, winProps.QV14_Screen_ScreenOptionAnswer, _
            RuleSections.RS_Screen, "Screen", "Screen Option")) = "One Sliding Screen"

            boolResult = boolResult AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", _
            RuleVariableTypes.Part, winProps.QV15_Screen_ScreenSideAnswer, _
            RuleSections.RS_Screen, "Screen", "Screen Side")) <> "Left"
        End If

        If Not (boolResult) Then
            boolResult = AssemblyID = 39 AndAlso _
                         winProps.iBasePType = 25 AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", _
            RuleVariableTypes.Part, winProps.QV14_Screen_ScreenOptionAnswer, _
            RuleSections.RS_Screen, "Screen", "Screen Option")) = "Two Sliding Screens"
        End If


        If Not (boolResult) Then
            boolResult = AssemblyID = 24 AndAlso winProps.iBasePType = 26

        End If


        If Not (boolResult) Then
            boolResult = Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        End If

        ' Appended rather than assigned, so the color code and any helper changes made above are
        ' kept in front of the separator.
        If boolResult = True Then
            val = "-"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(89496, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "-")
        End If

        ' Several of its cases mirror the "-" rule with the opposite answer. For example, base
        ' type 24 with "Left Operating Panel (Exterior View)" on a base type containing "Sliding"
        ' fails every "-" case but appends "Q". A non-sliding unit can still receive both "-" and
        ' "Q".
        oRule.SetMainProperties(87031, 0, 0, 193, 0, 0)

        boolResult = winProps.iBasePType = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV12_UnitType_OperatingPanelExteriorViewAnswer", _
            RuleVariableTypes.Part, winProps.QV12_UnitType_OperatingPanelExteriorViewAnswer, _
            RuleSections.RS_Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)"

        If Not (boolResult) Then
            boolResult = winProps.iBasePType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", _
                RuleVariableTypes.Part, winProps.QV14_Screen_ScreenOptionAnswer, _
                RuleSections.RS_Screen, "Screen", "Screen Option")) = "One Sliding Screen"

            ' This overwrites the base-type-25 result with the screen-side check. It only stays
            ' True when the screen option matched and the side is exactly "Left".
            boolResult = boolResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", _
                    RuleVariableTypes.Part, winProps.QV15_Screen_ScreenSideAnswer, _
                    RuleSections.RS_Screen, "Screen", "Screen Side")) = "Left"
        End If

        If Not (boolResult) Then
            boolResult = AssemblyID = 24 AndAlso _
                        winProps.iBasePType = 25 AndAlso _
                        CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", _
                            RuleVariableTypes.Part, winProps.QV14_Screen_ScreenOptionAnswer, _
                            RuleSections.RS_Screen, "Screen", "Screen Option")) = "Two Sliding Screens"
        End If

        If boolResult = True Then
            val = "Q"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(87031, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "Q")
        End If

        ' No SetMainProperties call precedes this rule or the next ones, but none of them looks up
        ' rule variables. They test only AssemblyID and winProps fields.
        boolResult = AssemblyID = 39 AndAlso winProps.iBasePType = 26 AndAlso winProps.iSeriesID = 5

        If Not (boolResult) Then
            boolResult = AssemblyID = 39 AndAlso winProps.iBasePType = 26 AndAlso winProps.iSeriesID = 21

        End If
        ' Rule 85768 appends "D" for assembly 39, base type 26 and series 5 or 21.
        If boolResult = True Then
            val = "D"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(85768, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "D")
        End If


        ' This complements the "D" rule. For assembly 39 and base type 26, exactly one of "D" or
        ' "Q" is appended: series 5 or 21 gives "D", and any other series gives "Q".
        boolResult = AssemblyID = 39 AndAlso winProps.iSeriesID <> 5

        boolResult = boolResult AndAlso winProps.iBasePType = 26 AndAlso winProps.iSeriesID <> 21
        If boolResult = True Then
            val = "Q"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(85814, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "Q")
        End If


        ' "L" is appended to every part number produced here, after any "-", "Q" or "D".
        boolResult = True

        If boolResult = True Then
            val = "L"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(85760, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "L")
        End If


        ' Series 21 through 24 pass the finished string to a further helper, which receives rc
        ' with all suffixes already appended.
        boolResult = winProps.iSeriesID = 21
        If Not (boolResult) Then boolResult = winProps.iSeriesID = 22
        If Not (boolResult) Then boolResult = winProps.iSeriesID = 23
        If Not (boolResult) Then boolResult = winProps.iSeriesID = 24


        If boolResult = True Then
            rc = GetWindowPartIDValue_Case193_R89717(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If


		' Returns the accumulated string. Callers must use this return value, because rc is passed
		' ByVal and the caller's own variable is not changed.
		Return rc
	End Function
#Region "Window Rules Code Block"

    ''' <summary>
    ''' Wraps the current rc unconditionally, because boolResult is set True. It adds the "SV__"
    ''' prefix first and then the "LVC" suffix, so "WH" becomes "SV__WH" and then "SV__WHLVC". Each
    ''' step is logged separately with its own rule number, so the history shows both intermediate
    ''' values.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case193_R72532(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC193, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim val As String = String.Empty
        Dim boolResult As Boolean

        boolResult = True
        If boolResult = True Then
            val = "SV__"
            ' Prefixing happens before appending, so "LVC" always lands at the end of the string
            ' and not after the prefix.
            rc = val & rc 'Mark: Prefix
            AddHistoryLogEntryStandardValueRule(72531, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Prefix, BomHistoryTargets.PartNumber, "SV__")
            val = "LVC"
            rc = rc & val
            AddHistoryLogEntryStandardValueRule(85754, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "LVC")

        End If

        ' Returns the wrapped string, which the caller assigns back to its own rc before appending
        ' suffixes.
        Return rc
    End Function

#End Region

#End Region


End Class
