' Builds part ID strings for window case 285 by adding segments onto a running string, rc. The
' segments are color codes from lookup tables keyed by the interior and exterior aluminum base
' color answers, fixed literals such as "PS", "#MS", "LV__" and "EX", and the GETCURRENTAINST750
' custom value. Each method takes rc, appends its segments, writes one history entry per segment
' and returns the new rc, so callers must assign the result back. Assembly-name conditions are
' computed lazily and cached on the shared winProps through paired CF_ and CFNotSet_ fields, so
' the first method that needs a condition computes it for all later ones. The shared oRule is
' pointed at a new rule with SetMainProperties before each answer is read. R83947 starts a fresh
' string and branches into R83951 and R83957, which goes on through R84157 and R83959 by screen
' answers and product type.
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.DataAccess
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "285 - VS1 Analytic Slider Basic  (INCH)"

    ''' <summary>
    ''' Appends, in order, the interior color code (attribute 452), the exterior color code (451),
    ''' the literal "PS" and the GETCURRENTAINST750 value. Each color segment is skipped when its
    ''' name condition is false, but "PS" and the custom value are always added. Example: rc "AB"
    ''' comes in, only the interior row condition is true, the 452 lookup yields "W" and the custom
    ''' function yields "3"; the method returns "ABWPS3".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R83965(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        '**************************************************************************************
        'PartID Rule Map:
        'Rule Id        RuleType            Variables       WindowsLookupAttributeID    ConditionalExpression   ConditionalFormula
        ' 83966         LookupTable         1               452                         CF
        ' 83967         LookupTable         1               451                         CF
        ' 83968         StandardValue                                                                           PS
        ' 83969         CustomFunction
        '**************************************************************************************

        Dim sPartID As String = String.Empty
        ' Holds the answer resolved through CSRuleVariableValue, which then serves as the key for
        ' the lookup table.
        Dim strVariableValue As String = ""

        'Interior Rule Id = 83966
        oRule.SetMainProperties(83966, 0, 0, 285, 0, 0)
        ' The CFNotSet flag stays true until the condition has been computed for this winProps.
        ' Computing the condition once and clearing the flag lets every later rule method reuse
        ' the cached CF_ value instead of calling CustomCondition again.
        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        'Conditional Formula
        If winProps.CF_DoesAssemblyNameContainInteriorRow Then
            ' Set on the shared oRule just before the answer is read with it, so the read is given
            ' this rule's lookup settings and not those left by an earlier rule.
            oRule.SetLookupProperties(388, 452, "Slider Aluminum Interior Color Code")
            strVariableValue = CSRuleVariableValue(oRule, New RuleVariable("QV14_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.PROJ_VAR, winProps.QV14_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Interior Aluminum Base Color"))
            ' The resolved interior answer is the key into lookup attribute 452; the other two key
            ' arguments are passed empty.
            sPartID = DataAccess.LookupAttribute(strVariableValue, String.Empty, String.Empty, "452")
            rc = rc & sPartID
            ' The history entry receives the whole accumulated rc, not only the segment just
            ' added.
            Me.AddHistoryLogEntryLookupTableRule(83966, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "Slider Aluminum Interior Color Code")
        End If


        'Exterior Rule Id = 83967
        oRule.SetMainProperties(83967, 0, 0, 285, 0, 0)
        ' The exterior condition is cached apart from the interior one. When both are true, both
        ' codes are appended, interior first.
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        'Conditional Formula
        If winProps.CF_DoesAssemblyNameContainExteriorRow Then
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            strVariableValue = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.PROJ_VAR, winProps.QV15_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            sPartID = DataAccess.LookupAttribute(strVariableValue, String.Empty, String.Empty, "451")
            rc = rc & sPartID
            Me.AddHistoryLogEntryLookupTableRule(83967, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "Slider Aluminum Exterior Color Code")
        End If

        ' This block always runs, so the literal and the custom value are unconditional.
        If True Then
            ' add PS
            sPartID = "PS"
            rc = rc & sPartID
            Me.AddHistoryLogEntryStandardValueRule(83968, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "PS")

            'CF Rule Id = 83969, no related variables
            sPartID = Me.CustomBOMValue("GETCURRENTAINST750", New CustomBOMValueParam(oAttributes))
            ' The custom value is appended as returned; an empty result adds nothing but is still
            ' logged.
            rc = rc & sPartID
            Me.AddHistoryLogEntryCustomFunctionRule(83969, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "GETCURRENTAINST750")

        End If

        ' The caller must store this value, because rc is passed ByVal and the method only changes
        ' its local copy.
        Return rc


    End Function
    ''' <summary>
    ''' Follows the same pattern as R83965 but uses the simplified color tables, in
    ''' exterior-then-interior order. It then adds "#MS", the custom value, and optional suffixes
    ''' EX, IN, L and R in that fixed order. Example: series 18, both row conditions false, eSRT
    ''' with the slider-right marker, custom value "3"; rc gains "#MS3EXR".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R83970(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        '**************************************************************************************
        'PartID Rule Map:
        'Rule Id        RuleType            Variables       WindowsLookupAttributeID    ConditionalExpression   ConditionalFormula
        ' 83971         LookupTable         1               487
        ' 83972         LookupTable         1               453
        ' 83973         StandardValue
        ' 83974         CustomFunction
        ' 83975         StandardValue
        ' 83976         StandardValue
        ' 83981         StandardValue
        ' 83982         StandardValue
        '**************************************************************************************

        Dim sPartID As String = String.Empty
        ' Reused by both lookups below, so each lookup overwrites the previous answer.
        Dim strVariableValue As String = ""

        'Exterior Rule Id = 83971
        oRule.SetMainProperties(83971, 0, 0, 285, 0, 0)
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        'Conditional Formula
        If winProps.CF_DoesAssemblyNameContainExteriorRow Then
            ' Attribute 487 is the simplified exterior table; R83947 uses the same table for its
            ' exterior segment.
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
            strVariableValue = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.PROJ_VAR, winProps.QV15_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            sPartID = DataAccess.LookupAttribute(strVariableValue, String.Empty, String.Empty, "487")
            rc = rc & sPartID
            Me.AddHistoryLogEntryLookupTableRule(83971, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "Slider Aluminum Exterior Color Code Simplified")
        End If


        'Interior Rule Id = 83972
        oRule.SetMainProperties(83972, 0, 0, 285, 0, 0)
        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        'Conditional Formula
        If winProps.CF_DoesAssemblyNameContainInteriorRow Then
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
            strVariableValue = CSRuleVariableValue(oRule, New RuleVariable("QV14_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.PROJ_VAR, winProps.QV14_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Interior Aluminum Base Color"))
            ' The interior answer is the key into simplified table 453.
            sPartID = DataAccess.LookupAttribute(strVariableValue, String.Empty, String.Empty, "453")
            rc = rc & sPartID
            Me.AddHistoryLogEntryLookupTableRule(83972, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "Slider Aluminum Interior Color Code Simplified")
        End If

        If True Then
            ' add #MS
            sPartID = "#MS"
            rc = rc & sPartID
            ' "#MS" always follows any color codes and always comes before the custom value.
            Me.AddHistoryLogEntryStandardValueRule(83973, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "#MS")

            'CF Rule Id = 83974, no related variables
            sPartID = Me.CustomBOMValue("GETCURRENTAINST750", New CustomBOMValueParam(oAttributes))
            rc = rc & sPartID
            Me.AddHistoryLogEntryCustomFunctionRule(83974, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "GETCURRENTAINST750")

        End If

        ' The flag was already cleared at the exterior color step above, so this block only reuses
        ' the cached value.
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        ' Series 18 gets "EX" even when the assembly name has no exterior row.
        If winProps.CF_DoesAssemblyNameContainExteriorRow OrElse winProps.iSeriesID = 18 Then
            'add EX
            sPartID = "EX"
            rc = rc & sPartID
            Me.AddHistoryLogEntryStandardValueRule(83975, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "EX")
        End If
        ' The interior flag was already cleared at the interior color step, so for series 1 this
        ' only reuses the cached value.
        If winProps.iSeriesID = 1 Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
        End If
        ' "IN" needs both series 1 and the interior row condition; the AndAlso skips reading the
        ' cached condition for any other series.
        If winProps.iSeriesID = 1 AndAlso winProps.CF_DoesAssemblyNameContainInteriorRow Then
            'add IN
            sPartID = "IN"
            rc = rc & sPartID
            Me.AddHistoryLogEntryStandardValueRule(83976, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "IN")
        End If

        ' The slider-left condition is computed only for eSLB products. For other types, the
        ' AndAlso below never reads CF_DoesAssemblyNameContainSliderLeft, so a value that was
        ' never computed cannot affect the result.
        If winProps.iBasePType = ProductTypes.eSLB Then
            If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft Then
                winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
            End If
        End If
        ' Assemblies 173 and 175 receive "L" whatever the product type or name.
        If (winProps.iBasePType = ProductTypes.eSLB AndAlso winProps.CF_DoesAssemblyNameContainSliderLeft) OrElse AssemblyID = 173 OrElse AssemblyID = 175 Then
            sPartID = "L"
            rc = rc & sPartID
            Me.AddHistoryLogEntryStandardValueRule(83981, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "L")
        End If


        ' This mirrors the slider-left step: the slider-right condition is computed only for eSRT
        ' products.
        If winProps.iBasePType = ProductTypes.eSRT Then
            If winProps.CFNotSet_DoesAssemblyNameContainSliderRight Then
                winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
            End If
        End If
        ' The eSRT branch tests the slider-right condition. Assemblies
        ' 132 and 171 get "R" unconditionally. "L" is always appended before "R" when both
        ' apply.
        If (winProps.iBasePType = ProductTypes.eSRT AndAlso winProps.CF_DoesAssemblyNameContainSliderRight) OrElse AssemblyID = 132 OrElse AssemblyID = 171 Then
            sPartID = "R"
            rc = rc & sPartID
            Me.AddHistoryLogEntryStandardValueRule(83982, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "R")
        End If

        Return rc


    End Function
    ''' <summary>
    ''' Starts a new part ID instead of extending one. It replaces the incoming rc with "LV__",
    ''' appends the simplified interior (453) and exterior (487) color codes, then runs the
    ''' right-hand branch R83951 and the left-hand branch R83957. Both branches can run for one
    ''' assembly, right first. For example, assembly 172 whose name also has the slider-left marker
    ''' gets the "PPS" segments followed by the "#" segments.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R83947(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        '**************************************************************************************
        'PartID Rule Map:
        'Rule Id        RuleType            Variables       WindowsLookupAttributeID    ConditionalExpression   ConditionalFormula
        ' 83946         StandardValue                                                   (empty)                 LV
        ' 83948         LookupTable         1               453
        ' 83949         LookupTable         1               487
        '**************************************************************************************

        Dim sPartID As String = String.Empty
        ' Shared by the two color lookups below.
        Dim strVariableValue As String = ""

        'no conditional formula so no need to map a variable to this rule.
        If True Then
            ' This segment is always applied, since no condition guards it.
            sPartID = "LV__"
            ' This is an assignment, not a concatenation, so any text passed in as rc is dropped.
            ' The history action is CREATE_NEW_BOM_RULE, unlike the CREATE_VARIABLE_VALUE used for
            ' appended segments.
            rc = sPartID
            Me.AddHistoryLogEntryStandardValueRule(83946, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_NEW_BOM_RULE, BomHistoryTargets.ASSEMBLY_VARIABLE, "LV__")


        End If
        'Interior Rule Id = 83948
        oRule.SetMainProperties(83948, 0, 0, 285, 0, 0)
        ' Interior comes before exterior here, the reverse of R83970, although both use tables 453
        ' and 487.
        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        'Conditional Formula
        If winProps.CF_DoesAssemblyNameContainInteriorRow Then
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
            strVariableValue = CSRuleVariableValue(oRule, New RuleVariable("QV14_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.PROJ_VAR, winProps.QV14_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Interior Aluminum Base Color"))
            ' When the interior condition is false, no color segment follows "LV__" at this step.
            sPartID = DataAccess.LookupAttribute(strVariableValue, String.Empty, String.Empty, "453")
            rc = rc & sPartID
            Me.AddHistoryLogEntryLookupTableRule(83948, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "Slider Aluminum Interior Color Code Simplified")
        End If


        'Exterior Rule Id = 83949
        oRule.SetMainProperties(83949, 0, 0, 285, 0, 0)
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        'Conditional Formula
        If winProps.CF_DoesAssemblyNameContainExteriorRow Then
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
            strVariableValue = CSRuleVariableValue(oRule, New RuleVariable("QV15_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.PROJ_VAR, winProps.QV15_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Base_Color, "Base Color", "Exterior Aluminum Base Color"))
            sPartID = DataAccess.LookupAttribute(strVariableValue, String.Empty, String.Empty, "487")
            rc = rc & sPartID
            Me.AddHistoryLogEntryLookupTableRule(83949, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "Slider Aluminum Exterior Color Code Simplified")
        End If


        ' Unlike R83970, the slider-right and slider-left conditions here are computed and used
        ' for every product type.
        If winProps.CFNotSet_DoesAssemblyNameContainSliderRight Then
            winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
        End If
        ' Assemblies 172 and 174 take the right-hand branch whatever the name says.
        If winProps.CF_DoesAssemblyNameContainSliderRight OrElse _
            AssemblyID = 172 OrElse _
            AssemblyID = 174 Then

            ' The returned string replaces rc, so the left-hand branch below extends whatever this
            ' branch appended.
            rc = GetWindowPartIDValue_Case285_R83951(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        If winProps.CFNotSet_DoesAssemblyNameContainSliderLeft Then
            winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
        End If
        ' Assemblies 132, 171, 173 and 175 take the left-hand branch whatever the name says.
        If winProps.CF_DoesAssemblyNameContainSliderLeft OrElse _
            AssemblyID = 132 OrElse _
            AssemblyID = 171 OrElse _
            AssemblyID = 173 OrElse _
            AssemblyID = 175 Then

            ' The left-hand branch always runs after the right-hand one, so its segments land at
            ' the end.
            rc = GetWindowPartIDValue_Case285_R83957(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If

        Return rc


    End Function
    ''' <summary>
    ''' Appends "PPS", the GETCURRENTAINST750 value and, for assemblies 172 to 175, the suffix
    ''' "-OXXO". From R83947 this method runs only with the slider-right marker or for assembly 172
    ''' or 174, so there, 173 and 175 get "-OXXO" only when the name has the slider-right marker.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R83951(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        '**************************************************************************************
        'PartID Rule Map:
        'Rule Id        RuleType            Variables       WindowsLookupAttributeID    ConditionalExpression   ConditionalFormula
        ' 83950         StandardValue                                                                               PPS
        ' 83952         CustomFunction
        ' 83953         StandardValue                                                                               Is 174, Is 175, Is 172, Is 173   -OXXO
        '**************************************************************************************


        Dim sPartID As String = String.Empty

        If True Then
            sPartID = "PPS"
            rc = rc & sPartID
            ' Logged with the accumulated rc, which already includes any "LV__" prefix and color
            ' codes.
            Me.AddHistoryLogEntryStandardValueRule(83950, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "PPS")

            'CF Rule Id = 83952, no related variables
            sPartID = Me.CustomBOMValue("GETCURRENTAINST750", New CustomBOMValueParam(oAttributes))
            rc = rc & sPartID
            Me.AddHistoryLogEntryCustomFunctionRule(83952, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "GETCURRENTAINST750")

        End If

        ' Example: assembly 174 with custom value "3" adds "PPS3-OXXO".
        If AssemblyID = 174 OrElse _
        AssemblyID = 175 OrElse _
        AssemblyID = 172 OrElse _
        AssemblyID = 173 Then
            sPartID = "-OXXO"
            rc = rc & sPartID
            Me.AddHistoryLogEntryStandardValueRule(83953, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "-OXXO")

        End If

        Return rc


    End Function
    ''' <summary>
    ''' Appends "#" (rule 83954), then picks R84157 or R84158 from the Luma screen configuration
    ''' answer. Each test reads the answer anew under its own rule id on oRule (84157, then 84158).
    ''' When both reads give the same answer, exactly one branch runs.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R83957(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim sPartID As String = String.Empty

        If True Then
            sPartID = "#"
            rc = rc & sPartID
            Me.AddHistoryLogEntryStandardValueRule(83954, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CREATE_VARIABLE_VALUE, BomHistoryTargets.ASSEMBLY_VARIABLE, "#")

        End If

        '/* ************ RULE ************* */
        oRule.SetMainProperties(84157, 0, 0, 0, 0, 0)
        ' Any answer other than exactly "Interior Track", including an empty one, goes to R84157.
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.PROJ_VAR, winProps.QV16_Screen_LumaScreenConfigurationAnswer, RuleSections.Screen, "Screen", "Luma Screen Configuration")) <> "Interior Track" Then

            ' The returned rc replaces the local one before the second test.
            rc = GetWindowPartIDValue_Case285_R84157(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If
        '/* ************ RULE ************* */
        oRule.SetMainProperties(84158, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.PROJ_VAR, winProps.QV16_Screen_LumaScreenConfigurationAnswer, RuleSections.Screen, "Screen", "Luma Screen Configuration")) = "Interior Track" Then

            ' Only an answer equal to "Interior Track" reaches R84158.
            rc = GetWindowPartIDValue_Case285_R84158(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If

        Return rc


    End Function
    ''' <summary>
    ''' Dispatches by base product type through three separate If tests, not ElseIf: type 24 goes to
    ''' R83959, eSLB to R83989 and eSRT to R83990. Each call receives the rc returned by the one
    ''' before, so if more than one test matched, the segments would stack in this order.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R84157(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        If winProps.iBasePType = 24 Then
            rc = GetWindowPartIDValue_Case285_R83959(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If


        ' Any segments added by R83959 above are already part of rc when this call is made.
        If winProps.iBasePType = ProductTypes.eSLB Then
            rc = GetWindowPartIDValue_Case285_R83989(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If

        If winProps.iBasePType = ProductTypes.eSRT Then
            rc = GetWindowPartIDValue_Case285_R83990(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If

        ' A product type that matches none of the three tests returns rc unchanged.
        Return rc

    End Function


    ''' <summary>
    ''' Picks the left and right screen branches from two answers, screen side and Luma panel setup.
    ''' The tests do not exclude each other. With screen side "Left" and panel setup "Right", R83960
    ''' runs and then R83993, so the left segments come first. If neither answer matches, rc comes
    ''' back unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R83959(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        '/* ************ RULE ************* */
        oRule.SetMainProperties(83960, 0, 0, 0, 0, 0)
        ' Because of OrElse, the panel setup answer is not read under rule 83960 when screen side
        ' already equals "Left".
        If CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.PROJ_VAR, winProps.QV11_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.PROJ_VAR, winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.Screen, "Screen", "Luma Panel Setup")) = "Left" Then


            rc = GetWindowPartIDValue_Case285_R83960(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If

        '/* ************ RULE ************* */
        oRule.SetMainProperties(83993, 0, 0, 0, 0, 0)
        ' Both answers are read again here under rule 83993, so a match on the left test does not
        ' affect this one.
        If CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_ScreenSideAnswer", RuleVariableTypes.PROJ_VAR, winProps.QV11_Screen_ScreenSideAnswer, RuleSections.Screen, "Screen", "Screen Side")) = "Right" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_LumaPanelSetupAnswer", RuleVariableTypes.PROJ_VAR, winProps.QV12_Screen_LumaPanelSetupAnswer, RuleSections.Screen, "Screen", "Luma Panel Setup")) = "Right" Then


            rc = GetWindowPartIDValue_Case285_R83993(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If


        ' Returns rc with whatever the screen branches appended, or unchanged if neither matched.
        Return rc


    End Function


#End Region

End Class
