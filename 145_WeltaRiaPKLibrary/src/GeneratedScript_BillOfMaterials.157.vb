' Computes string values for a window's bill-of-materials instructions. Each function wraps the
' source window, its parent wrapping and its grille app in a BOMRule. It then runs a fixed
' sequence of rules against the window's question answers and returns what the last matching rule
' left. Values are literal codes, attribute-table lookups keyed by a chosen answer, or answer
' names read through a lookup-attributes object. Every rule that sets a value also writes a
' history entry with its rule number, assembly ID and instruction ID, so the log records each
' overwrite or concatenation in the order it happened.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window-Based Routines"
    ''' <summary>
    ''' Returns a paint or color code for the window: either a literal W141 or W137 code, or a
    ''' paint-color attribute looked up from the chosen color. Rules run top to bottom and each
    ''' match overwrites ReturnValue, so the last matching rule wins, and String.Empty comes back
    ''' when none match.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case265(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim MyWindow As AWindow = SourceWindow
        Dim MyWrapping As MIREVELWrapping = Nothing
        Dim MyGrilleApp As AGrilleApp = Nothing

        ' The window, its parent wrapping and its grille app are all attached to the BOMRule, so
        ' every rule-variable evaluation below sees the same context for this window.
        MyWrapping = MyWindow.ParentWrapping
        MyGrilleApp = MyWindow.Grilleapp

        Dim Rule As BOMRule = New BOMRule()
        Rule.Window = MyWindow
        Rule.Wrapping = MyWrapping
        Rule.GrilleApp = MyGrilleApp

        Dim WorkingValue As String = String.Empty
        ' Reused by each lookup rule; every lookup assigns it just before using it, so a value
        ' from an earlier rule never leaks into a later lookup.
        Dim LookupTableKey As String = ""


        ' Typed wrapper over the window whose QV fields supply the current answer passed into each
        ' RuleVariable below.
        Dim Window As New WindowInfo_WNAIV265(MyWindow)

        '  Setup the properties for this rule.
        Rule.SetMainProperties(10960, 0, 265, 0, 0, 0)
        ' SetMainProperties is called just before with the same number the history entry later
        ' records, so the answers are evaluated under this rule. It matches when Paint is "No" or
        ' "Interior"; OrElse skips the second evaluation when the first one matches.
        If _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Selection, _
                                                Window.QV2_ColorFinish_PaintAnswer, RuleSections.None, _
                                                "Color / Finish", "Paint")) = "No")) OrElse _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Selection, _
                                                Window.QV2_ColorFinish_PaintAnswer, RuleSections.None, _
                                                "Color / Finish", "Paint")) = "Interior")) _
    Then
            ' Literal code for an unpainted or interior-only unit; any later matching rule
            ' replaces it.
            WorkingValue = "W141"
            ReturnValue = WorkingValue
            AddHistoryLogEntryStandardValueRule(10960, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                                BomHistoryTargets.Target_Value, "W141")
        End If

        '  Setup the properties for this rule.
        Rule.SetMainProperties(42960, 0, 265, 0, 0, 0)
        ' Two AND pairs joined by OrElse: a "Cream White (#137)" frame with Paint "No", or with
        ' Paint "Interior". Its Paint test is the same as rule 10960's, so a cream white frame
        ' first gets W141 there and then W137 here. For example, Paint "Interior" with Cream White
        ' ends as "W137" and leaves two history entries.
        If _
    (CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Selection, _
                                                Window.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, _
                                                "Color / Finish", "Frame Options Color")) = "Cream White (#137)")) AndAlso _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Selection, Window.QV2_ColorFinish_PaintAnswer, _
                                                RuleSections.None, "Color / Finish", "Paint")) = "No"))) OrElse _
    (CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Selection, _
                                                Window.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, _
                                                "Color / Finish", "Frame Options Color")) = "Cream White (#137)")) AndAlso _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Selection, Window.QV2_ColorFinish_PaintAnswer, _
                                                RuleSections.None, "Color / Finish", "Paint")) = "Interior"))) _
    Then
            WorkingValue = "W137"
            ReturnValue = WorkingValue
            AddHistoryLogEntryStandardValueRule(42960, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                                BomHistoryTargets.Target_Value, "W137")
        End If

        '  Setup the properties for this rule.
        Rule.SetMainProperties(10961, 0, 265, 0, 0, 0)
        ' Painted the same inside and out: the value comes from an attribute lookup instead of a
        ' literal.
        If CBool( _
                (CSRuleVariableValue(Rule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Selection, _
                                                            Window.QV2_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", _
                                                            "Paint")) _
                    = "Yes (Exterior and Interior Same)")) Then
            ' Lookup properties are set before the key is evaluated, and the second number matches
            ' the attribute name "88" passed to LookupAttribute below.
            Rule.SetLookupProperties(68, 88, "Paint Color")
            LookupTableKey = _
                CSRuleVariableValue(Rule, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.Selection, _
                                                           Window.QV4_ColorFinish_PaintColorAnswer, RuleSections.Choice, "Color / Finish", _
                                                           "Paint Color"))
            ' The chosen Paint Color answer is the key, and the two empty strings leave the other
            ' key parts blank. DirectCast needs this object to be a VSAPKLibrary at run time, or
            ' it throws InvalidCastException. Whatever LookupAttribute returns replaces any
            ' earlier code unchanged.
            WorkingValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(LookupTableKey, String.Empty, String.Empty, "88")
            ReturnValue = WorkingValue

            ' Lookup rules log through the lookup-table variant, naming the lookup instead of a
            ' literal value.
            AddHistoryLogEntryLookupTableRule(10961, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                              BomHistoryTargets.Target_Value, "Paint Color")
        End If

        '  Setup the properties for this rule.
        Rule.SetMainProperties(10965, 0, 265, 0, 0, 0)
        ' The Exterior Paint Color rules do not depend on the Paint answer, so a match here
        ' overwrites any code set above.
        If CBool( _
                (CSRuleVariableValue(Rule, New RuleVariable("QV5_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Selection, _
                                                            Window.QV5_ColorFinish_ExteriorPaintColorAnswer, RuleSections.None, _
                                                            "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color")) _
            Then
            ' Same lookup pattern as rule 10961, keyed by the Exterior Color answer, with 166 used
            ' both here and as the attribute name.
            Rule.SetLookupProperties(141, 166, "Paint Exterior Color")
            LookupTableKey = _
                CSRuleVariableValue(Rule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Selection, _
                                                           Window.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Choice, "Color / Finish", _
                                                           "Exterior Color"))
            WorkingValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(LookupTableKey, String.Empty, String.Empty, "166")
            ReturnValue = WorkingValue

            AddHistoryLogEntryLookupTableRule(10965, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                              BomHistoryTargets.Target_Value, "Paint Exterior Color")
        End If

        '  Setup the properties for this rule.
        Rule.SetMainProperties(10967, 0, 265, 0, 0, 0)
        ' "Exterior painted different colors" keys the lookup by the post color. This rule and the
        ' previous one compare the same answer to different texts, so at most one of them can
        ' match.
        If CBool( _
                (CSRuleVariableValue(Rule, New RuleVariable("QV5_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Selection, _
                                                            Window.QV5_ColorFinish_ExteriorPaintColorAnswer, RuleSections.None, _
                                                            "Color / Finish", "Exterior Paint Color")) = _
                    "Exterior painted different colors")) Then
            Rule.SetLookupProperties(143, 168, "Paint Exterior Post Color")
            LookupTableKey = _
                CSRuleVariableValue(Rule, New RuleVariable("QV7_ColorFinish_ExteriorPostColorAnswer", RuleVariableTypes.Selection, _
                                                           Window.QV7_ColorFinish_ExteriorPostColorAnswer, RuleSections.Choice, "Color / Finish", _
                                                           "Exterior Post Color"))
            WorkingValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(LookupTableKey, String.Empty, String.Empty, "168")
            ReturnValue = WorkingValue

            AddHistoryLogEntryLookupTableRule(10967, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                              BomHistoryTargets.Target_Value, "Paint Exterior Post Color")
        End If

        '  Setup the properties for this rule.
        Rule.SetMainProperties(62012, 0, 265, 0, 0, 0)
        ' When the post color is "No Paint", this rule replaces the lookup result of rule 10967
        ' with the frame color code: White (#141) gives W141. Here the post color is read in the
        ' None section as a condition, not as a Choice lookup key.
        If _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Selection, _
                                                Window.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, _
                                                "Color / Finish", "Frame Options Color")) = "White (#141)")) AndAlso _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV5_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Selection, _
                                                Window.QV5_ColorFinish_ExteriorPaintColorAnswer, RuleSections.None, _
                                                "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors")) AndAlso _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV7_ColorFinish_ExteriorPostColorAnswer", RuleVariableTypes.Selection, _
                                                Window.QV7_ColorFinish_ExteriorPostColorAnswer, RuleSections.None, _
                                                "Color / Finish", "Exterior Post Color")) = "No Paint")) _
    Then
            WorkingValue = "W141"
            ReturnValue = WorkingValue
            AddHistoryLogEntryStandardValueRule(62012, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                                BomHistoryTargets.Target_Value, "W141")
        End If

        '  Setup the properties for this rule.
        Rule.SetMainProperties(62013, 0, 265, 0, 0, 0)
        ' The same three-way test for a cream white frame gives W137. This rule and 62012 compare
        ' the frame color to different texts, so they cannot both match.
        If _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Selection, _
                                                Window.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, _
                                                "Color / Finish", "Frame Options Color")) = "Cream White (#137)")) AndAlso _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV5_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Selection, _
                                                Window.QV5_ColorFinish_ExteriorPaintColorAnswer, RuleSections.None, _
                                                "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors")) AndAlso _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV7_ColorFinish_ExteriorPostColorAnswer", RuleVariableTypes.Selection, _
                                                Window.QV7_ColorFinish_ExteriorPostColorAnswer, RuleSections.None, _
                                                "Color / Finish", "Exterior Post Color")) = "No Paint")) _
    Then
            WorkingValue = "W137"
            ReturnValue = WorkingValue
            AddHistoryLogEntryStandardValueRule(62013, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                                BomHistoryTargets.Target_Value, "W137")
        End If

        ' Empty when no rule matched; otherwise the value from the last rule that matched.
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Returns a sill value: the attribute looked up from the Sill Depth answer, possibly replaced
    ''' by a fixed "2", "0", "3.25" or "2". Each fixed-value rule requires a different Sill Depth
    ''' text, so at most one of them can replace the lookup.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case22(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim MyWindow As AWindow = SourceWindow
        Dim MyWrapping As MIREVELWrapping = Nothing
        Dim MyGrilleApp As AGrilleApp = Nothing

        MyWrapping = MyWindow.ParentWrapping
        MyGrilleApp = MyWindow.Grilleapp

        Dim Rule As BOMRule = New BOMRule()
        Rule.Window = MyWindow
        Rule.Wrapping = MyWrapping
        Rule.GrilleApp = MyGrilleApp

        Dim WorkingValue As String = String.Empty
        Dim LookupTableKey As String = ""


        Dim Window As New WindowInfo_WNAIV22(MyWindow)

        '  Begin - Data Lookup Section
        '  Begin - Required Tables (std attributes table contents used for table keys, etc.)

        Dim Lookup As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        '  Setup the properties for this rule.
        Rule.SetMainProperties(10849, 0, 22, 0, 0, 0)
        ' Unconditional rule, so the sill-depth lookup always sets the starting value that the
        ' later rules may replace.
        If True Then
            Rule.SetLookupProperties(20, 39, "Frame Sill Extension STD")
            LookupTableKey = _
                CSRuleVariableValue(Rule, New RuleVariable("QV2_Frame_SillDepthAnswer", RuleVariableTypes.Selection, Window.QV2_Frame_SillDepthAnswer, _
                                                           RuleSections.Choice, "Frame", "Sill Depth"))
            ' The Sill Depth answer is the key and "39" the attribute, matching the second number
            ' given to SetLookupProperties.
            WorkingValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(LookupTableKey, String.Empty, String.Empty, "39")
            ReturnValue = WorkingValue

            AddHistoryLogEntryLookupTableRule(10849, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                              BomHistoryTargets.Target_Value, "Frame Sill Extension STD")
        End If

        '  Setup the properties for this rule.
        Rule.SetMainProperties(43752, 0, 22, 0, 0, 0)
        ' Fires for any sill type except "Low Profile Sill" when the depth is the 6 9/16" option
        ' with a 2" extended sill. The doubled quotes are escaped inch marks, so the answer text
        ' holds single " characters.
        If _
    CBool( _
    Not (CSRuleVariableValue(Rule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.Selection, Window.QV3_Frame_SillTypeAnswer, _
                                                RuleSections.None, "Frame", "Sill Type")) = "Low Profile Sill")) AndAlso _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV2_Frame_SillDepthAnswer", RuleVariableTypes.Selection, Window.QV2_Frame_SillDepthAnswer, _
                                                RuleSections.None, "Frame", "Sill Depth")) = "6 9/16"" (w/ 2"" Extended Sill)")) _
    Then
            ' The custom IsSillExtended condition is computed only while its not-set flag is true;
            ' the result is then cached on the Window wrapper and the flag cleared. It is reached
            ' only after the answer test above passes.
            If Window.CFNotSet_IsSillExtended Then
                Window.CF_IsSillExtended = CustomCondition("IsSillExtended", New CustomBOMValueConditionParam(Lookup))
                Window.CFNotSet_IsSillExtended = False
            End If
            ' Both the answer test and the custom condition must hold to get "2"; if the condition
            ' is false, the lookup result from rule 10849 stays.
            If Window.CF_IsSillExtended Then
                WorkingValue = "2"
                ReturnValue = WorkingValue
                AddHistoryLogEntryStandardValueRule(43752, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                                    BomHistoryTargets.Target_Value, "2")
            End If
        End If

        '  Setup the properties for this rule.
        Rule.SetMainProperties(43754, 0, 22, 0, 0, 0)
        ' Brickmould flush with the ground at the 7 1/2" depth sets "0", overriding the lookup.
        If _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV4_Frame_SillExtendedtositbrickmouldAnswer", RuleVariableTypes.Selection, _
                                                Window.QV4_Frame_SillExtendedtositbrickmouldAnswer, RuleSections.None, _
                                                "Frame", "Sill Extended to sit brickmould")) = "Brickmould flush with the ground")) AndAlso _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV2_Frame_SillDepthAnswer", RuleVariableTypes.Selection, Window.QV2_Frame_SillDepthAnswer, _
                                                RuleSections.None, "Frame", "Sill Depth")) = "7 1/2"" (w/ 2"" Extended Sill)")) _
    Then
            WorkingValue = "0"
            ReturnValue = WorkingValue
            AddHistoryLogEntryStandardValueRule(43754, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                                BomHistoryTargets.Target_Value, "0")
        End If

        '  Setup the properties for this rule.
        Rule.SetMainProperties(50453, 0, 22, 0, 0, 0)
        ' A low profile sill at the 7 13/16" depth (1 1/4" extension) sets "3.25".
        If _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.Selection, Window.QV3_Frame_SillTypeAnswer, _
                                                RuleSections.None, "Frame", "Sill Type")) = "Low Profile Sill")) AndAlso _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV2_Frame_SillDepthAnswer", RuleVariableTypes.Selection, Window.QV2_Frame_SillDepthAnswer, _
                                                RuleSections.None, "Frame", "Sill Depth")) = "7 13/16"" (w/ 1 1/4"" Extended Sill)")) _
    Then
            WorkingValue = "3.25"
            ReturnValue = WorkingValue
            AddHistoryLogEntryStandardValueRule(50453, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                                BomHistoryTargets.Target_Value, "3.25")
        End If

        '  Setup the properties for this rule.
        Rule.SetMainProperties(59328, 0, 22, 0, 0, 0)
        ' A Bronze Annodized finish at the 8 9/16" depth sets "2" directly, with no custom
        ' condition, unlike rule 43752.
        If _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV5_Frame_SillFinishAnswer", RuleVariableTypes.Selection, Window.QV5_Frame_SillFinishAnswer, _
                                                RuleSections.None, "Frame", "Sill Finish")) = "Bronze Annodized")) AndAlso _
    CBool( _
    (CSRuleVariableValue(Rule, New RuleVariable("QV2_Frame_SillDepthAnswer", RuleVariableTypes.Selection, Window.QV2_Frame_SillDepthAnswer, _
                                                RuleSections.None, "Frame", "Sill Depth")) = "8 9/16"" (w/ 2"" Extended Sill)")) _
    Then
            WorkingValue = "2"
            ReturnValue = WorkingValue
            AddHistoryLogEntryStandardValueRule(59328, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                                BomHistoryTargets.Target_Value, "2")
        End If

        Return ReturnValue
    End Function
    ''' <summary>
    ''' Returns the backend name of the window's current answer to the Hardware question "Finial
    ''' Type (Ball-Bearing Hinges Only)"; the single rule always runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case16(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim MyWindow As AWindow = SourceWindow
        Dim MyWrapping As MIREVELWrapping = Nothing
        Dim MyGrilleApp As AGrilleApp = Nothing

        MyWrapping = MyWindow.ParentWrapping
        MyGrilleApp = MyWindow.Grilleapp

        Dim Rule As BOMRule = New BOMRule()
        Rule.Window = MyWindow
        Rule.Wrapping = MyWrapping
        Rule.GrilleApp = MyGrilleApp

        Dim WorkingValue As String = String.Empty

        '  Begin - Data Lookup Section
        '  Begin - Required Tables (std attributes table contents used for table keys, etc.)

        Dim Lookup As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '  Setup the properties for this rule.
        If True Then
            ' The answer is read through the Lookup object built from the source window and
            ' assembly ID, not through the BOMRule. The history entry logs virtual function 1601
            ' with the function label, section and question.
            WorkingValue = GetWindowQuestionCurrentAnswerBackendName(Lookup, "Hardware", "Finial Type (Ball-Bearing Hinges Only)")
            ReturnValue = WorkingValue

            AddHistoryLogEntryVirtualFunctionRule(1601, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                                  BomHistoryTargets.Target_Value, "Get Question Current Answer Backend Name (Window)", "Hardware", "Finial Type (Ball-Bearing Hinges Only)")
        End If

        Return ReturnValue
    End Function
    ''' <summary>
    ''' Same pattern as the previous method, but returns the display name of the window's "Fire
    ''' Rated Door" answer in the Unit Type section and logs it as virtual function 8170.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case244(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim MyWindow As AWindow = SourceWindow
        Dim MyWrapping As MIREVELWrapping = Nothing
        Dim MyGrilleApp As AGrilleApp = Nothing

        MyWrapping = MyWindow.ParentWrapping
        MyGrilleApp = MyWindow.Grilleapp

        Dim Rule As BOMRule = New BOMRule()
        Rule.Window = MyWindow
        Rule.Wrapping = MyWrapping
        Rule.GrilleApp = MyGrilleApp

        Dim WorkingValue As String = String.Empty

        '  Begin - Data Lookup Section
        '  Begin - Required Tables (std attributes table contents used for table keys, etc.)

        Dim Lookup As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        '  Setup the properties for this rule.
        If True Then
            ' Asks for the display name where the previous method asks for the backend name; both
            ' helpers take the same lookup, section and question arguments.
            WorkingValue = GetWindowQuestionCurrentAnswerDisplayName(Lookup, "Unit Type", "Fire Rated Door")
            ReturnValue = WorkingValue

            AddHistoryLogEntryVirtualFunctionRule(8170, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                                  BomHistoryTargets.Target_Value, "Get Question Current Answer Display Name (Window)", "Unit Type", "Fire Rated Door")
        End If

        Return ReturnValue
    End Function
    ''' <summary>
    ''' Builds a code in two steps: a base of "HD" or "REG", then an optional "+KPR ATTACHED"
    ''' suffix. The base rule always fires, so the result is never empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case203(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim MyWindow As AWindow = SourceWindow
        Dim MyWrapping As MIREVELWrapping = Nothing
        Dim MyGrilleApp As AGrilleApp = Nothing

        MyWrapping = MyWindow.ParentWrapping
        MyGrilleApp = MyWindow.Grilleapp

        Dim Rule As BOMRule = New BOMRule()
        Rule.Window = MyWindow
        Rule.Wrapping = MyWrapping
        Rule.GrilleApp = MyGrilleApp

        Dim WorkingValue As String = String.Empty

        Dim Window As New WindowInfo_WNAIV203(MyWindow)

        '  Setup the properties for this rule.
        If True Then
            ' The base is set unconditionally, so the suffix below always has text to append to.
            WorkingValue = "HD"
            ReturnValue = WorkingValue
            AddHistoryLogEntryStandardValueRule(44054, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                                BomHistoryTargets.Target_Value, "HD")
        End If

        '  Setup the properties for this rule.
        If Window.iSeriesID = 17 Then
            ' Series 17 replaces the base with "REG"; any other series keeps "HD". This rule and
            ' the one above read no rule variable and set no main properties on Rule.
            WorkingValue = "REG"
            ReturnValue = WorkingValue
            AddHistoryLogEntryStandardValueRule(44055, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Changed, _
                                                BomHistoryTargets.Target_Value, "REG")
        End If

        '  Setup the properties for this rule.
        Rule.SetMainProperties(60319, 0, 203, 0, 0, 0)
        ' Only this rule sets main properties before evaluating a rule variable. A "Plywood Sill"
        ' appends instead of assigning: series 17 gives "REG+KPR ATTACHED" and other series give
        ' "HD+KPR ATTACHED".
        If CBool((CSRuleVariableValue(Rule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Selection, _
                                                             Window.QV2_Frame_SillTypeAnswer, RuleSections.None, _
                                                             "Frame", "Sill Type")) = "Plywood Sill")) Then
            WorkingValue = "+KPR ATTACHED"
            ReturnValue += WorkingValue
            ' Logged as A_Concatenated. The value recorded is the whole concatenated string, while
            ' the last argument records only the suffix.
            AddHistoryLogEntryStandardValueRule(60319, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.A_Concatenated, _
                                                BomHistoryTargets.Target_Value, "+KPR ATTACHED")
        End If

        Return ReturnValue
    End Function
#End Region
End Class
