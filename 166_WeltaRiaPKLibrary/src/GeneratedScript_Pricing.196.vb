' Applies a fixed sequence of price-book rules to one unit, reading the unit's configuration
' answers from winProps and writing results into winPMC. Most rules test answer text, question
' visibility or the product type, and on a match hand all six arguments unchanged to another
' generated GeneratePriceMods_PB8 rule method. Two rules compute a "Lite Price" directly from a
' custom cover-pricing value. Those two rules read custom conditions through CFNotSet/CF flag
' pairs on winProps, so each condition is queried once and then reused. Rules run top to bottom,
' so a later rule can overwrite a price modifier set by an earlier one.
Option Strict Off
Option Explicit On
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports ZALDETIA.DataServices
Imports WeltaRia.DataAccessLayer.ZALDETIA
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing
	
#Region " Generated Code "
#Region " PK1.591 Code "
       ''' <summary>
       ''' Each block below is independent: several rules can fire for the same unit. For example, a
       ''' door with two lites and a sidelite with three lites triggers both the two-lite and
       ''' three-lite rules.
       ''' </summary>
       <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R74751(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' "whole Unit" 	"70177" "Dorma choice" "62014" "1" "=" 
		' Add Pricing History Beginning
		Dim Label3 As Single
		Dim Modifier3 As Single
		' Both answers must match exactly, because the comparison is a plain string equality.
		' Visibility of the sidelite glass question is not checked here, unlike the next rule.
		If winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AndAlso winProps.QV13_UnitType_OperationVentingAnswer = "Direct Set Sidelite" Then
			GeneratePriceMods_PB8_R71001(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
		' "whole Unit" 	"70179" "door and sidelite" "370028" "1" "=" 
		' Add Pricing History Beginning
		Dim Label4 As Single
		Dim Modifier4 As Single
		' This cannot fire together with the previous rule, because the sidelite glass family
		' answer must differ ("Standard Quick Ship" versus "Standard Complete Line").
		If winProps.QV13_UnitType_OperationVentingAnswer = "Direct Set Sidelite" AndAlso winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Quick Ship" AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) Then
			GeneratePriceMods_PB8_R80054(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
		' "Door Panel" 	"74749" "" "+HKG BandedGlazingFrameType" "1" "=" 
		' Add Pricing History Beginning
		Dim Label5 As Single
		Dim Modifier5 As Single
		' AndAlso binds tighter than OrElse, so this reads as (non-sidelite product whose door
		' glass family is not "No Glass" or either Standard family) OrElse (sidelite product whose
		' sidelite family is not "No Glass" or either Standard family). For example, a door with
		' "Bore No Glass" passes the first group.
		If (winProps.iPType <> ProductTypes.HB_Sidelite AndAlso "No Glass" <> winProps.QV108_DoorPanel_DoorGlassFamilyAnswer) AndAlso "Standard Quick Ship" <> winProps.QV108_DoorPanel_DoorGlassFamilyAnswer AndAlso "Standard Complete Line" <> winProps.QV108_DoorPanel_DoorGlassFamilyAnswer OrElse (winProps.iPType = ProductTypes.HB_Sidelite AndAlso "No Glass" <> winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer) AndAlso "Standard Complete Line" <> winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer AndAlso "Standard Quick Ship" <> winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer Then
			GeneratePriceMods_PB8_R74782(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
		' "Door Panel" 	"74750" "" "+HKG GlazingType" "1" "=" 
		' Add Pricing History Beginning
		Dim Label6 As Single
		Dim Modifier6 As Single
		' Fires when the door glass family is either Standard family and its question is visible.
		' This is the complement of the door branch above, apart from the "No Glass" answer and
		' the visibility check.
		If "Standard Complete Line" = winProps.QV108_DoorPanel_DoorGlassFamilyAnswer AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) OrElse "Standard Quick Ship" = winProps.QV108_DoorPanel_DoorGlassFamilyAnswer AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) Then
			GeneratePriceMods_PB8_R74761(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
		' "whole Unit" 	"74749" "" "+HKG SidelitePanel_SideliteGlazingType" "1" "=" 
		' Add Pricing History Beginning
		Dim Label7 As Single
		Dim Modifier7 As Single
		' Requires the "Steel Sidelite" option on a visible question and a visible sidelite glass
		' family set to either Standard family. The visibility calls are repeated in both OrElse
		' groups because each group must stand on its own.
		If "Steel Sidelite" = winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer AndAlso IsVisible(winProps.Q15_UnitType_DirectSetSideliteOptions) AndAlso "Standard Complete Line" = winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) OrElse "Steel Sidelite" = winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer AndAlso IsVisible(winProps.Q15_UnitType_DirectSetSideliteOptions) AndAlso "Standard Quick Ship" = winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) Then
			GeneratePriceMods_PB8_R74762(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
		' "Door Panel" 	"74748" "" "+HKG GlazingType" "1" "=" 
		' Add Pricing History Beginning
		Dim Label8 As Single
		Dim Modifier8 As Single
		If (winProps.iPType <> ProductTypes.HB_Sidelite AndAlso "No Glass" <> winProps.QV108_DoorPanel_DoorGlassFamilyAnswer) AndAlso "Bore No Glass" <> winProps.QV108_DoorPanel_DoorGlassFamilyAnswer AndAlso "Cut Out - No Glass, With Glass Moulding" <> winProps.QV108_DoorPanel_DoorGlassFamilyAnswer AndAlso "Standard Complete Line" <> winProps.QV108_DoorPanel_DoorGlassFamilyAnswer AndAlso "Standard Quick Ship" <> winProps.QV108_DoorPanel_DoorGlassFamilyAnswer OrElse (winProps.iPType = ProductTypes.HB_Sidelite AndAlso "No Glass" <> winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily)) AndAlso "Cut Out - No Glass, With Glass Moulding" <> winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) AndAlso "Bore No Glass" <> winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) AndAlso "Standard Quick Ship" <> winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) AndAlso "Standard Complete Line" <> winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) Then
			GeneratePriceMods_PB8_R84835(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
		' "whole Unit" 	"74748" "" "+HKG SidelitePanel_SideliteGlazingType" "1" "=" 
		' Add Pricing History Beginning
		Dim Label9 As Single
		Dim Modifier9 As Single
		' True when either panel's glass family question is visible and its answer is anything
		' other than the cut-out answer. A hidden question never counts, whatever its stored
		' answer.
		If "Cut Out - No Glass, With Glass Moulding" <> winProps.QV108_DoorPanel_DoorGlassFamilyAnswer AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) OrElse "Cut Out - No Glass, With Glass Moulding" <> winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) Then
			GeneratePriceMods_PB8_R74837(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
		' "whole Unit" 	"74748" "" "+CG Bore thickness" "1" "=" 
		' Add Pricing History Beginning
		Dim Label11 As Single
		Dim Modifier11 As Single
		' Fires if either panel has a visible "Bore No Glass" or cut-out answer. It can fire
		' together with the previous rule. For example, a door set to the cut-out answer with a
		' visible sidelite set to "Standard Complete Line" satisfies both.
		If "Bore No Glass" = winProps.QV108_DoorPanel_DoorGlassFamilyAnswer AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) OrElse "Cut Out - No Glass, With Glass Moulding" = winProps.QV108_DoorPanel_DoorGlassFamilyAnswer AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) OrElse "Cut Out - No Glass, With Glass Moulding" = winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) OrElse "Bore No Glass" = winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) Then
			GeneratePriceMods_PB8_R71023(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
		' "whole Unit" 	"74746" "" "+HKG GlazingType" "1" "=" 
		' Add Pricing History Beginning
		Dim Label12 As Single
		Dim Modifier12 As Single
		' Quantities are compared as text, so only the exact answer "2" on either panel matches.
		If "2" = winProps.QV127_DoorPanel_GlassQuantityAnswer OrElse "2" = winProps.QV128_SidelitePanel_SideliteGlassQuantityAnswer Then
			GeneratePriceMods_PB8_R74760(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
		' "whole Unit" 	"74744" "3 lite" "62537" "1" "=" 
		' Add Pricing History Beginning
		Dim Label13 As Single
		Dim Modifier13 As Single
		' Either panel having the answer "3" is enough. A door answering "2" and a sidelite
		' answering "3" fire both this rule and the previous one.
		If "3" = winProps.QV128_SidelitePanel_SideliteGlassQuantityAnswer OrElse "3" = winProps.QV127_DoorPanel_GlassQuantityAnswer Then
			GeneratePriceMods_PB8_R74753(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
		' "whole Unit" 	"74743" "4 lite" "62537" "1" "=" 
		' Add Pricing History Beginning
		Dim Label14 As Single
		Dim Modifier14 As Single
		If "4" = winProps.QV128_SidelitePanel_SideliteGlassQuantityAnswer OrElse "4" = winProps.QV127_DoorPanel_GlassQuantityAnswer Then
			GeneratePriceMods_PB8_R74752(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
		' "whole Unit" 	"74742" "door panel 5 lite" "62537" "1" "=" 
		' Add Pricing History Beginning
		Dim Label15 As Single
		Dim Modifier15 As Single
		' Only the door panel's quantity is tested for five lites. The sidelite quantity is
		' ignored here.
		If "5" = winProps.QV127_DoorPanel_GlassQuantityAnswer Then
			GeneratePriceMods_PB8_R74756(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
		' "Door Panel" 	"80206" "tsu dif bet HD and ALUV" "63863" "1" "=" 
		' Add Pricing History Beginning
		Dim Label16 As Single
		Dim Modifier16 As Single
		' Every listed answer must sit on a visible question. The door must use "Standard Complete
		' Line", must not use "Triple Sealed Unit", and its glazing type must not be custom glass
		' or either Niagara choice.
		If "Standard Complete Line" = winProps.QV108_DoorPanel_DoorGlassFamilyAnswer AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) AndAlso winProps.QV117_DoorPanel_StandardGlazingMethodAnswer <> "Triple Sealed Unit" AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) AndAlso winProps.QV119_DoorPanel_StandardGlazingTypeAnswer <> "Custom Door Glass" AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType) AndAlso "Niagara Vertical" <> winProps.QV119_DoorPanel_StandardGlazingTypeAnswer AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType) AndAlso "Niagara" <> winProps.QV119_DoorPanel_StandardGlazingTypeAnswer AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType) Then
			' The CFNotSet flag defers the custom condition until first needed. Once it is
			' cleared, later rules reuse CF_AllQAnsweredQG_DoorPanel without calling
			' CustomCondition again.
			If winProps.CFNotSet_AllQAnsweredQG_DoorPanel Then
				winProps.CF_AllQAnsweredQG_DoorPanel = CustomCondition("AllQAnsweredQG_DoorPanel", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_AllQAnsweredQG_DoorPanel = False
			End If
			If winProps.CF_AllQAnsweredQG_DoorPanel Then
				' This cached result is shared with the sidelite block below. Whichever block
				' reaches this point first evaluates it, and the other reuses the stored answer.
				If winProps.CFNotSet_IsPModNotDefined_LitePrice Then
					winProps.CF_IsPModNotDefined_LitePrice = CustomCondition("IsPModNotDefined_LitePrice", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsPModNotDefined_LitePrice = False
				End If
				If winProps.CF_IsPModNotDefined_LitePrice Then
					' Rule#: 74780
					Modifier3 = CustomValue("GetCoverPricing", New CustomPricingValueParam(winPMC, m_iPriceBookID))

					' The 3.8! literal is a Single. For example, a cover price of 10 becomes a
					' Lite Price of 38.
					Modifier3 *= 3.8!
					' The label records the same scaled value, so the history entry shows the
					' amount that was applied.
					Label3 = Modifier3

					' Sets "Lite Price" in the unit's container, overwriting any value an earlier
					' rule stored there.
					winPMC.SetPriceModValue("Lite Price", Modifier3)
					' Logs the "=" assignment under rule 74780 for this unit. The other position
					' arguments are passed as fixed -1 values with SubUnitTypes.NotSpecified.
					AddPricingHistory("Lite Price", Modifier3, iUnit,  -1, SubUnitTypes.NotSpecified, -1, "=", 74780, Label3, False)
				End If
			End If
		End If
		' Add Pricing History Ending
		
		' "Sidelite Panel" 	"80206" "tsu dif bet HD and ALUV" "63863" "1" "=" 
		' Add Pricing History Beginning
		Dim Label17 As Single
		Dim Modifier17 As Single
		' This is the sidelite counterpart of the door rule. It requires a visible "Standard
		' Complete Line" family, a visible method other than "Triple Sealed Unit", and a visible
		' glazing type that differs from the custom literal exactly as written.
		If "Standard Complete Line" = winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) AndAlso winProps.QV110_SidelitePanel_SideliteStandardGlazingMethodAnswer <> "Triple Sealed Unit" AndAlso IsVisible(winProps.Q110_SidelitePanel_SideliteStandardGlazingMethod) AndAlso winProps.QV111_SidelitePanel_SideliteStandardGlazingTypeAnswer <> "Custom Sidelite Glass " AndAlso IsVisible(winProps.Q111_SidelitePanel_SideliteStandardGlazingType) Then
			' This uses its own cache flag for the sidelite panel's answered-questions condition,
			' separate from the door panel's flag.
			If winProps.CFNotSet_AllQAnsweredQG_SidelitePanel Then
				winProps.CF_AllQAnsweredQG_SidelitePanel = CustomCondition("AllQAnsweredQG_SidelitePanel", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_AllQAnsweredQG_SidelitePanel = False
			End If
			If winProps.CF_AllQAnsweredQG_SidelitePanel Then
				If winProps.CFNotSet_IsPModNotDefined_LitePrice Then
					winProps.CF_IsPModNotDefined_LitePrice = CustomCondition("IsPModNotDefined_LitePrice", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsPModNotDefined_LitePrice = False
				End If
				If winProps.CF_IsPModNotDefined_LitePrice Then
					' Rule#: 74781
					Modifier4 = CustomValue("GetCoverPricing", New CustomPricingValueParam(winPMC, m_iPriceBookID))

					' Uses the same 3.8 multiplier as the door rule, so equal cover pricing gives
					' equal Lite Price values.
					Modifier4 *= 3.8!
					Label4 = Modifier4

					winPMC.SetPriceModValue("Lite Price", Modifier4)
					' Logged under rule 74781, which separates it in the history from the door
					' panel's entry.
					AddPricingHistory("Lite Price", Modifier4, iUnit,  -1, SubUnitTypes.NotSpecified, -1, "=", 74781, Label4, False)
				End If
			End If
		End If
		' Add Pricing History Ending
		
		' "whole Unit" 	"74743" "" "+HDW includes Aluvision Bore No Glaze" "1" "=" 
		' Add Pricing History Beginning
		Dim Label18 As Single
		Dim Modifier18 As Single
		' Matches any of three product types by equality on iPType.
		If winProps.iPType = ProductTypes.HB_Curtain_Wall OrElse winProps.iPType = ProductTypes.HB_EW_Curtain_Wall OrElse winProps.iPType = ProductTypes.detention_door Then
			GeneratePriceMods_PB8_R74757(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
		' "whole Unit" 	"74745" "ALUVision" "61993" "1" "=" 
		' Add Pricing History Beginning
		Dim Label19 As Single
		Dim Modifier19 As Single
		' Only the exact Curtain_Wall type matches. The HB curtain wall types handled above do not
		' reach this rule.
		If winProps.iPType = ProductTypes.Curtain_Wall Then
			GeneratePriceMods_PB8_R74758(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
		' "whole Unit" 	"70180" "DSS" "62192" "1" "=" 
		' Add Pricing History Beginning
		Dim Label20 As Single
		Dim Modifier20 As Single
		' This is the last rule in the sequence. It is dispatched only for the HB_SS_Door_Frame
		' product type.
		If winProps.iPType = ProductTypes.HB_SS_Door_Frame Then
			GeneratePriceMods_PB8_R74759(wrapProps, wsProps, winProps, gaProps,  winPMC, iUnit)
		End If
		' Add Pricing History Ending
		
	End Sub


#End Region
#End Region
End Class
