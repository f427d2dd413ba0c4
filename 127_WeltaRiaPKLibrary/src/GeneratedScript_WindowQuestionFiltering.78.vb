' Applies the generic question-filtering rules for a window, based on the answers already held on
' its WindowInfo_WNF. Its single routine checks the unit type, series, product type, slab
' material, texture and a few other answers in a fixed sequence. For each matching rule it hides a
' whole question group, hides a question, or shows or hides one answer within a question. Each
' change is guarded by a null check on the target object and, when QA script history viewing is
' enabled, recorded through SharedLibrary.AddQAScriptHistory with the group, question and answer
' labels and the Show or Hide action. Because rules run top to bottom against shared winProps
' objects, a later rule can hide something an earlier rule just showed.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Not Checked for NONCS"

#Region "Generic OOTB Question Filtering Logic"


    ''' <summary>
    ''' Reads only winProps; the other three parameters are accepted but not consulted here. The
    ''' answer strings are compared with VB's = and &lt;&gt;, which treat Nothing like an empty
    ''' string, so an unset unit type counts as "not equal" to every listed value and triggers every
    ''' "&lt;&gt;" rule. Apart from lines that explicitly show or unlock something, nothing here
    ''' makes visible again what a previous run hid.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S33(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        'REM runtime question visual event code
        If winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso Not winProps.Q33_SidelitePanel_SideliteGlassMoulding Is Nothing Then
            winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(True, "No glass moulding")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                ' History calls share one shape: numeric rule id, group label, optional question
                ' label, optional answer label, action, an omitted argument, and the window. They
                ' are skipped entirely unless CanViewQAScriptHistory is on, so they never affect
                ' filtering.
                SharedLibrary.AddQAScriptHistory(54364, "Sidelite Panel", "Sidelite Glass Moulding", "No glass moulding", SharedLibrary.QAHistoryActions.Show, , winProps.oWindow)
            End If
        End If
        ' Only Complete Unit and Slab Only keep the steel sidelite style and slab-installed
        ' construction questions; every other unit type, including a blank answer, hides both.
        If winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Slab Only" Then
            If Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(54300, "Sidelite Panel", "Steel Sidelite Style", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q415_SidelitePanel_SideliteConstructionSlabInstalled Is Nothing Then
                winProps.Q415_SidelitePanel_SideliteConstructionSlabInstalled.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(54302, "Sidelite Panel", "Sidelite Construction Slab Installed", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        If winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Glass Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Glass Moulding Only" Then
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(54284, "Sidelite Panel", "Sidelite Glass Family", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q33_SidelitePanel_SideliteGlassMoulding Is Nothing Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(54298, "Sidelite Panel", "Sidelite Glass Moulding", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' The Sidelite Panel Needed question stays visible only for Slab Only, Sweep, Glass Only
        ' and Glass Moulding Only; Complete Unit is not in this list, so it hides the question
        ' too.
        If winProps.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Sweep" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Glass Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Glass Moulding Only" Then
            If Not winProps.Q423_SidelitePanel_SidelitePanelNeeded Is Nothing Then
                winProps.Q423_SidelitePanel_SidelitePanelNeeded.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(54176, "Sidelite Panel", "Sidelite Panel Needed", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        If winProps.QV423_SidelitePanel_SidelitePanelNeededAnswer = "Panel Not Needed" Then
            If Not winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then
                winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60325, "Sidelite Panel", "Sidelite Custom Slab Made To Order", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        If winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso winProps.QV30_UnitType_FiberglassDoorTextureAnswer <> "Smooth" AndAlso winProps.QV30_UnitType_FiberglassDoorTextureAnswer <> "Unanswered" Then
            If Not winProps.Q33_SidelitePanel_SideliteGlassMoulding Is Nothing Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(False, "Flat Resin Glass Moulding")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60664, "Sidelite Panel", "Sidelite Glass Moulding", "Flat Resin Glass Moulding", SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        If winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso winProps.QV30_UnitType_FiberglassDoorTextureAnswer <> "Smooth" Then
            If Not winProps.Q33_SidelitePanel_SideliteGlassMoulding Is Nothing Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(False, "PVC Interior / Aluminum Ext")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60665, "Sidelite Panel", "Sidelite Glass Moulding", "PVC Interior / Aluminum Ext", SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        If winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso winProps.QV30_UnitType_FiberglassDoorTextureAnswer <> "Smooth" AndAlso winProps.QV30_UnitType_FiberglassDoorTextureAnswer <> "Unanswered" Then
            If Not winProps.Q33_SidelitePanel_SideliteGlassMoulding Is Nothing Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(False, "PVC Interior / PVC Exterior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60666, "Sidelite Panel", "Sidelite Glass Moulding", "PVC Interior / PVC Exterior", SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' AndAlso binds tighter than OrElse, so this is three alternatives: series other than 1
        ' and 18 keep the Screen group only for Complete Unit, Frame Only and Screen Only; series
        ' 1 and 18 additionally keep it for Panel Only. Example: series 5 with "Panel Only"
        ' matches the first clause and hides the group; series 1 with "Panel Only" matches none.
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Screen Only" OrElse winProps.iSeriesID = 1 AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Screen Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Panel Only" OrElse winProps.iSeriesID = 18 AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Screen Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Panel Only" Then
            If Not winProps.Group244_Screen Is Nothing Then
                winProps.Group244_Screen.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(5608, "Screen", , , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' A second, narrower pass over the Screen group: it fires for Slab Only, Glass Moulding
        ' Only, Glass Only, and Panel Only outside series 1 and 18, all of which the previous rule
        ' already covers. The group stays hidden either way; only the history entry differs.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Glass Moulding Only" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only" _
        OrElse (winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 AndAlso winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only") Then
            If Not winProps.Group244_Screen Is Nothing Then
                winProps.Group244_Screen.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(19890, "Screen", , , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' Screen Only is excluded from both Screen-group rules above, so the group is still shown
        ' here; the Screen Option question is then forced visible and unlocked for editing.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Screen Only" Then
            If Not winProps.Q245_Screen_ScreenOption Is Nothing Then
                winProps.Q245_Screen_ScreenOption.Visible = True
                winProps.Q245_Screen_ScreenOption.Locked = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(54383, "Screen", "Screen Option", , SharedLibrary.QAHistoryActions.Show, , winProps.oWindow)
                End If
            End If
        End If
        If winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Left Post" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Right Post" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Center Post" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Posts" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Panel Only" Then
            If Not winProps.Group19_Hardware Is Nothing Then
                winProps.Group19_Hardware.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(5609, "Hardware", , , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        If winProps.QV5_UnitType_UnitTypeAnswer = "Sill" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Head" Then
            If Not winProps.Group19_Hardware Is Nothing Then
                winProps.Group19_Hardware.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(19892, "Hardware", , , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' Hardware Required is kept only for Frame Only; every other unit type, blank included,
        ' hides it.
        If winProps.QV5_UnitType_UnitTypeAnswer <> "Frame Only" Then
            If Not winProps.Q424_Hardware_HardwareRequired Is Nothing Then
                winProps.Q424_Hardware_HardwareRequired.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(74062, "Hardware", "Hardware Required", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' Peep site and closer/panic-bar prep apply to the slab itself, so only Complete Unit and
        ' Slab Only keep these questions.
        If winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Slab Only" Then
            If Not winProps.Q58_Hardware_PeepSite Is Nothing Then
                winProps.Q58_Hardware_PeepSite.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(19812, "Hardware", "Peep Site", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar Is Nothing Then
                winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(19822, "Hardware", "Slab Prep for Door Closer/Panic Bar", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' Same pair of unit types as the previous rule, applied to the mail slot question with the
        ' operands in the other order; the result is identical.
        If winProps.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" Then
            If Not winProps.Q59_Hardware_MailSlot Is Nothing Then
                winProps.Q59_Hardware_MailSlot.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(19827, "Hardware", "Mail Slot", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        If winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit" Then
            If Not winProps.Q192_Hardware_HingeType Is Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "None")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53352, "Hardware", "Hinge Type", "None", SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' A case-insensitive substring test, not an exact match. "Slab Only" matches "Slab", and
        ' both "Glass Only" and "Glass Moulding Only" match "glass". The IsNullOrEmpty check comes
        ' first because IndexOf is an instance call and would throw on Nothing.
        If (Not String.IsNullOrEmpty(winProps.QV5_UnitType_UnitTypeAnswer) AndAlso winProps.QV5_UnitType_UnitTypeAnswer.IndexOf("Slab", StringComparison.InvariantCultureIgnoreCase) >= 0) _
        OrElse (Not String.IsNullOrEmpty(winProps.QV5_UnitType_UnitTypeAnswer) AndAlso winProps.QV5_UnitType_UnitTypeAnswer.IndexOf("glass", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            If Not winProps.Q71_Hardware_StrikeOption Is Nothing Then
                winProps.Q71_Hardware_StrikeOption.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53401, "Hardware", "Strike Option", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' Only the "Slab" substring is tested here, so glass-only types keep the security-plate
        ' prep question that the strike option rule hides.
        If (Not String.IsNullOrEmpty(winProps.QV5_UnitType_UnitTypeAnswer) AndAlso winProps.QV5_UnitType_UnitTypeAnswer.IndexOf("Slab", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            If Not winProps.Q217_Hardware_PrepWoodFrameforSecurityPlate Is Nothing Then
                winProps.Q217_Hardware_PrepWoodFrameforSecurityPlate.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53402, "Hardware", "Prep Wood Frame for Security Plate", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' Door knocker is hidden for every listed component or partial type; Complete Unit, Slab
        ' Only and the post types are not listed and keep it.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Right Jamb" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Left Jamb" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Jambs" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Head" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Sill" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Frame Only" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Glass Moulding Only" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Screen Only" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only" Then
            If Not winProps.Q60_Hardware_DoorKnocker Is Nothing Then
                winProps.Q60_Hardware_DoorKnocker.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53439, "Hardware", "Door Knocker", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' Depends on the product type and the hinges-on-sidelite answer, not on unit type. An
        ' entry door whose answer is anything other than "Hinges on Sidelite", including blank,
        ' loses both hinge type and finial questions.
        If winProps.iPType = WeltaRia.ProductTypes.EntryDoor AndAlso winProps.QV193_Hardware_HingesonSideliteAnswer <> "Hinges on Sidelite" Then
            If Not winProps.Q192_Hardware_HingeType Is Nothing Then
                winProps.Q192_Hardware_HingeType.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(54265, "Hardware", "Hinge Type", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly Is Nothing Then
                winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(54267, "Hardware", "Finial Type (Ball-Bearing Hinges Only)", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' Precedence groups this as (Panel Only AndAlso internal options Yes) OrElse (Frame Only
        ' AndAlso internal options Yes). Only then is the "None" lock choice made selectable.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Frame Only" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            If Not winProps.Q20_Hardware_LockType Is Nothing Then
                winProps.Q20_Hardware_LockType.Answers.SetVisible(True, "None")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(72164, "Hardware", "Lock Type", "None", SharedLibrary.QAHistoryActions.Show, , winProps.oWindow)
                End If
            End If
        End If
        ' Extends the previous rule with a third condition: once the lock type answer is "None",
        ' lock color and keyed option are hidden. Example: Frame Only, internal options "Yes",
        ' lock "None" fires both hides; with lock "Deadbolt" neither is hidden.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV324_Hardware_LockTypeAnswer = "None" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Frame Only" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV324_Hardware_LockTypeAnswer = "None" Then
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then
                winProps.Q328_Hardware_LockColor.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(72165, "Hardware", "Lock Color", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q341_Hardware_KeyedOption Is Nothing Then
                winProps.Q341_Hardware_KeyedOption.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(72166, "Hardware", "Keyed Option", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' The whole Color / Finish group is hidden for Glass Only on a base product type that does
        ' not contain "Sliding" (an empty or Nothing base type counts as not sliding), unless a
        ' listed moulding answer was chosen. A "" inside the literal is an escaped quote. The door
        ' and sidelite lists differ: "Craftsman Flat" on the door blocks the hide, but on the
        ' sidelite it does not.
        If Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only" AndAlso winProps.QV425_DoorPanel_GlassMouldingAnswer <> "Flat Resin Glass Moulding" AndAlso winProps.QV425_DoorPanel_GlassMouldingAnswer <> "Woodgrain Finish Resin Glass Moulding" AndAlso winProps.QV425_DoorPanel_GlassMouldingAnswer <> "PVC Interior / PVC Exterior" AndAlso winProps.QV425_DoorPanel_GlassMouldingAnswer <> "PVC Interior / Aluminum Ext" AndAlso winProps.QV425_DoorPanel_GlassMouldingAnswer <> "Stainable Woodgrain Glass Moulding" AndAlso winProps.QV425_DoorPanel_GlassMouldingAnswer <> "Craftsman Flat" AndAlso winProps.QV425_DoorPanel_GlassMouldingAnswer <> "Craftsman Flushmount (for 3/4"" Glass)" AndAlso winProps.QV426_SidelitePanel_SideliteGlassMouldingAnswer <> "PVC Interior / PVC Exterior" AndAlso winProps.QV426_SidelitePanel_SideliteGlassMouldingAnswer <> "Flat Resin Glass Moulding" AndAlso winProps.QV426_SidelitePanel_SideliteGlassMouldingAnswer <> "PVC Interior / Aluminum Ext" AndAlso winProps.QV426_SidelitePanel_SideliteGlassMouldingAnswer <> "Stainable Woodgrain Glass Moulding" AndAlso winProps.QV426_SidelitePanel_SideliteGlassMouldingAnswer <> "Craftsman Flushmount (for 3/4"" Glass)" Then
            If Not winProps.Group161_ColorFinish Is Nothing Then
                winProps.Group161_ColorFinish.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(5623, "Color / Finish", , , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' Color stays visible for Slab Only, Complete Unit, Panel Only and Glass Only here. Glass
        ' Only is left to the next rule, which adds a product type condition.
        If winProps.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Panel Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Glass Only" Then
            If Not winProps.Q162_ColorFinish_Color Is Nothing Then
                winProps.Q162_ColorFinish_Color.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(19832, "Color / Finish", "Color", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        If Not (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only" Then
            If Not winProps.Q162_ColorFinish_Color Is Nothing Then
                winProps.Q162_ColorFinish_Color.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(73186, "Color / Finish", "Color", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' Frame Extensions removes three Paint choices one at a time, each with its own null check
        ' and history entry, so any remaining Paint answers stay selectable.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Frame Extensions" Then
            If Not winProps.Q252_ColorFinish_Paint Is Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Exterior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(73084, "Color / Finish", "Paint", "Exterior", SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q252_ColorFinish_Paint Is Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Yes (Exterior and Interior Different)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(73085, "Color / Finish", "Paint", "Yes (Exterior and Interior Different)", SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q252_ColorFinish_Paint Is Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Yes (Exterior and Interior Same)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(73086, "Color / Finish", "Paint", "Yes (Exterior and Interior Same)", SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        If winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Glass Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Glass Moulding Only" Then
            If Not winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing Then
                winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(19845, "Color / Finish", "Interior Glass Moulding Paint Colors", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' For the jamb, head and sill component types, the exterior slab and exterior glass
        ' moulding color questions are both hidden.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Right Jamb" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Left Jamb" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Jambs" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Head" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Sill" Then
            If Not winProps.Q386_ColorFinish_ExteriorSlabStandardColor Is Nothing Then
                winProps.Q386_ColorFinish_ExteriorSlabStandardColor.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(19865, "Color / Finish", "Exterior Slab Standard Color", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then
                winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(19870, "Color / Finish", "Exterior Glass Moulding Paint Colors", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' Same component list as the previous rule plus Screen Only and Frame Only, applied to the
        ' interior slab color question.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Right Jamb" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Left Jamb" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Jambs" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Head" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Sill" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Screen Only" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Frame Only" Then
            If Not winProps.Q389_ColorFinish_InteriorSlabColor Is Nothing Then
                winProps.Q389_ColorFinish_InteriorSlabColor.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(19885, "Color / Finish", "Interior Slab Color", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        ' Only Complete Unit and Brickmould keep the brickmould paint colors. Frame Only is hidden
        ' here, so the narrower rule below adds no extra cases.
        If winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Brickmould" Then
            If Not winProps.Q251_ColorFinish_BrickmouldPaintColors Is Nothing Then
                winProps.Q251_ColorFinish_BrickmouldPaintColors.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(62283, "Color / Finish", "Brickmould Paint Colors", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        If winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Brickmould" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Frame Only" Then
            If Not winProps.Q251_ColorFinish_BrickmouldPaintColors Is Nothing Then
                winProps.Q251_ColorFinish_BrickmouldPaintColors.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(62284, "Color / Finish", "Brickmould Paint Colors", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
        If (Not String.IsNullOrEmpty(winProps.QV5_UnitType_UnitTypeAnswer) AndAlso winProps.QV5_UnitType_UnitTypeAnswer.IndexOf("Slab", StringComparison.InvariantCultureIgnoreCase) >= 0) _
        OrElse (Not String.IsNullOrEmpty(winProps.QV5_UnitType_UnitTypeAnswer) AndAlso winProps.QV5_UnitType_UnitTypeAnswer.IndexOf("glass", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            If Not winProps.Q247_ColorFinish_ExteriorPostColor Is Nothing Then
                winProps.Q247_ColorFinish_ExteriorPostColor.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53355, "Color / Finish", "Exterior Post Color", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q376_ColorFinish_ExteriorFramePaintColors Is Nothing Then
                winProps.Q376_ColorFinish_ExteriorFramePaintColors.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53405, "Color / Finish", "Exterior Frame Paint Colors", , SharedLibrary.QAHistoryActions.Hide, , winProps.oWindow)
                End If
            End If
        End If
    End Sub

#End Region

#End Region


End Class
