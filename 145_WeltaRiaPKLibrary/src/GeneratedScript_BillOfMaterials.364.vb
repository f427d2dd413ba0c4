' Each private function works out one bill-of-materials instruction value, as text, for a window
' and an assembly. It does so by running a fixed series of rules in order, and any later rule that
' matches overwrites the result of an earlier one. Each function first builds a BOMRule bound to
' the window, its parent wrapping and its grille app. Most also build a BOMLookupRoutineAttributes
' for the window and assembly, which feeds the base class's custom functions, custom conditions
' and question lookups. Every rule that assigns a value writes a history log entry with its rule
' number and that value, so the log lists every rule that fired, including ones whose value was
' later replaced. When no rule matches, the function returns String.Empty.
Imports WeltaRia
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.AppDomain
Imports System.Security.Permissions
Imports PK.List.CollectionBase
Imports System.Convert
Imports System.Math
Imports [Interface]

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Generated Rules "


    ''' <summary>
    ''' Case 996 starts from the current assembly's "Grill Pattern Info" answer. It then blanks that
    ''' value to a single space when the "Spacer Bar Included" answer is "No" and iGAI is 6 or 7.
    ''' Unlike the other cases, its winProps holder is built from the window's grille app rather
    ''' than from the window.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case996(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                           ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' Both reads dereference oWindow, so a Nothing SourceWindow raises a
        ' NullReferenceException here, before any rule runs; the same holds in every function
        ' below.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        ' oRule is handed to CSRuleVariableValue later, so it must carry the window, wrapping and
        ' grille app before any rule variable is read.
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempValue As String = String.Empty

        ' Create properties to manage calling this function as a Virtual Function
        Dim winProps As New GrilleAppInfo_WNAIV996(oGrilleApp)

        ' Create a special lookup attributes object for the group of Lookup Routines
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' This block always runs, so the returned value is at least whatever the grill pattern
        ' lookup produced, even when the spacer bar rule does not match.
        If True Then
            sTempValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Grill Pattern Info")
            sValue = sTempValue

            ' The virtual function entry records the function label and both of its arguments, so
            ' the history shows which section and question were read even when rule 75467 later
            ' replaces the value.
            AddHistoryLogEntryVirtualFunctionRule(75466, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Get Other Assembly Instruction Value", _
                                                New String() {"Current Assembly", "Grill Pattern Info"} _
                                                )

        End If


        ' Set Main Rule properties
        oRule.SetMainProperties(75467, 0, 996, 0, 0, 0)

        ' OrElse short-circuits. With the answer "No" and iGAI 6, the first clause succeeds and
        ' the answer is read once. With iGAI 7, the first clause fails, the answer is read a
        ' second time and the second clause succeeds. With any other iGAI, or any answer other
        ' than "No", the grill pattern text is kept.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Question, winProps.QV1_ga_SpacerBarIncludedAnswer, RuleSections.CurrentAssembly, "", "Spacer Bar Included")) = "No" AndAlso winProps.iGAI = 6) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Question, winProps.QV1_ga_SpacerBarIncludedAnswer, RuleSections.CurrentAssembly, "", "Spacer Bar Included")) = "No" AndAlso winProps.iGAI = 7) Then
            ' The result is a single space, not an empty string, so a caller testing for
            ' String.Empty sees this as a value.
            sTempValue = " "
            sValue = sTempValue

            AddHistoryLogEntryStandardValueRule(75467, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                " ")
        End If


        ' The value set by the spacer bar rule, when it fires, wins over the grill pattern value
        ' because it is assigned last.
        Return sValue
    End Function
    ''' <summary>
    ''' Case 941 always returns the fixed text "Not Scheduled" and logs it as standard value rule
    ''' 72632, whatever the window or assembly.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case941(ByVal SourceWindow As WeltaRia.AWindow, _
                                                                ByVal AssemblyID As Integer, _
                                                                           ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempValue As String = String.Empty

        ' The test is constant, so this rule fires on every call and the function never returns an
        ' empty string.
        If True Then
            sTempValue = "Not Scheduled"
            sValue = sTempValue

            AddHistoryLogEntryStandardValueRule(72632, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Not Scheduled")
        End If


        Return sValue
    End Function
    ''' <summary>
    ''' Case 491 produces an overall width less the frame horizontal width offset. It reads the
    ''' width from a custom function, looks up the offset keyed by the frame thickness answer of the
    ''' "Frame" assembly, and subtracts the offset only when both texts parse as numbers. Otherwise
    ''' it falls back to passing text through.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case491(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                           ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempValue As String = String.Empty

        ' These two singles are passed to FormatAsSingle, and the subtraction reads them only
        ' after both calls have reported success.
        Dim fRCAsSingle As Single = 0.0
        Dim fWidthOffsetAsSingle As Single = 0.0
        ' sSubjectPkKey holds the frame thickness answer, which is used as the key into the offset
        ' lookup below.
        Dim sSubjectPkKey As String = ""


        Dim winProps As New WindowInfo_WNAIV491(oWindow)

        ' Create a special lookup attributes object for the group of Lookup Routines
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            ' The custom function returns text, and that text is parsed further down, so a
            ' non-numeric result takes one of the fallback paths instead of the subtraction.
            sTempValue = CustomBOMValue("GetOverallWidth", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            sValue = sTempValue

            ' This entry records the unmodified width under rule 28743 before rule 28744 adjusts
            ' it, so the history holds both the raw value and the adjusted value.
            AddHistoryLogEntryCustomFunctionRule(28743, _
                                                 sValue, _
                                                 AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "GetOverallWidth")

            ' Set Main Rule properties
            oRule.SetMainProperties(28744, 0, 491, 0, 0, 0)

            ' Set Lookup Table Properties
            oRule.SetLookupProperties(247, 281, "Frame Horizontal Width Offset")

            ' The answer is read from RuleSections.OtherAssembly in the "Frame" section.
            ' SetMainProperties and SetLookupProperties have already run, so oRule carries rule
            ' 28744 and the lookup settings 247 and 281 when it is passed in.
            sSubjectPkKey = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_FrameThicknessAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_FrameThicknessAnswer, RuleSections.OtherAssembly, "Frame", "Frame Thickness"))


            ' The attribute "281" passed here matches the second argument given to
            ' SetLookupProperties, keeping the configured lookup and the attribute actually read
            ' in step; the two middle arguments are left empty.
            sTempValue = DataAccess.LookupAttribute(sSubjectPkKey, String.Empty, String.Empty, "281")

            ' There are four outcomes. If both width and offset parse, the result is their
            ' difference. If only the width parses, the offset text replaces the result. If the
            ' width is empty and does not parse, the result is an error message. If the width is
            ' non-empty but does not parse, that text is returned as it is.
            If FormatAsSingle(sValue, fRCAsSingle) Then
                If FormatAsSingle(sTempValue, fWidthOffsetAsSingle) Then
                    ' Example: a width of "36" and an offset of "0.75" give 35.25 as a Single,
                    ' which SingleToString turns back into text.
                    fRCAsSingle -= fWidthOffsetAsSingle
                    sValue = SingleToString(fRCAsSingle)
                Else
                    ' Here the caller receives the lookup's text instead of the width, so an empty
                    ' lookup result makes the whole value empty.
                    sValue = sTempValue
                End If
            ElseIf sValue.Length = 0 Then
                ' m_sError is used as a format string, filled with the rule number "28744" and the
                ' operation name "subtract from".
                sValue = String.Format(m_sError, "28744", "subtract from")
            End If

            ' The entry is written with the Subtract action in all four outcomes, so a value
            ' logged under this rule is not necessarily a difference.
            AddHistoryLogEntryLookupTableRule(28744, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.Subtract, _
                                                BomHistoryTargets.Rule, _
                                                "Frame Horizontal Width Offset")


        End If


        Return sValue
    End Function
    ''' <summary>
    ''' Case 543 returns "Transom" when the IsToplitePresent custom condition holds, and
    ''' String.Empty otherwise.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case543(ByVal SourceWindow As WeltaRia.AWindow, _
                                                           ByVal AssemblyID As Integer, _
                                                           ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempValue As String = String.Empty


        Dim winProps As New WindowInfo_WNAIV543(oWindow)

        ' Create a special lookup attributes object for the group of Lookup Routines
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The CFNotSet flag guards the cached condition result, so CustomCondition runs at most
        ' once for this winProps. Clearing the flag after storing the result marks the cache as
        ' filled. Because winProps is created in this function, the cache lasts only for this
        ' call.
        If winProps.CFNotSet_IsToplitePresent Then
            winProps.CF_IsToplitePresent = CustomCondition("IsToplitePresent", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsToplitePresent = False
        End If

        ' When the condition is false, no rule fires, no history entry is written and the empty
        ' starting value is returned.
        If winProps.CF_IsToplitePresent Then

            sTempValue = "Transom"
            sValue = sTempValue

            AddHistoryLogEntryStandardValueRule(44601, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Transom")


        End If


        Return sValue
    End Function
    ''' <summary>
    ''' Case 652 returns the GetToplitePosition custom function's text unchanged and logs it as rule
    ''' 55219.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case652(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                           ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempValue As String = String.Empty


        ' Create a special lookup attributes object for the group of Lookup Routines
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            ' The custom function receives the lookup attributes for this window and assembly, so
            ' the position it reports depends on both.
            sTempValue = CustomBOMValue("GetToplitePosition", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            sValue = sTempValue

            AddHistoryLogEntryCustomFunctionRule(55219, _
                                                 sValue, _
                                                 AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "GetToplitePosition")

        End If


        Return sValue
    End Function
    ''' <summary>
    ''' Case 651 returns the GetTopliteQuantity custom function's text unchanged and logs it as rule
    ''' 55220.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case651(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                           ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempValue As String = String.Empty


        ' Create a special lookup attributes object for the group of Lookup Routines
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            ' The quantity comes back as text and is not parsed or checked here, so any result,
            ' including an empty one, is returned as it is.
            sTempValue = CustomBOMValue("GetTopliteQuantity", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            sValue = sTempValue

            AddHistoryLogEntryCustomFunctionRule(55220, _
                                                 sValue, _
                                                 AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "GetTopliteQuantity")

        End If


        Return sValue
    End Function
    ''' <summary>
    ''' Case 658 returns an imperial U value as text. It reads the sidelite panel's question when
    ''' the product type is PubPeriod and the door panel's question for every other product type.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case658(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                           ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempValue As String = String.Empty


        Dim winProps As New WindowInfo_WNAIV658(oWindow)

        ' Create a special lookup attributes object for the group of Lookup Routines
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The two tests on iPType are exact complements, so exactly one block runs per call,
        ' producing one value and one history entry.
        If winProps.iPType <> WeltaRia.ProductTypes.PubPeriod Then

            ' This is a float question read through the window. Its section "Door Panel" and
            ' question name "U value imperial" must match the question setup exactly, because they
            ' are passed as plain strings.
            sTempValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Door Panel", "U value imperial")
            sValue = sTempValue

            AddHistoryLogEntryVirtualFunctionRule(55851, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Get Question Float Value (Window)", _
                                                New String() {"Door Panel", "U value imperial"})

        End If

        ' For PubPeriod products the sidelite question "Sidelite U value imperial" is used
        ' instead, and it is logged under its own rule number, 55853.
        If winProps.iPType = WeltaRia.ProductTypes.PubPeriod Then

            sTempValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Sidelite Panel", "Sidelite U value imperial")
            sValue = sTempValue

            AddHistoryLogEntryVirtualFunctionRule(55853, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Get Question Float Value (Window)", _
                                                New String() {"Sidelite Panel", "Sidelite U value imperial"})

        End If


        Return sValue
    End Function
    ''' <summary>
    ''' Case 657 mirrors case 658 but reads the metric U value questions, logging under rules 55855
    ''' and 55857.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case657(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                           ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempValue As String = String.Empty


        Dim winProps As New WindowInfo_WNAIV657(oWindow)

        ' Create a special lookup attributes object for the group of Lookup Routines
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' As in case 658, the PubPeriod test and its negation split every product type into
        ' exactly one branch.
        If winProps.iPType <> WeltaRia.ProductTypes.PubPeriod Then

            sTempValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Door Panel", "U value metric")
            sValue = sTempValue

            AddHistoryLogEntryVirtualFunctionRule(55855, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Get Question Float Value (Window)", _
                                                New String() {"Door Panel", "U value metric"})

        End If

        ' For PubPeriod products the sidelite panel's "Sidelite U value metric" is the value
        ' returned.
        If winProps.iPType = WeltaRia.ProductTypes.PubPeriod Then

            sTempValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Sidelite Panel", "Sidelite U value metric")
            sValue = sTempValue

            AddHistoryLogEntryVirtualFunctionRule(55857, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Get Question Float Value (Window)", _
                                                New String() {"Sidelite Panel", "Sidelite U value metric"})

        End If


        Return sValue
    End Function
    ''' <summary>
    ''' Case 686 maps the assembly number to a fixed panel name, with one standard value rule per
    ''' assembly. It does not read the window or any question at all.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case686(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                           ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempValue As String = String.Empty

        ' The tests are separate Ifs rather than an ElseIf chain, but the numbers 17, 30, 31, 32,
        ' 52 and 122 are distinct, so at most one branch fires. For example, 31 gives "Panel 3"
        ' logged as rule 59017, while an unlisted number such as 18 writes no history and returns
        ' String.Empty.
        If AssemblyID = 17 Then

            sTempValue = "Panel 1"
            sValue = sTempValue

            AddHistoryLogEntryStandardValueRule(59000, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Panel 1")


        End If
        ' Assembly 30 is the second panel; its rule number is 59016.
        If AssemblyID = 30 Then

            sTempValue = "Panel 2"
            sValue = sTempValue

            AddHistoryLogEntryStandardValueRule(59016, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Panel 2")


        End If
        If AssemblyID = 31 Then

            sTempValue = "Panel 3"
            sValue = sTempValue

            AddHistoryLogEntryStandardValueRule(59017, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Panel 3")


        End If
        If AssemblyID = 32 Then

            sTempValue = "Panel 4"
            sValue = sTempValue

            AddHistoryLogEntryStandardValueRule(59018, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Panel 4")


        End If
        ' Assembly 52 gives "Sidelite Panel" rather than a numbered panel.
        If AssemblyID = 52 Then

            sTempValue = "Sidelite Panel"
            sValue = sTempValue

            AddHistoryLogEntryStandardValueRule(59019, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Sidelite Panel")


        End If
        ' Assembly 122 gives "Kick Panel". Its rule number, 61963, does not continue the 59000
        ' series used by the others.
        If AssemblyID = 122 Then

            sTempValue = "Kick Panel"
            sValue = sTempValue

            AddHistoryLogEntryStandardValueRule(61963, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Kick Panel")


        End If


        ' An empty string here means the assembly number matched none of the six listed.
        Return sValue
    End Function
    ''' <summary>
    ''' Case 646 returns the backend name of the "Unit Type" answer, except for Catalog products,
    ''' which always get "Configured Part".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case646(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                           ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempValue As String = String.Empty


        Dim winProps As New WindowInfo_WNAIV646(oWindow)

        ' Create a special lookup attributes object for the group of Lookup Routines
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then

            ' This reads the answer's backend name rather than a display or string value, so it
            ' returns whatever the answer stores as its backend name.
            sTempValue = GetWindowQuestionCurrentAnswerBackendName(oAttributes, "Unit Type", "Unit Type")
            sValue = sTempValue

            AddHistoryLogEntryVirtualFunctionRule(54307, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Get Question Current Answer Backend Name (Window)", _
                                                New String() {"Unit Type", "Unit Type"})

        End If

        ' For Catalog products this replaces the backend name read above. Both history entries are
        ' still written, with 54307 first and 75457 second, so the log shows the overwritten value
        ' too.
        If winProps.iPType = WeltaRia.ProductTypes.Catalog Then

            sTempValue = "Configured Part"
            sValue = sTempValue

            AddHistoryLogEntryStandardValueRule(75457, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Configured Part")

        End If


        Return sValue
    End Function
    ''' <summary>
    ''' Case 460 returns the GetUnit1Width custom function's text unchanged, logged as rule 27125.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case460(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                           ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempValue As String = String.Empty


        ' Create a special lookup attributes object for the group of Lookup Routines
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            ' No parsing or arithmetic is applied, so a numeric width comes back in whatever text
            ' form the custom function produced.
            sTempValue = CustomBOMValue("GetUnit1Width", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            sValue = sTempValue

            AddHistoryLogEntryCustomFunctionRule(27125, _
                                                 sValue, _
                                                 AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "GetUnit1Width")

        End If


        Return sValue
    End Function
    ''' <summary>
    ''' Case 461 returns the GetUnit2Width custom function's text unchanged, logged as rule 42638.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case461(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                           ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempValue As String = String.Empty


        ' Create a special lookup attributes object for the group of Lookup Routines
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            ' The width is returned in exactly the text form the custom function produced.
            sTempValue = CustomBOMValue("GetUnit2Width", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            sValue = sTempValue

            AddHistoryLogEntryCustomFunctionRule(42638, _
                                                 sValue, _
                                                 AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "GetUnit2Width")

        End If


        Return sValue
    End Function
    ''' <summary>
    ''' Case 462 returns the GetUnit3Width custom function's text unchanged, logged as rule 27128.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case462(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                           ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempValue As String = String.Empty


        ' Create a special lookup attributes object for the group of Lookup Routines
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            ' This works the same way as cases 460 and 461, but for the third unit.
            sTempValue = CustomBOMValue("GetUnit3Width", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            sValue = sTempValue

            AddHistoryLogEntryCustomFunctionRule(27128, _
                                                 sValue, _
                                                 AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "GetUnit3Width")

        End If


        Return sValue
    End Function
    ''' <summary>
    ''' Case 1127 returns the "UnitTag" string answer of the "Unit Type" question. For Catalog
    ''' products it hands the value to a helper that replaces it with a single space or with
    ''' "Service".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1127(ByVal SourceWindow As WeltaRia.AWindow, _
                                               ByVal AssemblyID As Integer, _
                                                          ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempValue As String = String.Empty


        Dim winProps As New WindowInfo_WNAIV1127(oWindow)

        ' Create a special lookup attributes object for the group of Lookup Routines
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then

            ' This is a string question read through the window. An empty answer simply produces
            ' an empty result here.
            sTempValue = GetWindowQuestionCurrentStringValue(oAttributes, "Unit Type", "UnitTag")
            sValue = sTempValue

            AddHistoryLogEntryVirtualFunctionRule(88377, _
                                                sValue, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Get Question String Value (Window)", _
                                                New String() {"Unit Type", "UnitTag"})

        End If

        ' Only Catalog products reach the helper; every other product type keeps the UnitTag
        ' value.
        If winProps.iPType = WeltaRia.ProductTypes.Catalog Then

            ' sValue is passed ByVal as rc, so the helper cannot change it in place; its return
            ' value is assigned back to take effect.
            sValue = GetWindowInstructionValue_Case1127_R90473(AssemblyID, InstructionID, sValue, oRule, winProps, oAttributes)

        End If


        Return sValue
    End Function
    ''' <summary>
    ''' The helper for case 1127 receives the running value, the rule object, the window info and
    ''' the lookup attributes from its caller, and returns the value to use. It applies rules 90472
    ''' and 90474 in order, so a later match replaces an earlier one.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1127_R90473(ByVal AssemblyID As Integer, _
                                                          ByVal InstructionID As Integer, _
                                                          ByVal rc As String, _
                                                          ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                          ByVal winProps As WindowInfo_WNAIV1127, _
                                                          ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sTempValue As String = String.Empty

        ' This block always runs, so the incoming rc, the UnitTag value, is always discarded:
        ' every Catalog item leaves with at least a single space.
        If True Then

            sTempValue = " "
            rc = sTempValue

            AddHistoryLogEntryStandardValueRule(90472, _
                                                rc, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                " ")

        End If

        ' Set Main Rule properties
        oRule.SetMainProperties(90474, 0, 1127, 0, 0, 0)

        ' Each half checks IsNullOrEmpty before IndexOf. AndAlso stops there for a null answer, so
        ' IndexOf is never called on Nothing. The match ignores case and may fall anywhere in the
        ' text. For example, a Part Category of "Field service kit" matches, and so does a Part
        ' Number containing "SERVICE". When the category matches, OrElse skips the part number.
        If (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_Parts_PartCategoryStringValue", RuleVariableTypes.Question, winProps.QV2_Parts_PartCategoryStringValue, RuleSections.CurrentAssembly, "Parts", "Part Category"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Parts_PartCategoryStringValue", RuleVariableTypes.Question, winProps.QV2_Parts_PartCategoryStringValue, RuleSections.CurrentAssembly, "Parts", "Part Category")).IndexOf("Service", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse _
(Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV3_Parts_PartNumberStringValue", RuleVariableTypes.Question, winProps.QV3_Parts_PartNumberStringValue, RuleSections.CurrentAssembly, "Parts", "Part Number"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Parts_PartNumberStringValue", RuleVariableTypes.Question, winProps.QV3_Parts_PartNumberStringValue, RuleSections.CurrentAssembly, "Parts", "Part Number")).IndexOf("Service", StringComparison.InvariantCultureIgnoreCase) >= 0) Then


            ' The fixed text "Service" is returned regardless of the case in which the word
            ' appeared in the category or part number.
            sTempValue = "Service"
            rc = sTempValue

            AddHistoryLogEntryStandardValueRule(90474, _
                                                rc, _
                                                AssemblyID, _
                                                InstructionID, _
                                                -1, _
                                                -1, _
                                                BomHistoryActions.GetValue, _
                                                BomHistoryTargets.Rule, _
                                                "Service")
        End If


        ' This returns " " unless one of the two "Service" checks matched.
        Return rc
    End Function

#End Region


End Class
