Imports WeltaRia.CoreDataAccess
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "WindowQuestionFiltering_S32 - 'QUESTION VISIBILITY'"

    ''' <summary>
    ''' Applies rule 32 to one window, reading its answers from winProps. The blocks run top to
    ''' bottom and each one sets visibility outright, so when two blocks touch the same question or
    ''' answer, the later block wins. Only 253 and 593 make a question visible and only 295 and 400
    ''' make an answer visible; every other step hides. Answers are compared with the VB = and
    ''' &lt;&gt; operators, under which Nothing equals the empty string. An unanswered Unit Type
    ''' therefore fails every "is one of" list and passes every "is different from" test. For
    ''' example, condition #1 hides Weatherstrip Color when Unit Type is Nothing. Every question and
    ''' group field may be Nothing, and each block checks it first. When it is Nothing, both the
    ''' change and its history entry are skipped, so no history is written for a question this
    ''' window lacks.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S32(ByVal SourceWindow As AWindow, _
        ByVal wrapProps As WrapInfo_WNF, _
        ByVal winProps As WindowInfo_WNF, _
        ByVal wsProps As WindowSetInfo_WNF)

        '---------------------------------------------------------------------------------------------------------
        '-- PROGRAM: WindowQuestionFiltering (Scripts.WindowQuestionFiltering)
        '-- INPUT_SOURCE: SourceWindow
        '-- DESCRIPTION: [Question Filtering Rule number 32]
        '---------------------------------------------------------------------------------------------------------

        ' Process to filter visibility of front end questions based on certain conditions.

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #1: 
        '-- CLASSIFICATION:  Hide the question 'Weatherstrip Color'  when the Frame -> Unit Type is different from:
        '		                              Complete Unit AND  Frame Only AND  Left Post AND  Right Post AND  Center Post AND  Posts 	
        '---------------------------------------------------------------------------------------------------------------------
        If Not (((winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Frame Only")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Left Post")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Right Post")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Center Post")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Posts"))) Then

            If Not winProps.Q253_Frame_WeatherstripColor Is Nothing Then
                ' Weatherstrip Color stays only for the six listed Unit Types. Matching is on the
                ' full answer text, so a value outside the list, such as "Jambs", hides it.
                winProps.Q253_Frame_WeatherstripColor.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54415, "Frame", "Weatherstrip Color", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #1

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #2: 
        '-- CLASSIFICATION:  Hide the question 'Polyflex Strip'  when...
        '						• Unit Operation = Inswing AND   Weatherstrip type = Double Action Compression Weatherstrip
        '                      OR 
        '                    • Product type = Awning (winProps.iBasePType = iAWN)  OR   Casement Crank Out (winProps.iBasePType = iCSMT) OR (winProps.iBasePType = iCPA)  
        '                      OR 
        '                    • Product type = iFWS AND Operation/Venting is unanswered or not operating
        '---------------------------------------------------------------------------------------------------------------------
        If (winProps.iBasePType = ProductTypes.iAWN) _
        OrElse (winProps.iBasePType = ProductTypes.iCSMT) _
        OrElse (winProps.iBasePType = ProductTypes.iCPA) _
        OrElse ((winProps.QV51_UnitType_SwingOrientationAnswer = "Inswing") AndAlso (winProps.QV91_Frame_WeatherstripAnswer = "Double Action Compression Weatherstrip")) _
        OrElse ((winProps.iPType = ProductTypes.iFWS) AndAlso (String.IsNullOrEmpty(winProps.QV53_UnitType_OperationVentingAnswer) OrElse winProps.QV53_UnitType_OperationVentingAnswer.IndexOf("operat", StringComparison.InvariantCultureIgnoreCase) < 0)) Then

            ' IsNullOrEmpty must stay ahead of IndexOf. OrElse short-circuits, so a Nothing
            ' Operation/Venting answer hides the question without calling IndexOf on Nothing,
            ' which would throw a NullReferenceException. Any other answer keeps the question only
            ' if it contains "operat" in any letter case, so "Operating" and "OPERATING" both keep
            ' it. The awning and casement tests read iBasePType while the iFWS test reads iPType;
            ' these are different members, and swapping one for the other changes which windows
            ' match.
            If Not winProps.Q419_Frame_PolyflexStrip Is Nothing Then
                winProps.Q419_Frame_PolyflexStrip.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(60921, "Frame", "Polyflex Strip", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #2

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #3: 	
        '-- CLASSIFICATION:  Hide the answer 'None' of the question 'Polyflex Strip' when...
        '                    Unit Operation = Outswing 	
        '---------------------------------------------------------------------------------------------------------------------
        If (winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing") Then

            If Not winProps.Q419_Frame_PolyflexStrip Is Nothing Then
                ' Condition #3 hides only the "None" answer and is evaluated independently of
                ' condition #2. An Outswing awning therefore gets both the whole question and its
                ' None answer hidden, and logs both 60921 and 60922.
                winProps.Q419_Frame_PolyflexStrip.Answers.SetVisible(False, "None")
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(60922, "Frame", "Polyflex Strip", "None", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #3

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #4: 	
        '-- CLASSIFICATION:  Hide the questions 'Prep/Groove Frame for Brick', 'Prep Frame for Storm Door' and 'PVC Multipurpose moulding' when the Frame -> Unit Type is different from:
        '		                               Complete Unit  AND   Frame Only  AND   Exterior Capping
        '---------------------------------------------------------------------------------------------------------------------
        If Not (((winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Frame Only")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Exterior Capping"))) Then

            ' Each of the three Frame questions in condition #4 has its own Nothing check. A
            ' window that lacks one of them still gets the other two hidden and logged.
            If Not winProps.Q86_Frame_PrepGrooveFrameforBrick Is Nothing Then
                winProps.Q86_Frame_PrepGrooveFrameforBrick.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54421, "Frame", "Prep/Groove Frame for Brick", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            If Not winProps.Q96_Frame_PrepFrameforStormDoor Is Nothing Then
                winProps.Q96_Frame_PrepFrameforStormDoor.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54427, "Frame", "Prep Frame for Storm Door", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
                winProps.Q85_Frame_PVCMultipurposemoulding.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54433, "Frame", "PVC Multipurpose moulding", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #4

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #5: 	
        '-- CLASSIFICATION:  Hide the questions 'Sill Finish' and 'Brickmould Installation' when Unit Type is different from Complete Unit AND Frame Only
        '---------------------------------------------------------------------------------------------------------------------
        If Not (((winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Frame Only"))) Then
            ' Only Complete Unit and Frame Only keep Sill Finish and Brickmould Installation.
            ' Exterior Capping, which condition #4 keeps, loses both here.
            If Not winProps.Q107_Frame_SillFinish Is Nothing Then
                winProps.Q107_Frame_SillFinish.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54441, "Frame", "Sill Finish", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            If Not winProps.Q99_Frame_BrickmouldInstallation Is Nothing Then
                winProps.Q99_Frame_BrickmouldInstallation.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54449, "Frame", "Brickmould Installation", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #5

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #6: 	
        '-- CLASSIFICATION:  Hide the questions 'Sill Type' when Unit Type = Left Jamb OR Right Jamb OR Jambs OR Head
        '---------------------------------------------------------------------------------------------------------------------
        If (winProps.QV5_UnitType_UnitTypeAnswer = "Right Jamb") _
        OrElse (winProps.QV5_UnitType_UnitTypeAnswer = "Left Jamb") _
        OrElse (winProps.QV5_UnitType_UnitTypeAnswer = "Jambs") _
        OrElse (winProps.QV5_UnitType_UnitTypeAnswer = "Head") Then

            ' Unlike conditions #1, #4 and #5, this uses a positive list. An unanswered or
            ' unlisted Unit Type keeps Sill Type visible, while one of the four jamb/head values
            ' hides it.
            If Not winProps.Q14_Frame_SillType Is Nothing Then
                winProps.Q14_Frame_SillType.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(19840, "Frame", "Sill Type", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #6

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #7: 
        '-- CLASSIFICATION:  Hide the answers '5 1/2" (Standard Jamb Width - No Extension)', '5 3/8"' , '7 1/4" (Standard Jamb Width - No Extension)' , '7 1/2"' and '6 5/8"'  from the question 'Jamb Width'  
        '                    when Frame -> Unit Type = Frame Extensions
        '---------------------------------------------------------------------------------------------------------------------
        If (winProps.QV5_UnitType_UnitTypeAnswer = "Frame Extensions") Then

            If Not winProps.Q76_Frame_JambWidth Is Nothing Then
                ' Each answer text must match the answer list exactly. Inside a VB literal a
                ' doubled quote is one quote character, so this text reads 5 1/2" (Standard Jamb
                ' Width - No Extension). The same text goes to the history call. A hidden answer
                ' is logged with HideQuestion, and the fourth argument names the answer. The five
                ' widths are hidden one at a time, each behind its own Nothing check, so dropping
                ' one block leaves that width offered.
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "5 1/2"" (Standard Jamb Width - No Extension)")
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(73058, "Frame", "Jamb Width", "5 1/2"" (Standard Jamb Width - No Extension)", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            If Not winProps.Q76_Frame_JambWidth Is Nothing Then
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "5 3/8""")
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(73062, "Frame", "Jamb Width", "5 3/8""", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            If Not winProps.Q76_Frame_JambWidth Is Nothing Then
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "7 1/4"" (Standard Jamb Width - No Extension)")
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(73059, "Frame", "Jamb Width", "7 1/4"" (Standard Jamb Width - No Extension)", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            If Not winProps.Q76_Frame_JambWidth Is Nothing Then
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "7 1/2""")
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(73060, "Frame", "Jamb Width", "7 1/2""", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            If Not winProps.Q76_Frame_JambWidth Is Nothing Then
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "6 5/8""")
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then SharedLibrary.AddQAScriptHistory(73061, "Frame", "Jamb Width", "6 5/8""", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #7

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #8:
        '-- CLASSIFICATION:  Hide the entire group 'Glass' when Unit Type is different from Complete Unit AND Glass only AND Panel Only
        '---------------------------------------------------------------------------------------------------------------------
        If Not (((winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only"))) Then

            If Not winProps.Group17_Glass Is Nothing Then
                ' HideAllQuestions hides the whole Glass group in one call, and one history entry
                ' with an empty question name records it. An unanswered Unit Type matches none of
                ' the three values, so it hides the group too.
                winProps.Group17_Glass.Questions.HideAllQuestions()
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(5607, "Glass", "", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)

            End If
        End If   'CONDITION #8

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #9: 
        '-- CLASSIFICATION:  Hide the Whole Group of Questions Called 'Door Panel' when Unit Type is Different from Complete Unit AND Glass Only AND Slab Only AND Glass Moulding Only AND Sweep 
        '---------------------------------------------------------------------------------------------------------------------
        If Not (((winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Glass Moulding Only")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Sweep"))) Then

            If Not winProps.Group25_DoorPanel Is Nothing Then
                ' The Door Panel group survives only for the five listed Unit Types. Any other
                ' value, including Nothing, hides every question in it with a single history
                ' entry.
                winProps.Group25_DoorPanel.Questions.HideAllQuestions()
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(5605, "Door Panel", "", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If     'CONDITION #9

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #10: 	
        '-- CLASSIFICATION:  Hides the Question 'Sweep Included' when Door Panel -> Unit Type is different from Slab Only AND Sweep	
        '---------------------------------------------------------------------------------------------------------------------
        If Not (((winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Sweep"))) Then

            If Not winProps.Q420_DoorPanel_SweepIncluded Is Nothing Then
                winProps.Q420_DoorPanel_SweepIncluded.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(56419, "Door Panel", "Sweep Included", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If     'CONDITION #10

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #11: 	
        '-- CLASSIFICATION:  Shows the Question 'Sweep Included' when Door Panel -> Unit Type is Slab Only OR Sweep 
        '---------------------------------------------------------------------------------------------------------------------
        If (winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only") _
        OrElse (winProps.QV5_UnitType_UnitTypeAnswer = "Sweep") Then

            If Not winProps.Q420_DoorPanel_SweepIncluded Is Nothing Then
                ' Conditions #10 and #11 are exact complements, so Sweep Included is always set
                ' one way or the other when the question exists. Only the Section 14 block at 366
                ' can still override the show made here.
                winProps.Q420_DoorPanel_SweepIncluded.Visible = True
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(53353, "Door Panel", "Sweep Included", "", SharedLibrary.QAHistoryActions.ShowQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #11

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #12: 	
        '-- CLASSIFICATION:  Hides the Questions 'Steel Slab Style', 'Custom Glass Cut-Out Location', 'Glass Quantity' and 'Construction Slab Installed' when Doorpanel -> 
        '                    Unit Type = Glass Only OR Glass Moulding Only 	
        '---------------------------------------------------------------------------------------------------------------------
        If (winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only") _
        OrElse (winProps.QV5_UnitType_UnitTypeAnswer = "Glass Moulding Only") Then

            If Not winProps.Q160_DoorPanel_SteelSlabStyle Is Nothing Then
                ' Steel Slab Style is also hidden by Section 13 at 327 and by condition #18 at
                ' 470, each logging its own ID. Unit Type "Glass Only" with Panel Needed "None"
                ' meets all three, so one run writes 53410, 54157 and 54290 for the same question.
                ' Construction Slab Installed overlaps the same way (53422, 54158, 54286), and so
                ' does Edge Cap and 18" lock block (54178, 53445, 54288).
                winProps.Q160_DoorPanel_SteelSlabStyle.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(53410, "Door Panel", "Steel Slab Style", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            If Not winProps.Q181_DoorPanel_CustomGlassCutOutLocation Is Nothing Then
                winProps.Q181_DoorPanel_CustomGlassCutOutLocation.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(53412, "Door Panel", "Custom Glass Cut-Out Location", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            If Not winProps.Q158_DoorPanel_GlassQuantity Is Nothing Then
                ' For Glass Only and Glass Moulding Only, condition #12 trims Glass Quantity to
                ' "1" by hiding "2" and "3" and explicitly showing "1". The show at 295 runs last
                ' within the block, so a hide of "1" placed above it would be undone.
                winProps.Q158_DoorPanel_GlassQuantity.Answers.SetVisible(False, "2")
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(53416, "Door Panel", "Glass Quantity", "2", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
            If Not winProps.Q158_DoorPanel_GlassQuantity Is Nothing Then
                winProps.Q158_DoorPanel_GlassQuantity.Answers.SetVisible(False, "3")
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(53418, "Door Panel", "Glass Quantity", "3", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
            If Not winProps.Q158_DoorPanel_GlassQuantity Is Nothing Then
                winProps.Q158_DoorPanel_GlassQuantity.Answers.SetVisible(True, "1")
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(53420, "Door Panel", "Glass Quantity", "1", SharedLibrary.QAHistoryActions.ShowQuestion, "", winProps.oWindow)
            End If

            If Not winProps.Q414_DoorPanel_ConstructionSlabInstalled Is Nothing Then
                winProps.Q414_DoorPanel_ConstructionSlabInstalled.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(53422, "Door Panel", "Construction Slab Installed", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If

        '--------------------------------------------------
        '-- Section 13: Hide specific questions
        '--PVCVINYL-57-#48-No Panel Selected-Hide Door Glass Family, Steel slab style, Construction Slab Installed, Edge Cap and 18"lock block 
        'Rule is not required: Constraint is in place to hide question but the answers list should have no answer when NONE is selected
        '--------------------------------------------------
        If winProps.QV421_DoorPanel_PanelNeededAnswer = "None" Then
            'QID QID:54156 CID: N/A
            'Hide Door Glass Family quetion from the Door Panel group 
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                ' The first argument of each history call is the QID named in the comment above,
                ' 54156 here. Every block uses its own ID, so repeated hides of one question stay
                ' distinguishable in the history.
                winProps.Q56_DoorPanel_DoorGlassFamily.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54156, "Door Panel", "Door Glass Family", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            'QID QID:54157 	CID: N/A
            'Hide Steel slab style quetion from the Door Panel group 
            If Not winProps.Q160_DoorPanel_SteelSlabStyle Is Nothing Then
                winProps.Q160_DoorPanel_SteelSlabStyle.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54157, "Door Panel", "Steel Slab Style", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            'QID QID:54158 	CID: N/A
            'Hide Construction Slab Installed quetion from the Door Panel group 
            If Not winProps.Q414_DoorPanel_ConstructionSlabInstalled Is Nothing Then
                winProps.Q414_DoorPanel_ConstructionSlabInstalled.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54158, "Door Panel", "Construction Slab Installed", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            'QID QID:54178 	CID: N/A
            'Hide Edge Cap and 18"lock block quetion from the Door Panel group
            If Not winProps.Q42_DoorPanel_EdgeCapand18lockblock Is Nothing Then
                winProps.Q42_DoorPanel_EdgeCapand18lockblock.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54178, "Door Panel", "Edge Cap and 18"" lock block", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If


        '-------------------------------------------------------------------------------------------
        '-- Section 14: SWEEP INCLUDED CONDITION ADDED BASED ON UNIT TYPE - PVCVINYL 57-46
        '-- Condition: 
        '       1. Door Panel Needed = "NONE"
        '	    2. OR Product type = iFWS 
        '-- Questions involved - 
        '   1. Included in question visibility script. Visibility defined by access to unit type. 
        '   2. Separate block since condition involve 2 constraints.
        '-- Rule Applies to QIDs
        '   1. Q420 - 54159 
        '-------------------------------------------------------------------------------------------
        If ((winProps.QV421_DoorPanel_PanelNeededAnswer = "None") OrElse (winProps.iPType = ProductTypes.iFWS)) Then
            If Not winProps.Q420_DoorPanel_SweepIncluded Is Nothing Then
                ' This hide has to stay below condition #11 at 253. Condition #11 shows Sweep
                ' Included for Slab Only or Sweep, and only this later block takes it back down
                ' when Panel Needed is "None" or the product type is iFWS. Example: Unit Type
                ' "Slab Only" with Panel Needed "None" is shown at 253 and then hidden here, so
                ' moving this block above condition #11 would leave the question visible.
                winProps.Q420_DoorPanel_SweepIncluded.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54159, "Door Panel", "Sweep Included", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If


        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #14:
        '-- CLASSIFICATION:  Hide the question 'Edge Cap and 18" lock block'  when Door Panel -> Unit Type is: 
        '                    Glass Only OR Glass Moulding Only
        '---------------------------------------------------------------------------------------------------------------------
        If ((winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only") OrElse _
            (winProps.QV5_UnitType_UnitTypeAnswer = "Glass Moulding Only")) Then
            'Hide Edge Cap and 18 lock block

            If Not winProps.Q42_DoorPanel_EdgeCapand18lockblock Is Nothing Then
                winProps.Q42_DoorPanel_EdgeCapand18lockblock.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(53445, "Door Panel", "Edge Cap and 18"" lock block", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #14

        '-----------------------------------------------------------
        '-- CONDITION #15: Show the answer 'No Glass Moulding' of the question Glass Moulding
        '-- CLASSIFICATION: Conditionally Show
        'Door Panel -> Unit Type <> Complete Unit 
        '   When Unit Type not equal Complete Unit show the No Glass Moulding answer 
        '-----------------------------------------------------------
        If (winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit") Then
            'QID: 53446  
            If Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing Then
                ' This test uses <> rather than a list, so every Unit Type other than exactly
                ' "Complete Unit", including Nothing, shows the No Glass Moulding answer. It acts
                ' on the answer only. Condition #17 at 441 still hides the whole Glass Moulding
                ' question for some of the same types, for example "Sweep".
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(True, "No Glass Moulding")
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(53446, "Door Panel", "Glass Moulding", "No Glass Moulding", SharedLibrary.QAHistoryActions.ShowQuestion, "", winProps.oWindow)
            End If
        End If

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #16: 	
        '-- CLASSIFICATION:  Hide the Questions 'Panel Needed' when Door Panel -> Unit Type is different from Slab Only AND Sweep AND Glass Only AND Glass Moulding Only	
        '---------------------------------------------------------------------------------------------------------------------
        If Not (winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only" _
            OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Sweep" _
            OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only" _
            OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Glass Moulding Only") Then

            ' Complete Unit is not in this list, so a complete unit hides Panel Needed. Only the
            ' four panel-level Unit Types keep it.
            If Not winProps.Q416_DoorPanel_PanelNeeded Is Nothing Then
                winProps.Q416_DoorPanel_PanelNeeded.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54175, "Door Panel", "Panel Needed", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #16

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #17: 	
        '-- CLASSIFICATION:  Hide the questions 'Door Glass Family' and 'Glass Moulding'  when Door Panel -> Unit Type is different from Complete Unit AND Slab Only AND Glass Only AND Glass Moulding Only	
        '---------------------------------------------------------------------------------------------------------------------
        If Not (((winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Glass Moulding Only"))) Then

            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54280, "Door Panel", "Door Glass Family", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            If Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54294, "Door Panel", "Glass Moulding", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #17

        '---------------------------------------------------------------------------------------------------------------------
        '-- CONDITION #18: 	
        '-- CLASSIFICATION:  Hide the questions 'Construction Slab Installed', 'Edge Cap and 18" lock block' and 'Steel Slab Style' when Door Panel -> 
        '				    Unit Type is different from Complete Unit AND Slab Only
        '---------------------------------------------------------------------------------------------------------------------
        If Not ((winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit") _
            OrElse (winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only")) Then
            If Not winProps.Q414_DoorPanel_ConstructionSlabInstalled Is Nothing Then
                winProps.Q414_DoorPanel_ConstructionSlabInstalled.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54286, "Door Panel", "Construction Slab Installed", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            If Not winProps.Q42_DoorPanel_EdgeCapand18lockblock Is Nothing Then
                winProps.Q42_DoorPanel_EdgeCapand18lockblock.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54288, "Door Panel", "Edge Cap and 18"" lock block", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            If Not winProps.Q160_DoorPanel_SteelSlabStyle Is Nothing Then
                winProps.Q160_DoorPanel_SteelSlabStyle.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54290, "Door Panel", "Steel Slab Style", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #18

        '-----------------------------------------------------------
        '-- CONDITION #19: Hide the question 'CustomSlabMadeToOrder' when Door Panel -> Panel Needed = None
        '-- CLASSIFICATION: Conditionally Hide
        '-----------------------------------------------------------
        If winProps.QV421_DoorPanel_PanelNeededAnswer = "None" Then

            'QID 60324 CID: N/A 
            ' Hide CustomSlabMadeToOrder Question
            If Not winProps.Q187_DoorPanel_CustomSlabMadeToOrder Is Nothing Then
                ' This reads the same Panel Needed answer as Section 13 at 318. A "None" answer
                ' therefore hides Custom Slab Made To Order along with the four questions hidden
                ' there.
                winProps.Q187_DoorPanel_CustomSlabMadeToOrder.Visible = False
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(60324, "Door Panel", "Custom Slab Made To Order", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If


        ' Condition # 20
        '===========================================================================================
        '    Hide the answer PVC Interior / Aluminum Ext from the question Glass Moulding of the Door Panel Group When
        '		Door Panel – Slab Material = Fiberglass 
        '		AND
        '   	Fiberglass door texture does not = smooth
        '===========================================================================================

        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso (winProps.QV30_UnitType_FiberglassDoorTextureAnswer <> "Smooth")) Then
            If Not (winProps.Q32_DoorPanel_GlassMoulding Is Nothing) Then
                ' Condition #20 tests only <> "Smooth", so a texture of "Unanswered", empty or
                ' Nothing still hides this answer. Condition #21 below adds the "Unanswered"
                ' exclusion. Example: Fiberglass with texture "Unanswered" hides PVC Interior /
                ' Aluminum Ext but keeps PVC Interior / PVC Exterior and Flat Resin Glass
                ' Moulding.
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "PVC Interior / Aluminum Ext")
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(60661, "Door Panel", "Glass Moulding", "PVC Interior / Aluminum Ext", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If

        '----------------------------------------------------------------------------------
        ' Condition # 21
        '===========================================================================================
        '   Hide the answers PVC Interior / PVC Exterior and Flat Resin Glass Moulding from the question Glass Moulding of the Door Panel Group when
        '		Door Panel Slab Material = FIBERGLASS	AND 
        '		Door Panel Fiberglass Door Texture is neither Smooth nor Unanswered
        '===========================================================================================
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso (winProps.QV30_UnitType_FiberglassDoorTextureAnswer <> "Smooth") AndAlso (winProps.QV30_UnitType_FiberglassDoorTextureAnswer <> "Unanswered")) Then

            'QID 60662
            If Not (winProps.Q32_DoorPanel_GlassMoulding Is Nothing) Then
                ' This fires only for a texture that is neither "Smooth" nor "Unanswered". A
                ' Nothing or empty texture still passes both <> tests and hides both answers.
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "PVC Interior / PVC Exterior")
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(60662, "Door Panel", "Glass Moulding", "PVC Interior / PVC Exterior", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            'QID 60663
            If Not (winProps.Q32_DoorPanel_GlassMoulding Is Nothing) Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "Flat Resin Glass Moulding")

                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(60663, "Door Panel", "Glass Moulding", "Flat Resin Glass Moulding", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If

        '---------------------------------------------------------------------------------------
        ' Condition # 22
        '===========================================================================================
        '   Hide the answer Woodgrain Finish Resin Glass Moulding from the question Glass Moulding of the Door Panel Group when
        '		Door Panel Slab Material = FIBERGLASS	AND 
        '		Door Panel   –Color/Finish - Staining mode = Factory Staining - OR - Staining Kit
        '===========================================================================================
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso (((winProps.QV190_ColorFinish_StainingmodeAnswer = "Factory Staining") OrElse (winProps.QV190_ColorFinish_StainingmodeAnswer = "Staining Kit")))) Then

            'QID 60667
            If Not (winProps.Q32_DoorPanel_GlassMoulding Is Nothing) Then
                ' Staining mode must equal one of the two texts exactly. Any other value,
                ' including Nothing, leaves Woodgrain Finish Resin Glass Moulding offered even for
                ' Fiberglass.
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "Woodgrain Finish Resin Glass Moulding")
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(60667, "Door Panel", "Glass Moulding", "Woodgrain Finish Resin Glass Moulding", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If
        '-----------------------------------------------------------------------------------------


        '--------------------------------------------------------------------------------------------------------------------- 
        '-- CONDITION #23:
        '-- CLASSIFICATION: " " "
        '                   If Sidelite Panel -> Unit Type is not Complete Unit OR Glass Only OR Slab Only OR Glass Moulding Only OR Sweep THEN Hide the group Called Sidelite Panel
        '--------------------------------------------------------------------------------------------------------------------- 
        If Not ((winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit") OrElse _
            (winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only") OrElse _
            (winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only") OrElse _
            (winProps.QV5_UnitType_UnitTypeAnswer = "Glass Moulding Only") OrElse _
            (winProps.QV5_UnitType_UnitTypeAnswer = "Sweep")) Then

            If Not winProps.Group23_SidelitePanel Is Nothing Then
                ' This is the same five-type list as condition #9. Any other Unit Type, including
                ' Nothing, hides the whole Sidelite Panel group under one history entry.
                winProps.Group23_SidelitePanel.Questions.HideAllQuestions()
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(53969, "Sidelite Panel", "", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #23

        '-----------------------------------------------------------------
        '-- CONDITION #24: Hide the question 'Sweep Included'
        '-- CLASSIFICATION: Conditionally hide
        '-- Sidelite Panel -> Unit Type <> Slab Only AND Sweep, otherwise show it 	
        '-----------------------------------------------------------------
        If Not ((winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only") OrElse (winProps.QV5_UnitType_UnitTypeAnswer = "Sweep")) Then
            'QID 56420
            If Not winProps.Q422_SidelitePanel_SideliteSweepIncluded Is Nothing Then
                winProps.Q422_SidelitePanel_SideliteSweepIncluded.Visible = False
                'SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(56420, "Sidelite Panel", "Sidelite Sweep Included", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If
        If (winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only") OrElse (winProps.QV5_UnitType_UnitTypeAnswer = "Sweep") Then
            'QID 53354 
            If Not winProps.Q422_SidelitePanel_SideliteSweepIncluded Is Nothing Then
                ' The two halves of condition #24 are exact complements, so Sidelite Sweep
                ' Included is always set when it exists. The shown state holds only until
                ' condition #28 checks Sidelite Panel Needed at 639.
                winProps.Q422_SidelitePanel_SideliteSweepIncluded.Visible = True
                'SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(53354, "Sidelite Panel", "Sidelite Sweep Included", "", SharedLibrary.QAHistoryActions.ShowQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #24

        '-------------------------------------------------------------------
        '-- CONDITION #25: Hide the question 'Sidelite Construction Slab Installed' when Sidelite Panel -> Panel Needed = Panel Not Needed  	
        '-- CLASSIFICATION: Conditionally hide the question.. 
        '-------------------------------------------------------------------
        If (winProps.QV423_SidelitePanel_SidelitePanelNeededAnswer = "Panel Not Needed") Then

            If Not winProps.Q415_SidelitePanel_SideliteConstructionSlabInstalled Is Nothing Then
                ' The sidelite test compares with "Panel Not Needed", but the door panel tests at
                ' 318, 366 and 486 compare with "None". Each group's test must use its own
                ' question's answer text.
                winProps.Q415_SidelitePanel_SideliteConstructionSlabInstalled.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54160, "Sidelite Panel", "Sidelite Construction Slab Installed", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #25

        '------------------------------------------------------
        '-- CONDITION #27 --*
        '-- CLASSIFICATION: " " "
        '                --The question 'Sidelite Glass Family' will be hidden when 'Sidelite Panel-Panel Needed' = 'Panel Not Needed' and the 'Sidelite Panel-Unit Type' is neither 'Glass Only' nor 'Glass Moulding Only'.
        '------------------------------------------------------
        If Not (((winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only")) _
            OrElse ((winProps.QV5_UnitType_UnitTypeAnswer = "Glass Moulding Only"))) _
        AndAlso ((winProps.QV423_SidelitePanel_SidelitePanelNeededAnswer = "Panel Not Needed")) Then
            ' Not binds tighter than AndAlso, so this reads as (Unit Type is neither Glass Only
            ' nor Glass Moulding Only) AndAlso (Sidelite Panel Needed is "Panel Not Needed").
            ' Example: Unit Type "Glass Only" with "Panel Not Needed" keeps Sidelite Glass Family
            ' visible, while "Complete Unit" with "Panel Not Needed" hides it.
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54161, "Sidelite Panel", "Sidelite Glass Family", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If
        End If   'CONDITION #27

        '------------------------------------------------------
        '-- CONDITION #28 --  *
        '-- CLASSIFICATION: " " "
        '                --The questions 'Sidelite Sweep Included' and 'Steel Sidelite Style' will be hidden when 'Sidelite Panel-Panel Needed' = 'Panel Not Needed'.
        '------------------------------------------------------
        If (winProps.QV423_SidelitePanel_SidelitePanelNeededAnswer = "Panel Not Needed") Then

            'QID	54162
            If Not winProps.Q422_SidelitePanel_SideliteSweepIncluded Is Nothing Then
                ' The same ordering rule applies to the sidelite. Condition #24 at 593 shows
                ' Sidelite Sweep Included for Slab Only or Sweep, and this hide for "Panel Not
                ' Needed" wins only because it runs later. Keep condition #28 below condition #24.
                winProps.Q422_SidelitePanel_SideliteSweepIncluded.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54162, "Sidelite Panel", "Sidelite Sweep Included", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

            'QID	54274 = Steel Sidelite Style
            If Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Visible = False
                'QA SCRIPT HISTORY
                If Me.SeldaVexAppConfig.CanViewQAScriptHistory() Then _
                SharedLibrary.AddQAScriptHistory(54274, "Sidelite Panel", "Steel Sidelite Style", "", SharedLibrary.QAHistoryActions.HideQuestion, "", winProps.oWindow)
            End If

        End If
        '---------- End - Questions should be hidden when panel not needed - PVCVINYL-72

    End Sub
#End Region

End Class 'GeneratedScript_WindowQuestionFiltering
