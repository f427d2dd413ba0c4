' Resolves the door-panel and sidelite-panel questions of a window into fields of the nested
' WindowInfo_PB1 class, then copies the current answer of each resolved question into a matching
' QV field for the pricing code to read. Each of the two methods runs the same three steps in a
' fixed order. It looks questions up by name in the window's own group, then fills any that are
' still missing from the parent window, and only then reads answers. The window's own questions
' take precedence because the parent lookup is skipped for any field already set. The two methods
' write separate sets of fields and neither calls the other.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    Partial Friend Class WindowInfo_PB1

        ''' <summary>
        ''' Fills the Door Panel question fields and their answer snapshots from the window's
        ''' current question groups and, where needed, its parent window. Calling it again after
        ''' answers change refreshes the QV field of every question it can resolve. When a question
        ''' cannot be resolved, its QV field is not assigned, so it keeps whatever value it held
        ''' before the call.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            ' Without a window there is nothing to look up. Returning here leaves every Door Panel
            ' Q and QV field exactly as it was, including values set by an earlier call.
            If oWindow Is Nothing Then Exit Sub

            ' The group name is an exact lookup key. The result is kept in a field, and the check
            ' below handles a Nothing result by skipping the direct lookups, so the parent-window
            ' fallback has to supply the questions.
            Group2_DoorPanel = oWindow.QuestionGroups("Door Panel")


            ' When the group is Nothing, the Q fields are not reassigned here. A field set by an
            ' earlier call therefore keeps its object, and the parent lookup below skips it
            ' because it is not Nothing.
            If Not Group2_DoorPanel Is Nothing Then
                ' Each assignment overwrites the field with whatever the group returns for that
                ' name. A Nothing result here is what hands the question over to the parent-window
                ' fallback below.
                Q3_DoorPanel_CustomSlabMadeToOrder = Group2_DoorPanel.Questions("Custom Slab Made To Order")
                Q35_DoorPanel_SteelSlabStyle = Group2_DoorPanel.Questions("Steel Slab Style")
                Q36_DoorPanel_ExecutivePanel = Group2_DoorPanel.Questions("Executive Panel")
                Q37_DoorPanel_GlassMoulding = Group2_DoorPanel.Questions("Glass Moulding")
                Q43_DoorPanel_DynastieMouldingInstallation = Group2_DoorPanel.Questions("Dynastie Moulding Installation")
                Q49_DoorPanel_DoorGlassFamily = Group2_DoorPanel.Questions("Door Glass Family")
                Q51_DoorPanel_StandardGlazingMethod = Group2_DoorPanel.Questions("Standard Glazing Method")
                Q52_DoorPanel_StandardGlazingType = Group2_DoorPanel.Questions("Standard Glazing Type")
                Q53_DoorPanel_GlassSize = Group2_DoorPanel.Questions("Glass Size")
                Q54_DoorPanel_EnergeticGlass = Group2_DoorPanel.Questions("Energetic Glass")
                Q59_DoorPanel_GlassQuantity = Group2_DoorPanel.Questions("Glass Quantity")
                Q69_DoorPanel_CustomGlassCutOutLocation = Group2_DoorPanel.Questions("Custom Glass Cut-Out Location")
                ' The doubled quote is the Visual Basic escape for a single double-quote
                ' character, so the key contains 18" followed by a space. It is written the same
                ' way in the fallback lookup below so that both lookups search for the same
                ' question.
                Q77_DoorPanel_EdgeCapand18lockblock = Group2_DoorPanel.Questions("Edge Cap and 18"" lock block")
                Q79_DoorPanel_DecorativeShelf = Group2_DoorPanel.Questions("Decorative Shelf")
                Q80_DoorPanel_FiberglassSlabStyle = Group2_DoorPanel.Questions("Fiberglass Slab Style")
                Q81_DoorPanel_FiberglassSlabTexture = Group2_DoorPanel.Questions("Fiberglass Slab Texture")
                Q82_DoorPanel_FiberglassSlabManufacturer = Group2_DoorPanel.Questions("Fiberglass Slab Manufacturer")
                Q140_DoorPanel_PrestigeMouldingStyle = Group2_DoorPanel.Questions("Prestige Moulding Style")
                Q142_DoorPanel_PrestigeMouldingInstallation = Group2_DoorPanel.Questions("Prestige Moulding Installation")
                Q155_DoorPanel_CamingOptions = Group2_DoorPanel.Questions("Caming Options")
                ' The key is matched exactly as written, with no space. The fallback lookup at the
                ' end of the parent block uses the identical spelling.
                Q161_DoorPanel_ReinforcementBar = Group2_DoorPanel.Questions("ReinforcementBar")
            End If


            ' This fallback step has to come after the direct lookups so that only questions the
            ' window's own group did not supply are taken from the parent window. If there is no
            ' parent window, unresolved fields stay as they are and their answers are skipped
            ' below.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Scratch group argument for FindQuestion. Every call in this block passes it, and
                ' nothing in this method reads it afterwards.
                Dim qgrp As QuestionGroup = Nothing
                ' The Is Nothing guard stops a question that came from the window's own group from
                ' being replaced by the parent's. The field itself is passed as the last argument,
                ' and the answer step below reads whatever the field holds after the call.
                If Q3_DoorPanel_CustomSlabMadeToOrder Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", qgrp, Q3_DoorPanel_CustomSlabMadeToOrder)
                If Q35_DoorPanel_SteelSlabStyle Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", qgrp, Q35_DoorPanel_SteelSlabStyle)
                If Q36_DoorPanel_ExecutivePanel Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", qgrp, Q36_DoorPanel_ExecutivePanel)
                If Q37_DoorPanel_GlassMoulding Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", qgrp, Q37_DoorPanel_GlassMoulding)
                If Q43_DoorPanel_DynastieMouldingInstallation Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Dynastie Moulding Installation", qgrp, Q43_DoorPanel_DynastieMouldingInstallation)
                ' For example, if the window's Door Panel group returns Nothing for "Door Glass
                ' Family", this call is the only place Q49 can be filled. If Q49 is then set, QV49
                ' below receives the parent's current answer. If it is not set, QV49 keeps its old
                ' value.
                If Q49_DoorPanel_DoorGlassFamily Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", qgrp, Q49_DoorPanel_DoorGlassFamily)
                If Q51_DoorPanel_StandardGlazingMethod Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", qgrp, Q51_DoorPanel_StandardGlazingMethod)
                If Q52_DoorPanel_StandardGlazingType Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", qgrp, Q52_DoorPanel_StandardGlazingType)
                If Q53_DoorPanel_GlassSize Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", qgrp, Q53_DoorPanel_GlassSize)
                If Q54_DoorPanel_EnergeticGlass Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", qgrp, Q54_DoorPanel_EnergeticGlass)
                If Q59_DoorPanel_GlassQuantity Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", qgrp, Q59_DoorPanel_GlassQuantity)
                If Q69_DoorPanel_CustomGlassCutOutLocation Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Glass Cut-Out Location", qgrp, Q69_DoorPanel_CustomGlassCutOutLocation)
                If Q77_DoorPanel_EdgeCapand18lockblock Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Edge Cap and 18"" lock block", qgrp, Q77_DoorPanel_EdgeCapand18lockblock)
                If Q79_DoorPanel_DecorativeShelf Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Decorative Shelf", qgrp, Q79_DoorPanel_DecorativeShelf)
                If Q80_DoorPanel_FiberglassSlabStyle Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Fiberglass Slab Style", qgrp, Q80_DoorPanel_FiberglassSlabStyle)
                If Q81_DoorPanel_FiberglassSlabTexture Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Fiberglass Slab Texture", qgrp, Q81_DoorPanel_FiberglassSlabTexture)
                If Q82_DoorPanel_FiberglassSlabManufacturer Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Fiberglass Slab Manufacturer", qgrp, Q82_DoorPanel_FiberglassSlabManufacturer)
                If Q140_DoorPanel_PrestigeMouldingStyle Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", qgrp, Q140_DoorPanel_PrestigeMouldingStyle)
                If Q142_DoorPanel_PrestigeMouldingInstallation Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Installation", qgrp, Q142_DoorPanel_PrestigeMouldingInstallation)
                If Q155_DoorPanel_CamingOptions Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "Caming Options", qgrp, Q155_DoorPanel_CamingOptions)
                ' This is the last fallback of the block. After it, each Door Panel field holds
                ' the window's own question, the parent's question, or whatever was there before.
                If Q161_DoorPanel_ReinforcementBar Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Door Panel", "ReinforcementBar", qgrp, Q161_DoorPanel_ReinforcementBar)
            End If

            ' The answer step runs only after both lookups, so each QV field reflects the question
            ' that was finally chosen. Each guard skips a question that is still Nothing, and that
            ' question's QV field keeps its earlier value instead of being cleared.
            If Not Q3_DoorPanel_CustomSlabMadeToOrder Is Nothing Then _
            					QV3_DoorPanel_CustomSlabMadeToOrderAnswer = Q3_DoorPanel_CustomSlabMadeToOrder.CurrentAnswerBackendName
            If Not Q35_DoorPanel_SteelSlabStyle Is Nothing Then _
            					QV35_DoorPanel_SteelSlabStyleAnswer = Q35_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            If Not Q36_DoorPanel_ExecutivePanel Is Nothing Then _
            					QV36_DoorPanel_ExecutivePanelAnswer = Q36_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            If Not Q37_DoorPanel_GlassMoulding Is Nothing Then _
            					QV37_DoorPanel_GlassMouldingAnswer = Q37_DoorPanel_GlassMoulding.CurrentAnswerBackendName
            If Not Q43_DoorPanel_DynastieMouldingInstallation Is Nothing Then _
            					QV43_DoorPanel_DynastieMouldingInstallationAnswer = Q43_DoorPanel_DynastieMouldingInstallation.CurrentAnswerBackendName
            If Not Q49_DoorPanel_DoorGlassFamily Is Nothing Then _
            					QV49_DoorPanel_DoorGlassFamilyAnswer = Q49_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q51_DoorPanel_StandardGlazingMethod Is Nothing Then _
            					QV51_DoorPanel_StandardGlazingMethodAnswer = Q51_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            If Not Q52_DoorPanel_StandardGlazingType Is Nothing Then _
            					QV52_DoorPanel_StandardGlazingTypeAnswer = Q52_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
            If Not Q53_DoorPanel_GlassSize Is Nothing Then _
            					QV53_DoorPanel_GlassSizeAnswer = Q53_DoorPanel_GlassSize.CurrentAnswerBackendName
            If Not Q54_DoorPanel_EnergeticGlass Is Nothing Then _
            					QV54_DoorPanel_EnergeticGlassAnswer = Q54_DoorPanel_EnergeticGlass.CurrentAnswerBackendName
            If Not Q59_DoorPanel_GlassQuantity Is Nothing Then _
            					QV59_DoorPanel_GlassQuantityAnswer = Q59_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            If Not Q69_DoorPanel_CustomGlassCutOutLocation Is Nothing Then _
            					QV69_DoorPanel_CustomGlassCutOutLocationAnswer = Q69_DoorPanel_CustomGlassCutOutLocation.CurrentAnswerBackendName
            If Not Q77_DoorPanel_EdgeCapand18lockblock Is Nothing Then _
            					QV77_DoorPanel_EdgeCapand18lockblockAnswer = Q77_DoorPanel_EdgeCapand18lockblock.CurrentAnswerBackendName
            If Not Q79_DoorPanel_DecorativeShelf Is Nothing Then _
            					QV79_DoorPanel_DecorativeShelfAnswer = Q79_DoorPanel_DecorativeShelf.CurrentAnswerBackendName
            If Not Q80_DoorPanel_FiberglassSlabStyle Is Nothing Then _
            					QV80_DoorPanel_FiberglassSlabStyleAnswer = Q80_DoorPanel_FiberglassSlabStyle.CurrentAnswerBackendName
            If Not Q81_DoorPanel_FiberglassSlabTexture Is Nothing Then _
            					QV81_DoorPanel_FiberglassSlabTextureAnswer = Q81_DoorPanel_FiberglassSlabTexture.CurrentAnswerBackendName
            If Not Q82_DoorPanel_FiberglassSlabManufacturer Is Nothing Then _
            					QV82_DoorPanel_FiberglassSlabManufacturerAnswer = Q82_DoorPanel_FiberglassSlabManufacturer.CurrentAnswerBackendName
            If Not Q140_DoorPanel_PrestigeMouldingStyle Is Nothing Then _
            					QV140_DoorPanel_PrestigeMouldingStyleAnswer = Q140_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
            If Not Q142_DoorPanel_PrestigeMouldingInstallation Is Nothing Then _
            					QV142_DoorPanel_PrestigeMouldingInstallationAnswer = Q142_DoorPanel_PrestigeMouldingInstallation.CurrentAnswerBackendName
            If Not Q155_DoorPanel_CamingOptions Is Nothing Then _
            					QV155_DoorPanel_CamingOptionsAnswer = Q155_DoorPanel_CamingOptions.CurrentAnswerBackendName
            ' This is the last answer copy of the method. QV161 is read from the ReinforcementBar
            ' question resolved above, whether it came from this window or from the parent window.
            If Not Q161_DoorPanel_ReinforcementBar Is Nothing Then _
            					QV161_DoorPanel_ReinforcementBarAnswer = Q161_DoorPanel_ReinforcementBar.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Applies the same three-step resolution as InitQuestions1 to the Sidelite Panel group and
        ''' its own set of Q and QV fields. None of these fields overlap the Door Panel ones, so the
        ''' two methods can run in either order without changing each other's results.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()

            ' With no window, the method returns and every sidelite field stays untouched,
            ' including values kept from an earlier call.
            If oWindow Is Nothing Then Exit Sub

            ' A Nothing result here sends every sidelite question to the parent-window fallback
            ' below. The exception is any field that an earlier call already set.
            Group4_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")


            ' Each key in this block has a matching key in the fallback block below. If a key is
            ' changed in only one place, the window lookup and the parent lookup can resolve
            ' different questions into the same field.
            If Not Group4_SidelitePanel Is Nothing Then
                Q5_SidelitePanel_SideliteCustomSlabMadeToOrder = Group4_SidelitePanel.Questions("Sidelite Custom Slab Made To Order")
                Q38_SidelitePanel_SteelSideliteStyle = Group4_SidelitePanel.Questions("Steel Sidelite Style")
                Q39_SidelitePanel_SideliteExecutivePanel = Group4_SidelitePanel.Questions("Sidelite Executive Panel")
                Q40_SidelitePanel_SideliteGlassMoulding = Group4_SidelitePanel.Questions("Sidelite Glass Moulding")
                Q48_SidelitePanel_SideliteDynastieMouldingInstallationOption = Group4_SidelitePanel.Questions("Sidelite Dynastie Moulding Installation Option")
                Q50_SidelitePanel_SideliteGlassFamily = Group4_SidelitePanel.Questions("Sidelite Glass Family")
                Q55_SidelitePanel_SideliteStandardGlazingType = Group4_SidelitePanel.Questions("Sidelite Standard Glazing Type")
                Q56_SidelitePanel_SideliteGlassSize = Group4_SidelitePanel.Questions("Sidelite Glass Size")
                Q57_SidelitePanel_SideliteEnergeticGlass = Group4_SidelitePanel.Questions("Sidelite Energetic Glass")
                Q58_SidelitePanel_SideliteStandardGlazingMethod = Group4_SidelitePanel.Questions("Sidelite Standard Glazing Method")
                Q60_SidelitePanel_SideliteGlassQuantity = Group4_SidelitePanel.Questions("Sidelite Glass Quantity")
                Q61_SidelitePanel_SideliteStandardGlassStrength = Group4_SidelitePanel.Questions("Sidelite Standard Glass Strength")
                ' This question and the next are read below through CurrentFloatValue rather than
                ' CurrentAnswerBackendName. Their keys carry no FreeNumeric suffix, even though
                ' the field names do.
                Q64_SidelitePanel_SideliteCustomGlassSizeFreeNumeric = Group4_SidelitePanel.Questions("Sidelite Custom Glass Size")
                Q65_SidelitePanel_SideliteCustomGlassHeightFreeNumeric = Group4_SidelitePanel.Questions("Sidelite Custom Glass Height")
                Q70_SidelitePanel_SideliteCustomGlassCutOutLocation = Group4_SidelitePanel.Questions("Sidelite Custom Glass Cut-Out Location")
                Q141_SidelitePanel_SidelitePrestigeMouldingStyle = Group4_SidelitePanel.Questions("Sidelite Prestige Moulding Style")
                Q143_SidelitePanel_SidelitePrestigeMouldingInstallation = Group4_SidelitePanel.Questions("Sidelite Prestige Moulding Installation")
                Q144_SidelitePanel_FiberglassSideliteTexture = Group4_SidelitePanel.Questions("Fiberglass Sidelite Texture")
            End If


            ' The fallback for sidelite questions follows the same rule as the door panel. The
            ' parent window is consulted only for fields that are still Nothing, and not at all
            ' when there is no parent window.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Scratch group argument shared by all the calls below. Nothing in this method
                ' reads it afterwards.
                Dim qgrp As QuestionGroup = Nothing
                ' This call is skipped when the window's own group already supplied the question,
                ' so the parent's copy never overrides it.
                If Q5_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Slab Made To Order", qgrp, Q5_SidelitePanel_SideliteCustomSlabMadeToOrder)
                If Q38_SidelitePanel_SteelSideliteStyle Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", qgrp, Q38_SidelitePanel_SteelSideliteStyle)
                If Q39_SidelitePanel_SideliteExecutivePanel Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", qgrp, Q39_SidelitePanel_SideliteExecutivePanel)
                If Q40_SidelitePanel_SideliteGlassMoulding Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", qgrp, Q40_SidelitePanel_SideliteGlassMoulding)
                If Q48_SidelitePanel_SideliteDynastieMouldingInstallationOption Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Dynastie Moulding Installation Option", qgrp, Q48_SidelitePanel_SideliteDynastieMouldingInstallationOption)
                If Q50_SidelitePanel_SideliteGlassFamily Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", qgrp, Q50_SidelitePanel_SideliteGlassFamily)
                If Q55_SidelitePanel_SideliteStandardGlazingType Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Type", qgrp, Q55_SidelitePanel_SideliteStandardGlazingType)
                If Q56_SidelitePanel_SideliteGlassSize Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", qgrp, Q56_SidelitePanel_SideliteGlassSize)
                If Q57_SidelitePanel_SideliteEnergeticGlass Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Energetic Glass", qgrp, Q57_SidelitePanel_SideliteEnergeticGlass)
                If Q58_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", qgrp, Q58_SidelitePanel_SideliteStandardGlazingMethod)
                If Q60_SidelitePanel_SideliteGlassQuantity Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", qgrp, Q60_SidelitePanel_SideliteGlassQuantity)
                If Q61_SidelitePanel_SideliteStandardGlassStrength Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glass Strength", qgrp, Q61_SidelitePanel_SideliteStandardGlassStrength)
                ' The fallback uses the same key as the direct lookup, without the FreeNumeric
                ' part of the field name. A numeric question found in the parent window is
                ' therefore read as a number below, just like one found in the window itself.
                If Q64_SidelitePanel_SideliteCustomGlassSizeFreeNumeric Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Glass Size", qgrp, Q64_SidelitePanel_SideliteCustomGlassSizeFreeNumeric)
                If Q65_SidelitePanel_SideliteCustomGlassHeightFreeNumeric Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Glass Height", qgrp, Q65_SidelitePanel_SideliteCustomGlassHeightFreeNumeric)
                If Q70_SidelitePanel_SideliteCustomGlassCutOutLocation Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Glass Cut-Out Location", qgrp, Q70_SidelitePanel_SideliteCustomGlassCutOutLocation)
                If Q141_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", qgrp, Q141_SidelitePanel_SidelitePrestigeMouldingStyle)
                If Q143_SidelitePanel_SidelitePrestigeMouldingInstallation Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Installation", qgrp, Q143_SidelitePanel_SidelitePrestigeMouldingInstallation)
                ' This is the last sidelite fallback. From here on, every sidelite Q field is
                ' either resolved or left as it was before the call.
                If Q144_SidelitePanel_FiberglassSideliteTexture Is Nothing Then _
                				oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Fiberglass Sidelite Texture", qgrp, Q144_SidelitePanel_FiberglassSideliteTexture)
            End If

            ' Answer snapshot for the sidelite questions. Questions still Nothing are skipped, and
            ' their QV fields keep their prior values.
            If Not Q5_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then _
            					QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = Q5_SidelitePanel_SideliteCustomSlabMadeToOrder.CurrentAnswerBackendName
            If Not Q38_SidelitePanel_SteelSideliteStyle Is Nothing Then _
            					QV38_SidelitePanel_SteelSideliteStyleAnswer = Q38_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            If Not Q39_SidelitePanel_SideliteExecutivePanel Is Nothing Then _
            					QV39_SidelitePanel_SideliteExecutivePanelAnswer = Q39_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            If Not Q40_SidelitePanel_SideliteGlassMoulding Is Nothing Then _
            					QV40_SidelitePanel_SideliteGlassMouldingAnswer = Q40_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
            If Not Q48_SidelitePanel_SideliteDynastieMouldingInstallationOption Is Nothing Then _
            					QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = Q48_SidelitePanel_SideliteDynastieMouldingInstallationOption.CurrentAnswerBackendName
            If Not Q50_SidelitePanel_SideliteGlassFamily Is Nothing Then _
            					QV50_SidelitePanel_SideliteGlassFamilyAnswer = Q50_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            If Not Q55_SidelitePanel_SideliteStandardGlazingType Is Nothing Then _
            					QV55_SidelitePanel_SideliteStandardGlazingTypeAnswer = Q55_SidelitePanel_SideliteStandardGlazingType.CurrentAnswerBackendName
            If Not Q56_SidelitePanel_SideliteGlassSize Is Nothing Then _
            					QV56_SidelitePanel_SideliteGlassSizeAnswer = Q56_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
            If Not Q57_SidelitePanel_SideliteEnergeticGlass Is Nothing Then _
            					QV57_SidelitePanel_SideliteEnergeticGlassAnswer = Q57_SidelitePanel_SideliteEnergeticGlass.CurrentAnswerBackendName
            If Not Q58_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then _
            					QV58_SidelitePanel_SideliteStandardGlazingMethodAnswer = Q58_SidelitePanel_SideliteStandardGlazingMethod.CurrentAnswerBackendName
            If Not Q60_SidelitePanel_SideliteGlassQuantity Is Nothing Then _
            					QV60_SidelitePanel_SideliteGlassQuantityAnswer = Q60_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            If Not Q61_SidelitePanel_SideliteStandardGlassStrength Is Nothing Then _
            					QV61_SidelitePanel_SideliteStandardGlassStrengthAnswer = Q61_SidelitePanel_SideliteStandardGlassStrength.CurrentAnswerBackendName
            ' Q64 and Q65 are the only questions in this file read with CurrentFloatValue into
            ' FloatValue fields. Code that uses them therefore gets a number rather than an answer
            ' name, and should not compare them with answer-name strings.
            If Not Q64_SidelitePanel_SideliteCustomGlassSizeFreeNumeric Is Nothing Then _
            					QV64_SidelitePanel_SideliteCustomGlassSizeFloatValue = Q64_SidelitePanel_SideliteCustomGlassSizeFreeNumeric.CurrentFloatValue
            ' Same pattern for the height question. If it was not resolved, QV65 keeps its
            ' previous number rather than being reset.
            If Not Q65_SidelitePanel_SideliteCustomGlassHeightFreeNumeric Is Nothing Then _
            					QV65_SidelitePanel_SideliteCustomGlassHeightFloatValue = Q65_SidelitePanel_SideliteCustomGlassHeightFreeNumeric.CurrentFloatValue
            If Not Q70_SidelitePanel_SideliteCustomGlassCutOutLocation Is Nothing Then _
            					QV70_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer = Q70_SidelitePanel_SideliteCustomGlassCutOutLocation.CurrentAnswerBackendName
            If Not Q141_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing Then _
            					QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = Q141_SidelitePanel_SidelitePrestigeMouldingStyle.CurrentAnswerBackendName
            If Not Q143_SidelitePanel_SidelitePrestigeMouldingInstallation Is Nothing Then _
            					QV143_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer = Q143_SidelitePanel_SidelitePrestigeMouldingInstallation.CurrentAnswerBackendName
            ' This is the final copy. After it, every resolved sidelite question has a fresh
            ' snapshot, and the method ends without touching any Door Panel field.
            If Not Q144_SidelitePanel_FiberglassSideliteTexture Is Nothing Then _
            					QV144_SidelitePanel_FiberglassSideliteTextureAnswer = Q144_SidelitePanel_FiberglassSideliteTexture.CurrentAnswerBackendName
        End Sub

    End Class

End Class
