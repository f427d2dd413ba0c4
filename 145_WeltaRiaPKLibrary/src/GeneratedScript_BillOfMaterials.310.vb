' Builds the instruction-value text for case 754 by running groups of window rules against the
' window's answers and appending or assigning short code fragments to a running result string.
' Each function receives the current text in rc by value and returns the updated text, so a caller
' must keep the return value or the fragments are lost. The function for rule 70306 emits a glass
' code and then passes rc to a handedness helper chosen by product type; the bay/bow path branches
' again on the operating-panel answer before the assembly ID picks "L" or "R". Every change to rc
' is recorded with AddHistoryLogEntryStandardValueRule, passing the rule ID, the whole text so far
' and the fragment just added.
Imports WeltaRia.ProductTypes
Imports WeltaRia.Constants
Imports WeltaRia.TableLabels
Imports WeltaRia.ProductTypeNames
Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

#Region "WNA Instruction Value Case Statements"
    ''' <summary>
    ''' Chooses a one-letter prefix from the series and the answers, then always appends "PROJECT".
    ''' The prefix blocks assign rc instead of appending, so a later matching block replaces an
    ''' earlier letter. For example, series 4 with Door Model "Round Top" and Glass Vintage "Pre
    ''' 2005" sets "S", then "D", then "A", and returns "APROJECT". Series 4 with neither answer
    ''' returns "SPROJECT". A series outside 2, 4, 5, 6, 18 and 19 keeps the incoming rc and only
    ''' gains "PROJECT".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R84899(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal gaProps As GrilleAppInfo_WNAIV754, _
ByVal winProps As WindowInfo_WNAIV754, _
ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'WindowInstructionValueCase_754_84899
        Dim sROV As String = String.Empty
        ' Series 2, 6 and 19 never meet the later conditions, which need series 4 or 5, so for
        ' them the result is always "BPROJECT".
        If winProps.iSeriesID = 2 OrElse _
           winProps.iSeriesID = 19 OrElse _
           winProps.iSeriesID = 6 Then
            sROV = "B"
            rc = sROV
            AddHistoryLogEntryStandardValueRule(84903, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.UDBAFP, BomHistoryTargets.Rule, "B")
        End If
        ' Series 4 and 5 start at "S" but can still be replaced by "D" or "A" below.
        If winProps.iSeriesID = 4 OrElse _
           winProps.iSeriesID = 5 OrElse _
           winProps.iSeriesID = 18 Then
            sROV = "S"
            rc = sROV
            AddHistoryLogEntryStandardValueRule(84902, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.UDBAFP, BomHistoryTargets.Rule, "S")
        End If

        ' The first argument is the rule ID that the matching history entry below also logs. These
        ' checks read rule answers, so SetMainProperties is called before them, unlike the two
        ' series checks above.
        oRule.SetMainProperties(84901, 0, 754, 0, 0, 0)
        ' Both alternatives require series 4 and test the same Door Model answer against two
        ' values. A match replaces "S" with "D".
        If (winProps.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.SQLAnswer, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Cambered Top") OrElse _
           (winProps.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.SQLAnswer, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Round Top") Then
            sROV = "D"
            rc = sROV
            AddHistoryLogEntryStandardValueRule(84901, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.UDBAFP, BomHistoryTargets.Rule, "D")
        End If
        ' Runs after the Door Model check, so for series 4 a "Pre 2005" vintage replaces "D" with
        ' "A". This block also matches series 5.
        oRule.SetMainProperties(84900, 0, 754, 0, 0, 0)
        If (winProps.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_DMAGlassVintageAnswer", RuleVariableTypes.SQLAnswer, winProps.QV4_Glass_DMAGlassVintageAnswer, RuleSections.None, "Glass", "DMA Glass Vintage")) = "Pre 2005") OrElse _
           (winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_DMAGlassVintageAnswer", RuleVariableTypes.SQLAnswer, winProps.QV4_Glass_DMAGlassVintageAnswer, RuleSections.None, "Glass", "DMA Glass Vintage")) = "Pre 2005") Then
            sROV = "A"
            rc = sROV
            AddHistoryLogEntryStandardValueRule(84900, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.UDBAFP, BomHistoryTargets.Rule, "A")
        End If
        'display unconditionally
        If True Then
            ' This block appends rather than assigns, so "PROJECT" always follows whatever prefix
            ' was chosen. The history entry uses EmitText here, while the assignments above logged
            ' UDBAFP.
            sROV = "PROJECT"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(84897, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "PROJECT")
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Appends one digit for the Glass Type answer: "1" for clear, "2" for the Low-E family, "3"
    ''' for bronze and "4" for grey. Each block compares the same answer with different literals, so
    ''' when the answer is the same on every call at most one digit is added. An answer not listed,
    ''' or an empty one, leaves rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R72261(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal gaProps As GrilleAppInfo_WNAIV754, _
ByVal winProps As WindowInfo_WNAIV754, _
ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'WindowInstructionValueCase_754_72261
        Dim sROV As String = String.Empty
        oRule.SetMainProperties(67861, 0, 754, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.SQLAnswer, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Clear" Then
            sROV = "1"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(67861, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "1")
        End If
        oRule.SetMainProperties(67862, 0, 754, 0, 0, 0)
        ' Three Low-E variants share the digit "2". For example, "Prime LowE" turns an incoming
        ' "APROJECT" into "APROJECT2".
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.SQLAnswer, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Low-E/Argon" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.SQLAnswer, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "LowE-PLUS" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.SQLAnswer, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Prime LowE" Then
            sROV = "2"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(67862, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "2")
        End If
        oRule.SetMainProperties(67863, 0, 754, 0, 0, 0)
        ' Only the two bronze answers are tested here. A bronze answer with a different wording
        ' adds no digit.
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.SQLAnswer, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Bronze" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.SQLAnswer, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Bronze, Low-E/Argon" Then
            sROV = "3"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(67863, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "3")
        End If
        oRule.SetMainProperties(68156, 0, 754, 0, 0, 0)
        ' Rule 68156 is evaluated last, so its "4" is the only digit added for either grey answer.
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.SQLAnswer, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Grey" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.SQLAnswer, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Grey, Low-E/Argon" Then
            sROV = "4"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(68156, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "4")
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Appends a glass suffix: "-i89" for "LowE-PLUS" and "-366" for "Prime LowE". Any other Glass
    ''' Type answer returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R86981(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal gaProps As GrilleAppInfo_WNAIV754, _
ByVal winProps As WindowInfo_WNAIV754, _
ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'WindowInstructionValueCase_754_86981
        Dim sROV As String = String.Empty
        oRule.SetMainProperties(84690, 0, 754, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.SQLAnswer, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "LowE-PLUS" Then
            sROV = "-i89"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(84690, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "-i89")
        End If
        oRule.SetMainProperties(90370, 0, 754, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.SQLAnswer, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Prime LowE" Then
            sROV = "-366"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(90370, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "-366")
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Works like the function for rule 86981 except that "LowE-PLUS" gives "-Di89". "Prime LowE"
    ''' still gives "-366", logged under rule 90371.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R86982(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal gaProps As GrilleAppInfo_WNAIV754, _
ByVal winProps As WindowInfo_WNAIV754, _
ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'WindowInstructionValueCase_754_86982
        Dim sROV As String = String.Empty
        oRule.SetMainProperties(86980, 0, 754, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.SQLAnswer, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "LowE-PLUS" Then
            sROV = "-Di89"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(86980, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "-Di89")
        End If
        oRule.SetMainProperties(90371, 0, 754, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.SQLAnswer, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Prime LowE" Then
            sROV = "-366"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(90371, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "-366")
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Appends the internal-blinds code when that glass type is chosen, then appends a handedness
    ''' letter through the helper for the unit's product type. Because the blinds code is appended
    ''' first, a garden unit with blinds on assembly 179 ends as "6A-2GLTMBR".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R70306(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal gaProps As GrilleAppInfo_WNAIV754, _
ByVal winProps As WindowInfo_WNAIV754, _
ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'WindowInstructionValueCase_754_70306
        Dim sROV As String = String.Empty
        oRule.SetMainProperties(70299, 0, 754, 0, 0, 0)
        ' The comparison is exact, so the literal must match the stored answer text character for
        ' character, including the capital "I" in "TIlt".
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.SQLAnswer, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Internal Blinds (Raise/Lower, TIlt)" Then
            sROV = "6A-2GLTMB"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(70299, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "6A-2GLTMB")
        End If
        'Then output string
        If winProps.iPType = WeltaRia.ProductTypes.ptBayBow Then
            ' The bay/bow path picks the side from the operating-panel answer and the assembly ID.
            rc = GetWindowInstructionValue_Case754_R70310(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        If winProps.iPType = WeltaRia.ProductTypes.ptSlider Then
            ' The slider path picks the side from custom conditions on the assembly name, not from
            ' assembly IDs.
            rc = GetWindowInstructionValue_Case754_R70302(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        'Then output string
        If winProps.iPType = WeltaRia.ProductTypes.ptGarden Then
            ' A product type other than bay/bow, slider or garden gets no handedness letter.
            rc = GetWindowInstructionValue_Case754_R80189(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Sends bay/bow units to one of two side helpers, depending on whether the operating panel is
    ''' a center panel. The second condition is the negation of the first, so for any one answer
    ''' exactly one helper runs. SetMainProperties receives 0 as its third argument here, while the
    ''' glass rules pass 754.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R70310(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal gaProps As GrilleAppInfo_WNAIV754, _
ByVal winProps As WindowInfo_WNAIV754, _
ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'WindowInstructionValueCase_754_70310
        oRule.SetMainProperties(75667, 0, 0, 0, 0, 0)
        ' A center panel operating either left or right is handled by the same assembly-ID mapping
        ' in the helper for rule 75667.
        If CSRuleVariableValue(oRule, New RuleVariable("QV17_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.SQLAnswer, winProps.QV17_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse _
           CSRuleVariableValue(oRule, New RuleVariable("QV17_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.SQLAnswer, winProps.QV17_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
            'Then output string
            rc = GetWindowInstructionValue_Case754_R75667(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        oRule.SetMainProperties(75668, 0, 0, 0, 0, 0)
        ' Every answer that is not a center panel reaches the 3LITE helper, including blank or
        ' unexpected answers. That helper may then add nothing.
        If CSRuleVariableValue(oRule, New RuleVariable("QV17_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.SQLAnswer, winProps.QV17_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" AndAlso _
           CSRuleVariableValue(oRule, New RuleVariable("QV17_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.SQLAnswer, winProps.QV17_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" Then
            'Then output string
            rc = GetWindowInstructionValue_Case754_R75668(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Maps the assembly ID straight to a side: 134 gives "R", and 133 or 135 give "L". Any other
    ''' assembly ID adds nothing.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R75667(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal gaProps As GrilleAppInfo_WNAIV754, _
ByVal winProps As WindowInfo_WNAIV754, _
ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'WindowInstructionValueCase_754_75667
        Dim sROV As String = String.Empty
        If AssemblyID = 134 Then
            sROV = "R"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(75669, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "R")
        End If
        ' Assemblies 133 and 135 are treated alike.
        If AssemblyID = 133 OrElse _
           AssemblyID = 135 Then
            sROV = "L"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(70307, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "L")
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Handles bay/bow units without a center operating panel. Only the left and right 3LITE
    ''' answers lead to a helper, so any other answer returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R75668(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal gaProps As GrilleAppInfo_WNAIV754, _
ByVal winProps As WindowInfo_WNAIV754, _
ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'WindowInstructionValueCase_754_75668
        oRule.SetMainProperties(75673, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV17_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.SQLAnswer, winProps.QV17_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)" Then
            'Then output string
            rc = GetWindowInstructionValue_Case754_R75673(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' Both 3LITE checks run, but they test one answer against two different values, so at most
        ' one helper adds a letter.
        oRule.SetMainProperties(75674, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV17_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.SQLAnswer, winProps.QV17_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)" Then
            'Then output string
            rc = GetWindowInstructionValue_Case754_R75674(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Left 3LITE panel. It uses the same mapping as the center-panel helper: 133 or 135 give "L",
    ''' and 134 gives "R".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R75673(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal gaProps As GrilleAppInfo_WNAIV754, _
ByVal winProps As WindowInfo_WNAIV754, _
ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'WindowInstructionValueCase_754_75673
        Dim sROV As String = String.Empty
        If AssemblyID = 133 OrElse _
           AssemblyID = 135 Then
            sROV = "L"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(75672, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "L")
        End If
        If AssemblyID = 134 Then
            sROV = "R"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(75671, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "R")
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Right 3LITE panel. The mapping is mirrored: 133 or 135 give "R", and 134 gives "L". For
    ''' example, assembly 134 with a right operating panel appends "L".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R75674(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal gaProps As GrilleAppInfo_WNAIV754, _
ByVal winProps As WindowInfo_WNAIV754, _
ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'WindowInstructionValueCase_754_75674
        Dim sROV As String = String.Empty
        If AssemblyID = 133 OrElse _
           AssemblyID = 135 Then
            sROV = "R"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(75670, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "R")
        End If
        If AssemblyID = 134 Then
            sROV = "L"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(70311, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "L")
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Reads the slider side from two custom conditions on the assembly. Each condition is checked
    ''' separately, so if both are true the result gains "LR", and if neither is true rc is
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R70302(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal gaProps As GrilleAppInfo_WNAIV754, _
ByVal winProps As WindowInfo_WNAIV754, _
ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'WindowInstructionValueCase_754_70302
        Dim sROV As String = String.Empty
        ' The CFNotSet flag starts true. Once the condition has been evaluated it is set to false,
        ' and later checks through the same winProps reuse the stored result without calling
        ' CustomCondition again.
        If Not winProps.CFNotSet_DoesAssemblyNameContainSliderLeft Then
            'already initialized
        Else
            ' The condition is evaluated from oAttributes, not from AssemblyID or winProps. The
            ' flag is cleared only after the result is stored.
            winProps.CF_DoesAssemblyNameContainSliderLeft = CustomCondition("DoesAssemblyNameContainSliderLeft", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainSliderLeft = False
        End If
        If winProps.CF_DoesAssemblyNameContainSliderLeft Then
            sROV = "L"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(70300, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "L")
        End If
        ' The right-side condition has its own flag, so it is evaluated and stored independently
        ' of the left-side one.
        If Not winProps.CFNotSet_DoesAssemblyNameContainSliderRight Then
            'already initialized
        Else
            winProps.CF_DoesAssemblyNameContainSliderRight = CustomCondition("DoesAssemblyNameContainSliderRight", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainSliderRight = False
        End If
        If winProps.CF_DoesAssemblyNameContainSliderRight Then
            sROV = "R"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(70301, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "R")
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Garden units map assembly IDs to a side: 179 or 134 give "R", and 181 or 133 give "L". Other
    ''' IDs add nothing.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R80189(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal gaProps As GrilleAppInfo_WNAIV754, _
ByVal winProps As WindowInfo_WNAIV754, _
ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'WindowInstructionValueCase_754_80189
        Dim sROV As String = String.Empty
        If AssemblyID = 179 OrElse _
           AssemblyID = 134 Then
            sROV = "R"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(80188, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "R")
        End If
        If AssemblyID = 181 OrElse _
           AssemblyID = 133 Then
            sROV = "L"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(80190, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "L")
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Appends "-23" only when DV6_CallHeightValue is exactly 81. Any other value, including 0,
    ''' returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R89725(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal gaProps As GrilleAppInfo_WNAIV754, _
ByVal winProps As WindowInfo_WNAIV754, _
ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'WindowInstructionValueCase_754_89725
        Dim sROV As String = String.Empty
        If winProps.DV6_CallHeightValue = 81 Then
            sROV = "-23"
            rc = rc & sROV
            AddHistoryLogEntryStandardValueRule(89724, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EmitText, BomHistoryTargets.Rule, "-23")
        End If
        Return rc

    End Function
#End Region
End Class
