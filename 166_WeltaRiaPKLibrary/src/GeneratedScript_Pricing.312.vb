' Binds two question groups of a pricing window, "Sidelite Panel" and "Unit Type", to typed
' question fields, then copies each bound question's current answer into a matching answer field.
' Each of the two methods makes the same three passes in a fixed order. First it looks questions
' up by name in the window's own group. Then it asks the parent window's FindQuestion for any
' field that is still Nothing. Last, it copies CurrentAnswerBackendName for every question it
' found. Both methods read oWindow and write only fields of the partial class, so they must run
' after oWindow is assigned and before code reads the QV answer fields.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.PKExtras
Imports WeltaRia.Interface
Imports ZALDETIA.Services
Imports System.Collections.Generic.Dictionary(Of String, Object)

Partial Public Class GeneratedScript_Pricing
   Inherits NonCS_Pricing

   Partial Private Class WindowInfo_PB8

       ''' <summary>
       ''' Fills the sixteen Q fields for the "Sidelite Panel" group and their QV answer fields. The
       ''' parent pass must stay between the local lookup and the answer copy, so that a question
       ''' found only on the parent window still supplies its answer.
       ''' </summary>
       <JitInPKCachingAttribute()> _
       Private Sub InitQuestions3()
           ' With no window the method changes nothing, so every Q and QV field keeps whatever
           ' value it held before this call.
           If (oWindow Is Nothing) Then Exit Sub
           ' The code treats a Nothing group as absent from this window. In that case the Q
           ' assignments below are skipped entirely, and a Q field set by an earlier call stays
           ' non-Nothing, which also stops the parent pass from searching for it.
           Group8_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
           If (Group8_SidelitePanel IsNot Nothing) Then
               ' Each key must match the question's name in the group exactly. When the group
               ' exists, every field here is overwritten with the indexer's result, including a
               ' Nothing result that hands the field over to the parent lookup below.
               Q9_SidelitePanel_SideliteCustomSlabMadeToOrder = Group8_SidelitePanel.Questions("Sidelite Custom Slab Made To Order")
               Q33_SidelitePanel_SteelSideliteStyle = Group8_SidelitePanel.Questions("Steel Sidelite Style")
               Q109_SidelitePanel_SideliteGlassFamily = Group8_SidelitePanel.Questions("Sidelite Glass Family")
               Q110_SidelitePanel_SideliteStandardGlazingMethod = Group8_SidelitePanel.Questions("Sidelite Standard Glazing Method")
               Q111_SidelitePanel_SideliteStandardGlazingType = Group8_SidelitePanel.Questions("Sidelite Standard Glazing Type")
               Q112_SidelitePanel_SideliteStandardGlassStrength = Group8_SidelitePanel.Questions("Sidelite Standard Glass Strength")
               Q113_SidelitePanel_SideliteEnergeticGlass = Group8_SidelitePanel.Questions("Sidelite Energetic Glass")
               Q122_SidelitePanel_SideliteGlassSize = Group8_SidelitePanel.Questions("Sidelite Glass Size")
               Q124_SidelitePanel_SideliteGlassMoulding = Group8_SidelitePanel.Questions("Sidelite Glass Moulding")
               Q126_SidelitePanel_SideliteCustomGlassCutOutLocation = Group8_SidelitePanel.Questions("Sidelite Custom Glass Cut-Out Location")
               Q128_SidelitePanel_SideliteGlassQuantity = Group8_SidelitePanel.Questions("Sidelite Glass Quantity")
               Q132_SidelitePanel_FiberglassSideliteTexture = Group8_SidelitePanel.Questions("Fiberglass Sidelite Texture")
               Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption = Group8_SidelitePanel.Questions("Sidelite Dynastie Moulding Installation Option")
               Q137_SidelitePanel_SideliteExecutivePanel = Group8_SidelitePanel.Questions("Sidelite Executive Panel")
               Q139_SidelitePanel_SidelitePrestigeMouldingStyle = Group8_SidelitePanel.Questions("Sidelite Prestige Moulding Style")
               Q141_SidelitePanel_SidelitePrestigeMouldingInstallation = Group8_SidelitePanel.Questions("Sidelite Prestige Moulding Installation")
           End If

           ' Parent fallback: it searches only for fields still Nothing, so a question on this
           ' window always takes precedence over one of the same name on the parent.
           If (oWindow.ParentWindow IsNot Nothing) Then
               ' FindQuestion fills its last argument by reference with the question it finds and
               ' also passes g by reference. Only the question field is used afterwards; g is
               ' reused across all sixteen calls and never read.
               Dim g As QuestionGroup = Nothing
               ' Example: if this window has no "Sidelite Panel" group, Q9 is still Nothing here.
               ' If the parent holds that group with "Sidelite Custom Slab Made To Order", Q9 now
               ' refers to the parent's question object, not a copy made for this window.
               If (Q9_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Slab Made To Order", g, Q9_SidelitePanel_SideliteCustomSlabMadeToOrder)
               If (Q33_SidelitePanel_SteelSideliteStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", g, Q33_SidelitePanel_SteelSideliteStyle)
               If (Q109_SidelitePanel_SideliteGlassFamily Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", g, Q109_SidelitePanel_SideliteGlassFamily)
               If (Q110_SidelitePanel_SideliteStandardGlazingMethod Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", g, Q110_SidelitePanel_SideliteStandardGlazingMethod)
               If (Q111_SidelitePanel_SideliteStandardGlazingType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Type", g, Q111_SidelitePanel_SideliteStandardGlazingType)
               If (Q112_SidelitePanel_SideliteStandardGlassStrength Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glass Strength", g, Q112_SidelitePanel_SideliteStandardGlassStrength)
               If (Q113_SidelitePanel_SideliteEnergeticGlass Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Energetic Glass", g, Q113_SidelitePanel_SideliteEnergeticGlass)
               If (Q122_SidelitePanel_SideliteGlassSize Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", g, Q122_SidelitePanel_SideliteGlassSize)
               If (Q124_SidelitePanel_SideliteGlassMoulding Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", g, Q124_SidelitePanel_SideliteGlassMoulding)
               If (Q126_SidelitePanel_SideliteCustomGlassCutOutLocation Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Glass Cut-Out Location", g, Q126_SidelitePanel_SideliteCustomGlassCutOutLocation)
               If (Q128_SidelitePanel_SideliteGlassQuantity Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", g, Q128_SidelitePanel_SideliteGlassQuantity)
               If (Q132_SidelitePanel_FiberglassSideliteTexture Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Fiberglass Sidelite Texture", g, Q132_SidelitePanel_FiberglassSideliteTexture)
               If (Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Dynastie Moulding Installation Option", g, Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption)
               If (Q137_SidelitePanel_SideliteExecutivePanel Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", g, Q137_SidelitePanel_SideliteExecutivePanel)
               If (Q139_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", g, Q139_SidelitePanel_SidelitePrestigeMouldingStyle)
               ' The group name is repeated in every call, so a renamed group must be changed in
               ' all sixteen lines as well as in the QuestionGroups lookup above.
               If (Q141_SidelitePanel_SidelitePrestigeMouldingInstallation Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Installation", g, Q141_SidelitePanel_SidelitePrestigeMouldingInstallation)
           End If

           ' Answer copy: it runs after both lookup passes and only for questions that were found.
           ' A question missing from both windows leaves its QV field unchanged rather than
           ' clearing it, so the field may still hold an answer from an earlier call.
           If (Q9_SidelitePanel_SideliteCustomSlabMadeToOrder IsNot Nothing) Then QV9_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = Q9_SidelitePanel_SideliteCustomSlabMadeToOrder.CurrentAnswerBackendName
           If (Q33_SidelitePanel_SteelSideliteStyle IsNot Nothing) Then QV33_SidelitePanel_SteelSideliteStyleAnswer = Q33_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
           If (Q109_SidelitePanel_SideliteGlassFamily IsNot Nothing) Then QV109_SidelitePanel_SideliteGlassFamilyAnswer = Q109_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
           If (Q110_SidelitePanel_SideliteStandardGlazingMethod IsNot Nothing) Then QV110_SidelitePanel_SideliteStandardGlazingMethodAnswer = Q110_SidelitePanel_SideliteStandardGlazingMethod.CurrentAnswerBackendName
           If (Q111_SidelitePanel_SideliteStandardGlazingType IsNot Nothing) Then QV111_SidelitePanel_SideliteStandardGlazingTypeAnswer = Q111_SidelitePanel_SideliteStandardGlazingType.CurrentAnswerBackendName
           If (Q112_SidelitePanel_SideliteStandardGlassStrength IsNot Nothing) Then QV112_SidelitePanel_SideliteStandardGlassStrengthAnswer = Q112_SidelitePanel_SideliteStandardGlassStrength.CurrentAnswerBackendName
           If (Q113_SidelitePanel_SideliteEnergeticGlass IsNot Nothing) Then QV113_SidelitePanel_SideliteEnergeticGlassAnswer = Q113_SidelitePanel_SideliteEnergeticGlass.CurrentAnswerBackendName
           If (Q122_SidelitePanel_SideliteGlassSize IsNot Nothing) Then QV122_SidelitePanel_SideliteGlassSizeAnswer = Q122_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
           If (Q124_SidelitePanel_SideliteGlassMoulding IsNot Nothing) Then QV124_SidelitePanel_SideliteGlassMouldingAnswer = Q124_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
           If (Q126_SidelitePanel_SideliteCustomGlassCutOutLocation IsNot Nothing) Then QV126_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer = Q126_SidelitePanel_SideliteCustomGlassCutOutLocation.CurrentAnswerBackendName
           If (Q128_SidelitePanel_SideliteGlassQuantity IsNot Nothing) Then QV128_SidelitePanel_SideliteGlassQuantityAnswer = Q128_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
           If (Q132_SidelitePanel_FiberglassSideliteTexture IsNot Nothing) Then QV132_SidelitePanel_FiberglassSideliteTextureAnswer = Q132_SidelitePanel_FiberglassSideliteTexture.CurrentAnswerBackendName
           If (Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption IsNot Nothing) Then QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption.CurrentAnswerBackendName
           If (Q137_SidelitePanel_SideliteExecutivePanel IsNot Nothing) Then QV137_SidelitePanel_SideliteExecutivePanelAnswer = Q137_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
           If (Q139_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing) Then QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = Q139_SidelitePanel_SidelitePrestigeMouldingStyle.CurrentAnswerBackendName
           ' The copied value is a snapshot taken now. A later change of the question's answer
           ' does not reach the QV field until this method runs again.
           If (Q141_SidelitePanel_SidelitePrestigeMouldingInstallation IsNot Nothing) Then QV141_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer = Q141_SidelitePanel_SidelitePrestigeMouldingInstallation.CurrentAnswerBackendName
       End Sub

       ''' <summary>
       ''' Same three-pass routine as InitQuestions3, applied to the fourteen questions of the "Unit
       ''' Type" group and their QV answer fields.
       ''' </summary>
       <JitInPKCachingAttribute()> _
       Private Sub InitQuestions4()
           ' Exits before any group or question lookup, so a call made before oWindow exists
           ' leaves Group12 and all Unit Type fields as they were.
           If (oWindow Is Nothing) Then Exit Sub
           ' A Nothing group skips the local assignments below, leaving the Q fields to the parent
           ' pass only when they are already Nothing.
           Group12_UnitType = oWindow.QuestionGroups("Unit Type")
           If (Group12_UnitType IsNot Nothing) Then
               ' "Operation / Venting" and "Configuration Operation / Venting" (below) are
               ' separate keys, spaces and slash included; each binds its own field.
               Q13_UnitType_OperationVenting = Group12_UnitType.Questions("Operation / Venting")
               Q15_UnitType_DirectSetSideliteOptions = Group12_UnitType.Questions("Direct Set Sidelite Options")
               Q16_UnitType_ConfigurationOperationVenting = Group12_UnitType.Questions("Configuration Operation / Venting")
               Q26_UnitType_SwingOrientation = Group12_UnitType.Questions("Swing Orientation")
               Q39_UnitType_CommodityDoor = Group12_UnitType.Questions("Commodity Door")
               Q75_UnitType_SlabMaterial = Group12_UnitType.Questions("Slab Material")
               Q84_UnitType_MullingConstructionMethod = Group12_UnitType.Questions("Mulling Construction Method")
               Q91_UnitType_FiberglassDoorManufacturer = Group12_UnitType.Questions("Fiberglass Door Manufacturer")
               ' The group and this question share the name "Unit Type", so the same string is
               ' both the group key above and the question key here.
               Q121_UnitType_UnitType = Group12_UnitType.Questions("Unit Type")
               Q130_UnitType_FireRatedDoor = Group12_UnitType.Questions("Fire Rated Door")
               Q145_UnitType_AssembledSidelite = Group12_UnitType.Questions("Assembled Sidelite")
               Q146_UnitType_TemplateRequired = Group12_UnitType.Questions("Template Required")
               Q149_UnitType_MastergrainFrame = Group12_UnitType.Questions("Mastergrain Frame")
               Q152_UnitType_FiberglassDoorTexture = Group12_UnitType.Questions("Fiberglass Door Texture")
           End If

           ' As in the sidelite routine, only fields left Nothing by the local pass are looked up
           ' on the parent window.
           If (oWindow.ParentWindow IsNot Nothing) Then
               ' Receives the group argument of each FindQuestion call; it is shared by all
               ' fourteen calls and not read afterwards.
               Dim g As QuestionGroup = Nothing
               If (Q13_UnitType_OperationVenting Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", g, Q13_UnitType_OperationVenting)
               If (Q15_UnitType_DirectSetSideliteOptions Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", g, Q15_UnitType_DirectSetSideliteOptions)
               If (Q16_UnitType_ConfigurationOperationVenting Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Configuration Operation / Venting", g, Q16_UnitType_ConfigurationOperationVenting)
               If (Q26_UnitType_SwingOrientation Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", g, Q26_UnitType_SwingOrientation)
               If (Q39_UnitType_CommodityDoor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", g, Q39_UnitType_CommodityDoor)
               If (Q75_UnitType_SlabMaterial Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", g, Q75_UnitType_SlabMaterial)
               If (Q84_UnitType_MullingConstructionMethod Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", g, Q84_UnitType_MullingConstructionMethod)
               If (Q91_UnitType_FiberglassDoorManufacturer Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Manufacturer", g, Q91_UnitType_FiberglassDoorManufacturer)
               ' Both FindQuestion arguments are "Unit Type": the first names the group, the
               ' second names the question within it.
               If (Q121_UnitType_UnitType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", g, Q121_UnitType_UnitType)
               If (Q130_UnitType_FireRatedDoor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Fire Rated Door", g, Q130_UnitType_FireRatedDoor)
               If (Q145_UnitType_AssembledSidelite Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembled Sidelite", g, Q145_UnitType_AssembledSidelite)
               If (Q146_UnitType_TemplateRequired Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Template Required", g, Q146_UnitType_TemplateRequired)
               If (Q149_UnitType_MastergrainFrame Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", g, Q149_UnitType_MastergrainFrame)
               ' After this line a field is Nothing only if neither this window nor the parent
               ' supplied the question. Code that reads the Q fields directly still needs its own
               ' Nothing check.
               If (Q152_UnitType_FiberglassDoorTexture Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Texture", g, Q152_UnitType_FiberglassDoorTexture)
           End If

           ' Copies answers only for questions bound by either pass. Example: if Q13 came from the
           ' parent, QV13 takes the parent question's backend answer name. If Q13 is still
           ' Nothing, QV13 keeps its previous value.
           If (Q13_UnitType_OperationVenting IsNot Nothing) Then QV13_UnitType_OperationVentingAnswer = Q13_UnitType_OperationVenting.CurrentAnswerBackendName
           If (Q15_UnitType_DirectSetSideliteOptions IsNot Nothing) Then QV15_UnitType_DirectSetSideliteOptionsAnswer = Q15_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
           If (Q16_UnitType_ConfigurationOperationVenting IsNot Nothing) Then QV16_UnitType_ConfigurationOperationVentingAnswer = Q16_UnitType_ConfigurationOperationVenting.CurrentAnswerBackendName
           If (Q26_UnitType_SwingOrientation IsNot Nothing) Then QV26_UnitType_SwingOrientationAnswer = Q26_UnitType_SwingOrientation.CurrentAnswerBackendName
           If (Q39_UnitType_CommodityDoor IsNot Nothing) Then QV39_UnitType_CommodityDoorAnswer = Q39_UnitType_CommodityDoor.CurrentAnswerBackendName
           If (Q75_UnitType_SlabMaterial IsNot Nothing) Then QV75_UnitType_SlabMaterialAnswer = Q75_UnitType_SlabMaterial.CurrentAnswerBackendName
           If (Q84_UnitType_MullingConstructionMethod IsNot Nothing) Then QV84_UnitType_MullingConstructionMethodAnswer = Q84_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
           If (Q91_UnitType_FiberglassDoorManufacturer IsNot Nothing) Then QV91_UnitType_FiberglassDoorManufacturerAnswer = Q91_UnitType_FiberglassDoorManufacturer.CurrentAnswerBackendName
           If (Q121_UnitType_UnitType IsNot Nothing) Then QV121_UnitType_UnitTypeAnswer = Q121_UnitType_UnitType.CurrentAnswerBackendName
           If (Q130_UnitType_FireRatedDoor IsNot Nothing) Then QV130_UnitType_FireRatedDoorAnswer = Q130_UnitType_FireRatedDoor.CurrentAnswerBackendName
           If (Q145_UnitType_AssembledSidelite IsNot Nothing) Then QV145_UnitType_AssembledSideliteAnswer = Q145_UnitType_AssembledSidelite.CurrentAnswerBackendName
           If (Q146_UnitType_TemplateRequired IsNot Nothing) Then QV146_UnitType_TemplateRequiredAnswer = Q146_UnitType_TemplateRequired.CurrentAnswerBackendName
           If (Q149_UnitType_MastergrainFrame IsNot Nothing) Then QV149_UnitType_MastergrainFrameAnswer = Q149_UnitType_MastergrainFrame.CurrentAnswerBackendName
           ' After this copy, the Unit Type answer fields reflect the answers as they stood at
           ' this call; rerun the method to pick up later changes.
           If (Q152_UnitType_FiberglassDoorTexture IsNot Nothing) Then QV152_UnitType_FiberglassDoorTextureAnswer = Q152_UnitType_FiberglassDoorTexture.CurrentAnswerBackendName
       End Sub

   End Class

End Class
