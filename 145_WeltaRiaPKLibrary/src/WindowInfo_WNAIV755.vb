' Declares the state kept for one AWindow: its series ID, a set of paired CFNotSet_/CF_ Boolean
' flags, Glass and Unit Type questions with their answer strings, and Call Width and Call Height
' dimensions with string answers. InitOtherFields copies the window's series ID into iSeriesID and
' does nothing when no window has been assigned. Each question and dimension field is paired with
' a value field named after it, following the same QV and DV naming pattern used for windows of
' other kinds.
Imports WeltaRia
Partial Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
    Partial Private Class WindowInfo_WNAIV755
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' No initialiser is given to any flag here, so every CFNotSet_ and CF_ field starts at the
        ''' Boolean default False.
        ''' </summary>
        Public CFNotSet_IsPartInTrackPoint754 As Boolean
        Public CF_IsPartInTrackPoint754 As Boolean
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public CFNotSet_IsInstLength79910 As Boolean
        Public CF_IsInstLength79910 As Boolean
        Public CFNotSet_ISINSTEND79923 As Boolean
        Public CF_ISINSTEND79923 As Boolean
        Public CFNotSet_IsInstLength79913 As Boolean
        Public CF_IsInstLength79913 As Boolean
        Public CFNotSet_IsInstLength79810 As Boolean
        Public CF_IsInstLength79810 As Boolean
        Public CFNotSet_ISINSTEND79823 As Boolean
        Public CF_ISINSTEND79823 As Boolean
        Public CFNotSet_IsInstLength79813 As Boolean
        Public CF_IsInstLength79813 As Boolean
        Public CFNotSet_ISINSTEND798Di89 As Boolean
        Public CF_ISINSTEND798Di89 As Boolean
        Public CFNotSet_ISINSTEND798366 As Boolean
        Public CF_ISINSTEND798366 As Boolean
        Public CFNotSet_ISINSTEND799366 As Boolean
        Public CF_ISINSTEND799366 As Boolean
        Public CFNotSet_ISINSTEND800366 As Boolean
        Public CF_ISINSTEND800366 As Boolean
        Public CFNotSet_IsInstLength80013 As Boolean
        Public CF_IsInstLength80013 As Boolean
        Public CFNotSet_IsInstLength80010 As Boolean
        Public CF_IsInstLength80010 As Boolean
        Public CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing As Boolean
        Public CF_isQuestVisibleGlassExteriorPanelGlassPurchasing As Boolean
        Public CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing As Boolean
        Public CF_isQuestVisibleGlassInteriorPanelGlassPurchasing As Boolean
        Public CFNotSet_isQuestVisibleGlassGlassPurchasing As Boolean
        Public CF_isQuestVisibleGlassGlassPurchasing As Boolean


        ''' <summary>
        ''' Each Question field has a matching QV string that holds that question's answer text.
        ''' </summary>
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q6_Glass_DMAGlassVintage As Question
        Public QV6_Glass_DMAGlassVintageAnswer As String
        Public Q7_Glass_ExteriorPanelGlassType As Question
        Public QV7_Glass_ExteriorPanelGlassTypeAnswer As String
        Public Q8_Glass_InteriorPanelGlassType As Question
        Public QV8_Glass_InteriorPanelGlassTypeAnswer As String
        Public Q9_Glass_GlassType As Question
        Public QV9_Glass_GlassTypeAnswer As String
        Public Q12_Glass_ExteriorPanelGlassPurchasing As Question
        Public QV12_Glass_ExteriorPanelGlassPurchasingAnswer As String
        Public Q13_Glass_InteriorPanelGlassPurchasing As Question
        Public QV13_Glass_InteriorPanelGlassPurchasingAnswer As String
        Public Q15_Glass_GlassPurchasing As Question
        Public QV15_Glass_GlassPurchasingAnswer As String

        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String
        Public Q14_UnitType_ShowAdditionalOptionsInternalOnly As Question
        Public QV14_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String

        ''' <summary>
        ''' Unlike the numeric Call Height values kept for other windows, both dimensions here pair
        ''' with a String answer.
        ''' </summary>
        Public D10_CallWidth As Dimension
        Public DV10_CallWidthAnswer As String

        Public D11_CallHeight As Dimension
        Public DV11_CallHeightAnswer As String


        <Global.WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' Without a window, iSeriesID keeps the Integer default of 0.
            If Me.oWindow Is Nothing Then Return


            ' This is the only field the method sets. The question and dimension fields are
            ' untouched here.
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub

    End Class

End Class
