' Binds the "Door Panel" questions of a window to fields of the class, then copies the current
' answers of some of them into value fields. Each question is first looked up by name in the
' window's own "Door Panel" group. Any field still Nothing after that is searched for through the
' parent window, so a question held on the parent can stand in for one missing locally. The
' answers are read only after both lookup passes, because the last step reads the same fields the
' lookups fill. A field the lookups do not reach, because there is no window, group or parent,
' keeps whatever it held before.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

Partial Private Class WindowInfo_WNF
    

    ''' <summary>
    ''' Fills the question fields and the answer snapshots for the "Door Panel" group, and any code
    ''' that reads the QV fields depends on it having run first. Lookups go by display name, so a
    ''' renamed question in the window data sends its field to the parent search instead.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions7()
        ' With no window there is nothing to search, so the method returns before touching any
        ' field. Question and answer fields keep their values from the previous call.
        If oWindow Is Nothing Then Return


        ' The group reference is reassigned on every call. When the window has no group of this
        ' name, the direct lookups below are skipped and each field still Nothing falls through to
        ' the parent search.
        Group25_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
        If Group25_DoorPanel IsNot Nothing Then 
            ' Each field is matched by the question's display name within this one group. The
            ' numeric prefix in the field names plays no part in the lookup.
            Q26_DoorPanel_FiberglassSlabManufacturer = Group25_DoorPanel.Questions.Item("Fiberglass Slab Manufacturer")
            Q32_DoorPanel_GlassMoulding = Group25_DoorPanel.Questions.Item("Glass Moulding")
            Q36_DoorPanel_FiberglassSlabStyle = Group25_DoorPanel.Questions.Item("Fiberglass Slab Style")
            Q37_DoorPanel_FiberglassSlabTexture = Group25_DoorPanel.Questions.Item("Fiberglass Slab Texture")
            Q40_DoorPanel_DecorativeShelf = Group25_DoorPanel.Questions.Item("Decorative Shelf")
            ' The doubled quote is a Visual Basic escape, so the name looked up contains 18
            ' followed by a single double-quote character. The same escaped name is used again for
            ' a second field and in the parent search.
            Q42_DoorPanel_EdgeCapand18lockblock = Group25_DoorPanel.Questions.Item("Edge Cap and 18"" lock block")
            Q56_DoorPanel_DoorGlassFamily = Group25_DoorPanel.Questions.Item("Door Glass Family")
            Q57_DoorPanel_GlassSize = Group25_DoorPanel.Questions.Item("Glass Size")
            ' Door Glass Family is looked up a second time here, by the same name as the field
            ' filled above. Only this later field is read in the answer snapshot at the end.
            Q123_DoorPanel_DoorGlassFamily = Group25_DoorPanel.Questions.Item("Door Glass Family")
            Q124_DoorPanel_NovatechGlassName = Group25_DoorPanel.Questions.Item("Novatech Glass Name")
            Q125_DoorPanel_TrimliteGlassName = Group25_DoorPanel.Questions.Item("Trimlite Glass Name")
            Q126_DoorPanel_SpecialtyGlassName = Group25_DoorPanel.Questions.Item("Specialty Glass Name")
            Q127_DoorPanel_VitreArtGlassName = Group25_DoorPanel.Questions.Item("Vitre-Art Glass Name")
            Q128_DoorPanel_VerreSelectGlassName = Group25_DoorPanel.Questions.Item("Verre Select Glass Name")
            Q129_DoorPanel_ODLGlassName = Group25_DoorPanel.Questions.Item("ODL Glass Name")
            Q130_DoorPanel_FusionGlassName = Group25_DoorPanel.Questions.Item("Fusion Glass Name")
            ' Standard Glazing Method, and Standard Glazing Type just below, each feed two fields
            ' through lookups by identical names. The snapshot reads the later field of each pair.
            Q137_DoorPanel_StandardGlazingMethod = Group25_DoorPanel.Questions.Item("Standard Glazing Method")
            Q139_DoorPanel_StandardGlazingMethod = Group25_DoorPanel.Questions.Item("Standard Glazing Method")
            Q140_DoorPanel_StandardGlazingType = Group25_DoorPanel.Questions.Item("Standard Glazing Type")
            Q145_DoorPanel_StandardGlazingType = Group25_DoorPanel.Questions.Item("Standard Glazing Type")
            Q146_DoorPanel_CustomGlassDescription = Group25_DoorPanel.Questions.Item("Custom Glass Description")
            Q147_DoorPanel_StandardGlassStrength = Group25_DoorPanel.Questions.Item("Standard Glass Strength")
            ' Same name as the earlier Glass Size field; the snapshot takes its answer from this
            ' one.
            Q149_DoorPanel_GlassSize = Group25_DoorPanel.Questions.Item("Glass Size")
            Q150_DoorPanel_CustomDoorGlassSize = Group25_DoorPanel.Questions.Item("Custom Door Glass Size")
            Q151_DoorPanel_CustomDoorGlassHeight = Group25_DoorPanel.Questions.Item("Custom Door Glass Height")
            Q155_DoorPanel_CamingOptions = Group25_DoorPanel.Questions.Item("Caming Options")
            Q156_DoorPanel_EnergeticGlass = Group25_DoorPanel.Questions.Item("Energetic Glass")
            Q158_DoorPanel_GlassQuantity = Group25_DoorPanel.Questions.Item("Glass Quantity")
            Q160_DoorPanel_SteelSlabStyle = Group25_DoorPanel.Questions.Item("Steel Slab Style")
            ' Repeats the escaped Edge Cap name used for the earlier field; this later field is
            ' the one whose answer is copied.
            Q166_DoorPanel_EdgeCapand18lockblock = Group25_DoorPanel.Questions.Item("Edge Cap and 18"" lock block")
            Q170_DoorPanel_PrestigeMouldingStyle = Group25_DoorPanel.Questions.Item("Prestige Moulding Style")
            ' Prestige Moulding Style is bound twice in a row, and only the second field is read
            ' at the end.
            Q171_DoorPanel_PrestigeMouldingStyle = Group25_DoorPanel.Questions.Item("Prestige Moulding Style")
            Q172_DoorPanel_PrestigeMouldingInstallation = Group25_DoorPanel.Questions.Item("Prestige Moulding Installation")
            Q173_DoorPanel_ExecutivePanel = Group25_DoorPanel.Questions.Item("Executive Panel")
            Q175_DoorPanel_DynastieMouldingInstallation = Group25_DoorPanel.Questions.Item("Dynastie Moulding Installation")
            ' Second binding of Executive Panel; its answer, not the earlier field's, goes into
            ' the snapshot.
            Q179_DoorPanel_ExecutivePanel = Group25_DoorPanel.Questions.Item("Executive Panel")
            Q180_DoorPanel_CustomExecutivePanel = Group25_DoorPanel.Questions.Item("Custom Executive Panel")
            Q181_DoorPanel_CustomGlassCutOutLocation = Group25_DoorPanel.Questions.Item("Custom Glass Cut-Out Location")
            ' Custom Glass Cut-Out Location is also bound twice, and the snapshot reads this
            ' second field.
            Q182_DoorPanel_CustomGlassCutOutLocation = Group25_DoorPanel.Questions.Item("Custom Glass Cut-Out Location")
            Q183_DoorPanel_CutOutLocationfromleftedgeofslab = Group25_DoorPanel.Questions.Item("Cut-Out Location from left edge of slab")
            Q186_DoorPanel_CutOutLocationfromTopedgeofslab = Group25_DoorPanel.Questions.Item("Cut-Out Location from Top edge of slab")
            Q187_DoorPanel_CustomSlabMadeToOrder = Group25_DoorPanel.Questions.Item("Custom Slab Made To Order")
            Q189_DoorPanel_ReinforcementBar = Group25_DoorPanel.Questions.Item("ReinforcementBar")
            ' Custom Door Glass Height was already bound to another field above. This second
            ' binding is the one read as a floating-point value at the end, not as an answer name.
            Q300_DoorPanel_CustomDoorGlassHeightFreeNumeric = Group25_DoorPanel.Questions.Item("Custom Door Glass Height")
            Q414_DoorPanel_ConstructionSlabInstalled = Group25_DoorPanel.Questions.Item("Construction Slab Installed")
            Q416_DoorPanel_PanelNeeded = Group25_DoorPanel.Questions.Item("Panel Needed")
            Q420_DoorPanel_SweepIncluded = Group25_DoorPanel.Questions.Item("Sweep Included")
            ' Panel Needed is bound twice, and only this second field feeds the snapshot.
            Q421_DoorPanel_PanelNeeded = Group25_DoorPanel.Questions.Item("Panel Needed")
            ' Glass Moulding repeats the earlier lookup too, and its answer is read from this
            ' field.
            Q425_DoorPanel_GlassMoulding = Group25_DoorPanel.Questions.Item("Glass Moulding")
            Q439_DoorPanel_DoorGlassCode = Group25_DoorPanel.Questions.Item("Door Glass Code")
        End If 
        ' The parent search runs only when a parent window exists. Every line in it is guarded by
        ' an Is Nothing test, so a question found directly in the window is never replaced from
        ' the parent. For example, if the window's group has Glass Size but not Sweep Included,
        ' only the Sweep Included field is searched for in the parent.
        If oWindow.ParentWindow IsNot Nothing Then 
            ' One scratch group variable is shared by every search below, and each call may
            ' overwrite it. Nothing after this block reads it, so only the question argument
            ' carries a result out.
            Dim tmpGrp As WeltaRia.QuestionGroup = Nothing
            ' Each search names both the group and the question and passes the field itself as the
            ' last argument, so the search can assign it. If nothing is assigned, the field stays
            ' Nothing and its answer copy below is skipped.
            If Q26_DoorPanel_FiberglassSlabManufacturer Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Fiberglass Slab Manufacturer", tmpGrp, Q26_DoorPanel_FiberglassSlabManufacturer)
            If Q32_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", tmpGrp, Q32_DoorPanel_GlassMoulding)
            If Q36_DoorPanel_FiberglassSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Fiberglass Slab Style", tmpGrp, Q36_DoorPanel_FiberglassSlabStyle)
            If Q37_DoorPanel_FiberglassSlabTexture Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Fiberglass Slab Texture", tmpGrp, Q37_DoorPanel_FiberglassSlabTexture)
            If Q40_DoorPanel_DecorativeShelf Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Decorative Shelf", tmpGrp, Q40_DoorPanel_DecorativeShelf)
            ' Uses the same escaped inch-mark name as the direct lookup. Changing one spelling
            ' without the other would let the two passes disagree about which question this field
            ' holds.
            If Q42_DoorPanel_EdgeCapand18lockblock Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Edge Cap and 18"" lock block", tmpGrp, Q42_DoorPanel_EdgeCapand18lockblock)
            If Q56_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGrp, Q56_DoorPanel_DoorGlassFamily)
            If Q57_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", tmpGrp, Q57_DoorPanel_GlassSize)
            ' A pair of fields sharing a name is searched for twice here, once for each field,
            ' under the same guard as every other line.
            If Q123_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGrp, Q123_DoorPanel_DoorGlassFamily)
            If Q124_DoorPanel_NovatechGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Novatech Glass Name", tmpGrp, Q124_DoorPanel_NovatechGlassName)
            If Q125_DoorPanel_TrimliteGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Trimlite Glass Name", tmpGrp, Q125_DoorPanel_TrimliteGlassName)
            If Q126_DoorPanel_SpecialtyGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Specialty Glass Name", tmpGrp, Q126_DoorPanel_SpecialtyGlassName)
            If Q127_DoorPanel_VitreArtGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Vitre-Art Glass Name", tmpGrp, Q127_DoorPanel_VitreArtGlassName)
            If Q128_DoorPanel_VerreSelectGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Verre Select Glass Name", tmpGrp, Q128_DoorPanel_VerreSelectGlassName)
            If Q129_DoorPanel_ODLGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "ODL Glass Name", tmpGrp, Q129_DoorPanel_ODLGlassName)
            If Q130_DoorPanel_FusionGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Fusion Glass Name", tmpGrp, Q130_DoorPanel_FusionGlassName)
            If Q137_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", tmpGrp, Q137_DoorPanel_StandardGlazingMethod)
            If Q139_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", tmpGrp, Q139_DoorPanel_StandardGlazingMethod)
            If Q140_DoorPanel_StandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", tmpGrp, Q140_DoorPanel_StandardGlazingType)
            If Q145_DoorPanel_StandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", tmpGrp, Q145_DoorPanel_StandardGlazingType)
            If Q146_DoorPanel_CustomGlassDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Glass Description", tmpGrp, Q146_DoorPanel_CustomGlassDescription)
            If Q147_DoorPanel_StandardGlassStrength Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glass Strength", tmpGrp, Q147_DoorPanel_StandardGlassStrength)
            If Q149_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", tmpGrp, Q149_DoorPanel_GlassSize)
            If Q150_DoorPanel_CustomDoorGlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Door Glass Size", tmpGrp, Q150_DoorPanel_CustomDoorGlassSize)
            If Q151_DoorPanel_CustomDoorGlassHeight Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Door Glass Height", tmpGrp, Q151_DoorPanel_CustomDoorGlassHeight)
            If Q155_DoorPanel_CamingOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Caming Options", tmpGrp, Q155_DoorPanel_CamingOptions)
            If Q156_DoorPanel_EnergeticGlass Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", tmpGrp, Q156_DoorPanel_EnergeticGlass)
            If Q158_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGrp, Q158_DoorPanel_GlassQuantity)
            If Q160_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", tmpGrp, Q160_DoorPanel_SteelSlabStyle)
            If Q166_DoorPanel_EdgeCapand18lockblock Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Edge Cap and 18"" lock block", tmpGrp, Q166_DoorPanel_EdgeCapand18lockblock)
            If Q170_DoorPanel_PrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", tmpGrp, Q170_DoorPanel_PrestigeMouldingStyle)
            If Q171_DoorPanel_PrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", tmpGrp, Q171_DoorPanel_PrestigeMouldingStyle)
            If Q172_DoorPanel_PrestigeMouldingInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Installation", tmpGrp, Q172_DoorPanel_PrestigeMouldingInstallation)
            If Q173_DoorPanel_ExecutivePanel Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", tmpGrp, Q173_DoorPanel_ExecutivePanel)
            If Q175_DoorPanel_DynastieMouldingInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Dynastie Moulding Installation", tmpGrp, Q175_DoorPanel_DynastieMouldingInstallation)
            If Q179_DoorPanel_ExecutivePanel Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", tmpGrp, Q179_DoorPanel_ExecutivePanel)
            If Q180_DoorPanel_CustomExecutivePanel Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Executive Panel", tmpGrp, Q180_DoorPanel_CustomExecutivePanel)
            If Q181_DoorPanel_CustomGlassCutOutLocation Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Glass Cut-Out Location", tmpGrp, Q181_DoorPanel_CustomGlassCutOutLocation)
            If Q182_DoorPanel_CustomGlassCutOutLocation Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Glass Cut-Out Location", tmpGrp, Q182_DoorPanel_CustomGlassCutOutLocation)
            If Q183_DoorPanel_CutOutLocationfromleftedgeofslab Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Cut-Out Location from left edge of slab", tmpGrp, Q183_DoorPanel_CutOutLocationfromleftedgeofslab)
            If Q186_DoorPanel_CutOutLocationfromTopedgeofslab Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Cut-Out Location from Top edge of slab", tmpGrp, Q186_DoorPanel_CutOutLocationfromTopedgeofslab)
            If Q187_DoorPanel_CustomSlabMadeToOrder Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Slab Made To Order", tmpGrp, Q187_DoorPanel_CustomSlabMadeToOrder)
            If Q189_DoorPanel_ReinforcementBar Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "ReinforcementBar", tmpGrp, Q189_DoorPanel_ReinforcementBar)
            ' Like its direct lookup, this search uses the plain Custom Door Glass Height name.
            ' Nothing in the name picks out a numeric variant of the question.
            If Q300_DoorPanel_CustomDoorGlassHeightFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Door Glass Height", tmpGrp, Q300_DoorPanel_CustomDoorGlassHeightFreeNumeric)
            If Q414_DoorPanel_ConstructionSlabInstalled Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Construction Slab Installed", tmpGrp, Q414_DoorPanel_ConstructionSlabInstalled)
            If Q416_DoorPanel_PanelNeeded Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Panel Needed", tmpGrp, Q416_DoorPanel_PanelNeeded)
            If Q420_DoorPanel_SweepIncluded Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Sweep Included", tmpGrp, Q420_DoorPanel_SweepIncluded)
            If Q421_DoorPanel_PanelNeeded Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Panel Needed", tmpGrp, Q421_DoorPanel_PanelNeeded)
            If Q425_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", tmpGrp, Q425_DoorPanel_GlassMoulding)
            ' Final search. Every field the parent could supply is now set before any answer is
            ' read.
            If Q439_DoorPanel_DoorGlassCode Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Code", tmpGrp, Q439_DoorPanel_DoorGlassCode)
        End If 
        ' Answers are copied for these sixteen fields only, each through CurrentAnswerBackendName.
        ' A field left Nothing skips its copy, so its value field keeps the previous answer
        ' instead of being cleared.
        If Q36_DoorPanel_FiberglassSlabStyle IsNot Nothing Then QV36_DoorPanel_FiberglassSlabStyleAnswer = Q36_DoorPanel_FiberglassSlabStyle.CurrentAnswerBackendName
        If Q37_DoorPanel_FiberglassSlabTexture IsNot Nothing Then QV37_DoorPanel_FiberglassSlabTextureAnswer = Q37_DoorPanel_FiberglassSlabTexture.CurrentAnswerBackendName
        If Q123_DoorPanel_DoorGlassFamily IsNot Nothing Then QV123_DoorPanel_DoorGlassFamilyAnswer = Q123_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
        If Q124_DoorPanel_NovatechGlassName IsNot Nothing Then QV124_DoorPanel_NovatechGlassNameAnswer = Q124_DoorPanel_NovatechGlassName.CurrentAnswerBackendName
        If Q126_DoorPanel_SpecialtyGlassName IsNot Nothing Then QV126_DoorPanel_SpecialtyGlassNameAnswer = Q126_DoorPanel_SpecialtyGlassName.CurrentAnswerBackendName
        If Q139_DoorPanel_StandardGlazingMethod IsNot Nothing Then QV139_DoorPanel_StandardGlazingMethodAnswer = Q139_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
        ' For each duplicated name, the snapshot reads the higher-numbered field of the pair, such
        ' as this Standard Glazing Type field rather than its twin bound earlier.
        If Q145_DoorPanel_StandardGlazingType IsNot Nothing Then QV145_DoorPanel_StandardGlazingTypeAnswer = Q145_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
        If Q149_DoorPanel_GlassSize IsNot Nothing Then QV149_DoorPanel_GlassSizeAnswer = Q149_DoorPanel_GlassSize.CurrentAnswerBackendName
        If Q160_DoorPanel_SteelSlabStyle IsNot Nothing Then QV160_DoorPanel_SteelSlabStyleAnswer = Q160_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
        If Q166_DoorPanel_EdgeCapand18lockblock IsNot Nothing Then QV166_DoorPanel_EdgeCapand18lockblockAnswer = Q166_DoorPanel_EdgeCapand18lockblock.CurrentAnswerBackendName
        If Q171_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then QV171_DoorPanel_PrestigeMouldingStyleAnswer = Q171_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
        If Q179_DoorPanel_ExecutivePanel IsNot Nothing Then QV179_DoorPanel_ExecutivePanelAnswer = Q179_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
        If Q182_DoorPanel_CustomGlassCutOutLocation IsNot Nothing Then QV182_DoorPanel_CustomGlassCutOutLocationAnswer = Q182_DoorPanel_CustomGlassCutOutLocation.CurrentAnswerBackendName
        ' This is the only value taken as a number, through CurrentFloatValue, so its value field
        ' holds the question's float, not an answer name.
        If Q300_DoorPanel_CustomDoorGlassHeightFreeNumeric IsNot Nothing Then QV300_DoorPanel_CustomDoorGlassHeightFloatValue = Q300_DoorPanel_CustomDoorGlassHeightFreeNumeric.CurrentFloatValue
        If Q421_DoorPanel_PanelNeeded IsNot Nothing Then QV421_DoorPanel_PanelNeededAnswer = Q421_DoorPanel_PanelNeeded.CurrentAnswerBackendName
        ' Last copy in the method. Once it runs, the value fields reflect whatever questions the
        ' two lookup passes bound in this call.
        If Q425_DoorPanel_GlassMoulding IsNot Nothing Then QV425_DoorPanel_GlassMouldingAnswer = Q425_DoorPanel_GlassMoulding.CurrentAnswerBackendName
    End Sub
End Class

End Class
