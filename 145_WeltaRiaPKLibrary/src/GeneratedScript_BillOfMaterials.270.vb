' Computes bill-of-materials instruction values for two rule cases by testing a window's question
' answers and building a result string from fixed codes or table lookups. Each case 241 helper
' receives the running value as rc and appends to it, while the case 478 helper overwrites it, so
' for 478 the last matching clause decides the result. Before each clause, SetMainProperties
' stamps oRule with that clause's number and case, and the same number is passed to the history
' logger so the log entry can be traced back to the clause. The case 478 entry builds one BOMRule
' and one WindowInfo_WNAIV478 and shares them with the helper it picks. Clause order inside a
' helper matters, because it sets both the sequence of appended fragments and which overwrite
' wins.
Option Strict Off
Option Explicit On

Imports WeltaRia.DataServiceInterface
Imports WeltaRia.ProductInterface
Imports WeltaRia.VSAPKLibrary.VSAProductModelFunctions
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Case WNAIV-241 Generated Code "

    ''' <summary>
    ''' Appends the exterior aluminum color code. A color other than "Clear Anodized" is looked up
    ''' in table column 451, and "Clear Anodized" itself becomes the literal "AN". Both tests read
    ''' the same answer, one with &lt;&gt; and one with =, so for a given answer only one of the two
    ''' fragments is appended.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case241_R68814(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV241, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sRowID As String
        Dim sValue As String = String.Empty
        sRowID = ""

        oRule.SetMainProperties(68802, 0, 241, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) <> "Clear Anodized" Then
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            ' The Answer section of the same question supplies the row ID for the lookup. Its
            ' column "451" matches the column set by SetLookupProperties just above.
            sRowID = CSRuleVariableValue(oRule, New RuleVariable("QV7_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Answer, "Base Color", "Exterior Aluminum Base Color"))
            sValue = DataAccess.LookupAttribute(sRowID, String.Empty, String.Empty, "451")
            ' This appends rather than assigns, so any prefix the caller passed in rc is kept. For
            ' example, rc "XYZ" with a non-anodized color gives "XYZ" followed by the looked-up
            ' code.
            rc &= sValue
            ' The logger receives the whole accumulated rc, not just the appended fragment.
            Call AddHistoryLogEntryLookupTableRule(CInt(68802), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Changed, BomHistoryTargets.Value, "Slider Aluminum Exterior Color Code")
        End If

        oRule.SetMainProperties(CDbl(68815), 0, 241, 0, 0, 0)
        ' This is the complement of the first clause. With rc "XYZ" and "Clear Anodized", the
        ' result is "XYZAN".
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" Then
            sValue = "AN"
            rc &= sValue
            Call AddHistoryLogEntryStandardValueRule(CInt(68815), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Changed, BomHistoryTargets.Value, "AN")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Maps the base color answer to a two-letter suffix: "White #141" gives "VW" and "Cream White
    ''' #137" gives "VC". Any other answer, including an empty one, returns rc unchanged. The two
    ''' colors are mutually exclusive, so at most one suffix is added.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case241_R68805(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV241, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        oRule.SetMainProperties(CDbl(68803), 0, 241, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV8_BaseColor_BaseColorAnswer, RuleSections.Question, "Base Color", "Base Color")) = "White #141" Then
            sValue = "VW"
            rc &= sValue
            Call AddHistoryLogEntryStandardValueRule(CInt(68803), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Changed, BomHistoryTargets.Value, "VW")
        End If

        oRule.SetMainProperties(CDbl(68804), 0, 241, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV8_BaseColor_BaseColorAnswer, RuleSections.Question, "Base Color", "Base Color")) = "Cream White #137" Then
            sValue = "VC"
            rc &= sValue
            Call AddHistoryLogEntryStandardValueRule(CInt(68804), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Changed, BomHistoryTargets.Value, "VC")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends the exterior aluminum color code from column 451 for every window. Unlike the
    ''' Case241_R68814 helper, it has no "Clear Anodized" alternative.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case241_R68807(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV241, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sRowID As String
        Dim sValue As String = String.Empty
        sRowID = ""

        oRule.SetMainProperties(68806, 0, 241, 0, 0, 0)
        ' The clause has no condition, so the lookup and the history entry run on every call.
        If True Then
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            sRowID = CSRuleVariableValue(oRule, New RuleVariable("QV7_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Answer, "Base Color", "Exterior Aluminum Base Color"))
            sValue = DataAccess.LookupAttribute(sRowID, String.Empty, String.Empty, "451")
            rc &= sValue
            Call AddHistoryLogEntryLookupTableRule(CInt(68806), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Changed, BomHistoryTargets.Value, "Slider Aluminum Exterior Color Code")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends an aluminum color code that depends on the screen color rule. The two clauses are
    ''' not exclusive. With "Follow Exterior Panel Color" and "Half Door (1 Set of Panel)", both
    ''' fire, and rc gets the interior code (column 452) followed by the exterior code (column 451).
    ''' </summary>
    Private Function GetWindowInstructionValue_Case241_R72357(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV241, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sRowID As String
        Dim sValue As String = String.Empty
        sRowID = ""

        oRule.SetMainProperties(72356, 0, 241, 0, 0, 0)
        ' A half door takes the interior color code whatever the screen color answer is.
        If CSRuleVariableValue(oRule, New RuleVariable("QV10_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV10_Screen_SliderScreenColorAnswer, RuleSections.Question, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV12_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV12_Frame_CompleteDoorAnswer, RuleSections.Question, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" Then
            oRule.SetLookupProperties(388, 452, "Slider Aluminum Interior Color Code")
            ' The interior branch reads its row ID from the interior aluminum base color question.
            ' The exterior branch below reads its row ID from the exterior one.
            sRowID = CSRuleVariableValue(oRule, New RuleVariable("QV13_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV13_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Answer, "Base Color", "Interior Aluminum Base Color"))
            sValue = DataAccess.LookupAttribute(sRowID, String.Empty, String.Empty, "452")
            rc &= sValue
            Call AddHistoryLogEntryLookupTableRule(CInt(72356), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Changed, BomHistoryTargets.Value, "Slider Aluminum Interior Color Code")
        End If

        oRule.SetMainProperties(80514, 0, 241, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV10_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV10_Screen_SliderScreenColorAnswer, RuleSections.Question, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color" Then
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            sRowID = CSRuleVariableValue(oRule, New RuleVariable("QV7_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Answer, "Base Color", "Exterior Aluminum Base Color"))
            sValue = DataAccess.LookupAttribute(sRowID, String.Empty, String.Empty, "451")
            rc &= sValue
            Call AddHistoryLogEntryLookupTableRule(CInt(80514), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Changed, BomHistoryTargets.Value, "Slider Aluminum Exterior Color Code")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends a track suffix. "-INT" is used for anything that is not a complete door, and for a
    ''' complete door on an interior track. "-EXT" is used for a complete door on any other track.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case241_R80168(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV241, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        oRule.SetMainProperties(CDbl(80166), 0, 241, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as (not a complete door) OrElse
        ' (complete door AndAlso "Interior Track"). A "Half Door (1 Set of Panel)" therefore
        ' appends "-INT" whatever its screen configuration.
        If CSRuleVariableValue(oRule, New RuleVariable("QV12_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV12_Frame_CompleteDoorAnswer, RuleSections.Question, "Frame", "Complete Door")) <> "Complete Door (2 Sets of Panel)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV12_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV12_Frame_CompleteDoorAnswer, RuleSections.Question, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Question, winProps.QV18_Screen_LumaScreenConfigurationAnswer, RuleSections.Question, "Screen", "Luma Screen Configuration")) = "Interior Track" Then
            sValue = "-INT"
            rc &= sValue
            Call AddHistoryLogEntryStandardValueRule(CInt(80166), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Changed, BomHistoryTargets.Value, "-INT")
        End If

        oRule.SetMainProperties(CDbl(80167), 0, 241, 0, 0, 0)
        ' This is the exact complement of the test above, so one of "-INT" and "-EXT" is always
        ' appended. For example, a complete door with an exterior-style track gives "-EXT".
        If CSRuleVariableValue(oRule, New RuleVariable("QV12_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV12_Frame_CompleteDoorAnswer, RuleSections.Question, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Question, winProps.QV18_Screen_LumaScreenConfigurationAnswer, RuleSections.Question, "Screen", "Luma Screen Configuration")) <> "Interior Track" Then
            sValue = "-EXT"
            rc &= sValue
            Call AddHistoryLogEntryStandardValueRule(CInt(80167), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Changed, BomHistoryTargets.Value, "-EXT")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends "-MULLION" only when the screen center mullion answer is exactly "Yes". Any other
    ''' answer leaves rc as it was.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case241_R85356(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV241, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        oRule.SetMainProperties(CDbl(86253), 0, 241, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV19_Screen_ScreenCenterMullionAnswer", RuleVariableTypes.Question, winProps.QV19_Screen_ScreenCenterMullionAnswer, RuleSections.Question, "Screen", "Screen Center Mullion")) = "Yes" Then
            sValue = "-MULLION"
            rc &= sValue
            Call AddHistoryLogEntryStandardValueRule(CInt(86253), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Changed, BomHistoryTargets.Value, "-MULLION")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends "-23" when the height value equals 81. This test reads winProps directly, without
    ''' CSRuleVariableValue, and oRule is not changed here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case241_R89719(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV241, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        ' The match is exact on a Single: 81 appends the suffix, while 80.5 or 81.25 append
        ' nothing.
        If winProps.DV4_CallHeightValue = CSng(81) Then
            sValue = "-23"
            rc &= sValue
            Call AddHistoryLogEntryStandardValueRule(CInt(89716), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Changed, BomHistoryTargets.Value, "-23")
        End If

        Return rc
    End Function

#End Region

#Region " Case WNAIV-478 Generated Code "

    ''' <summary>
    ''' Entry point for case 478. It binds a fresh BOMRule to the source window, its parent wrapping
    ''' and its grille app, then runs exactly one value helper chosen by the base product type. The
    ''' result starts empty, so the chosen helper alone decides the value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case478(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oRule As BOMRule = Nothing
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleapp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleapp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleapp

#Region " ---- Rule Name: Set_SDLID_Values - Case: WNAIV-478 ---- "

#Region " ---- DataAccess Rule Map:  ---- "

#End Region

#End Region

        ' Wraps the window so the helpers can read its question answers and base product type as
        ' typed properties.
        Dim winProps As New WindowInfo_WNAIV478(oWindow)

#Region " ---- History Case: WNAIV-478, Rule Name: Set_SDLID_Values, History ClauseID: 85727 ---- "
        ' This is the logical negation of the test guarding the second helper, so exactly one of
        ' the two helpers runs. A null or empty sBasePType fails the "Sliding" test and comes
        ' here.
        If Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
#Region " ---- History Rule Case: WNAIV-478, Rule Name: Set_SDLID_Values, ClauseID: 85727, LogicPath: Case --> Instruction Clause --> Lookup Save ---- "
            ' sValue is still empty at this point. Because the helper assigns instead of
            ' appending, its return value is the whole result.
            sValue = GetWindowInstructionValue_Case478_R68222(AssemblyID, InstructionID, sValue, oRule, winProps)
#End Region
        End If
#Region " ---- History Rule Case: WNAIV-478, Rule Name: Set_SDLID_Values, ClauseID: 85727, LogicPath: Case --> Instruction Clause --> Lookup Save ---- "
        ' The match is case-insensitive and anywhere in the string, so "Sliding Patio" and
        ' "SLIDING" both pick this branch.
        If Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
#Region " ---- History Rule Case: WNAIV-478, Rule Name: Set_SDLID_Values, ClauseID: 85727, LogicPath: Case --> Instruction Clause ---- "
            sValue = GetWindowInstructionValue_Case478_R68223(AssemblyID, InstructionID, sValue, oRule, winProps)
#End Region
        End If
#End Region
#End Region

        Return sValue
    End Function

    ''' <summary>
    ''' Chooses a color code by assignment, so each matching clause replaces the previous one, and
    ''' each is logged as Variable_Value_Set. The order therefore acts as precedence: a general
    ''' default comes first and more specific overrides follow. For example, Paint "No" with Frame
    ''' Options Color "Cream White (#137)" first sets "W141", then the next clause replaces it with
    ''' "W137".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case478_R68222(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV478) As String
        Dim sRowID As String
        Dim sValue As String = String.Empty
        sRowID = ""

        oRule.SetMainProperties(28246, 0, 478, 0, 0, 0)
        ' Paint "Interior" or "No" sets the white default "W141".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Question, "Color / Finish", "Paint")) = "Interior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Question, "Color / Finish", "Paint")) = "No" Then
            sValue = "W141"
            rc = sValue
            Call AddHistoryLogEntryStandardValueRule(CInt(28246), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Set, BomHistoryTargets.Value, "W141")
        End If

        oRule.SetMainProperties(CDbl(43364), 0, 478, 0, 0, 0)
        ' This parses as (cream white AndAlso "Interior") OrElse (cream white AndAlso "No"). It
        ' overrides the default only in the same two paint cases as the clause above.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Question, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Question, "Color / Finish", "Paint")) = "Interior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Question, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Question, "Color / Finish", "Paint")) = "No" Then
            sValue = "W137"
            rc = sValue
            Call AddHistoryLogEntryStandardValueRule(CInt(43364), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Set, BomHistoryTargets.Value, "W137")
        End If

        oRule.SetMainProperties(CDbl(28253), 0, 478, 0, 0, 0)
        ' For exterior painted all one color, the code comes from column 166, keyed by the row ID
        ' of the exterior color answer.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Question, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color" Then
            oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
            sRowID = CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Answer, "Color / Finish", "Exterior Color"))
            sValue = DataAccess.LookupAttribute(sRowID, String.Empty, String.Empty, "166")
            rc = sValue
            Call AddHistoryLogEntryLookupTableRule(CInt(28253), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Set, BomHistoryTargets.Value, "Paint Exterior Color")
        End If

        oRule.SetMainProperties(CDbl(28259), 0, 478, 0, 0, 0)
        ' For the same paint inside and out, the code comes from column 88, keyed by the paint
        ' color answer. This replaces any code set by the clauses above.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Question, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
            oRule.SetLookupProperties(68, 88, "Paint Color")
            sRowID = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV6_ColorFinish_PaintColorAnswer, RuleSections.Answer, "Color / Finish", "Paint Color"))
            sValue = DataAccess.LookupAttribute(sRowID, String.Empty, String.Empty, "88")
            rc = sValue
            Call AddHistoryLogEntryLookupTableRule(CInt(28259), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Set, BomHistoryTargets.Value, "Paint Color")
        End If

        oRule.SetMainProperties(CDbl(28247), 0, 478, 0, 0, 0)
        ' For exterior painted in different colors, the screen color code lookup in column 257 is
        ' used, and the two clauses below may override it.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Question, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" Then
            oRule.SetLookupProperties(224, 257, "Screen Color Code")
            sRowID = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_ScreenColorAnswer, RuleSections.Answer, "Color / Finish", "Screen Color"))
            sValue = DataAccess.LookupAttribute(sRowID, String.Empty, String.Empty, "257")
            rc = sValue
            Call AddHistoryLogEntryLookupTableRule(CInt(28247), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Set, BomHistoryTargets.Value, "Screen Color Code")
        End If

        oRule.SetMainProperties(CDbl(62003), 0, 478, 0, 0, 0)
        ' When the screen color is "No Paint", the looked-up screen code is replaced by a fixed
        ' white. For example, different colors, "No Paint" and "White (#141)" end as "W141".
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Question, "Color / Finish", "Frame Options Color")) = "White (#141)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Question, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_ScreenColorAnswer, RuleSections.Question, "Color / Finish", "Screen Color")) = "No Paint" Then
            sValue = "W141"
            rc = sValue
            Call AddHistoryLogEntryStandardValueRule(CInt(62003), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Set, BomHistoryTargets.Value, "W141")
        End If

        oRule.SetMainProperties(CDbl(62004), 0, 478, 0, 0, 0)
        ' This is the same override for cream white frame options, ending as "W137".
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Question, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Question, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_ScreenColorAnswer, RuleSections.Question, "Color / Finish", "Screen Color")) = "No Paint" Then
            sValue = "W137"
            rc = sValue
            Call AddHistoryLogEntryStandardValueRule(CInt(62004), rc, AssemblyID, InstructionID, , , BomHistoryActions.Variable_Value_Set, BomHistoryTargets.Value, "W137")
        End If

        ' If no clause matched, rc is returned as received, which is empty when called from the
        ' case 478 entry point.
        Return rc
    End Function

#End Region

End Class
