' Applies a fixed set of answer-filtering rules to one window's configuration questions by hiding
' specific answer choices on question objects held in winProps. The single method first delegates
' to WindowQuestionFiltering_S2, then evaluates one cached custom condition, one block of rules
' that always runs, and blocks keyed on the text of winProps.QV10_UnitType_CommodityDoorAnswer,
' one of which hands off to WindowQuestionFiltering_R75360. Every rule follows the same shape:
' skip if the question object is Nothing, hide one answer by its exact display text, and, only
' when QA script history viewing is enabled, record the hide with a numeric id, section, question
' and answer. The shown code only ever passes False to SetVisible, so it narrows the available
' answers and never restores one.
Imports System.Xml.XPath

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Runs the whole rule set for one window; all state it reads or changes lives on winProps,
    ''' while wrapProps and wsProps are only passed on to the two called routines. Steps run top to
    ''' bottom, so a later block sees whatever an earlier block or called routine left on winProps.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R75298(ByVal SourceWindow As WeltaRia.AWindow, _
ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, _
ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, _
ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)


        ' The condition is the constant True, so this call always happens and always happens
        ' before any rule below; anything it sets on winProps, including the cached condition
        ' fields, is already in place when the checks that follow read them.
        If True Then
            WindowQuestionFiltering_S2(SourceWindow, wrapProps, winProps, wsProps)
        End If


        ' CFNotSet_IsSlabCallWidth30 works as a "not yet computed" flag, so the custom condition
        ' is evaluated at most once for a given winProps and later runs reuse
        ' CF_IsSlabCallWidth30.
        If winProps.CFNotSet_IsSlabCallWidth30 Then
            ' The condition is looked up by its name string and given a parameter object wrapping
            ' the source window. If this call throws, the next line is never reached, the flag
            ' stays set, and the condition will be evaluated again on the next run rather than
            ' reusing a stale value.
            winProps.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsSlabCallWidth30 = False
        End If

        ' When the cached condition is True, two Door Glass Family answers are hidden; when it is
        ' False this block does nothing and those answers keep whatever visibility they already
        ' had.
        If winProps.CF_IsSlabCallWidth30 Then

            ' Each rule checks the question for Nothing on its own, because a question may be
            ' absent for this window; a missing question skips both the hide and the history entry
            ' instead of raising a null reference.
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Standard Complete Line")
                ' The history entry is written only when history viewing is allowed, so hiding
                ' happens the same way either way and only the audit trail depends on this
                ' setting.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    ' Arguments are, in order, a numeric rule id, the section name, the question
                    ' name, the answer text that was hidden, the FilteredOut action, an empty
                    ' string, and the window the entry belongs to.
                    SharedLibrary.AddQAScriptHistory(76188, "Door Panel", "Door Glass Family", "Standard Complete Line", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If


            ' Same question as the rule above but a different answer, so both hides apply when the
            ' condition holds; the null check is repeated rather than shared, which keeps every
            ' rule self-contained.
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Bore No Glass")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(76189, "Door Panel", "Door Glass Family", "Bore No Glass", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

        End If

        ' Constant True again: everything in this block is hidden for every window that reaches
        ' here, regardless of unit type or the custom condition.
        If True Then

            If Not winProps.Q42_DoorPanel_EdgeCapand18lockblock Is Nothing Then
                ' The doubled quote inside the string is how VB writes a literal quote character,
                ' so the answer text matched contains a single inch mark.
                winProps.Q42_DoorPanel_EdgeCapand18lockblock.Answers.SetVisible(False, "Edge Cap and 18"" lock block")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75380, "Door Panel", "Edge Cap and 18"" lock block", "Edge Cap and 18"" lock block", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            ' The question name and the answer text are the same string here; the history call
            ' repeats it for both fields.
            If Not winProps.Q181_DoorPanel_CustomGlassCutOutLocation Is Nothing Then
                winProps.Q181_DoorPanel_CustomGlassCutOutLocation.Answers.SetVisible(False, "Custom Glass Cut-Out Location")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75417, "Door Panel", "Custom Glass Cut-Out Location", "Custom Glass Cut-Out Location", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            ' The next five rules remove Glass Moulding answers one at a time. Each is a separate
            ' hide call on the same question, so any of them can be removed or reordered without
            ' affecting the others.
            If Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "PVC Interior / Aluminum Ext")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75410, "Door Panel", "Glass Moulding", "PVC Interior / Aluminum Ext", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "Contemporary Aluminum Ext/PVC Int")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(86969, "Door Panel", "Glass Moulding", "Contemporary Aluminum Ext/PVC Int", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            ' The history ids are not in ascending order across these rules; each id is tied to
            ' its own answer and does not depend on where the rule sits in the method.
            If Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "PVC Interior / PVC Exterior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75411, "Door Panel", "Glass Moulding", "PVC Interior / PVC Exterior", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "Stainable Woodgrain Glass Moulding")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(79591, "Door Panel", "Glass Moulding", "Stainable Woodgrain Glass Moulding", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "Contemporary PVC")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(79592, "Door Panel", "Glass Moulding", "Contemporary PVC", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If


            ' The four Paint rules hide Exterior, both Yes variants and Interior, leaving on this
            ' question only answers not named here.
            If Not winProps.Q252_ColorFinish_Paint Is Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Exterior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75399, "Color / Finish", "Paint", "Exterior", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q252_ColorFinish_Paint Is Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Yes (Exterior and Interior Different)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75401, "Color / Finish", "Paint", "Yes (Exterior and Interior Different)", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q252_ColorFinish_Paint Is Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Yes (Exterior and Interior Same)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75402, "Color / Finish", "Paint", "Yes (Exterior and Interior Same)", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            ' Last rule of the unconditional block; the branches that follow depend on the unit
            ' type answer.
            If Not winProps.Q252_ColorFinish_Paint Is Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Interior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75403, "Color / Finish", "Paint", "Interior", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

        End If

        ' Matches the unit type answer against two exact strings. A Nothing value compares as an
        ' empty string under VB string equality, so it matches neither and the block is skipped
        ' without error. Example: "Commodity Stock Program QC" enters here and hides the Cream
        ' White frame color.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program ON" OrElse _
winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC" Then


            ' Only one answer is removed from Frame Options Color in the commodity case; other
            ' colors are left as they were.
            If Not winProps.Q256_ColorFinish_FrameOptionsColor Is Nothing Then
                winProps.Q256_ColorFinish_FrameOptionsColor.Answers.SetVisible(False, "Cream White (#137)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(76173, "Color / Finish", "Frame Options Color", "Cream White (#137)", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

        End If

        ' Compares the same field to a different string, so a value that satisfied the block above
        ' cannot satisfy this one as it was read there. For "Economy" the work is handed to
        ' WindowQuestionFiltering_R75360 with all four arguments, and neither commodity block
        ' applies.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Economy" Then
            WindowQuestionFiltering_R75360(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' Repeats the commodity test from above and reads the field again after the Economy check
        ' and call, rather than reusing the earlier result. Example: "Commodity Stock Program ON"
        ' hides Cream White above and then the three hardware answers here.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program ON" OrElse _
winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC" Then


            ' Hardware Type is also touched in the unconditional block below, but for a different
            ' answer, so a commodity window loses both Multipoint Lock Installed and Pull Bar.
            If Not winProps.Q163_Hardware_HardwareType Is Nothing Then
                winProps.Q163_Hardware_HardwareType.Answers.SetVisible(False, "Multipoint Lock Installed")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(76175, "Hardware", "Hardware Type", "Multipoint Lock Installed", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            ' Bore Requirements and Bore Height each lose their custom answer for commodity units;
            ' these two rules do not depend on each other and either question may be missing.
            If Not winProps.Q61_Hardware_BoreRequirements Is Nothing Then
                winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Custom")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(76234, "Hardware", "Bore Requirements", "Custom", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q196_Hardware_BoreHeight Is Nothing Then
                winProps.Q196_Hardware_BoreHeight.Answers.SetVisible(False, "Custom Height")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(76235, "Hardware", "Bore Height", "Custom Height", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

        End If

        ' Constant True: the hardware rules below apply to every window, after any
        ' unit-type-specific rules above have already run.
        If True Then

            ' Strike Option loses its security plate answer, and the rules further down also hide
            ' the frame-prep and Level 40 package answers, all unconditionally.
            If Not winProps.Q71_Hardware_StrikeOption Is Nothing Then
                winProps.Q71_Hardware_StrikeOption.Answers.SetVisible(False, "Security plate")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75357, "Hardware", "Strike Option", "Security plate", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            ' Reaches the same Hardware Type question as the commodity block; hiding Pull Bar here
            ' is independent of whether the question already lost another answer there.
            If Not winProps.Q163_Hardware_HardwareType Is Nothing Then
                winProps.Q163_Hardware_HardwareType.Answers.SetVisible(False, "Pull Bar")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(85629, "Hardware", "Hardware Type", "Pull Bar", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q217_Hardware_PrepWoodFrameforSecurityPlate Is Nothing Then
                winProps.Q217_Hardware_PrepWoodFrameforSecurityPlate.Answers.SetVisible(False, "Yes")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75381, "Hardware", "Prep Wood Frame for Security Plate", "Yes", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            ' Prep Slab for Latch Plate loses two answers, Included and Yes, through two separate
            ' rules with their own history ids.
            If Not winProps.Q236_Hardware_PrepSlabforLatchPlate Is Nothing Then
                winProps.Q236_Hardware_PrepSlabforLatchPlate.Answers.SetVisible(False, "Included")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75394, "Hardware", "Prep Slab for Latch Plate", "Included", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q236_Hardware_PrepSlabforLatchPlate Is Nothing Then
                winProps.Q236_Hardware_PrepSlabforLatchPlate.Answers.SetVisible(False, "Yes")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75395, "Hardware", "Prep Slab for Latch Plate", "Yes", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            ' Question name and answer text are identical, as in other single-answer questions
            ' here.
            If Not winProps.Q70_Hardware_Level40SecurityPackage Is Nothing Then
                winProps.Q70_Hardware_Level40SecurityPackage.Answers.SetVisible(False, "Level 40 Security Package")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(76176, "Hardware", "Level 40 Security Package", "Level 40 Security Package", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            ' Three answers of the door closer/panic bar prep question are hidden. The answer
            ' strings must match the stored answer text exactly, including spelling, or SetVisible
            ' is given text that names no answer.
            If Not winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar Is Nothing Then
                winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar.Answers.SetVisible(False, "Prep to Recieve Door Closer and Panic Bar")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75396, "Hardware", "Slab Prep for Door Closer/Panic Bar", "Prep to Recieve Door Closer and Panic Bar", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar Is Nothing Then
                winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar.Answers.SetVisible(False, "Prep to Recieve Door Closer")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75397, "Hardware", "Slab Prep for Door Closer/Panic Bar", "Prep to Recieve Door Closer", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar Is Nothing Then
                winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar.Answers.SetVisible(False, "Prep to Recieve Panic Bar")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75398, "Hardware", "Slab Prep for Door Closer/Panic Bar", "Prep to Recieve Panic Bar", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If


            ' The next eleven rules hide Hinge Type answers one by one, covering the ball-bearing
            ' finishes, the two plated and spring-loaded brass entries and the silver
            ' spring-loaded one.
            If Not winProps.Q192_Hardware_HingeType Is Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Antique Brass ball-bearing (US5)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75382, "Hardware", "Hinge Type", "Antique Brass ball-bearing (US5)", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q192_Hardware_HingeType Is Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Antique Nickel ball-bearing")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75384, "Hardware", "Hinge Type", "Antique Nickel ball-bearing", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q192_Hardware_HingeType Is Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Brass ball-bearing (US3-4)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75385, "Hardware", "Hinge Type", "Brass ball-bearing (US3-4)", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q192_Hardware_HingeType Is Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Ball-Bearing - Enamel Black")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75386, "Hardware", "Hinge Type", "Ball-Bearing - Enamel Black", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q192_Hardware_HingeType Is Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Oil Rubbed Bronze ball-bearing (US10B)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75387, "Hardware", "Hinge Type", "Oil Rubbed Bronze ball-bearing (US10B)", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q192_Hardware_HingeType Is Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Polished Black Chrome ball-bearing (US-17)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75388, "Hardware", "Hinge Type", "Polished Black Chrome ball-bearing (US-17)", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q192_Hardware_HingeType Is Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Satin ball-bearing (US26D)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75389, "Hardware", "Hinge Type", "Satin ball-bearing (US26D)", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q192_Hardware_HingeType Is Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Stainless Steel ball-bearing (US32D)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75390, "Hardware", "Hinge Type", "Stainless Steel ball-bearing (US32D)", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            ' Hinge rules continue with non-ball-bearing entries; each still logs its own history
            ' id.
            If Not winProps.Q192_Hardware_HingeType Is Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Brass plated-regular")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75391, "Hardware", "Hinge Type", "Brass plated-regular", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q192_Hardware_HingeType Is Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Brass Spring Loaded")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75392, "Hardware", "Hinge Type", "Brass Spring Loaded", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q192_Hardware_HingeType Is Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Silver Spring Loaded")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75393, "Hardware", "Hinge Type", "Silver Spring Loaded", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If


            ' Finial Type loses three answers, the same three-hide pattern used for the other
            ' questions.
            If Not winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly Is Nothing Then
                winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly.Answers.SetVisible(False, "Ball Finials")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75376, "Hardware", "Finial Type (Ball-Bearing Hinges Only)", "Ball Finials", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly Is Nothing Then
                winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly.Answers.SetVisible(False, "Long Pagoda Finials")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75377, "Hardware", "Finial Type (Ball-Bearing Hinges Only)", "Long Pagoda Finials", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly Is Nothing Then
                winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly.Answers.SetVisible(False, "Short Pagoda Finials")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75378, "Hardware", "Finial Type (Ball-Bearing Hinges Only)", "Short Pagoda Finials", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If


            ' Five Peep Site answers are hidden, including the prep-only choice and both
            ' fire-rated viewers.
            If Not winProps.Q58_Hardware_PeepSite Is Nothing Then
                winProps.Q58_Hardware_PeepSite.Answers.SetVisible(False, "Prep Only")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75370, "Hardware", "Peep Site", "Prep Only", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q58_Hardware_PeepSite Is Nothing Then
                winProps.Q58_Hardware_PeepSite.Answers.SetVisible(False, "Chrome Door Viewer (160 deg.) - Fire Rated")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75371, "Hardware", "Peep Site", "Chrome Door Viewer (160 deg.) - Fire Rated", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q58_Hardware_PeepSite Is Nothing Then
                winProps.Q58_Hardware_PeepSite.Answers.SetVisible(False, "Peep 2")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75372, "Hardware", "Peep Site", "Peep 2", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q58_Hardware_PeepSite Is Nothing Then
                winProps.Q58_Hardware_PeepSite.Answers.SetVisible(False, "Brass Door Viewer (160 deg.) - Fire Rated")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75373, "Hardware", "Peep Site", "Brass Door Viewer (160 deg.) - Fire Rated", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q58_Hardware_PeepSite Is Nothing Then
                winProps.Q58_Hardware_PeepSite.Answers.SetVisible(False, "Peep 1")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75374, "Hardware", "Peep Site", "Peep 1", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If


            ' Mail Slot loses Custom Prep and two named-slot answers through separate rules.
            If Not winProps.Q59_Hardware_MailSlot Is Nothing Then
                winProps.Q59_Hardware_MailSlot.Answers.SetVisible(False, "Custom Prep")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75367, "Hardware", "Mail Slot", "Custom Prep", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If


            If Not winProps.Q59_Hardware_MailSlot Is Nothing Then
                winProps.Q59_Hardware_MailSlot.Answers.SetVisible(False, "Installed Dr Hahn Mailbox")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75368, "Hardware", "Mail Slot", "Installed Dr Hahn Mailbox", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q59_Hardware_MailSlot Is Nothing Then
                winProps.Q59_Hardware_MailSlot.Answers.SetVisible(False, "Standard Prep for Dr Hahn Slot")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75406, "Hardware", "Mail Slot", "Standard Prep for Dr Hahn Slot", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If


            ' Five Door Knocker answers are hidden, each by its full display text including
            ' finish.
            If Not winProps.Q60_Hardware_DoorKnocker Is Nothing Then
                winProps.Q60_Hardware_DoorKnocker.Answers.SetVisible(False, "Baldwin French - Brass (Lifetime Finish)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75361, "Hardware", "Door Knocker", "Baldwin French - Brass (Lifetime Finish)", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q60_Hardware_DoorKnocker Is Nothing Then
                winProps.Q60_Hardware_DoorKnocker.Answers.SetVisible(False, "Baldwin French - Satin Nickel")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75362, "Hardware", "Door Knocker", "Baldwin French - Satin Nickel", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q60_Hardware_DoorKnocker Is Nothing Then
                winProps.Q60_Hardware_DoorKnocker.Answers.SetVisible(False, "Baldwin Colonial - Brass (Lifetime Finish)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75363, "Hardware", "Door Knocker", "Baldwin Colonial - Brass (Lifetime Finish)", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            If Not winProps.Q60_Hardware_DoorKnocker Is Nothing Then
                winProps.Q60_Hardware_DoorKnocker.Answers.SetVisible(False, "Baldwin Colonial - Satin Nickel")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75364, "Hardware", "Door Knocker", "Baldwin Colonial - Satin Nickel", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

            ' Final rule of the method; after it nothing else is evaluated, and the winProps
            ' questions keep every hide applied during this run.
            If Not winProps.Q60_Hardware_DoorKnocker Is Nothing Then
                winProps.Q60_Hardware_DoorKnocker.Answers.SetVisible(False, "Baldwin Colonial - Aged Pewter")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                    SharedLibrary.AddQAScriptHistory(75365, "Hardware", "Door Knocker", "Baldwin Colonial - Aged Pewter", SharedLibrary.QAHistoryActions.FilteredOut, "", winProps.oWindow)
                End If
            End If

        End If


    End Sub

End Class
