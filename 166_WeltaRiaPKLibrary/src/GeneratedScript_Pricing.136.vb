' Computes option surcharges for one window or door unit within the pricing partial class.
' Dispatcher routines test the unit's series ID, product type or question answers and call
' narrower routines, and the leaf routines do the actual pricing. Each leaf reads the width of the
' unit that owns winPMC and looks up a price by a fixed pricing-table name and that width in the
' price book held in m_iPriceBookID. It then stores the price on winPMC under a price-mod name and
' records the same value through AddPricingHistory, tagged with iUnit. wsProps and gaProps are
' passed down every chain but are never read here, and when no condition matches, winPMC is left
' untouched.
Option Strict Off
Option Explicit On
Imports WeltaRia.Data
Imports PK135.modData
Imports System.Math
Imports System.Xml.XPath

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    

    ''' <summary>
    ''' Prices the interior PVC J trim from the unit's width. The '3 sides' and '4 Sides' answers
    ''' select different pricing tables but both write the same price-mod name, and since the answer
    ''' can equal at most one of the two literals, at most one lookup runs. Any other answer sets no
    ''' value.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R62970(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim s As Single

        ' The width is the only varying input to the lookup; the "0" and 0 arguments beside it
        ' stay fixed in every lookup in these routines.
        Dim fHOposting As Single = winPMC.ContainingUnit.Width

        If (winProps.QV18_Frame_InteriorPVCJTrim34Answer = "3 sides") Then
            s = DataAccess.LookupPricingDim("Slider PVC Int J moulding 3-4 3 sides", "0", fHOposting, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Interior PVC J Trim", s)
            ' The history entry repeats the looked-up value and the width, with "=" and a
            ' per-branch numeric tag, so the recorded amount always equals what was just set on
            ' winPMC.
            AddPricingHistory("Interior PVC J Trim", s, iUnit, , , , "=", 63858, fHOposting)
        End If
        If (winProps.QV18_Frame_InteriorPVCJTrim34Answer = "4 Sides") Then
            s = DataAccess.LookupPricingDim("Slider PVC Int J moulding 3-4 4 sides", "0", fHOposting, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Interior PVC J Trim", s)
            AddPricingHistory("Interior PVC J Trim", s, iUnit, , , , "=", 63859, fHOposting)
        End If
    End Sub

    ''' <summary>
    ''' Routes J trim pricing by series: IDs 5 and 4 go to R63135, and IDs 19, 2 and 6 go to R63136.
    ''' The sets do not overlap, so at most one routine runs. For any other series, such as 7,
    ''' neither runs and no J trim price is set here.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R62971(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 Then
            GeneratePriceMods_PB7_R63135(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 6 Then
            GeneratePriceMods_PB7_R63136(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same width-based steps as R62970 but reads the 'Panel SL Ren S2' tables, and is
    ''' reached only for series 5 or 4 through R62971.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R63135(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim s As Single

        Dim fHOposting As Single = winPMC.ContainingUnit.Width

        If (winProps.QV18_Frame_InteriorPVCJTrim34Answer = "3 sides") Then
            s = DataAccess.LookupPricingDim("Panel SL Ren S2 Interior J 3 Sd", "0", fHOposting, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Interior PVC J Trim", s)
            AddPricingHistory("Interior PVC J Trim", s, iUnit, , , , "=", 63824, fHOposting)
        End If
        If (winProps.QV18_Frame_InteriorPVCJTrim34Answer = "4 Sides") Then
            s = DataAccess.LookupPricingDim("Panel SL Ren S2 Interior J 4 Sd", "0", fHOposting, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Interior PVC J Trim", s)
            AddPricingHistory("Interior PVC J Trim", s, iUnit, , , , "=", 63825, fHOposting)
        End If
    End Sub

    ''' <summary>
    ''' Reached from R62971 for series 19, 2 or 6. Prices the same 'Interior PVC J Trim' mod from
    ''' the 'Panel SL Wide Sash' tables, so whichever series branch ran determines the stored value.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R63136(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim s As Single

        Dim fHOposting As Single = winPMC.ContainingUnit.Width

        If (winProps.QV18_Frame_InteriorPVCJTrim34Answer = "3 sides") Then
            s = DataAccess.LookupPricingDim("Panel SL Wide Sash Int J 3 Sides", "0", fHOposting, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Interior PVC J Trim", s)
            AddPricingHistory("Interior PVC J Trim", s, iUnit, , , , "=", 63822, fHOposting)
        End If
        If (winProps.QV18_Frame_InteriorPVCJTrim34Answer = "4 Sides") Then
            s = DataAccess.LookupPricingDim("Panel SL Wide Sash Int J 4 Sides", "0", fHOposting, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Interior PVC J Trim", s)
            AddPricingHistory("Interior PVC J Trim", s, iUnit, , , , "=", 63823, fHOposting)
        End If
    End Sub

    ''' <summary>
    ''' Chooses the garden panel routine by product type: slider door, French slider door and patio
    ''' out-swing door each have a routine reading differently suffixed tables (dbl, Tripl/tripl,
    ''' quad). The three types are distinct values, so at most one routine runs; any other product
    ''' type prices no garden panel here.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R62995(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iPType = ProductTypes.PT_SLIDER_DOOR Then
            GeneratePriceMods_PB7_R66160(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.PT_FRENCH_SLIDER_DOOR Then
            GeneratePriceMods_PB7_R66161(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.PT_PATIO_OUT_SWING_DOOR Then
            GeneratePriceMods_PB7_R66162(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R66160(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim s As Single

        Dim fHOposting As Single = winPMC.ContainingUnit.Width

        ' Both branches also require Q38 to be visible, so an answer on a hidden Q38 prices
        ' nothing. Flat and Embossed write to different price-mod names, 'Garden Panel' and
        ' 'Embossed Garden Panel', rather than overwriting one entry.
        If (winProps.QV38_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) Then
            s = DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Flat dbl", "0", fHOposting, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Garden Panel", s)
            AddPricingHistory("Garden Panel", s, iUnit, , , , "=", 63861, fHOposting)
        End If
        If (winProps.QV38_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) Then
            s = DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Embossed dbl", "0", fHOposting, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Embossed Garden Panel", s)
            AddPricingHistory("Embossed Garden Panel", s, iUnit, , , , "=", 64778, fHOposting)
        End If
    End Sub

    ''' <summary>
    ''' Runs the same checks as R66160 in the opposite order, using the triple-suffixed tables.
    ''' Because the answer matches at most one literal, the order does not change the result.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R66161(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim s As Single

        Dim fHOposting As Single = winPMC.ContainingUnit.Width

        If (winProps.QV38_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) Then
            s = DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Embossed Tripl", "0", fHOposting, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Embossed Garden Panel", s)
            AddPricingHistory("Embossed Garden Panel", s, iUnit, , , , "=", 63860, fHOposting)
        End If
        If (winProps.QV38_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) Then
            s = DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Flat tripl", "0", fHOposting, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Garden Panel", s)
            AddPricingHistory("Garden Panel", s, iUnit, , , , "=", 64780, fHOposting)
        End If
    End Sub

    ''' <summary>
    ''' Runs the same two visibility-gated checks with the quad-suffixed tables, reached only for
    ''' patio out-swing doors through R62995.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R66162(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim s As Single

        Dim fHOposting As Single = winPMC.ContainingUnit.Width

        If (winProps.QV38_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) Then
            s = DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Embossed Quad", "0", fHOposting, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Embossed Garden Panel", s)
            AddPricingHistory("Embossed Garden Panel", s, iUnit, , , , "=", 64779, fHOposting)
        End If
        If (winProps.QV38_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) Then
            s = DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Flat quad", "0", fHOposting, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Garden Panel", s)
            AddPricingHistory("Garden Panel", s, iUnit, , , , "=", 64781, fHOposting)
        End If
    End Sub

    ''' <summary>
    ''' Routes garden panel pricing by series rather than product type: only series 5 or 4 reach
    ''' R63137, and other series get nothing from this routine.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R62996(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 Then
            GeneratePriceMods_PB7_R63137(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Reads the same 'dbl' tables as R66160 but records its own history tags. For a given answer
    ''' and width, the stored price therefore matches R66160 while the history tags differ.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R63137(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim s As Single

        Dim fHOposting As Single = winPMC.ContainingUnit.Width

        If (winProps.QV38_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) Then
            s = DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Embossed dbl", "0", fHOposting, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Embossed Garden Panel", s)
            AddPricingHistory("Embossed Garden Panel", s, iUnit, , , , "=", 63826, fHOposting)
        End If
        If (winProps.QV38_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) Then
            s = DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Flat dbl", "0", fHOposting, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Garden Panel", s)
            AddPricingHistory("Garden Panel", s, iUnit, , , , "=", 63827, fHOposting)
        End If
    End Sub

    ''' <summary>
    ''' Picks the operating-panel pricing path, then optionally adds lock pricing.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R81903(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' AndAlso binds tighter than OrElse, so this reads as (neither French slider nor patio
        ' out-swing) OrElse (French slider with a visible Q32 answer that is neither center-panel
        ' option). For example, a plain slider door passes on the first part alone, whatever Q32
        ' holds.
        If winProps.iPType <> ProductTypes.PT_FRENCH_SLIDER_DOOR AndAlso winProps.iPType <> ProductTypes.PT_PATIO_OUT_SWING_DOOR OrElse winProps.iPType = ProductTypes.PT_FRENCH_SLIDER_DOOR AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then
            GeneratePriceMods_PB7_R81863(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' For example, a French slider with visible answer 'Center Panel Operating Left' fails the
        ' test above and passes here, so R81878 runs instead of R81863. A patio out-swing door
        ' always takes this path regardless of Q32, while a French slider whose Q32 is hidden
        ' passes neither test.
        If (winProps.iPType = ProductTypes.PT_FRENCH_SLIDER_DOOR AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse (winProps.iPType = ProductTypes.PT_FRENCH_SLIDER_DOOR AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse winProps.iPType = ProductTypes.PT_PATIO_OUT_SWING_DOOR Then
            GeneratePriceMods_PB7_R81878(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Independent of the two tests above: a visible 'Mortise Two Point' lock answer adds
        ' R81867 on top of whichever of R81863 or R81878 ran.
        If (winProps.QV40_Hardware_LockTypeAnswer = "Mortise Two Point" AndAlso IsVisible(winProps.Q40_Hardware_LockType)) Then
            GeneratePriceMods_PB7_R81867(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Splits on the keyed option: a visible 'No Key Lock' runs R81869, and a visible 'With
    ''' Keylock' runs R81871. A hidden Q20 or any other answer runs neither, leaving winPMC
    ''' unchanged by this routine.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R81863(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (winProps.QV20_Hardware_KeyedOptionAnswer = "No Key Lock" AndAlso IsVisible(winProps.Q20_Hardware_KeyedOption)) Then
            GeneratePriceMods_PB7_R81869(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV20_Hardware_KeyedOptionAnswer = "With Keylock" AndAlso IsVisible(winProps.Q20_Hardware_KeyedOption)) Then
            GeneratePriceMods_PB7_R81871(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

End Class
