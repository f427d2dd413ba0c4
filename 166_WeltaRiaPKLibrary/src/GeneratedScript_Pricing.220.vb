' Adds two PB8 price-modifier rules to the GeneratedScript_Pricing partial class, which derives
' from NonCS_Pricing. The first rule compares a window's base product type, configuration, and its
' Mastergrain frame and brickmould answers against a fixed set of cases. For each matching case it
' writes a fixed staining amount into the shared m_CommonPriceMods container and logs the same
' amount through AddPricingHistory. The second rule checks only the stain question and hands
' control to GeneratePriceMods_PB8_R77014 when that question has a real answer. The rule blocks
' run top to bottom, so when several brickmould blocks match, their calls reach m_CommonPriceMods
' and the history in the order they appear.
Imports System
Imports WeltaRia.DataAccessPKInterface
Imports WeltaRia.DatabaseAccessLayer
Imports WeltaRia.SessionInterface
Imports WeltaRia.PDAFramework
Imports System.Data.OleDb
Imports System.Math
Imports WeltaRia.Common
Imports WeltaRia.PricingDataAccessInterface
Imports WeltaRia.DataAccess
Imports WeltaRia.PKInterface

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "PB8 Price Methods"

    ''' <summary>
    ''' Runs eleven independent If blocks against winProps: six for "Staining - Frame" and five for
    ''' "Staining - Brickmould". Each block sets a flag, then assigns a literal amount, stores it
    ''' with SetPriceModValue and adds one history record. A block that does not match leaves both
    ''' m_CommonPriceMods and the history untouched. Only winProps is read; the amounts do not
    ''' depend on any size or quantity.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R77018(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        ' iPM is a 0/1 match flag. Each later block resets it to 0 before testing, and the first
        ' block relies on this initialiser instead.
        Dim iPM As Integer = 0
        ' dPMValue is shared by every block and is reset to 0.0 before each test, so a value from
        ' an earlier block never reaches a later call.
        Dim dPMValue As Single = 0.0

        ' All four tests must pass: dashboard base type, rectangle configuration, frame answer
        ' "Mastergrain Frame", and question 149 visible. AndAlso short-circuits, so IsVisible is
        ' only called when the first three tests are true.
        If (winProps.iBasePType = ProductTypes.TIS_DASHBOARD_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_RECTANGLE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) Then
            iPM = 1
        End If
        dPMValue = 0.0
        If iPM = 1 Then
            ' The literal goes to both calls below: as the price-mod value and, through the
            ' dStainingFrame copy, as the ninth argument of AddPricingHistory.
            dPMValue = 703
            'add the sf no value just the porportion
            Dim dStainingFrame As Single = dPMValue
            m_CommonPriceMods.SetPriceModValue("Staining - Frame", dPMValue)
            ' In every block of this method the four -1 arguments, "=" and False are identical.
            ' Only the name, the amount and the numeric id change, so each history record can be
            ' traced to one block (77016 here, 79737 to 79741 for the other frame blocks).
            AddPricingHistory("Staining - Frame", dPMValue, -1, -1, -1, -1, "=", 77016, dStainingFrame, False)
        End If

        'staining frame
        'TRAC CONF_MOD 
        'SHAPE SKETCH_CONF_MODIFIER CONF_MOD(UNIT_TYPE = 15, CONFIGURATION IS PICTURE)
        iPM = 0
        ' iBasePType and iPConf each hold one value at a time, and the six frame blocks cover
        ' distinct type/configuration pairs, so at most one of them fires for a window. For
        ' example, dashboard plus picture gives 1406.
        If (winProps.iBasePType = ProductTypes.TIS_DASHBOARD_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_PICTURE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) Then
            iPM = 1
        End If
        dPMValue = 0.0
        If iPM = 1 Then
            dPMValue = 1406
            'add the sf no value just the porportion
            Dim dStainingFrame As Single = dPMValue
            m_CommonPriceMods.SetPriceModValue("Staining - Frame", dPMValue)
            AddPricingHistory("Staining - Frame", dPMValue, -1, -1, -1, -1, "=", 79737, dStainingFrame, False)
        End If

        'staining frame
        'TRAC CONF_MOD 
        'SHAPE SKETCH_CONF_MODIFIER CONF_MOD(UNIT_TYPE = 15, CONFIGURATION IS BOTHBRAKETS)
        iPM = 0
        ' Dashboard with both brackets is the third dashboard case; it sets 2109 under the same
        ' "Staining - Frame" name.
        If (winProps.iBasePType = ProductTypes.TIS_DASHBOARD_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_BRACKETS AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) Then
            iPM = 1
        End If
        dPMValue = 0.0
        If iPM = 1 Then
            dPMValue = 2109
            'add the sf no value just the porportion
            Dim dStainingFrame As Single = dPMValue
            m_CommonPriceMods.SetPriceModValue("Staining - Frame", dPMValue)
            AddPricingHistory("Staining - Frame", dPMValue, -1, -1, -1, -1, "=", 79738, dStainingFrame, False)
        End If

        'staining frame
        'TRAC CONF_MOD 
        'SHAPE SKETCH_CONF_MODIFIER CONF_MOD(UNIT_TYPE = 10, CONFIGURATION IS RECTANGLE) OR CONF_MOD(UNIT_TYPE = 18, CONFIGURATION IS RECTANGLE) OR CONF_MOD(UNIT_TYPE = 11, CONFIGURATION IS RECTANGLE)
        iPM = 0
        ' Three base types share one rule here, written as three OrElse groups that each repeat
        ' the frame-answer and visibility tests. A double-hung, half-round or quarter-round
        ' rectangle window gets 1406.
        If (winProps.iBasePType = ProductTypes.TIS_DBL_HUNG_RECT_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_RECTANGLE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) OrElse (winProps.iBasePType = ProductTypes.TIS_HALFROUND_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_RECTANGLE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) OrElse (winProps.iBasePType = ProductTypes.TIS_QUARTERROUND_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_RECTANGLE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) Then
            iPM = 1
        End If
        dPMValue = 0.0
        If iPM = 1 Then
            dPMValue = 1406
            'add the sf no value just the porportion
            Dim dStainingFrame As Single = dPMValue
            m_CommonPriceMods.SetPriceModValue("Staining - Frame", dPMValue)
            AddPricingHistory("Staining - Frame", dPMValue, -1, -1, -1, -1, "=", 79739, dStainingFrame, False)
        End If

        'staining frame
        'TRAC CONF_MOD 
        'SHAPE SKETCH_CONF_MODIFIER CONF_MOD(UNIT_TYPE = 10, CONFIGURATION IS PICTURE) OR CONF_MOD(UNIT_TYPE = 18, CONFIGURATION IS PICTURE) OR CONF_MOD(UNIT_TYPE = 11, CONFIGURATION IS PICTURE)
        iPM = 0
        ' For the same three base types, the picture configuration gives 2812, logged under id
        ' 79740.
        If (winProps.iBasePType = ProductTypes.TIS_DBL_HUNG_RECT_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_PICTURE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) OrElse (winProps.iBasePType = ProductTypes.TIS_HALFROUND_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_PICTURE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) OrElse (winProps.iBasePType = ProductTypes.TIS_QUARTERROUND_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_PICTURE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) Then
            iPM = 1
        End If
        dPMValue = 0.0
        If iPM = 1 Then
            dPMValue = 2812
            'add the sf no value just the porportion
            Dim dStainingFrame As Single = dPMValue
            m_CommonPriceMods.SetPriceModValue("Staining - Frame", dPMValue)
            AddPricingHistory("Staining - Frame", dPMValue, -1, -1, -1, -1, "=", 79740, dStainingFrame, False)
        End If

        'staining frame
        'TRAC CONF_MOD 
        'SHAPE SKETCH_CONF_MODIFIER CONF_MOD(UNIT_TYPE = 10, CONFIGURATION IS BOTHBRAKETS) OR CONF_MOD(UNIT_TYPE = 18, CONFIGURATION IS BOTHBRAKETS) OR CONF_MOD(UNIT_TYPE = 11, CONFIGURATION IS BOTHBRAKETS)
        iPM = 0
        ' Brackets for these three types uses the same 2812 as picture, but logs under a separate
        ' id, 79741, so the two cases remain distinct in the history.
        If (winProps.iBasePType = ProductTypes.TIS_DBL_HUNG_RECT_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_BRACKETS AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) OrElse (winProps.iBasePType = ProductTypes.TIS_HALFROUND_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_BRACKETS AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) OrElse (winProps.iBasePType = ProductTypes.TIS_QUARTERROUND_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_BRACKETS AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) Then
            iPM = 1
        End If
        dPMValue = 0.0
        If iPM = 1 Then
            dPMValue = 2812
            'add the sf no value just the porportion
            Dim dStainingFrame As Single = dPMValue
            m_CommonPriceMods.SetPriceModValue("Staining - Frame", dPMValue)
            AddPricingHistory("Staining - Frame", dPMValue, -1, -1, -1, -1, "=", 79741, dStainingFrame, False)
        End If

        'staining brickmould
        'TRAC MULT CALC_PK(FE_ADD_BM_VIEW)
        'SHAPE SKETCH_PRICE_MOD PRICE_MOD((22) IS MASTERGRAIN_BRICKMOULD)
        iPM = 0
        ' This block tests only the question 22 answer and its visibility, not the base type,
        ' configuration or frame answer. It therefore fires for every window with Mastergrain
        ' Textured Brickmould, including windows that also match one of the four brickmould blocks
        ' below. A dashboard rectangle window has no later brickmould block, so it receives only
        ' this 228.
        If (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Mastergrain Textured Brickmould" AndAlso IsVisible(winProps.Q22_Frame_BrickmouldorNailFin)) Then
            iPM = 1
        End If
        dPMValue = 0.0
        If iPM = 1 Then
            dPMValue = 228
            'add the sf no value just the porportion
            Dim dStainingFrame As Single = dPMValue
            ' The brickmould amount goes under its own name, "Staining - Brickmould", separate
            ' from the frame name, so a window can carry both a frame amount and a brickmould
            ' amount.
            m_CommonPriceMods.SetPriceModValue("Staining - Brickmould", dPMValue)
            AddPricingHistory("Staining - Brickmould", dPMValue, -1, -1, -1, -1, "=", 77019, dStainingFrame, False)
        End If

        'staining brickmould
        'TRAC CONF_MOD 
        'SHAPE SKETCH_CONF_MODIFIER CONF_MOD(UNIT_TYPE = 15, CONFIGURATION IS PICTURE) AND PRICE_MOD((22) IS MASTERGRAIN_BRICKMOULD)
        iPM = 0
        ' This block requires the dashboard picture frame condition and the brickmould condition
        ' together. Any window matching it has already matched the 228 block, so SetPriceModValue
        ' receives "Staining - Brickmould" twice, first 228 and then 266, and the history gains
        ' two records (77019, then 79742).
        If (winProps.iBasePType = ProductTypes.TIS_DASHBOARD_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_PICTURE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Mastergrain Textured Brickmould" AndAlso IsVisible(winProps.Q22_Frame_BrickmouldorNailFin)) Then
            iPM = 1
        End If
        dPMValue = 0.0
        If iPM = 1 Then
            dPMValue = 266
            'add the sf no value just the porportion
            Dim dStainingFrame As Single = dPMValue
            ' This second SetPriceModValue call follows the earlier 228 call for the same name.
            ' What the container keeps depends on SetPriceModValue; this code only fixes the order
            ' of the calls.
            m_CommonPriceMods.SetPriceModValue("Staining - Brickmould", dPMValue)
            AddPricingHistory("Staining - Brickmould", dPMValue, -1, -1, -1, -1, "=", 79742, dStainingFrame, False)
        End If

        'staining brickmould
        'TRAC CONF_MOD 
        'SHAPE SKETCH_CONF_MODIFIER CONF_MOD(UNIT_TYPE = 15, CONFIGURATION IS BOTHBRAKETS) AND PRICE_MOD((22) IS MASTERGRAIN_BRICKMOULD) OR CONF_MOD(UNIT_TYPE = 18, CONFIGURATION IS RECTANGLE) AND PRICE_MOD((22) IS MASTERGRAIN_BRICKMOULD) OR CONF_MOD(UNIT_TYPE = 10, CONFIGURATION IS RECTANGLE) AND PRICE_MOD((22) IS MASTERGRAIN_BRICKMOULD) OR CONF_MOD(UNIT_TYPE = 11, CONFIGURATION IS RECTANGLE) AND PRICE_MOD((22) IS MASTERGRAIN_BRICKMOULD)
        iPM = 0
        ' In VB, AndAlso binds tighter than OrElse, so this expression reads as four (frame
        ' AndAlso brickmould) groups joined by OrElse, matching the SHAPE line. It covers
        ' dashboard with brackets plus half-round, double-hung and quarter-round rectangles,
        ' adding 304 after the 228 call.
        If (winProps.iBasePType = ProductTypes.TIS_DASHBOARD_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_BRACKETS AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Mastergrain Textured Brickmould" AndAlso IsVisible(winProps.Q22_Frame_BrickmouldorNailFin)) OrElse (winProps.iBasePType = ProductTypes.TIS_HALFROUND_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_RECTANGLE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Mastergrain Textured Brickmould" AndAlso IsVisible(winProps.Q22_Frame_BrickmouldorNailFin)) OrElse (winProps.iBasePType = ProductTypes.TIS_DBL_HUNG_RECT_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_RECTANGLE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Mastergrain Textured Brickmould" AndAlso IsVisible(winProps.Q22_Frame_BrickmouldorNailFin)) OrElse (winProps.iBasePType = ProductTypes.TIS_QUARTERROUND_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_RECTANGLE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Mastergrain Textured Brickmould" AndAlso IsVisible(winProps.Q22_Frame_BrickmouldorNailFin)) Then
            iPM = 1
        End If
        dPMValue = 0.0
        If iPM = 1 Then
            dPMValue = 304
            'add the sf no value just the porportion
            Dim dStainingFrame As Single = dPMValue
            m_CommonPriceMods.SetPriceModValue("Staining - Brickmould", dPMValue)
            AddPricingHistory("Staining - Brickmould", dPMValue, -1, -1, -1, -1, "=", 79743, dStainingFrame, False)
        End If

        'staining brickmould
        'TRAC CONF_MOD 
        'SHAPE SKETCH_CONF_MODIFIER CONF_MOD(UNIT_TYPE = 18, CONFIGURATION IS PICTURE) AND PRICE_MOD((22) IS MASTERGRAIN_BRICKMOULD) OR CONF_MOD(UNIT_TYPE = 10, CONFIGURATION IS PICTURE) AND PRICE_MOD((22) IS MASTERGRAIN_BRICKMOULD) OR CONF_MOD(UNIT_TYPE = 11, CONFIGURATION IS PICTURE) AND PRICE_MOD((22) IS MASTERGRAIN_BRICKMOULD)
        iPM = 0
        ' This picture block covers the three non-dashboard types and sets 342. Dashboard picture
        ' is handled by the 266 block, so the two blocks never both match.
        If (winProps.iBasePType = ProductTypes.TIS_HALFROUND_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_PICTURE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Mastergrain Textured Brickmould" AndAlso IsVisible(winProps.Q22_Frame_BrickmouldorNailFin)) OrElse (winProps.iBasePType = ProductTypes.TIS_DBL_HUNG_RECT_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_PICTURE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Mastergrain Textured Brickmould" AndAlso IsVisible(winProps.Q22_Frame_BrickmouldorNailFin)) OrElse (winProps.iBasePType = ProductTypes.TIS_QUARTERROUND_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_PICTURE AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Mastergrain Textured Brickmould" AndAlso IsVisible(winProps.Q22_Frame_BrickmouldorNailFin)) Then
            iPM = 1
        End If
        dPMValue = 0.0
        If iPM = 1 Then
            dPMValue = 342
            'add the sf no value just the porportion
            Dim dStainingFrame As Single = dPMValue
            m_CommonPriceMods.SetPriceModValue("Staining - Brickmould", dPMValue)
            AddPricingHistory("Staining - Brickmould", dPMValue, -1, -1, -1, -1, "=", 79744, dStainingFrame, False)
        End If

        'staining brickmould
        'TRAC CONF_MOD 
        'SHAPE SKETCH_CONF_MODIFIER CONF_MOD(UNIT_TYPE = 18, CONFIGURATION IS BOTHBRAKETS) AND PRICE_MOD((22) IS MASTERGRAIN_BRICKMOULD) OR CONF_MOD(UNIT_TYPE = 10, CONFIGURATION IS BOTHBRAKETS) AND PRICE_MOD((22) IS MASTERGRAIN_BRICKMOULD) OR CONF_MOD(UNIT_TYPE = 11, CONFIGURATION IS BOTHBRAKETS) AND PRICE_MOD((22) IS MASTERGRAIN_BRICKMOULD)
        iPM = 0
        ' Brackets for the three non-dashboard types gives the same 342 as picture, but logs under
        ' id 79745. The four combined brickmould blocks cover disjoint type/configuration pairs,
        ' so at most one of them follows the general 228 call.
        If (winProps.iBasePType = ProductTypes.TIS_HALFROUND_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_BRACKETS AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Mastergrain Textured Brickmould" AndAlso IsVisible(winProps.Q22_Frame_BrickmouldorNailFin)) OrElse (winProps.iBasePType = ProductTypes.TIS_DBL_HUNG_RECT_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_BRACKETS AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Mastergrain Textured Brickmould" AndAlso IsVisible(winProps.Q22_Frame_BrickmouldorNailFin)) OrElse (winProps.iBasePType = ProductTypes.TIS_QUARTERROUND_VIEW AndAlso winProps.iPConf = ProductConfigurations.CONFIG_BRACKETS AndAlso winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)) AndAlso (winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Mastergrain Textured Brickmould" AndAlso IsVisible(winProps.Q22_Frame_BrickmouldorNailFin)) Then
            iPM = 1
        End If
        dPMValue = 0.0
        If iPM = 1 Then
            dPMValue = 342
            'add the sf no value just the porportion
            Dim dStainingFrame As Single = dPMValue
            m_CommonPriceMods.SetPriceModValue("Staining - Brickmould", dPMValue)
            AddPricingHistory("Staining - Brickmould", dPMValue, -1, -1, -1, -1, "=", 79745, dStainingFrame, False)
        End If
    End Sub

    ''' <summary>
    ''' Acts as a gate: it adds no amount of its own and only decides whether
    ''' GeneratePriceMods_PB8_R77014 runs. It passes all six arguments through unchanged, including
    ''' winPMC and iUnit, which the rule above does not take.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R77013(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Both groups test visibility of the same question 89. The answer must be neither
        ' "Unanswered" nor "No"; any other answer passes. A hidden question blocks the call
        ' whatever its answer.
        If (winProps.QV89_ColorFinish_StainAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain)) AndAlso (winProps.QV89_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain)) Then
            ' This is the method's only action. When the gate fails, the method returns without
            ' touching any container or history.
            GeneratePriceMods_PB8_R77014(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

#End Region

End Class
