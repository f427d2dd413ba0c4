' Computes bill-of-materials values for window instructions 426 and 431 by running an ordered list
' of rule cases against one window and combining their results into one string. Each entry method
' binds a BOMRule to the window, its parent wrapping and grille app, and builds a window-info
' object and lookup attributes. It then evaluates its cases from top to bottom. A case replaces
' rc, appends to it, or passes rc to a helper that returns it changed or unchanged, so later
' matching cases override or extend earlier ones. Custom conditions are cached through CFNotSet
' flags so each runs at most once per window-info object, and each change to rc is written to the
' history log under a rule id.
Imports ZALDETIA.Languages.VisualBasic
Imports ZALDETIA.Languages.VisualBasic.ApplicationService
Imports ZALDETIA.Services.CS
Imports ZALDETIA.Services.DataAccess.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Case Statements"

    ''' <summary>
    ''' Returns the value for instruction 426, starting from an empty string, which is returned when
    ''' no case matches. Several cases can fire, and a replacement overwrites rc, so the last
    ''' matching replacement decides the result. For example, on a Mastergrain Frame unit with
    ''' AssemblyID 80, Case 3 first sets rc to the frame height reduced by 2.375, then Case 5
    ''' replaces it with "0".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case426(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim rc As String = String.Empty
        Dim oApplicationWindow As AWindow = SourceWindow
        Dim oApplicationWrapping As MIREVELWrapping = Nothing
        Dim oApplicationGrilleApp As AGrilleApp = Nothing

        ' Members of SourceWindow are read directly, so SourceWindow must not be Nothing.
        oApplicationWrapping = oApplicationWindow.ParentWrapping
        oApplicationGrilleApp = oApplicationWindow.Grilleapp
        ' One BOMRule instance serves every case, so SetMainProperties has to run before each
        ' CSRuleVariableValue call for the answer to be read under that case's rule id.
        Dim BOMRule As New BOMRule
        Dim BOMLookupRoutineAttributes As BOMLookupRoutineAttributes
        BOMRule.Window = oApplicationWindow
        BOMRule.Wrapping = oApplicationWrapping
        BOMRule.GrilleApp = oApplicationGrilleApp

        Dim sKey As String = String.Empty
        Dim bCondition As Boolean
        ' Holds the question answers read below and the cached custom-condition flags; a new one
        ' is built on each call, so no cached condition carries over from an earlier call.
        Dim oWinProps As New WindowInfo_WNAIV426(oApplicationWindow)


        BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)




        'Case 1
        BOMRule.SetMainProperties(65990, 0, 0, 0, 0, 0)

        ' Case 1 matches the answer "PVC Multipurpose moulding" or "Two Steps PVC Installation
        ' moulding with WS guard"; the second comparison is made only when the first fails.
        bCondition = (CSRuleVariableValue(BOMRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, oWinProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Current, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding")
        If Not bCondition Then bCondition = (CSRuleVariableValue(BOMRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, oWinProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Current, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard")
        If bCondition Then
            ' The helper gets rc and returns it, changed only when its own assembly test passes,
            ' so earlier results survive otherwise.
            rc = GetWindowInstructionValue_Case426_R65990(AssemblyID, InstructionID, rc, BOMRule, oWinProps, BOMLookupRoutineAttributes)
        End If


        'Case 2
        BOMRule.SetMainProperties(65992, 0, 0, 0, 0, 0)

        ' Case 2 tests "No Door Stopper", "No Multipurpose Moulding" and "Aluminum Capping Clip",
        ' none of which Case 1 accepts, so for a given answer at most one of the two helpers is
        ' entered.
        bCondition = (CSRuleVariableValue(BOMRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, oWinProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Current, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper")
        If Not bCondition Then bCondition = (CSRuleVariableValue(BOMRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, oWinProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Current, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding")
        If Not bCondition Then bCondition = (CSRuleVariableValue(BOMRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, oWinProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Current, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip")
        If bCondition Then
            rc = GetWindowInstructionValue_Case426_R65992(AssemblyID, InstructionID, rc, BOMRule, oWinProps, BOMLookupRoutineAttributes)
        End If


        'Case 3
        bCondition = (AssemblyID = 80)
        ' Cases 3 and 4 test only AssemblyID and read no answer through BOMRule, which is why no
        ' SetMainProperties call comes before them.
        If Not bCondition Then bCondition = (AssemblyID = 125)
        If bCondition Then
            ' The decrement is passed as the text "2.375", and the returned string replaces rc
            ' entirely, discarding whatever Cases 1 and 2 produced.
            sKey = DecreaseWindowDimensionValue(BOMLookupRoutineAttributes, "Frame Height", "2.375")
            rc = sKey

            ' The dimension name and amount are logged as arguments, so the history entry repeats
            ' exactly the call above.
            AddHistoryLogEntryVirtualFunctionRule(52046, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Width, "Decrease Dimension Value (Window)", {"Frame Height", "2.375"})
        End If


        'Case 4
        bCondition = (AssemblyID = 79)
        If Not bCondition Then bCondition = (AssemblyID = 124)
        If bCondition Then
            ' Assemblies 79 and 124 get Frame Width reduced by 2.5. Since {79, 124} and {80, 125}
            ' share no id, at most one of Cases 3 and 4 fires.
            sKey = DecreaseWindowDimensionValue(BOMLookupRoutineAttributes, "Frame Width", "2.5")
            rc = sKey

            AddHistoryLogEntryVirtualFunctionRule(52048, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Width, "Decrease Dimension Value (Window)", {"Frame Width", "2.5"})
        End If


        'Case 5
        BOMRule.SetMainProperties(79810, 0, 426, 0, 0, 0)

        bCondition = (CSRuleVariableValue(BOMRule, New RuleVariable("QV4_UnitType_MastergrainFrameAnswer", RuleVariableTypes.Question, oWinProps.QV4_UnitType_MastergrainFrameAnswer, RuleSections.Current, "Unit Type", "Mastergrain Frame")) = "Mastergrain Frame")
        If bCondition Then
            ' Mastergrain Frame units get the literal "0", which overrides any dimension from
            ' Cases 1 to 4 because this case is evaluated last.
            sKey = "0"
            rc = sKey

            ' Fixed literals are logged as standard-value rules, while the computed dimensions
            ' above are logged as virtual-function rules.
            AddHistoryLogEntryStandardValueRule(79810, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Width, "0")
        End If


        Return rc
    End Function
    ''' <summary>
    ''' Rule 65990: for AssemblyID 15 or 16, returns the panel height increased by .875; for any
    ''' other assembly, returns rc as received.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case426_R65990(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
            ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
            ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV426, _
            ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sKey As String = String.Empty
        Dim bCondition As Boolean = (AssemblyID = 15)
        If Not bCondition Then bCondition = (AssemblyID = 16)
        If bCondition Then
            ' The increased height replaces rc rather than being appended to it.
            sKey = IncreaseWindowDimensionValue(oAttributes, "Panel Height", ".875")
            rc = sKey

            ' Logged as 24840, while the same computation in R65993 logs 65991, so the history
            ' shows which path produced the value.
            AddHistoryLogEntryVirtualFunctionRule(24840, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Width, "Increase Dimension Value (Window)", {"Panel Height", ".875"})
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Chooses between rules 65993 and 65994 and delegates to the matching helper. The first test
    ''' is: answer not "Aluminum Capping Clip" and any of A11I481Cas, A11I482Cas, A11I483Cas true.
    ''' The second test is: none of the three true, or answer equal to "Aluminum Capping Clip". When
    ''' the answer reads the same in both tests, the two are exact complements, so exactly one
    ''' helper runs. For example, "No Door Stopper" with only A11I482Cas true selects 65993, and
    ''' "Aluminum Capping Clip" selects 65994.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case426_R65992(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
            ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
            ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV426, _
            ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' Sets the rule id under which the three answer reads of the first test are evaluated.
        oRule.SetMainProperties(65993, 0, 0, 0, 0, 0)
        Dim bCondition As Boolean = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Current, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip")
        If bCondition Then
            ' Lazy cache: CustomCondition runs only while the flag is still set, and the stored
            ' result is reused afterwards, including in the rule 65994 test below.
            If winProps.CFNotSet_A11I481Cas Then
                winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I481Cas = False
            End If
            bCondition = winProps.CF_A11I481Cas
        End If
        If Not bCondition Then
            ' Each fallback repeats the answer test before trying the next condition, so with
            ' "Aluminum Capping Clip" none of the three CustomCondition calls is made in this
            ' block.
            bCondition = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Current, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip")
            If bCondition Then
                If winProps.CFNotSet_A11I482Cas Then
                    winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I482Cas = False
                End If
                bCondition = winProps.CF_A11I482Cas
            End If
        End If
        If Not bCondition Then
            bCondition = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Current, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip")
            If bCondition Then
                If winProps.CFNotSet_A11I483Cas Then
                    winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I483Cas = False
                End If
                bCondition = winProps.CF_A11I483Cas
            End If
        End If
        If bCondition Then
            rc = GetWindowInstructionValue_Case426_R65993(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' Flags cleared in the first test stay cleared, so conditions already computed there are
        ' not evaluated again here.
        oRule.SetMainProperties(65994, 0, 0, 0, 0, 0)
        If winProps.CFNotSet_A11I481Cas Then
            winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I481Cas = False
        End If
        ' Negated chain: bCondition stays True only while every condition is False, and the first
        ' True one stops evaluation of the rest.
        bCondition = Not winProps.CF_A11I481Cas
        If bCondition Then
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            bCondition = Not winProps.CF_A11I482Cas
        End If
        If bCondition Then
            If winProps.CFNotSet_A11I483Cas Then
                winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I483Cas = False
            End If
            bCondition = Not winProps.CF_A11I483Cas
        End If
        ' An answer of "Aluminum Capping Clip" selects rule 65994 whatever the custom conditions
        ' are.
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Current, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip")
        End If
        If bCondition Then
            rc = GetWindowInstructionValue_Case426_R65994(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Rule 65993 path: same assembly test and .875 Panel Height increase as R65990; other
    ''' assemblies get rc back untouched.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case426_R65993(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
            ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
            ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV426, _
            ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sKey As String = String.Empty
        Dim bCondition As Boolean = (AssemblyID = 15)
        If Not bCondition Then bCondition = (AssemblyID = 16)
        If bCondition Then
            sKey = IncreaseWindowDimensionValue(oAttributes, "Panel Height", ".875")
            rc = sKey

            AddHistoryLogEntryVirtualFunctionRule(65991, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Width, "Increase Dimension Value (Window)", {"Panel Height", ".875"})
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Rule 65994 path: AssemblyID 15 or 16 gets Panel Height increased by .625 instead of .875, so
    ''' the choice made in R65992 changes the result by .25.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case426_R65994(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
            ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
            ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV426, _
            ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sKey As String = String.Empty
        Dim bCondition As Boolean = (AssemblyID = 15)
        If Not bCondition Then bCondition = (AssemblyID = 16)
        If bCondition Then
            sKey = IncreaseWindowDimensionValue(oAttributes, "Panel Height", ".625")
            rc = sKey

            AddHistoryLogEntryVirtualFunctionRule(65988, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Width, "Increase Dimension Value (Window)", {"Panel Height", ".625"})
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Builds the instruction 431 value in layers. Case 1 always sets a base from the Frame Stopper
    ''' Types lookup, Cases 2 and 3 may append through helpers, Cases 4, 5 and 9 replace the whole
    ''' value, and Cases 6 to 8 append fixed suffixes. With a base B, AssemblyID 15, a passing -FX
    ''' test and a true Case 8 condition, the result is B-FX-LT/AS. For assembly 79, "CLP" replaces
    ''' B, and Case 8 can still make it "CLP/AS".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case431(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim rc As String = String.Empty
        Dim oApplicationWindow As AWindow = SourceWindow
        Dim oApplicationWrapping As MIREVELWrapping = Nothing
        Dim oApplicationGrilleApp As AGrilleApp = Nothing

        oApplicationWrapping = oApplicationWindow.ParentWrapping
        oApplicationGrilleApp = oApplicationWindow.Grilleapp
        Dim BOMRule As New BOMRule
        Dim BOMLookupRoutineAttributes As BOMLookupRoutineAttributes
        BOMRule.Window = oApplicationWindow
        BOMRule.Wrapping = oApplicationWrapping
        BOMRule.GrilleApp = oApplicationGrilleApp

        Dim sKey As String = String.Empty
        ' Holds the answer used as the lookup key in Case 1.
        Dim sLookupValue As String = ""
        Dim bCondition As Boolean
        Dim oWinProps As New WindowInfo_WNAIV431(oApplicationWindow)


        BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)




        'Case 1
        BOMRule.SetMainProperties(24991, 0, 431, 0, 0, 0)

        ' Case 1 has no real condition, so rc always starts from the lookup result instead of
        ' empty text.
        bCondition = True
        If bCondition Then
            ' The table id 202 set on the rule is the same id passed as text to LookupAttribute
            ' below.
            BOMRule.SetLookupProperties(170, 202, "Frame Stopper Types")

            ' This read uses RuleSections.Previous, while every other answer read in these methods
            ' uses RuleSections.Current.
            sLookupValue = CSRuleVariableValue(BOMRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, oWinProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Previous, "Frame", "PVC Multipurpose moulding"))
            ' Only the first key argument is filled, and the returned attribute replaces rc as the
            ' base value.
            sKey = DataAccess.LookupAttribute(sLookupValue, String.Empty, String.Empty, "202")
            rc = sKey

            AddHistoryLogEntryLookupTableRule(24991, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Width, "Frame Stopper Types")
        End If


        'Case 2
        BOMRule.SetMainProperties(65963, 0, 0, 0, 0, 0)

        bCondition = (CSRuleVariableValue(BOMRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, oWinProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Current, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding")
        If Not bCondition Then bCondition = (CSRuleVariableValue(BOMRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, oWinProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Current, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard")
        If bCondition Then
            rc = GetWindowInstructionValue_Case431_R65963(AssemblyID, InstructionID, rc, BOMRule, oWinProps, BOMLookupRoutineAttributes)
        End If


        'Case 3
        BOMRule.SetMainProperties(65965, 0, 0, 0, 0, 0)

        ' Case 3 matches "No Door Stopper" or "No Multipurpose Moulding"; unlike Case 2 of
        ' instruction 426, it does not list "Aluminum Capping Clip".
        bCondition = (CSRuleVariableValue(BOMRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, oWinProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Current, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper")
        If Not bCondition Then bCondition = (CSRuleVariableValue(BOMRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Question, oWinProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Current, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding")
        If bCondition Then
            rc = GetWindowInstructionValue_Case431_R65965(AssemblyID, InstructionID, rc, BOMRule, oWinProps, BOMLookupRoutineAttributes)
        End If


        'Case 4
        bCondition = (AssemblyID = 79)
        ' Assembly 79 gets "CLP" outright, discarding the lookup base and anything Cases 2 and 3
        ' appended. No answer is read here, so there is no SetMainProperties call.
        If bCondition Then
            sKey = "CLP"
            rc = sKey

            AddHistoryLogEntryStandardValueRule(73627, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Width, "CLP")
        End If


        'Case 5
        BOMRule.SetMainProperties(74050, 0, 431, 0, 0, 0)

        ' Gives "CLP" to assemblies 79, 124, 80 and 125 when Transom Frame Material is "Welded
        ' PVC". AndAlso reads the answer only for those ids. For 79 the value repeats Case 4's,
        ' but a second history entry under 74050 records that this rule matched as well.
        bCondition = ((AssemblyID = 79) AndAlso _
            (CSRuleVariableValue(BOMRule, New RuleVariable("QV7_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, oWinProps.QV7_Frame_TransomFrameMaterialAnswer, RuleSections.Current, "Frame", "Transom Frame Material")) = "Welded PVC"))
        If Not bCondition Then bCondition = ((AssemblyID = 124) AndAlso _
            (CSRuleVariableValue(BOMRule, New RuleVariable("QV7_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, oWinProps.QV7_Frame_TransomFrameMaterialAnswer, RuleSections.Current, "Frame", "Transom Frame Material")) = "Welded PVC"))
        If Not bCondition Then bCondition = ((AssemblyID = 80) AndAlso _
            (CSRuleVariableValue(BOMRule, New RuleVariable("QV7_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, oWinProps.QV7_Frame_TransomFrameMaterialAnswer, RuleSections.Current, "Frame", "Transom Frame Material")) = "Welded PVC"))
        If Not bCondition Then bCondition = ((AssemblyID = 125) AndAlso _
            (CSRuleVariableValue(BOMRule, New RuleVariable("QV7_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Question, oWinProps.QV7_Frame_TransomFrameMaterialAnswer, RuleSections.Current, "Frame", "Transom Frame Material")) = "Welded PVC"))
        If bCondition Then
            sKey = "CLP"
            rc = sKey

            AddHistoryLogEntryStandardValueRule(74050, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Width, "CLP")
        End If


        'Case 6
        bCondition = (AssemblyID = 15)
        ' Cases 6 and 7 append a side suffix, "-LT" for 15 and "-RT" for 16, after any "-FX" from
        ' Case 2's helper.
        If bCondition Then
            sKey = "-LT"
            rc = rc & sKey

            AddHistoryLogEntryStandardValueRule(26184, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Width, "-LT")
        End If


        'Case 7
        bCondition = (AssemblyID = 16)
        If bCondition Then
            sKey = "-RT"
            rc = rc & sKey

            AddHistoryLogEntryStandardValueRule(26185, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Width, "-RT")
        End If


        'Case 8
        If oWinProps.CFNotSet_A11I482Cas Then
            oWinProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(BOMLookupRoutineAttributes))
            oWinProps.CFNotSet_A11I482Cas = False
        End If
        ' Case 8 ORs three custom conditions in the order A11I482Cas, A11I481Cas, A11I483Cas,
        ' evaluating the next one only while the previous was False.
        bCondition = oWinProps.CF_A11I482Cas
        If Not bCondition Then
            If oWinProps.CFNotSet_A11I481Cas Then
                oWinProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(BOMLookupRoutineAttributes))
                oWinProps.CFNotSet_A11I481Cas = False
            End If
            bCondition = oWinProps.CF_A11I481Cas
        End If
        If Not bCondition Then
            If oWinProps.CFNotSet_A11I483Cas Then
                oWinProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(BOMLookupRoutineAttributes))
                oWinProps.CFNotSet_A11I483Cas = False
            End If
            bCondition = oWinProps.CF_A11I483Cas
        End If
        If bCondition Then
            ' Appended after the side suffix or after "CLP", giving for example "CLP/AS".
            sKey = "/AS"
            rc = rc & sKey

            AddHistoryLogEntryStandardValueRule(72852, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Width, "/AS")
        End If


        'Case 9
        BOMRule.SetMainProperties(79809, 0, 431, 0, 0, 0)

        ' The Mastergrain answer comes from the QV9 property here but from QV4 in instruction 426,
        ' because each window-info class names its properties differently.
        bCondition = (CSRuleVariableValue(BOMRule, New RuleVariable("QV9_UnitType_MastergrainFrameAnswer", RuleVariableTypes.Question, oWinProps.QV9_UnitType_MastergrainFrameAnswer, RuleSections.Current, "Unit Type", "Mastergrain Frame")) = "Mastergrain Frame")
        If bCondition Then
            ' A single space replaces the whole value, suffixes included, because this check runs
            ' last; the same space is logged.
            sKey = " "
            rc = sKey

            AddHistoryLogEntryStandardValueRule(79809, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Width, " ")
        End If


        Return rc
    End Function
    ''' <summary>
    ''' Routes rule 65963 by assembly: 15 goes to R65968 and 16 to R65970. The separate Ifs cannot
    ''' both pass, and any other assembly gets rc back unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case431_R65963(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
            ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
            ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV431, _
            ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim bCondition As Boolean = (AssemblyID = 15)
        If bCondition Then
            rc = GetWindowInstructionValue_Case431_R65968(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        bCondition = (AssemblyID = 16)
        If bCondition Then
            rc = GetWindowInstructionValue_Case431_R65970(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Appends "-FX" under rule 65962 when any of three groups holds. Group one: a negative door
    ''' call width, a "Cut Slab" answer, A11I519Cdr and A11I519Cfx. Group two: A11I519Csl,
    ''' HasCustomLeftSidelite, IsSideliteCutSlab and A11I519Cfx. Group three: A11I519Cfd alone. For
    ''' example, with DV3_DoorCallWidthValue at 0, group one fails without reading the answer, and
    ''' evaluation moves to group two.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case431_R65968(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
            ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
            ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV431, _
            ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sKey As String = String.Empty
        oRule.SetMainProperties(65962, 0, 431, 0, 0, 0)
        ' AndAlso reads the Cut Slab answer only when the width value is below zero.
        Dim bCondition As Boolean = ((winProps.DV3_DoorCallWidthValue < 0) AndAlso _
            (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.Question, winProps.QV5_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.Current, "Door Panel", "Custom Slab Made To Order")) = "Cut Slab"))
        If bCondition Then
            If winProps.CFNotSet_A11I519Cdr Then
                winProps.CF_A11I519Cdr = CustomCondition("A11I519Cdr", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Cdr = False
            End If
            bCondition = winProps.CF_A11I519Cdr
        End If
        ' A11I519Cfx is consulted only after every earlier test of group one passed.
        If bCondition Then
            If winProps.CFNotSet_A11I519Cfx Then
                winProps.CF_A11I519Cfx = CustomCondition("A11I519Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Cfx = False
            End If
            bCondition = winProps.CF_A11I519Cfx
        End If
        ' Group two starts over from A11I519Csl, and its nested Ifs evaluate each later condition
        ' only when the previous one was True.
        If Not bCondition Then
            If winProps.CFNotSet_A11I519Csl Then
                winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Csl = False
            End If
            bCondition = winProps.CF_A11I519Csl
            If bCondition Then
                If winProps.CFNotSet_HasCustomLeftSidelite Then
                    winProps.CF_HasCustomLeftSidelite = CustomCondition("HasCustomLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasCustomLeftSidelite = False
                End If
                bCondition = winProps.CF_HasCustomLeftSidelite
            End If
            If bCondition Then
                If winProps.CFNotSet_IsSideliteCutSlab Then
                    winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSideliteCutSlab = False
                End If
                bCondition = winProps.CF_IsSideliteCutSlab
            End If
            If bCondition Then
                ' A11I519Cfx may already be cached from group one; the flag check keeps it from
                ' running twice.
                If winProps.CFNotSet_A11I519Cfx Then
                    winProps.CF_A11I519Cfx = CustomCondition("A11I519Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I519Cfx = False
                End If
                bCondition = winProps.CF_A11I519Cfx
            End If
        End If
        ' A11I519Cfd alone is enough once both groups have failed.
        If Not bCondition Then
            If winProps.CFNotSet_A11I519Cfd Then
                winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Cfd = False
            End If
            bCondition = winProps.CF_A11I519Cfd
        End If
        If bCondition Then
            sKey = "-FX"
            ' Appended right after the lookup base, before Case 6 adds "-LT".
            rc = rc & sKey

            AddHistoryLogEntryStandardValueRule(65962, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Width, "-FX")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' For assembly 16, tries three follow-on rules in order: A11I517C2 selects R65971, A11I517C3
    ''' selects R65980, and A11I517C4 selects R65986. The tests are independent, so more than one
    ''' may apply, each getting rc as returned by the one before.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case431_R65970(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
            ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
            ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV431, _
            ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        If winProps.CFNotSet_A11I517C2 Then
            winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C2 = False
        End If
        Dim bCondition As Boolean = winProps.CF_A11I517C2
        If bCondition Then
            rc = GetWindowInstructionValue_Case431_R65971(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        If winProps.CFNotSet_A11I517C3 Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
        End If
        bCondition = winProps.CF_A11I517C3
        If bCondition Then
            rc = GetWindowInstructionValue_Case431_R65980(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        If winProps.CFNotSet_A11I517C4 Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = False
        End If
        bCondition = winProps.CF_A11I517C4
        If bCondition Then
            rc = GetWindowInstructionValue_Case431_R65986(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function


#End Region

End Class
