' Works out a main value of "FX" or "MO" for a window bill-of-materials instruction. It decides
' from the assembly number, the operating panel (exterior view) answer, the series and the product
' type. Case 927 starts at GetWindowInstructionValue_Case927, which builds a BOMRule and a
' WindowInfo_WNAIV927 from the source window and passes them, with the running result rc, down
' through nested rule methods. The Case 631 methods take the same three things as arguments. Each
' method tests its conditions in a fixed order, and on a match it overwrites rc and logs the value
' with AddHistoryLogEntryStandardValueRule, so the last matching rule wins and unmatched input
' leaves rc as it came in. The shared oRule gets SetMainProperties with a rule number before that
' rule's condition is read through CSRuleVariableValue.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Generated Window Instructions Values - CS Conditional Test Methods for Case 631"

    ''' <summary>
    ''' Routes by the operating panel answer: the two centre-panel answers go to R66741 and the five
    ''' side-panel answers go to R66739. Any other answer, including an empty one, fails both tests,
    ''' and rc comes back as passed in.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case631_R66727(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV631) As String


        ' The rule number is put on the shared oRule before its condition is evaluated, because
        ' that same oRule object is handed to every CSRuleVariableValue call in the condition.
        oRule.SetMainProperties(66741)


        ' Each comparison builds a fresh RuleVariable for the same user-input answer and checks it
        ' for an exact string; OrElse stops at the first match.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then

            rc = GetWindowInstructionValue_Case631_R66741(AssemblyID, InstructionID, rc, oRule, winProps)

        End If


        ' Set again before the second test so that it is evaluated under rule 66739 rather than
        ' the 66741 left on oRule by the first test.
        oRule.SetMainProperties(66739)


        ' The plain and 3LITE variants of the left and right panels plus the combined left & right
        ' answer lead to R66739; one match is enough.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") Then

            rc = GetWindowInstructionValue_Case631_R66739(AssemblyID, InstructionID, rc, oRule, winProps)

        End If


        ' Holds the value from the last branch that matched, or the caller's rc when neither did.
        Return rc

    End Function
    ''' <summary>
    ''' Centre-panel rule: assemblies 130, 131, 169 and 170 become "FX", and 132 and 171 become
    ''' "MO". The two sets don't overlap, so at most one assignment happens, and any other assembly
    ''' keeps the incoming rc.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case631_R66741(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV631) As String

        Dim MyMainValue As String = String.Empty
        If ((((AssemblyID = 131) OrElse AssemblyID = 170) OrElse AssemblyID = 130) OrElse AssemblyID = 169) Then

            MyMainValue = "FX"

            rc = MyMainValue

            ' Logged under 66740, not the 66741 set on oRule, along with the assembly, the
            ' instruction and the value applied; every log call in these methods passes -1 for the
            ' same two arguments.
            AddHistoryLogEntryStandardValueRule(66740, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "FX")

        End If
        ' A separate If rather than ElseIf; this is harmless because 132 and 171 are not among the
        ' assemblies tested above.
        If ((AssemblyID = 132) OrElse AssemblyID = 171) Then

            MyMainValue = "MO"

            rc = MyMainValue

            AddHistoryLogEntryStandardValueRule(66755, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "MO")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Side-panel rule: assemblies 132 and 171 first become "FX", then two sub-rules split on
    ''' whether the answer is a centre-panel one. For example, "Left Operating Panel (Exterior
    ''' View)" with assembly 130 skips the first test, fails the 68658 centre test, passes the 68660
    ''' test, and R68660 sets "MO". With assembly 171 it becomes "FX" here, and neither sub-rule
    ''' touches 171 afterwards except R68658.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case631_R66739(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV631) As String

        Dim MyMainValue As String = String.Empty
        If (AssemblyID = 171) OrElse (AssemblyID = 132) Then

            MyMainValue = "FX"

            rc = MyMainValue

            AddHistoryLogEntryStandardValueRule(66728, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "FX")

        End If


        ' Rule 68658 is placed on oRule ahead of its centre-panel check, replacing 66739.
        oRule.SetMainProperties(68658)


        ' Centre-panel answers lead to R68658, which puts "MO" over the "FX" just set for 132 and
        ' 171.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then

            rc = GetWindowInstructionValue_Case631_R68658(AssemblyID, InstructionID, rc, oRule, winProps)

        End If

        oRule.SetMainProperties(68660)


        ' When the answer reads the same each time, this is the exact negation of the 68658 test:
        ' both centre-panel strings must differ, so each answer goes to one of R68658 or R68660.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right") Then

            rc = GetWindowInstructionValue_Case631_R68660(AssemblyID, InstructionID, rc, oRule, winProps)

        End If


        Return rc

    End Function
    ''' <summary>
    ''' Sets "MO" only for assemblies 132 and 171, logged as 68657; any other assembly keeps the
    ''' incoming rc.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case631_R68658(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV631) As String

        Dim MyMainValue As String = String.Empty
        If (AssemblyID = 132) OrElse (AssemblyID = 171) Then

            MyMainValue = "MO"

            rc = MyMainValue

            AddHistoryLogEntryStandardValueRule(68657, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "MO")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Sets "MO" for assemblies 130, 131, 169 and 170, logged as 68661; 132 and 171 keep the "FX"
    ''' set in R66739.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case631_R68660(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV631) As String


        Dim MyMainValue As String = String.Empty
        If ((((AssemblyID = 131) OrElse AssemblyID = 170) OrElse AssemblyID = 130) OrElse AssemblyID = 169) Then

            MyMainValue = "MO"

            rc = MyMainValue

            AddHistoryLogEntryStandardValueRule(68661, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "MO")

        End If


        Return rc

    End Function
    ''' <summary>
    ''' Chooses by series rather than by panel answer: series 1 and 18 go to R66758 and every other
    ''' series goes to R66759. The two tests are complements, so exactly one runs. Both sub-rules
    ''' act on assemblies 130, 131, 169 and 170, giving "MO" for series 1 or 18 and "FX" otherwise.
    ''' No SetMainProperties call is made on this path.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case631_R66730(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV631) As String


        Dim MyMainValue As String = String.Empty
        If (winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18) Then

            rc = GetWindowInstructionValue_Case631_R66758(AssemblyID, InstructionID, rc, oRule, winProps)

        End If

        ' The negated pair (not 1 and not 18) covers every series the first test rejects,
        ' including 0 and negative values.
        If (winProps.iSeriesID <> 1) AndAlso (winProps.iSeriesID <> 18) Then

            rc = GetWindowInstructionValue_Case631_R66759(AssemblyID, InstructionID, rc, oRule, winProps)

        End If


        ' Runs after the series split, on assemblies 172 to 175. These never appear in the
        ' sub-rules, so this test never overwrites their result, and these four assemblies always
        ' leave as "MO".
        If ((((AssemblyID = 173) OrElse AssemblyID = 175) OrElse AssemblyID = 172) OrElse AssemblyID = 174) Then

            MyMainValue = "MO"

            rc = MyMainValue

            AddHistoryLogEntryStandardValueRule(66735, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "MO")

        End If


        Return rc

    End Function
    ''' <summary>
    ''' Series 1 or 18 case: "MO" for assemblies 130, 131, 169 and 170, logged as 66757; other
    ''' assemblies pass rc through.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case631_R66758(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV631) As String

        Dim MyMainValue As String = String.Empty
        If ((((AssemblyID = 170) OrElse AssemblyID = 169) OrElse AssemblyID = 131) OrElse AssemblyID = 130) Then

            MyMainValue = "MO"

            rc = MyMainValue

            AddHistoryLogEntryStandardValueRule(66757, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "MO")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Other-series case: the same four assemblies get "FX", logged as 66731. For example, assembly
    ''' 169 returns "FX" on series 5 but "MO" on series 18.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case631_R66759(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV631) As String

        Dim MyMainValue As String = String.Empty
        If ((((AssemblyID = 170) OrElse AssemblyID = 169) OrElse AssemblyID = 131) OrElse AssemblyID = 130) Then

            MyMainValue = "FX"

            rc = MyMainValue

            AddHistoryLogEntryStandardValueRule(66731, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "FX")

        End If

        Return rc

    End Function

#End Region

#Region "Generated Window Instructions Values - CS Conditional Test Methods for Case 927"

    ''' <summary>
    ''' Entry point for Case 927. Unlike the Case 631 methods, it builds its own oRule and winProps
    ''' from SourceWindow and starts rc empty, so an assembly and window matching none of the rules
    ''' returns an empty string. Rules run top to bottom and each match overwrites rc, so the AFG
    ''' rule and the product-type sub-rules, which come last, take precedence over the four panel
    ''' rules.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case927(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim rc As String = String.Empty
        '--- Creates the wrapping array variable and sets it to the passed windows parent wrapping. This 
        '    allows all wrapping objects to ultimately be used

        Dim tempParentWindow As AWindow = SourceWindow
        Dim tempParentWrapping As MIREVELWrapping = Nothing
        Dim tempParentGridApp As AGrilleApp = Nothing
        tempParentWrapping = tempParentWindow.ParentWrapping
        tempParentGridApp = tempParentWindow.Grilleapp

        Dim oRule As New NonCS_BillOfMaterials.BOMRule 'should allow the user to specify what type of Rule.
        oRule.Window = tempParentWindow
        oRule.Wrapping = tempParentWrapping
        oRule.GrilleApp = tempParentGridApp

        Dim MyMainValue As String = String.Empty

        ' Built once from the window; every condition below and every sub-rule reads the panel
        ' answer, series and product types from this object.
        Dim winProps As New WindowInfo_WNAIV927(tempParentWindow)

        ' This overload passes the rule number together with 130, the assembly that this rule's
        ' condition tests, and 927, the number in the method's name.
        oRule.SetMainProperties(72192, 130, 927)

        ' Assembly 130 with an answer containing "Left" anywhere, ignoring case, becomes "MO". The
        ' empty check comes first and AndAlso short-circuits, so IndexOf is never called on a null
        ' or empty answer. "Left & Right Operating Panels" gives IndexOf 0, so the result is "MO".
        If (AssemblyID = 130 AndAlso ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")).IndexOf("Left", StringComparison.InvariantCultureIgnoreCase) >= 0))) Then
            MyMainValue = "MO"
            rc = MyMainValue
            AddHistoryLogEntryStandardValueRule(72192, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "MO")
        End If

        oRule.SetMainProperties(72193, 130, 927)

        ' Complement of rule 72192 for assembly 130: an empty answer, or one without "Left", gives
        ' "FX". OrElse skips IndexOf when the answer is empty, so a blank answer safely yields
        ' "FX".
        If (AssemblyID = 130 AndAlso ((String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")))) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")).IndexOf("Left", StringComparison.InvariantCultureIgnoreCase) < 0))) Then
            MyMainValue = "FX"
            rc = MyMainValue
            AddHistoryLogEntryStandardValueRule(72193, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "FX")
        End If

        oRule.SetMainProperties(72194, 131, 927)

        ' Assembly 131 mirrors 130 but looks for "Right": an empty answer or one without "Right"
        ' gives "FX". For "Left Operating Panel (Exterior View)", IndexOf("Right") is -1, so the
        ' result is "FX".
        If (AssemblyID = 131 AndAlso ((String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")))) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")).IndexOf("Right", StringComparison.InvariantCultureIgnoreCase) < 0))) Then
            MyMainValue = "FX"
            rc = MyMainValue
            AddHistoryLogEntryStandardValueRule(72194, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "FX")
        End If

        oRule.SetMainProperties(72195, 131, 927)

        ' An answer containing "Right" makes assembly 131 "MO"; with "Left & Right Operating
        ' Panels", both 130 and 131 end as "MO".
        If (AssemblyID = 131 AndAlso ((Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")).IndexOf("Right", StringComparison.InvariantCultureIgnoreCase) >= 0))) Then
            MyMainValue = "MO"
            rc = MyMainValue
            AddHistoryLogEntryStandardValueRule(72195, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "MO")
        End If

        ' Tests no assembly number. An AFG base product in series 1 or 18 sets "MO" for every
        ' assembly, overriding the four panel rules above and also filling in assemblies they
        ' don't cover, such as 132.
        If ((winProps.iBasePType = ProductTypes.ptAFG AndAlso winProps.iSeriesID = 1) OrElse (winProps.iBasePType = ProductTypes.ptAFG AndAlso winProps.iSeriesID = 18)) Then
            MyMainValue = "MO"
            rc = MyMainValue
            AddHistoryLogEntryStandardValueRule(72196, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "MO")
        End If

        ' The product-type rules run last so their values replace earlier ones; an ptAMD window
        ' continues in R72201.
        If (winProps.iPType = ProductTypes.ptAMD) Then
            rc = GetWindowInstructionValue_Case927_R72201(AssemblyID, InstructionID, rc, oRule, winProps)
        End If
        ' A ptAMAPNoEndJamb window hands the same assembly, instruction, rc, rule and properties
        ' on to R72207.
        If (winProps.iPType = ProductTypes.ptAMAPNoEndJamb) Then
            rc = GetWindowInstructionValue_Case927_R72207(AssemblyID, InstructionID, rc, oRule, winProps)
        End If

        Return rc

    End Function
    ''' <summary>
    ''' Centre-panel answers go to R72202 and side-panel answers go to R72205, each test preceded by
    ''' its own rule number on oRule. The five side-panel strings are listed in a different order
    ''' than in the Case 631 router, which doesn't change the outcome because one match is enough.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case927_R72201(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV927) As String


        oRule.SetMainProperties(72202)


        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then

            rc = GetWindowInstructionValue_Case927_R72202(AssemblyID, InstructionID, rc, oRule, winProps)

        End If


        oRule.SetMainProperties(72205)


        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") _
        OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") Then

            rc = GetWindowInstructionValue_Case927_R72205(AssemblyID, InstructionID, rc, oRule, winProps)

        End If


        Return rc

    End Function
    ''' <summary>
    ''' Same assembly split as R66741, logged as 72199 and 72200: 130, 131, 169 and 170 become "FX",
    ''' and 132 and 171 become "MO".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case927_R72202(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV927) As String

        Dim MyMainValue As String = String.Empty
        If ((((AssemblyID = 131) OrElse AssemblyID = 170) OrElse AssemblyID = 130) OrElse AssemblyID = 169) Then

            MyMainValue = "FX"

            rc = MyMainValue

            AddHistoryLogEntryStandardValueRule(72199, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "FX")

        End If
        If ((AssemblyID = 132) OrElse AssemblyID = 171) Then

            MyMainValue = "MO"

            rc = MyMainValue

            AddHistoryLogEntryStandardValueRule(72200, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "MO")

        End If

        Return rc

    End Function
    ''' <summary>
    ''' Side-panel rule for ptAMD windows. Every branch sets "FX", so it can only turn an earlier
    ''' "MO" into "FX" or fill an empty rc. Assembly 130 with "Left Operating Panel (Exterior View)"
    ''' gets "MO" from rule 72192 in the entry method and matches nothing here, so it stays "MO".
    ''' With "Right Operating Panel (Exterior View)" it already holds "FX" and is set to "FX" again
    ''' with a 72203 log entry.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case927_R72205(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV927) As String


        Dim MyMainValue As String = String.Empty
        ' Rule 72203, which is also the log number used below, is placed on oRule before the
        ' combined condition is read.
        oRule.SetMainProperties(72203, 132, 927)


        ' Assemblies 130 and 169 get "FX" only for a right operating panel, plain or 3LITE. Inside
        ' each pair, AndAlso reads the answer only when the assembly matches.
        If (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") OrElse (AssemblyID = 169 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") OrElse (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") OrElse (AssemblyID = 169 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") Then

            MyMainValue = "FX"

            rc = MyMainValue

            AddHistoryLogEntryStandardValueRule(72203, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "FX")

        End If

        oRule.SetMainProperties(72213, 132, 927)


        ' Mirror of the previous test for assemblies 131 and 170 with the left-panel answers,
        ' logged as 72213.
        If (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") OrElse (AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") OrElse (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") OrElse (AssemblyID = 170 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserInput, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") Then

            MyMainValue = "FX"

            rc = MyMainValue

            AddHistoryLogEntryStandardValueRule(72213, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "FX")

        End If
        ' Assemblies 132 and 171 get "FX" whatever the answer. Since this is the last test, it
        ' fixes their value for every side-panel answer that reaches this method.
        If ((AssemblyID = 171) OrElse AssemblyID = 132) Then

            MyMainValue = "FX"

            rc = MyMainValue

            AddHistoryLogEntryStandardValueRule(72204, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ApplyStandardValue, BomHistoryTargets.MainValue, "FX")

        End If


        Return rc

    End Function

#End Region
End Class
