' Caches references to the questions of a window's "Parts" and "Sidelite Panel" groups in fields
' of the nested WindowInfo_WNF class, and records the current backend answer name of selected list
' questions in matching QV fields. Each InitQuestions method runs the same three steps in order:
' look questions up by name in the window's own group, fill any field still Nothing from the
' parent window through FindQuestion, then copy answers from the resolved questions. The fields
' are shared state of WindowInfo_WNF, and oWindow must be set before either method runs. Option
' Strict Off allows late binding and implicit narrowing conversions in this file.
Option Strict Off
Imports WeltaRia
Imports System.Collections.Generic
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering
    Private Partial Class WindowInfo_WNF
        ''' <summary>
        ''' Resolves the "Parts" group and its "Search Results" and "Part_PTODesc" questions, then
        ''' stores the "Search Results" answer in QV427_Parts_SearchResultsAnswer. The answer copy
        ''' runs last so that it also sees a question found only through the parent window; moved
        ''' before the fallback, it would leave QV427 at its earlier value whenever the question
        ''' lives only in the parent.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions5()
            ' With no window there is nothing to search, so every field keeps the value it had
            ' before this call, including values set by an earlier successful call.
            If (oWindow Is Nothing) Then Return
            ' The group is stored even when the lookup gives Nothing; the check below then skips
            ' the local question lookups, so the question fields keep their previous values and
            ' only the parent fallback can fill them.
            Group21_Parts = oWindow.QuestionGroups("Parts")
            If (Not Group21_Parts Is Nothing) Then
                ' Question names are matched as full display strings, spaces included, so this
                ' text must equal the question's name in the group.
                Q427_Parts_SearchResults = Group21_Parts.Questions("Search Results")
                Q428_Parts_Part_PTODesc = Group21_Parts.Questions("Part_PTODesc")
            End If
            ' The fallback works per question: a field is filled from the parent only while it is
            ' still Nothing, so a question found in this window's own group takes precedence over
            ' the parent's question of the same names.
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' g only receives the group argument that FindQuestion takes; nothing reads it
                ' afterwards, and the same variable serves every call below.
                Dim g As QuestionGroup = Nothing
                ' Example: on a first call where this window has no "Parts" group but the parent
                ' does, Group21_Parts is Nothing, the local lookups are skipped, Q427 is still
                ' Nothing, and this call fills it from the parent's "Parts" group.
                If (Q427_Parts_SearchResults Is Nothing) Then oWindow.ParentWindow.FindQuestion("Parts", "Search Results", g, Q427_Parts_SearchResults)
                ' The group and question names here must stay spelled exactly as in the local
                ' lookup for the same field, or the two paths would resolve different questions.
                If (Q428_Parts_Part_PTODesc Is Nothing) Then oWindow.ParentWindow.FindQuestion("Parts", "Part_PTODesc", g, Q428_Parts_Part_PTODesc)
            End If

            ' list question with updated answer list
            If Not Q427_Parts_SearchResults Is Nothing Then QV427_Parts_SearchResultsAnswer = Q427_Parts_SearchResults.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Same three-step pattern for the "Sidelite Panel" group. Several fields are looked up
        ''' under the same question name (Q55 and Q66, Q67 and Q184, Q33 and Q426, Q138 and Q141,
        ''' Q142 and Q143, Q157 and Q358, Q167 and Q168, Q174 and Q177), so each pair receives the
        ''' result of the same lookup; in every pair only the higher-numbered field has its answer
        ''' copied at the end.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions6()
            ' Returning here also skips the answer copies below, so every QV field keeps whatever
            ' it held from an earlier call.
            If (oWindow Is Nothing) Then Return
            ' If this group is missing, every Sidelite question field keeps its prior value and
            ' only the fallback block can fill it.
            Group23_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Not Group23_SidelitePanel Is Nothing) Then
                ' Each field's string here must match the question name used in its fallback call
                ' below, so the local and parent paths resolve the same question.
                Q24_SidelitePanel_FiberglassSideliteManufacturer = Group23_SidelitePanel.Questions("Fiberglass Sidelite Manufacturer")
                Q33_SidelitePanel_SideliteGlassMoulding = Group23_SidelitePanel.Questions("Sidelite Glass Moulding")
                Q38_SidelitePanel_FiberglassSideliteStyle = Group23_SidelitePanel.Questions("Fiberglass Sidelite Style")
                Q39_SidelitePanel_FiberglassSideliteTexture = Group23_SidelitePanel.Questions("Fiberglass Sidelite Texture")
                Q55_SidelitePanel_SideliteGlassFamily = Group23_SidelitePanel.Questions("Sidelite Glass Family")
                Q65_SidelitePanel_SideliteGlassSize = Group23_SidelitePanel.Questions("Sidelite Glass Size")
                ' Looked up under the same name as Q55 two lines above, so both fields hold the
                ' same question.
                Q66_SidelitePanel_SideliteGlassFamily = Group23_SidelitePanel.Questions("Sidelite Glass Family")
                Q67_SidelitePanel_SideliteCustomGlassCutOutLocation = Group23_SidelitePanel.Questions("Sidelite Custom Glass Cut-Out Location")
                Q122_SidelitePanel_SideliteVerreSelectGlassName = Group23_SidelitePanel.Questions("Sidelite Verre Select Glass Name")
                Q131_SidelitePanel_SideliteNovatechGlassName = Group23_SidelitePanel.Questions("Sidelite Novatech Glass Name")
                Q132_SidelitePanel_SideliteTrimliteGlassName = Group23_SidelitePanel.Questions("Sidelite Trimlite Glass Name")
                Q133_SidelitePanel_SideliteSpecialtyGlassName = Group23_SidelitePanel.Questions("Sidelite Specialty Glass Name")
                Q134_SidelitePanel_SideliteVitreArtGlassName = Group23_SidelitePanel.Questions("Sidelite Vitre-Art Glass Name")
                Q135_SidelitePanel_SideliteODLGlassName = Group23_SidelitePanel.Questions("Sidelite ODL Glass Name")
                Q136_SidelitePanel_SideliteFusionGlassName = Group23_SidelitePanel.Questions("Sidelite Fusion Glass Name")
                Q138_SidelitePanel_SideliteStandardGlazingMethod = Group23_SidelitePanel.Questions("Sidelite Standard Glazing Method")
                ' Same name as Q138 on the line above; of the two, only Q141 has its answer
                ' copied.
                Q141_SidelitePanel_SideliteStandardGlazingMethod = Group23_SidelitePanel.Questions("Sidelite Standard Glazing Method")
                Q142_SidelitePanel_SideliteStandardGlazingType = Group23_SidelitePanel.Questions("Sidelite Standard Glazing Type")
                Q143_SidelitePanel_SideliteStandardGlazingType = Group23_SidelitePanel.Questions("Sidelite Standard Glazing Type")
                Q144_SidelitePanel_CustomSideliteGlassDescription = Group23_SidelitePanel.Questions("Custom Sidelite Glass Description")
                Q148_SidelitePanel_SideliteStandardGlassStrength = Group23_SidelitePanel.Questions("Sidelite Standard Glass Strength")
                Q152_SidelitePanel_SideliteCustomGlassSize = Group23_SidelitePanel.Questions("Sidelite Custom Glass Size")
                Q153_SidelitePanel_SideliteCustomGlassHeight = Group23_SidelitePanel.Questions("Sidelite Custom Glass Height")
                Q154_SidelitePanel_SideliteCamingOptions = Group23_SidelitePanel.Questions("Sidelite Caming Options")
                Q157_SidelitePanel_SideliteEnergeticGlass = Group23_SidelitePanel.Questions("Sidelite Energetic Glass")
                Q159_SidelitePanel_SideliteGlassQuantity = Group23_SidelitePanel.Questions("Sidelite Glass Quantity")
                Q165_SidelitePanel_SteelSideliteStyle = Group23_SidelitePanel.Questions("Steel Sidelite Style")
                Q167_SidelitePanel_SidelitePrestigeMouldingStyle = Group23_SidelitePanel.Questions("Sidelite Prestige Moulding Style")
                ' Same name as Q167; only Q168 has its answer copied.
                Q168_SidelitePanel_SidelitePrestigeMouldingStyle = Group23_SidelitePanel.Questions("Sidelite Prestige Moulding Style")
                Q169_SidelitePanel_SidelitePrestigeMouldingInstallation = Group23_SidelitePanel.Questions("Sidelite Prestige Moulding Installation")
                Q174_SidelitePanel_SideliteExecutivePanel = Group23_SidelitePanel.Questions("Sidelite Executive Panel")
                Q176_SidelitePanel_SideliteDynastieMouldingInstallationOption = Group23_SidelitePanel.Questions("Sidelite Dynastie Moulding Installation Option")
                ' Same name as Q174; only Q177 has its answer copied.
                Q177_SidelitePanel_SideliteExecutivePanel = Group23_SidelitePanel.Questions("Sidelite Executive Panel")
                Q178_SidelitePanel_SideliteCustomExecutivePanel = Group23_SidelitePanel.Questions("Sidelite Custom Executive Panel")
                Q184_SidelitePanel_SideliteCustomGlassCutOutLocation = Group23_SidelitePanel.Questions("Sidelite Custom Glass Cut-Out Location")
                Q185_SidelitePanel_SideliteCutOutLocationfromTopedgeofslab = Group23_SidelitePanel.Questions("Sidelite Cut-Out Location from Top edge of slab")
                Q188_SidelitePanel_SideliteCustomSlabMadeToOrder = Group23_SidelitePanel.Questions("Sidelite Custom Slab Made To Order")
                Q358_SidelitePanel_SideliteEnergeticGlass = Group23_SidelitePanel.Questions("Sidelite Energetic Glass")
                Q415_SidelitePanel_SideliteConstructionSlabInstalled = Group23_SidelitePanel.Questions("Sidelite Construction Slab Installed")
                Q422_SidelitePanel_SideliteSweepIncluded = Group23_SidelitePanel.Questions("Sidelite Sweep Included")
                Q423_SidelitePanel_SidelitePanelNeeded = Group23_SidelitePanel.Questions("Sidelite Panel Needed")
                Q426_SidelitePanel_SideliteGlassMoulding = Group23_SidelitePanel.Questions("Sidelite Glass Moulding")
                Q440_SidelitePanel_SideliteGlassCode = Group23_SidelitePanel.Questions("Sidelite Glass Code")
            End If
            ' On a repeat call, a field filled earlier from the parent is overwritten by the local
            ' lookup when the local group exists, but is kept unchanged when the group is missing,
            ' because it is no longer Nothing and the fallback skips it.
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim g As QuestionGroup = Nothing
                If (Q24_SidelitePanel_FiberglassSideliteManufacturer Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Fiberglass Sidelite Manufacturer", g, Q24_SidelitePanel_FiberglassSideliteManufacturer)
                If (Q33_SidelitePanel_SideliteGlassMoulding Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", g, Q33_SidelitePanel_SideliteGlassMoulding)
                If (Q38_SidelitePanel_FiberglassSideliteStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Fiberglass Sidelite Style", g, Q38_SidelitePanel_FiberglassSideliteStyle)
                If (Q39_SidelitePanel_FiberglassSideliteTexture Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Fiberglass Sidelite Texture", g, Q39_SidelitePanel_FiberglassSideliteTexture)
                If (Q55_SidelitePanel_SideliteGlassFamily Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", g, Q55_SidelitePanel_SideliteGlassFamily)
                If (Q65_SidelitePanel_SideliteGlassSize Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", g, Q65_SidelitePanel_SideliteGlassSize)
                ' Searched under the same name as Q55; when both were Nothing, both are filled
                ' from the same question in the parent's group.
                If (Q66_SidelitePanel_SideliteGlassFamily Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", g, Q66_SidelitePanel_SideliteGlassFamily)
                If (Q67_SidelitePanel_SideliteCustomGlassCutOutLocation Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Glass Cut-Out Location", g, Q67_SidelitePanel_SideliteCustomGlassCutOutLocation)
                If (Q122_SidelitePanel_SideliteVerreSelectGlassName Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Verre Select Glass Name", g, Q122_SidelitePanel_SideliteVerreSelectGlassName)
                If (Q131_SidelitePanel_SideliteNovatechGlassName Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Novatech Glass Name", g, Q131_SidelitePanel_SideliteNovatechGlassName)
                If (Q132_SidelitePanel_SideliteTrimliteGlassName Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Trimlite Glass Name", g, Q132_SidelitePanel_SideliteTrimliteGlassName)
                If (Q133_SidelitePanel_SideliteSpecialtyGlassName Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Specialty Glass Name", g, Q133_SidelitePanel_SideliteSpecialtyGlassName)
                If (Q134_SidelitePanel_SideliteVitreArtGlassName Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Vitre-Art Glass Name", g, Q134_SidelitePanel_SideliteVitreArtGlassName)
                If (Q135_SidelitePanel_SideliteODLGlassName Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite ODL Glass Name", g, Q135_SidelitePanel_SideliteODLGlassName)
                If (Q136_SidelitePanel_SideliteFusionGlassName Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Fusion Glass Name", g, Q136_SidelitePanel_SideliteFusionGlassName)
                If (Q138_SidelitePanel_SideliteStandardGlazingMethod Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", g, Q138_SidelitePanel_SideliteStandardGlazingMethod)
                ' Searched under the same name as Q138, so Q141 resolves to the same parent
                ' question whenever both were Nothing.
                If (Q141_SidelitePanel_SideliteStandardGlazingMethod Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Method", g, Q141_SidelitePanel_SideliteStandardGlazingMethod)
                If (Q142_SidelitePanel_SideliteStandardGlazingType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Type", g, Q142_SidelitePanel_SideliteStandardGlazingType)
                If (Q143_SidelitePanel_SideliteStandardGlazingType Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Type", g, Q143_SidelitePanel_SideliteStandardGlazingType)
                If (Q144_SidelitePanel_CustomSideliteGlassDescription Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Custom Sidelite Glass Description", g, Q144_SidelitePanel_CustomSideliteGlassDescription)
                If (Q148_SidelitePanel_SideliteStandardGlassStrength Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glass Strength", g, Q148_SidelitePanel_SideliteStandardGlassStrength)
                If (Q152_SidelitePanel_SideliteCustomGlassSize Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Glass Size", g, Q152_SidelitePanel_SideliteCustomGlassSize)
                If (Q153_SidelitePanel_SideliteCustomGlassHeight Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Glass Height", g, Q153_SidelitePanel_SideliteCustomGlassHeight)
                If (Q154_SidelitePanel_SideliteCamingOptions Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Caming Options", g, Q154_SidelitePanel_SideliteCamingOptions)
                If (Q157_SidelitePanel_SideliteEnergeticGlass Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Energetic Glass", g, Q157_SidelitePanel_SideliteEnergeticGlass)
                If (Q159_SidelitePanel_SideliteGlassQuantity Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", g, Q159_SidelitePanel_SideliteGlassQuantity)
                If (Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", g, Q165_SidelitePanel_SteelSideliteStyle)
                If (Q167_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", g, Q167_SidelitePanel_SidelitePrestigeMouldingStyle)
                If (Q168_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", g, Q168_SidelitePanel_SidelitePrestigeMouldingStyle)
                If (Q169_SidelitePanel_SidelitePrestigeMouldingInstallation Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Installation", g, Q169_SidelitePanel_SidelitePrestigeMouldingInstallation)
                If (Q174_SidelitePanel_SideliteExecutivePanel Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", g, Q174_SidelitePanel_SideliteExecutivePanel)
                If (Q176_SidelitePanel_SideliteDynastieMouldingInstallationOption Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Dynastie Moulding Installation Option", g, Q176_SidelitePanel_SideliteDynastieMouldingInstallationOption)
                If (Q177_SidelitePanel_SideliteExecutivePanel Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", g, Q177_SidelitePanel_SideliteExecutivePanel)
                If (Q178_SidelitePanel_SideliteCustomExecutivePanel Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Executive Panel", g, Q178_SidelitePanel_SideliteCustomExecutivePanel)
                If (Q184_SidelitePanel_SideliteCustomGlassCutOutLocation Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Glass Cut-Out Location", g, Q184_SidelitePanel_SideliteCustomGlassCutOutLocation)
                If (Q185_SidelitePanel_SideliteCutOutLocationfromTopedgeofslab Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Cut-Out Location from Top edge of slab", g, Q185_SidelitePanel_SideliteCutOutLocationfromTopedgeofslab)
                If (Q188_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Slab Made To Order", g, Q188_SidelitePanel_SideliteCustomSlabMadeToOrder)
                ' Searched under the same name as Q157; this is the field whose answer is copied
                ' below.
                If (Q358_SidelitePanel_SideliteEnergeticGlass Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Energetic Glass", g, Q358_SidelitePanel_SideliteEnergeticGlass)
                If (Q415_SidelitePanel_SideliteConstructionSlabInstalled Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Construction Slab Installed", g, Q415_SidelitePanel_SideliteConstructionSlabInstalled)
                If (Q422_SidelitePanel_SideliteSweepIncluded Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Sweep Included", g, Q422_SidelitePanel_SideliteSweepIncluded)
                If (Q423_SidelitePanel_SidelitePanelNeeded Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Panel Needed", g, Q423_SidelitePanel_SidelitePanelNeeded)
                If (Q426_SidelitePanel_SideliteGlassMoulding Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", g, Q426_SidelitePanel_SideliteGlassMoulding)
                If (Q440_SidelitePanel_SideliteGlassCode Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Code", g, Q440_SidelitePanel_SideliteGlassCode)
            End If
            ' list question with updated answer list
            If Not Q38_SidelitePanel_FiberglassSideliteStyle Is Nothing Then QV38_SidelitePanel_FiberglassSideliteStyleAnswer = Q38_SidelitePanel_FiberglassSideliteStyle.CurrentAnswerBackendName
            ' Each copy is guarded on its own: a question that stayed Nothing after both lookups
            ' leaves its QV field untouched rather than clearing it, so that value may still come
            ' from an earlier call.
            If Not Q39_SidelitePanel_FiberglassSideliteTexture Is Nothing Then QV39_SidelitePanel_FiberglassSideliteTextureAnswer = Q39_SidelitePanel_FiberglassSideliteTexture.CurrentAnswerBackendName
            ' Example: if "Sidelite Glass Size" exists only in the parent window, Q65 is Nothing
            ' after the local lookup, gets filled by the fallback, and this line then reads its
            ' answer, which works only because the copies run after the fallback block.
            If Not Q65_SidelitePanel_SideliteGlassSize Is Nothing Then QV65_SidelitePanel_SideliteGlassSizeAnswer = Q65_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
            If Not Q66_SidelitePanel_SideliteGlassFamily Is Nothing Then QV66_SidelitePanel_SideliteGlassFamilyAnswer = Q66_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            If Not Q122_SidelitePanel_SideliteVerreSelectGlassName Is Nothing Then QV122_SidelitePanel_SideliteVerreSelectGlassNameAnswer = Q122_SidelitePanel_SideliteVerreSelectGlassName.CurrentAnswerBackendName
            If Not Q131_SidelitePanel_SideliteNovatechGlassName Is Nothing Then QV131_SidelitePanel_SideliteNovatechGlassNameAnswer = Q131_SidelitePanel_SideliteNovatechGlassName.CurrentAnswerBackendName
            If Not Q133_SidelitePanel_SideliteSpecialtyGlassName Is Nothing Then QV133_SidelitePanel_SideliteSpecialtyGlassNameAnswer = Q133_SidelitePanel_SideliteSpecialtyGlassName.CurrentAnswerBackendName
            If Not Q141_SidelitePanel_SideliteStandardGlazingMethod Is Nothing Then QV141_SidelitePanel_SideliteStandardGlazingMethodAnswer = Q141_SidelitePanel_SideliteStandardGlazingMethod.CurrentAnswerBackendName
            ' Q143 rather than Q142 is copied, though both were looked up as "Sidelite Standard
            ' Glazing Type".
            If Not Q143_SidelitePanel_SideliteStandardGlazingType Is Nothing Then QV143_SidelitePanel_SideliteStandardGlazingTypeAnswer = Q143_SidelitePanel_SideliteStandardGlazingType.CurrentAnswerBackendName
            If Not Q165_SidelitePanel_SteelSideliteStyle Is Nothing Then QV165_SidelitePanel_SteelSideliteStyleAnswer = Q165_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            If Not Q168_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing Then QV168_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = Q168_SidelitePanel_SidelitePrestigeMouldingStyle.CurrentAnswerBackendName
            If Not Q177_SidelitePanel_SideliteExecutivePanel Is Nothing Then QV177_SidelitePanel_SideliteExecutivePanelAnswer = Q177_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            If Not Q184_SidelitePanel_SideliteCustomGlassCutOutLocation Is Nothing Then QV184_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer = Q184_SidelitePanel_SideliteCustomGlassCutOutLocation.CurrentAnswerBackendName
            If Not Q358_SidelitePanel_SideliteEnergeticGlass Is Nothing Then QV358_SidelitePanel_SideliteEnergeticGlassAnswer = Q358_SidelitePanel_SideliteEnergeticGlass.CurrentAnswerBackendName
            If Not Q423_SidelitePanel_SidelitePanelNeeded Is Nothing Then QV423_SidelitePanel_SidelitePanelNeededAnswer = Q423_SidelitePanel_SidelitePanelNeeded.CurrentAnswerBackendName
            ' A question added to this group needs a local lookup, a fallback call and, if its
            ' answer is needed, a guarded copy here for its QV field to stay current.
            If Not Q426_SidelitePanel_SideliteGlassMoulding Is Nothing Then QV426_SidelitePanel_SideliteGlassMouldingAnswer = Q426_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
        End Sub
    End Class
End Class
