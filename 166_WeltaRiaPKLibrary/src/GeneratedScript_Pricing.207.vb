' Decides from a window's color-finish and prestige-moulding answers whether prestige moulding
' paint is charged, and adds the charge to the window's price mod container. The entry method
' tests several alternative exterior-paint answer combinations and, if any holds, passes the same
' six arguments to an exterior routine; it then does the same for interior paint with an interior
' routine. The exterior routine splits into separate door panel and sidelite checks. Each check
' looks up a price in the current price book, adds it to the shared "Paint - Prestige Moulding"
' value and records a pricing history entry. Both branches add into that one mod, so door and
' sidelite charges sum rather than replace each other.
Option Strict Off
Option Explicit On

Imports WeltaRia.PKLibrary.Pricing
Imports WeltaRia.PKLibrary.PriceReturn
Imports WeltaRia.Interface
Imports WeltaRia.Interface.DataAccessInterface

Partial Public Class GeneratedScript_Pricing
Inherits NonCS_Pricing

    ''' <summary>
    ''' Runs two independent checks, exterior then interior, so a window painted on both sides can
    ''' trigger both routines. Each check is a chain of alternatives where a later one is evaluated
    ''' only while bCondition is still False. The first match wins, and every alternative leads to
    ''' the same call.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB8_R73274(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

' Reassigned from scratch for the interior check, so the exterior result is not carried over.
Dim bCondition As Boolean


'	Door Painting
	bCondition = (winProps.QV66_ColorFinish_PaintAnswer = "Exterior" ) AndAlso ( IsVisible(winProps.Q66_ColorFinish_Paint) = True)
	' Exterior-only paint in a single color qualifies without any slab color question. Every
	' answer is paired with IsVisible on its question, so an answer on a hidden question never
	' satisfies a test.
	bCondition = bCondition AndAlso  winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso  IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) = True
	If (bCondition = False) Then
		' Exterior-only paint in different colors also needs an exterior slab color other than "No
		' Paint", "Primed" or "Unanswered", so a primed slab adds no exterior charge.
		bCondition = (winProps.QV66_ColorFinish_PaintAnswer = "Exterior" ) AndAlso ( IsVisible(winProps.Q66_ColorFinish_Paint) = True)
		bCondition = bCondition AndAlso  winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso  IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) = True
		bCondition = bCondition AndAlso  winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint" AndAlso  IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor) = True
		bCondition = bCondition AndAlso  winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Primed" AndAlso  IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor) = True
		bCondition = bCondition AndAlso  winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered" AndAlso  IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor) = True
	End If
	If (bCondition = False) Then
		' Same paint on both sides qualifies on its own, with no color or slab question consulted.
		bCondition = ( winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" ) AndAlso ( IsVisible(winProps.Q66_ColorFinish_Paint) = True)
	End If
	If (bCondition = False) Then
		' Mirrors the exterior-only different-colors case above, including the three excluded slab
		' color answers.
		bCondition = ( winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" ) AndAlso ( IsVisible(winProps.Q66_ColorFinish_Paint) = True)
		bCondition = bCondition AndAlso  winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso  IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) = True
		bCondition = bCondition AndAlso  winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint" AndAlso  IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor) = True
		bCondition = bCondition AndAlso  winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Primed" AndAlso  IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor) = True
		bCondition = bCondition AndAlso  winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered" AndAlso  IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor) = True
	End If
	If (bCondition = False) Then
		bCondition = ( winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" ) AndAlso ( IsVisible(winProps.Q66_ColorFinish_Paint) = True)
		bCondition = bCondition AndAlso  winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso  IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) = True
	End If
	' Example trace: paint answer "Yes (Exterior and Interior Different)" with exterior color
	' "Exterior painted all same color", both visible. The first three alternatives fail and the
	' last sets True, so the exterior routine runs.
	If (bCondition = True) Then
		GeneratePriceMods_PB8_R73275(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	
	
'	Interior Paint
	bCondition = winProps.QV66_ColorFinish_PaintAnswer = "Interior" AndAlso  IsVisible(winProps.Q66_ColorFinish_Paint) = True
	' Interior mirror of the exterior test: interior-only paint in a single color qualifies
	' without a slab color check.
	bCondition = bCondition AndAlso  winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso  IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) = True
	If (bCondition = False) Then
		bCondition = ( winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" ) AndAlso ( IsVisible(winProps.Q66_ColorFinish_Paint) = True)
	End If
	If (bCondition = False) Then
		' The questions are tested in the opposite order from the other alternatives, but AndAlso
		' gives the same result either way.
		bCondition = winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso  IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) = True
		bCondition = bCondition AndAlso  winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso  IsVisible(winProps.Q66_ColorFinish_Paint) = True
	End If
	If (bCondition = False) Then
		bCondition = ( winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" ) AndAlso ( IsVisible(winProps.Q66_ColorFinish_Paint) = True)
		bCondition = bCondition AndAlso  winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso  IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) = True
		' Different interior colors need an interior slab color other than "No Paint", "Primed" or
		' "Unanswered".
		bCondition = bCondition AndAlso  winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "No Paint" AndAlso  IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor) = True
		bCondition = bCondition AndAlso  winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Primed" AndAlso  IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor) = True
		bCondition = bCondition AndAlso  winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered" AndAlso  IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor) = True
	End If
	If (bCondition = False) Then
		' Interior-only paint in different colors applies the same three slab color exclusions as
		' the previous alternative.
		bCondition = winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso  IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) = True
		bCondition = bCondition AndAlso  winProps.QV66_ColorFinish_PaintAnswer = "Interior" AndAlso  IsVisible(winProps.Q66_ColorFinish_Paint) = True
		bCondition = bCondition AndAlso  winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "No Paint" AndAlso  IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor) = True
		bCondition = bCondition AndAlso  winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Primed" AndAlso  IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor) = True
		bCondition = bCondition AndAlso  winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered" AndAlso  IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor) = True
	End If
	If (bCondition = True) Then
		GeneratePriceMods_PB8_R73280(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
	End If
End Sub

''' <summary>
''' Tests answers only, without visibility; the called routines repeat the moulding style test with
''' visibility. Door moulding is skipped only when installed "Interior Only", so "Exterior Only" and
''' every other installation answer pass. The door and sidelite tests are independent, so both
''' charges can be added for one window.
''' </summary>
<JitInPKCaching()>
Private Sub GeneratePriceMods_PB8_R73275(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim bCondition As Boolean

	
	bCondition = winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "None"
	bCondition = bCondition AndAlso  winProps.QV140_DoorPanel_PrestigeMouldingInstallationAnswer <> "Interior Only"
	If (bCondition = True) Then
		GeneratePriceMods_PB8_R73276(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	bCondition = winProps.QV141_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer <> "Interior Only"
	bCondition = bCondition AndAlso  winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None"
	If (bCondition = True) Then
		GeneratePriceMods_PB8_R73278(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	
	
End Sub

''' <summary>
''' Adds the door panel moulding paint price when the steel slab is one of three styles and the
''' visible moulding style is neither "None" nor "Unanswered".
''' </summary>
<JitInPKCaching()>
Private Sub GeneratePriceMods_PB8_R73276(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim bCondition As Boolean

Dim	fPrice1 As Single

Dim fPartPrice As Single
Dim sLookupKey1HoldValue As String
Dim sLookupKey2HoldValue As String
Dim sLookupKey3HoldValue As String

sLookupKey1HoldValue = ""
sLookupKey2HoldValue = ""
sLookupKey3HoldValue = ""
	
	bCondition = winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab" AndAlso  IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle) = True
	bCondition = bCondition AndAlso  winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "None" AndAlso  IsVisible(winProps.Q138_DoorPanel_PrestigeMouldingStyle) = True
	bCondition = bCondition AndAlso  winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered"
	If (bCondition = False) Then
		bCondition = winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab" AndAlso  IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle) = True
		bCondition = bCondition AndAlso  winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "None" AndAlso  IsVisible(winProps.Q138_DoorPanel_PrestigeMouldingStyle) = True
		bCondition = bCondition AndAlso  winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered"
	End If
	If (bCondition = False) Then
		bCondition = winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab" AndAlso  IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle) = True
		bCondition = bCondition AndAlso  winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "None" AndAlso  IsVisible(winProps.Q138_DoorPanel_PrestigeMouldingStyle) = True
		bCondition = bCondition AndAlso  winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered"
	End If
	' The price is looked up by the fixed category text, "0", the chosen moulding style as the
	' first key, an empty second key and the current price book ID.
	If (bCondition = True) Then
		sLookupKey1HoldValue = winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer
		sLookupKey2HoldValue = ""
		sLookupKey3HoldValue = "Prestige Moulding Paint - Door Panel"
		fPartPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupKey3HoldValue, "0", sLookupKey1HoldValue, sLookupKey2HoldValue, m_iPriceBookID)
		' fPrice1 keeps this lookup alone before accumulation, so the history gets both the
		' running total and the increment. For example, if the container already holds 25 and the
		' lookup returns 40, the mod is set to 65 and history records 65 with part price 40.
		fPrice1 = fPartPrice
		fPartPrice = fPartPrice + winPMC.GetPriceModValue("Paint - Prestige Moulding") 
		winPMC.SetPriceModValue("Paint - Prestige Moulding", fPartPrice) 
		' The history entry carries 73273, not the number in this method's name.
		AddPricingHistory("Paint - Prestige Moulding", fPartPrice, iUnit, -1, -1, -1, "+", 73273, fPrice1, False)
	End If
	
End Sub

''' <summary>
''' Sidelite counterpart of the door panel routine, accepting five steel sidelite styles and adding
''' into the same "Paint - Prestige Moulding" mod.
''' </summary>
<JitInPKCaching()>
Private Sub GeneratePriceMods_PB8_R73278(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim bCondition As Boolean

Dim	fPrice1 As Single

Dim fPartPrice As Single
Dim sLookupKey1HoldValue As String
Dim sLookupKey2HoldValue As String
Dim sLookupKey3HoldValue As String

sLookupKey1HoldValue = ""
sLookupKey2HoldValue = ""
sLookupKey3HoldValue = ""
	
	bCondition = winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE" AndAlso  IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle) = True
	' "Unanswered" is tested before "None" here, the reverse of the door routine, with the same
	' outcome.
	bCondition = bCondition AndAlso  winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered"
	bCondition = bCondition AndAlso  winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso  IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle) = True
	If (bCondition = False) Then
		bCondition = winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE" AndAlso  IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle) = True
		bCondition = bCondition AndAlso  winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered"
		bCondition = bCondition AndAlso  winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso  IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle) = True
	End If
	If (bCondition = False) Then
		bCondition = winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab" AndAlso  IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle) = True
		bCondition = bCondition AndAlso  winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered"
		bCondition = bCondition AndAlso  winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso  IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle) = True
	End If
	If (bCondition = False) Then
		bCondition = winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab" AndAlso  IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle) = True
		bCondition = bCondition AndAlso  winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered"
		bCondition = bCondition AndAlso  winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso  IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle) = True
	End If
	If (bCondition = False) Then
		bCondition = winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab" AndAlso  IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle) = True
		bCondition = bCondition AndAlso  winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered"
		bCondition = bCondition AndAlso  winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso  IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle) = True
	End If
	If (bCondition = True) Then
		sLookupKey1HoldValue = winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer
		sLookupKey2HoldValue = ""
		sLookupKey3HoldValue = "Prestige Moulding Paint - Sidelite"
		' Keyed like the door lookup but under the sidelite category text, so the two can price
		' the same moulding style differently.
		fPartPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupKey3HoldValue, "0", sLookupKey1HoldValue, sLookupKey2HoldValue, m_iPriceBookID)
		fPrice1 = fPartPrice
		fPartPrice = fPartPrice + winPMC.GetPriceModValue("Paint - Prestige Moulding") 
		winPMC.SetPriceModValue("Paint - Prestige Moulding", fPartPrice) 
		' Adds to whatever the door routine may already have stored, so a door and sidelite window
		' ends with their sum. The history entry carries 73277.
		AddPricingHistory("Paint - Prestige Moulding", fPartPrice, iUnit, -1, -1, -1, "+", 73277, fPrice1, False)
	End If
End Sub


''' <summary>
''' Interior counterpart of the exterior dispatch. Moulding is skipped only when installed "Exterior
''' Only", and the style must not be "None". The sidelite test runs before the door test here, and
''' again both can fire.
''' </summary>
<JitInPKCaching()>
Private Sub GeneratePriceMods_PB8_R73280(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim bCondition As Boolean

	
	bCondition = winProps.QV141_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer <> "Exterior Only"
	bCondition = bCondition AndAlso  winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None"
	If (bCondition = True) Then
		GeneratePriceMods_PB8_R73283(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	bCondition = winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "None"
	bCondition = bCondition AndAlso  winProps.QV140_DoorPanel_PrestigeMouldingInstallationAnswer <> "Exterior Only"
	If (bCondition = True) Then
		GeneratePriceMods_PB8_R73281(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
	End If

End Sub


End Class
