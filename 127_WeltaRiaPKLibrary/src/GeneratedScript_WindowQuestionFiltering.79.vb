Option Strict Off

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering
#Region " Generated Methods for Rules "


    ''' <summary>
    ''' Rules run in the order written, and each one only changes what its own condition selects, so
    ''' a later rule can act on a question an earlier rule already hid. For example, for a "Glass
    ''' Only" unit, rule 1704323 hides Exterior Glass Moulding Paint Colors. If the slab material is
    ''' "Steel" and the exterior answer is "Exterior painted different colors", rule 1715962 then
    ''' makes its "No Paint" choice visible. None of the hide rules sets Visible back to True, so a
    ''' question hidden here stays hidden for the rest of this method.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S34(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' bResult is reset at the start of every rule, so no rule's outcome carries into the next.
        Dim bResult As Boolean
        ' Every rule that reads bRowFilter sets it first, so a value left by an earlier rule is
        ' never used.
        Dim bRowFilter As Boolean
        'RULE-ID: 1707296. Exterior Frame Stopper Color
        bResult = False
        ' A substring match that ignores case, so any unit type containing "Slab", such as "Slab
        ' Only", counts. A null or empty answer never matches.
        If Not String.IsNullOrEmpty(winProps.QV5_UnitType_UnitTypeAnswer) AndAlso winProps.QV5_UnitType_UnitTypeAnswer.IndexOf("Slab", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            bResult = True
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult = False Then
            ' bResultofOR stands in for one OR term. It is evaluated only while no earlier term
            ' has matched, so the first match ends the chain.
            Dim bResultofOR As Boolean = False
            ' "glass" matches regardless of case, so both "Glass Only" and "Glass Moulding Only"
            ' hide this question.
            If Not String.IsNullOrEmpty(winProps.QV5_UnitType_UnitTypeAnswer) AndAlso winProps.QV5_UnitType_UnitTypeAnswer.IndexOf("glass", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult Then
            ' The question can be Nothing for this window. In that case the rule neither changes
            ' anything nor writes history.
            If winProps.Q377_ColorFinish_ExteriorFrameStopperColor IsNot Nothing Then
                winProps.Q377_ColorFinish_ExteriorFrameStopperColor.Visible = False
                ' A history entry is written only when the question exists and the setting allows
                ' it. The visibility change happens either way.
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53406, "Color / Finish", "Exterior Frame Stopper Color", "", SharedLibrary.QAHistoryActions.MarkedNotVisibleDueToConditionNotMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1703317. Interior Post Color
        bResult = False
        ' Only the "Slab" test applies here, with no "glass" alternative. Glass unit types
        ' therefore keep Interior Post Color, unlike the stopper and frame paint rules.
        If Not String.IsNullOrEmpty(winProps.QV5_UnitType_UnitTypeAnswer) AndAlso winProps.QV5_UnitType_UnitTypeAnswer.IndexOf("Slab", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            bResult = True
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q249_ColorFinish_InteriorPostColor IsNot Nothing Then
                winProps.Q249_ColorFinish_InteriorPostColor.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53356, "Color / Finish", "Interior Post Color", "", SharedLibrary.QAHistoryActions.MarkedNotVisibleDueToConditionNotMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1707388. Interior Frame Paint Colors
        bResult = False
        If Not String.IsNullOrEmpty(winProps.QV5_UnitType_UnitTypeAnswer) AndAlso winProps.QV5_UnitType_UnitTypeAnswer.IndexOf("Slab", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            bResult = True
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If Not String.IsNullOrEmpty(winProps.QV5_UnitType_UnitTypeAnswer) AndAlso winProps.QV5_UnitType_UnitTypeAnswer.IndexOf("glass", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult Then
            If winProps.Q374_ColorFinish_InteriorFramePaintColors IsNot Nothing Then
                winProps.Q374_ColorFinish_InteriorFramePaintColors.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53408, "Color / Finish", "Interior Frame Paint Colors", "", SharedLibrary.QAHistoryActions.MarkedNotVisibleDueToConditionNotMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1704323. Exterior Glass Moulding Paint Colors
        bResult = False
        ' Unlike the substring tests above, these are whole-value comparisons, so "Slab Only" and
        ' "Complete Unit" do not match and leave the question unchanged. This list has no "Glass
        ' Moulding Only", which the interior rule below does include.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Right Jamb" Then
            bResult = True
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Left Jamb" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Jambs" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Head" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Sill" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Frame Only" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Screen Only" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult Then
            If winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors IsNot Nothing Then
                winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53367, "Color / Finish", "Exterior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.MarkedNotVisibleDueToConditionNotMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1704327. Interior Glass Moulding Paint Colors
        bResult = False
        ' This is the same list as the exterior rule above plus "Glass Moulding Only". For that
        ' unit type, the rules in this method hide only the interior glass moulding colour
        ' question, not the exterior one.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Right Jamb" Then
            bResult = True
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Left Jamb" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Jambs" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Head" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Sill" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Frame Only" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Glass Moulding Only" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Screen Only" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult Then
            If winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors IsNot Nothing Then
                winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53378, "Color / Finish", "Interior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.MarkedNotVisibleDueToConditionNotMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1707425. Interior Slab Color
        bResult = False
        If winProps.QV5_UnitType_UnitTypeAnswer = "Right Jamb" Then
            bResult = True
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Left Jamb" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Jambs" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Head" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Sill" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Frame Only" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Screen Only" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult Then
            If winProps.Q389_ColorFinish_InteriorSlabColor IsNot Nothing Then
                winProps.Q389_ColorFinish_InteriorSlabColor.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53400, "Color / Finish", "Interior Slab Color", "", SharedLibrary.QAHistoryActions.MarkedNotVisibleDueToConditionNotMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 670970. Exterior Paint Color
        bResult = False
        ' Not is applied after the comparison, so this reads Not (answer = "Complete Unit"). An
        ' unanswered unit type compares as an empty string, so it also counts as not "Complete
        ' Unit" and the rule goes on.
        If Not winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit" Then
            bRowFilter = True
        Else
            bRowFilter = False
        End If
        ' Together with the next step, the answer choice is hidden only when the unit type is none
        ' of "Complete Unit", "Frame Only" and "Slab Only". For example, "Glass Only" hides it and
        ' "Frame Only" keeps it.
        If bRowFilter AndAlso Not winProps.QV5_UnitType_UnitTypeAnswer = "Frame Only" Then
            bResult = True
        Else
            bResult = False
        End If
        If bResult AndAlso Not winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only" Then
            bResult = True
        Else
            bResult = False
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q246_ColorFinish_ExteriorPaintColor IsNot Nothing Then
                ' Only this one answer choice is hidden. The question's own Visible value is not
                ' changed here.
                winProps.Q246_ColorFinish_ExteriorPaintColor.Answers.SetVisible(False, "Exterior painted different colors")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(54444, "Color / Finish", "Exterior Paint Color", "Exterior painted different colors", SharedLibrary.QAHistoryActions.MarkedNotVisibleDueToConditionNotMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1704704. Exterior Slab Standard Color
        bResult = False
        ' Hides the whole question for every unit type other than "Complete Unit" and "Slab Only",
        ' including an unanswered one.
        If Not winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit" Then
            bRowFilter = True
        Else
            bRowFilter = False
        End If
        If bRowFilter AndAlso Not winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only" Then
            bResult = True
        Else
            bResult = False
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q386_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
                winProps.Q386_ColorFinish_ExteriorSlabStandardColor.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(54453, "Color / Finish", "Exterior Slab Standard Color", "", SharedLibrary.QAHistoryActions.MarkedNotVisibleDueToConditionNotMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1704433. Exterior Glass Moulding Paint Colors
        bResult = False
        ' Combined with the next step, the question is hidden unless the unit type is "Complete
        ' Unit", "Slab Only" or "Glass Moulding Only". An unanswered unit type hides it.
        If Not winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit" Then
            bRowFilter = True
        Else
            bRowFilter = False
        End If
        If bRowFilter AndAlso Not winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only" Then
            bResult = True
        Else
            bResult = False
        End If
        If bResult AndAlso Not winProps.QV5_UnitType_UnitTypeAnswer = "Glass Moulding Only" Then
            bResult = True
        Else
            bResult = False
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors IsNot Nothing Then
                winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(54456, "Color / Finish", "Exterior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.MarkedNotVisibleDueToConditionNotMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 670973. Interior Paint Color
        bResult = False
        ' Same three exclusions as rule 670970, applied to the interior "Interior painted
        ' different colors" choice.
        If Not winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit" Then
            bRowFilter = True
        Else
            bRowFilter = False
        End If
        If bRowFilter AndAlso Not winProps.QV5_UnitType_UnitTypeAnswer = "Frame Only" Then
            bResult = True
        Else
            bResult = False
        End If
        If bResult AndAlso Not winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only" Then
            bResult = True
        Else
            bResult = False
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q248_ColorFinish_InteriorPaintColor IsNot Nothing Then
                winProps.Q248_ColorFinish_InteriorPaintColor.Answers.SetVisible(False, "Interior painted different colors")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(54447, "Color / Finish", "Interior Paint Color", "Interior painted different colors", SharedLibrary.QAHistoryActions.MarkedNotVisibleDueToConditionNotMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1715950. Exterior Frame Stopper Color
        bResult = winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors"
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q377_ColorFinish_ExteriorFrameStopperColor IsNot Nothing Then
                ' Makes one answer choice visible without setting the question's Visible flag. If
                ' rule 1707296 hid Exterior Frame Stopper Color for a slab or glass unit, that
                ' flag stays False.
                winProps.Q377_ColorFinish_ExteriorFrameStopperColor.Answers.SetVisible(True, "No Paint")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(61984, "Color / Finish", "Exterior Frame Stopper Color", "No Paint", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1715960. Exterior Frame Paint Colors
        bResult = False
        ' The test ignores case, so "sliding" here and "Sliding" in the rules below behave the
        ' same. A product type containing it skips the rule, while a null or empty product type
        ' lets it run.
        If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            bRowFilter = False
        Else
            bRowFilter = True
        End If
        If bRowFilter AndAlso winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" Then
            bResult = True
        Else
            bResult = False
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q376_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                winProps.Q376_ColorFinish_ExteriorFramePaintColors.Answers.SetVisible(True, "No Paint")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(61994, "Color / Finish", "Exterior Frame Paint Colors", "No Paint", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1715962. Exterior Glass Moulding Paint Colors
        bResult = winProps.QV22_UnitType_SlabMaterialAnswer = "Steel"
        If bResult Then
            bResult = bResult AndAlso winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors"
        Else
            bResult = False
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors IsNot Nothing Then
                winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors.Answers.SetVisible(True, "No Paint")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(61985, "Color / Finish", "Exterior Glass Moulding Paint Colors", "No Paint", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1715964. Exterior Kick Panel Color
        bResult = winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors"
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q366_ColorFinish_ExteriorKickPanelColor IsNot Nothing Then
                winProps.Q366_ColorFinish_ExteriorKickPanelColor.Answers.SetVisible(True, "No Paint")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(61986, "Color / Finish", "Exterior Kick Panel Color", "No Paint", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1715966. Screen Color
        bResult = False
        If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            bRowFilter = False
        Else
            bRowFilter = True
        End If
        If bRowFilter AndAlso winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" Then
            bResult = True
        Else
            bResult = False
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q395_ColorFinish_ScreenColor IsNot Nothing Then
                winProps.Q395_ColorFinish_ScreenColor.Answers.SetVisible(True, "No Paint")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(61998, "Color / Finish", "Screen Color", "No Paint", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1715968. Exterior Post Color
        bResult = winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors"
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q247_ColorFinish_ExteriorPostColor IsNot Nothing Then
                winProps.Q247_ColorFinish_ExteriorPostColor.Answers.SetVisible(True, "No Paint")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(61987, "Color / Finish", "Exterior Post Color", "No Paint", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1715970. Brickmould Paint Colors
        bResult = False
        If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            bRowFilter = False
        Else
            bRowFilter = True
        End If
        If bRowFilter AndAlso winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" Then
            bResult = True
        Else
            bResult = False
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q251_ColorFinish_BrickmouldPaintColors IsNot Nothing Then
                winProps.Q251_ColorFinish_BrickmouldPaintColors.Answers.SetVisible(True, "No Paint")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(61997, "Color / Finish", "Brickmould Paint Colors", "No Paint", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1715972. Exterior Slab Standard Color
        bResult = winProps.QV22_UnitType_SlabMaterialAnswer = "Steel"
        If bResult Then
            bResult = bResult AndAlso winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors"
        Else
            bResult = False
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q386_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
                winProps.Q386_ColorFinish_ExteriorSlabStandardColor.Answers.SetVisible(True, "No Paint")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(61988, "Color / Finish", "Exterior Slab Standard Color", "No Paint", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1715974. Interior Frame Paint Colors
        bResult = False
        If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            bRowFilter = False
        Else
            bRowFilter = True
        End If
        If bRowFilter AndAlso winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" Then
            bResult = True
        Else
            bResult = False
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q374_ColorFinish_InteriorFramePaintColors IsNot Nothing Then
                winProps.Q374_ColorFinish_InteriorFramePaintColors.Answers.SetVisible(True, "No Paint")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(61989, "Color / Finish", "Interior Frame Paint Colors", "No Paint", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1723213. Interior Post Color
        bResult = winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors"
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q370_ColorFinish_InteriorKickPanelColor IsNot Nothing Then
                winProps.Q370_ColorFinish_InteriorKickPanelColor.Answers.SetVisible(True, "No Paint")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(61992, "Color / Finish", "Interior Kick Panel Color", "No Paint", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
            If winProps.Q249_ColorFinish_InteriorPostColor IsNot Nothing Then
                winProps.Q249_ColorFinish_InteriorPostColor.Answers.SetVisible(True, "No Paint")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(61993, "Color / Finish", "Interior Post Color", "No Paint", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1723215. Interior Glass Moulding Paint Colors
        bResult = winProps.QV22_UnitType_SlabMaterialAnswer = "Steel"
        If bResult Then
            bResult = bResult AndAlso winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors"
        Else
            bResult = False
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors IsNot Nothing Then
                winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors.Answers.SetVisible(True, "No Paint")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(61990, "Color / Finish", "Interior Glass Moulding Paint Colors", "No Paint", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
            If winProps.Q389_ColorFinish_InteriorSlabColor IsNot Nothing Then
                winProps.Q389_ColorFinish_InteriorSlabColor.Answers.SetVisible(True, "No Paint")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(61991, "Color / Finish", "Interior Slab Color", "No Paint", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 659151. Glazing Vinyl Color
        bResult = ((winProps.iSeriesID = 18) AndAlso (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
        If bResult Then
            bResult = bResult AndAlso winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only"
        Else
            bResult = False
        End If
        If bResult Then
            bResult = bResult AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        Else
            bResult = False
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult Then
            If winProps.Q336_ColorFinish_GlazingVinylColor IsNot Nothing Then
                winProps.Q336_ColorFinish_GlazingVinylColor.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(72151, "Color / Finish", "Glazing Vinyl Color", "", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 566852. Frame Options Color
        bResult = False
        ' Same "Slab" or "glass" test as rule 1707296, applied to Frame Options Color.
        If Not String.IsNullOrEmpty(winProps.QV5_UnitType_UnitTypeAnswer) AndAlso winProps.QV5_UnitType_UnitTypeAnswer.IndexOf("Slab", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            bResult = True
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If Not String.IsNullOrEmpty(winProps.QV5_UnitType_UnitTypeAnswer) AndAlso winProps.QV5_UnitType_UnitTypeAnswer.IndexOf("glass", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        If bResult Then
            If winProps.Q256_ColorFinish_FrameOptionsColor IsNot Nothing Then
                winProps.Q256_ColorFinish_FrameOptionsColor.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53404, "Color / Finish", "Frame Options Color", "", SharedLibrary.QAHistoryActions.MarkedNotVisibleDueToConditionNotMet, "", winProps.oWindow)
                End If
            End If
        End If
        'RULE-ID: 1728436. Disabled Scripts For CS COnversion
        bResult = winProps.iSeriesID = 20
        If bResult Then
            Call WindowQuestionFiltering_R66395(SourceWindow, wrapProps, winProps, wsProps)
        End If
        'RULE-ID: 1728537. Disabled Scripts For CS COnversion
        bResult = winProps.iPType = 128
        If bResult Then
            Call WindowQuestionFiltering_R66536(SourceWindow, wrapProps, winProps, wsProps)
        End If
        'RULE-ID: 1839282. Disabled Scripts For CS COnversion
        bResult = winProps.iPType = CType(83, ProductTypes)
        If bResult Then
            Call WindowQuestionFiltering_R74281(SourceWindow, wrapProps, winProps, wsProps)
        End If
        'RULE-ID: 720548. In Set question 195 Complete Unit - Question number 76, 77, 78, 79, 80, 81, 82 are marked as Not Visible
        'This Rule affects question 195
        bResult = winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit"
        If bResult Then
            'RULE-ID: 1846960. For Brick question for DB and Casing 77, and 82
            Call Me.CustomAction("SetUnansweredForNonVisiblePrepGrooveFrameforBrick", New CustomWindowQuestionFilterActionParam(SourceWindow))
            'RULE-ID: 1846966. Not used for Stormdoor Prep
            Call Me.CustomAction("SetUnansweredForNonVisiblePrepFrameforStormDoor", New CustomWindowQuestionFilterActionParam(SourceWindow))
            'RULE-ID: 1705903. Not Conditionally Needed and Complete unit - Other Jamb Extension Width hide for MD
            Call Me.CustomAction("SetUnansweredForNonVisibleOtherJambExtensionWidth", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        'This Rule affects question 195
        bResult = Not winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit"
        ' This is the opposite condition. An unanswered unit type also counts as not "Complete
        ' Unit" and runs the Sill Type action.
        If bResult Then
            'RULE-ID: 1707219. Sill Type
            Call Me.CustomAction("SetUnansweredForNonVisibleSillType", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        'This Rule affects question 195
        bResult = winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit"
        ' Same condition as the block before the Sill Type action. That block and this one cannot
        ' both be skipped or both run alongside the Sill Type action for one window.
        If bResult Then
            'RULE-ID: 1705887. Sill HandicappedSill Depth
            Call Me.CustomAction("SetUnansweredForNonVisibleHandicappedSillDepth", New CustomWindowQuestionFilterActionParam(SourceWindow))
            'RULE-ID: 1846249. Sill with Horn Depth
            Call Me.CustomAction("SetUnansweredForNonVisibleSillwHornDepth", New CustomWindowQuestionFilterActionParam(SourceWindow))
            'RULE-ID: 1846251. Sill Horn Length
            Call Me.CustomAction("SetUnansweredForNonVisibleSillHornLength", New CustomWindowQuestionFilterActionParam(SourceWindow))
            'RULE-ID: 1470278. Commodity Door
            Call Me.CustomAction("SetUnansweredForNonVisibleCommodityDoor", New CustomWindowQuestionFilterActionParam(SourceWindow))
            'RULE-ID: 1707363. Brickmould Installation
            Call Me.CustomAction("SetUnansweredBrickmouldInstallation", New CustomWindowQuestionFilterActionParam(SourceWindow))
            'RULE-ID: 1707222. Sill Extended to Brickmould Fin
            Call Me.CustomAction("SetUnansweredSillExtendedtositbrickmould", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        'This Rule affects question 195
        bResult = winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit"
        ' Hides the door panel group when the unit type is "Complete Unit" or "Frame Only", or
        ' when the panel-needed answer is "None". Each later term is tested only while the result
        ' is still False.
        If bResult = False Then
            bResult = bResult OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Frame Only"
        End If
        'Original Condition
        If bResult = False Then
            bResult = bResult OrElse winProps.QV421_DoorPanel_PanelNeededAnswer = "None"
        End If
        If bResult Then
            'RULE-ID: 51029. Hide Door Panel and Group
            Call Me.CustomAction("GroupSetUnansweredForNVDoorPanel", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        'This Rule affects question 195
        bResult = winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit"
        ' For a "Complete Unit" the action always runs. Otherwise it needs a unit type other than
        ' "Glass Moulding Only" and "Glass Only", plus "Panel Not Needed". For example, "Frame
        ' Only" with "Panel Not Needed" runs it, but "Glass Only" with the same answer does not.
        If bResult = False Then
            bResult = Not (winProps.QV5_UnitType_UnitTypeAnswer = "Glass Moulding Only")
            If bResult Then
                bResult = bResult AndAlso Not (winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only")
            End If
            'Original Condition
            If bResult Then
                bResult = bResult AndAlso winProps.QV423_SidelitePanel_SidelitePanelNeededAnswer = "Panel Not Needed"
            End If
        End If
        If bResult Then
            'RULE-ID: 53772. Hide Sidelite Panel and Group
            Call Me.CustomAction("GroupSetUnansweredForNVSidelitePanel", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        'This Rule affects question 195
        bResult = True
        If bResult Then
            'RULE-ID: 112417. Group Non Visible ColorFinish
            Call Me.CustomAction("GroupSetUnansweredForNVColorFinish", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        'This Rule affects question 195
        bResult = winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit"
        ' Same "Complete Unit" condition again. It runs after the colour and finish group action,
        ' so the hardware, screen and frame actions come last.
        If bResult Then
            'RULE-ID: 1966906. Custom Exterior Jamb Extension Width - Not Conditionally Needed and Complete unit
            Call Me.CustomAction("SetUnansweredCustomExteriorJambExtensionWidth", New CustomWindowQuestionFilterActionParam(SourceWindow))
            'RULE-ID: 55729. Hide Other Jamb Extension Width and Group
            Call Me.CustomAction("SetUnansweredOtherJambExtensionWidth", New CustomWindowQuestionFilterActionParam(SourceWindow))
            'RULE-ID: 22938. Hide Non Visible Hardware-related questions and groups
            Call Me.CustomAction("GroupSetUnansweredForNVHardware", New CustomWindowQuestionFilterActionParam(SourceWindow))
            'RULE-ID: 17466. Screen NV and Group
            Call Me.CustomAction("GroupSetUnansweredForNVScreen", New CustomWindowQuestionFilterActionParam(SourceWindow))
            'RULE-ID: 17472. Frame Unanswered
            Call Me.CustomAction("FrameSetUnanswered", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        'RULE-ID: 980. sPack Visible
        bResult = False
        ' The substring test ignores case and matches any answer containing "brickmould". "Special
        ' BM for Shapes" does not contain that word, so it needs its own whole-value comparison.
        If Not String.IsNullOrEmpty(winProps.QV98_Frame_BrickmouldorNailFinAnswer) AndAlso winProps.QV98_Frame_BrickmouldorNailFinAnswer.IndexOf("brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            bResult = True
        End If
        'If current question was marked as invisible by other questions, its Visible value will come from those question (means will be false)
        If bResult = False Then
            Dim bResultofOR As Boolean = False
            If winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Special BM for Shapes" Then
                bResultofOR = True
            End If
            bResult = bResultofOR
        End If
        ' These steps only show the three brickmould questions. Nothing in this method hides them
        ' when the test fails.
        If bResult Then
            If winProps.Q255_Frame_BrickmouldSize IsNot Nothing Then
                winProps.Q255_Frame_BrickmouldSize.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59272, "Frame", "Brickmould Size", "", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
            If winProps.Q429_Frame_BrickmouldWidthtiptotip IsNot Nothing Then
                winProps.Q429_Frame_BrickmouldWidthtiptotip.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59271, "Frame", "Brickmould Width (tip to tip)", "", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
            If winProps.Q430_Frame_BrickmouldHeighttiptotip IsNot Nothing Then
                winProps.Q430_Frame_BrickmouldHeighttiptotip.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59273, "Frame", "Brickmould Height (tip to tip)", "", SharedLibrary.QAHistoryActions.MarkedVisibleDueToConditionMet, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

#End Region

End Class
