' Connects a window's glass-related question objects and their current answers to fields of the
' nested WindowInfo_WNF class, for use by question-filtering logic. InitQuestions3 first searches
' the window's own "Glass" question group by display name. For any question not found there, it
' asks the parent window, if there is one. It then reads the backend answer name of seven of the
' resolved questions into answer fields. The window reference must be set before this runs, and
' the answers reflect the moment of the call.
Option Strict Off
Option Explicit On
Imports WeltaRia.AskSearchInterpretLibrary.NumericalExtensions
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.CommonLibrary
Partial Public Class GeneratedScript_WindowQuestionFiltering
	Inherits NonCS_WindowQuestionFiltering

#Region "WindowInfo_WNF class"
	Private Partial Class WindowInfo_WNF
		#Region "Initialization"
		
        ''' <summary>
        ''' Has three stages in a fixed order: local lookup, then parent fallback, then answer
        ''' capture. The answer capture has to come last so it can see questions that were found
        ''' only on the parent.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions3()
            ' With no window, the method returns at once and every question and answer field keeps
            ' whatever value it already had.
            If oWindow Is Nothing Then Return
            ' The group is looked up by the literal name "Glass". If it is absent, the block below
            ' is skipped and the parent fallback becomes the only source for the question fields.
            Group17_Glass = oWindow.QuestionGroups("Glass")
            If Group17_Glass IsNot Nothing Then
                ' Each question is fetched by its display text, so renaming a question in the
                ' window definition breaks the binding without any compile-time error.
                Q18_Glass_GlassType = Group17_Glass.Questions("Glass Type")
                ' Q277 and Q279 use the same name "Glazing Method", so both end up holding
                ' whatever single lookup result that name gives.
                Q277_Glass_GlazingMethod = Group17_Glass.Questions("Glazing Method")
                Q279_Glass_GlazingMethod = Group17_Glass.Questions("Glazing Method")
                Q280_Glass_GlassStrength = Group17_Glass.Questions("Glass Strength")
                Q281_Glass_ExteriorPanelGlassThickness = Group17_Glass.Questions("Exterior Panel Glass Thickness")
                Q282_Glass_InteriorPanelGlassThickness = Group17_Glass.Questions("Interior Panel Glass Thickness")
                ' Q283 and Q287 share "Exterior Panel Glass Type", and Q284/Q285 share "Exterior
                ' Panel Glass Purchasing", so each pair gets the same lookup result.
                Q283_Glass_ExteriorPanelGlassType = Group17_Glass.Questions("Exterior Panel Glass Type")
                Q284_Glass_ExteriorPanelGlassPurchasing = Group17_Glass.Questions("Exterior Panel Glass Purchasing")
                Q285_Glass_ExteriorPanelGlassPurchasing = Group17_Glass.Questions("Exterior Panel Glass Purchasing")
                Q286_Glass_ExteriorPanelGlassScrapAmount = Group17_Glass.Questions("Exterior Panel Glass Scrap Amount")
                Q287_Glass_ExteriorPanelGlassType = Group17_Glass.Questions("Exterior Panel Glass Type")
                ' Interior panel fields repeat the same pairing: Q288/Q292 share "Interior Panel
                ' Glass Type" and Q289/Q290 share "Interior Panel Glass Purchasing".
                Q288_Glass_InteriorPanelGlassType = Group17_Glass.Questions("Interior Panel Glass Type")
                Q289_Glass_InteriorPanelGlassPurchasing = Group17_Glass.Questions("Interior Panel Glass Purchasing")
                Q290_Glass_InteriorPanelGlassPurchasing = Group17_Glass.Questions("Interior Panel Glass Purchasing")
                Q291_Glass_InteriorPanelGlassScrapAmount = Group17_Glass.Questions("Interior Panel Glass Scrap Amount")
                Q292_Glass_InteriorPanelGlassType = Group17_Glass.Questions("Interior Panel Glass Type")
                Q293_Glass_DMAGlassVintage = Group17_Glass.Questions("DMA Glass Vintage")
                ' Q297 and Q298 both look up "Glass Purchasing".
                Q297_Glass_GlassPurchasing = Group17_Glass.Questions("Glass Purchasing")
                Q298_Glass_GlassPurchasing = Group17_Glass.Questions("Glass Purchasing")
                Q299_Glass_GlassScrapAmount = Group17_Glass.Questions("Glass Scrap Amount")
                Q301_Glass_CustomColorType = Group17_Glass.Questions("Custom Color Type")
            End If
            ' The fallback runs only when a parent window exists. A child window with no parent
            ' relies entirely on its own "Glass" group.
            If oWindow.ParentWindow IsNot Nothing Then
                ' tempGroup is a shared scratch argument for every FindQuestion call below, and
                ' its value is not read afterwards in this method.
                Dim tempGroup As WeltaRia.QuestionGroup = Nothing
                ' Each field is filled from the parent only while it is still Nothing. A question
                ' found in the window's own group therefore always takes precedence over the
                ' parent's question with the same name.
                If Q18_Glass_GlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", tempGroup, Q18_Glass_GlassType)
                If Q277_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", tempGroup, Q277_Glass_GlazingMethod)
                If Q279_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", tempGroup, Q279_Glass_GlazingMethod)
                If Q280_Glass_GlassStrength Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glass Strength", tempGroup, Q280_Glass_GlassStrength)
                If Q281_Glass_ExteriorPanelGlassThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Thickness", tempGroup, Q281_Glass_ExteriorPanelGlassThickness)
                If Q282_Glass_InteriorPanelGlassThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Thickness", tempGroup, Q282_Glass_InteriorPanelGlassThickness)
                If Q283_Glass_ExteriorPanelGlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", tempGroup, Q283_Glass_ExteriorPanelGlassType)
                If Q284_Glass_ExteriorPanelGlassPurchasing Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Purchasing", tempGroup, Q284_Glass_ExteriorPanelGlassPurchasing)
                If Q285_Glass_ExteriorPanelGlassPurchasing Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Purchasing", tempGroup, Q285_Glass_ExteriorPanelGlassPurchasing)
                If Q286_Glass_ExteriorPanelGlassScrapAmount Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Scrap Amount", tempGroup, Q286_Glass_ExteriorPanelGlassScrapAmount)
                If Q287_Glass_ExteriorPanelGlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", tempGroup, Q287_Glass_ExteriorPanelGlassType)
                If Q288_Glass_InteriorPanelGlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", tempGroup, Q288_Glass_InteriorPanelGlassType)
                If Q289_Glass_InteriorPanelGlassPurchasing Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Purchasing", tempGroup, Q289_Glass_InteriorPanelGlassPurchasing)
                If Q290_Glass_InteriorPanelGlassPurchasing Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Purchasing", tempGroup, Q290_Glass_InteriorPanelGlassPurchasing)
                If Q291_Glass_InteriorPanelGlassScrapAmount Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Scrap Amount", tempGroup, Q291_Glass_InteriorPanelGlassScrapAmount)
                If Q292_Glass_InteriorPanelGlassType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", tempGroup, Q292_Glass_InteriorPanelGlassType)
                If Q293_Glass_DMAGlassVintage Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "DMA Glass Vintage", tempGroup, Q293_Glass_DMAGlassVintage)
                If Q297_Glass_GlassPurchasing Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glass Purchasing", tempGroup, Q297_Glass_GlassPurchasing)
                If Q298_Glass_GlassPurchasing Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glass Purchasing", tempGroup, Q298_Glass_GlassPurchasing)
                If Q299_Glass_GlassScrapAmount Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glass Scrap Amount", tempGroup, Q299_Glass_GlassScrapAmount)
                If Q301_Glass_CustomColorType Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Custom Color Type", tempGroup, Q301_Glass_CustomColorType)
            End If

            ' An answer is captured only for a question that was resolved. If the question is
            ' missing, its QV field is left unchanged rather than cleared.
            If Q18_Glass_GlassType IsNot Nothing Then QV18_Glass_GlassTypeAnswer = Q18_Glass_GlassType.CurrentAnswerBackendName
            ' Of the glazing-method pair, only Q279 has its answer stored; Q277 holds the question
            ' but gets no answer field here.
            If Q279_Glass_GlazingMethod IsNot Nothing Then QV279_Glass_GlazingMethodAnswer = Q279_Glass_GlazingMethod.CurrentAnswerBackendName
            ' For each duplicated pair, the answer is taken from the higher-numbered field: Q285,
            ' Q287, Q290, Q292 and Q298. Because pair members come from the same lookup, this
            ' reads the same question as its partner.
            If Q285_Glass_ExteriorPanelGlassPurchasing IsNot Nothing Then QV285_Glass_ExteriorPanelGlassPurchasingAnswer = Q285_Glass_ExteriorPanelGlassPurchasing.CurrentAnswerBackendName
            If Q287_Glass_ExteriorPanelGlassType IsNot Nothing Then QV287_Glass_ExteriorPanelGlassTypeAnswer = Q287_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            If Q290_Glass_InteriorPanelGlassPurchasing IsNot Nothing Then QV290_Glass_InteriorPanelGlassPurchasingAnswer = Q290_Glass_InteriorPanelGlassPurchasing.CurrentAnswerBackendName
            If Q292_Glass_InteriorPanelGlassType IsNot Nothing Then QV292_Glass_InteriorPanelGlassTypeAnswer = Q292_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            ' These answer fields hold the values at the time of this call. A later change to a
            ' question's answer reaches them only when InitQuestions3 runs again.
            If Q298_Glass_GlassPurchasing IsNot Nothing Then QV298_Glass_GlassPurchasingAnswer = Q298_Glass_GlassPurchasing.CurrentAnswerBackendName
        End Sub

        #End Region
    End Class
#End Region
End Class
