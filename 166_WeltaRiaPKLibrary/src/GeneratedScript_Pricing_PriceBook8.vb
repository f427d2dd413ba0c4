' Sets the base price of a transom window for price book 8. It matches the window's shape and
' frame-jamb answers against a fixed series of tiers, then looks the price up by the containing
' unit's width. Four shapes are handled, each with a standard-depth tier, a tier up to 9.25 of
' jamb width, a tier above 9.25 up to 12.25, and a fixed 999998 price beyond 12.25. Every block is
' a separate If, so several can match and the last match wins: each one writes "Base Price" into
' the window's price-mod container and adds a pricing-history row. For V_Pricing products, control
' then passes to the R71062 routine with the same arguments.
Imports WeltaRia.Data
Imports WeltaRia.Lib
Imports System.Math
Imports WeltaRia.PKLibrary.VBScripting
Partial Public Class GeneratedScript_Pricing
Inherits NonCS_Pricing

    '///''''''''''''''''''''''''''''' PriceBook 8 Functions '''''''''''''''''''''''''''''\\\
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71059(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Each matching block assigns this price before it writes it, so a later block never
        ' writes a value left over from an earlier one.
        Dim fltBasePrice As Single
        ' Every block sets this equal to the new price just before AddPricingHistory, so the old
        ' and new values in each history row are the same number, widened to Double.
        Dim dblOldBasePrice As Double
        Dim prAbbrev As String
        Dim prrc As PricingReturnCodes
        ' Set again inside each matching block from the containing unit, so every tier's lookup
        ' uses the same width whichever block runs.
        Dim fltWindowGroupWidth_In As Single

        'Transom Arch 4 9-16
        If winProps.iShape = WindowTypes.R_71059 AndAlso winProps.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso Me.IsVisible(winProps.Q4_Frame_JambWidth) OrElse winProps.iShape = WindowTypes.R_71059 AndAlso winProps.QV3_Frame_BaseJambDepthAnswer = "4 9/16""" AndAlso Me.IsVisible(winProps.Q3_Frame_BaseJambDepth) Then

            'J: Set Base Price from Pricing table 
            fltWindowGroupWidth_In = winPMC.ContainingUnit.Width

            ' The doubled quote in "4 9/16""" is one inch mark, and the answer has to equal that text exactly.
            ' The price is looked up by the width of the whole containing unit, not of this window
            ' alone.
            fltBasePrice = Me.DataAccess.LookupPricingDim("Transom Arch 4 9-16", "0", fltWindowGroupWidth_In, 0, prrc, Me.m_iPriceBookID)
            ' Copied after the lookup, so the history row gets the looked-up value and not a value
            ' from a block that ran earlier.
            dblOldBasePrice = fltBasePrice
            ' Every block writes this same "Base Price" key, so when several blocks match, only
            ' the price from the last one stays in winPMC.
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            ' Each of the sixteen blocks passes its own number here, in order from 71353 to 71368,
            ' so every history row shows which block made the assignment.
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71353, dblOldBasePrice, False)

        End If
        
        ' AndAlso binds tighter than OrElse, so for shape R_71059 this is four alternatives, each
        ' needing its question visible: any answered jamb width other than the standard 4 5/8
        ' (this includes "Other (Jamb Extension Included)"), an 8 1/4 extension, a 9 1/4
        ' extension, or Custom with a width above 5.5 and at most 9.25. This block comes after the
        ' standard tier, so it replaces that tier's price when both match, for example with a 4
        ' 9/16 base depth and a non-standard jamb width.
        If winProps.iShape = WindowTypes.R_71059 AndAlso winProps.QV4_Frame_JambWidthAnswer <> "Unanswered" AndAlso Me.IsVisible(winProps.Q4_Frame_JambWidth) _
        AndAlso winProps.QV4_Frame_JambWidthAnswer <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso Me.IsVisible(winProps.Q4_Frame_JambWidth) _
        OrElse winProps.iShape = WindowTypes.R_71059 AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso Me.IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth) _
        OrElse winProps.iShape = WindowTypes.R_71059 AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso Me.IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth) _
        OrElse winProps.iShape = WindowTypes.R_71059 AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso Me.IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth) AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue <= 9.25 AndAlso Me.IsVisible(winProps.Q31_Frame_CustomJambOverallWidthFreeNumeric) AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue > 5.5 AndAlso Me.IsVisible(winProps.Q31_Frame_CustomJambOverallWidthFreeNumeric) Then
            'J: Set Base Price from Pricing table 
            fltWindowGroupWidth_In = winPMC.ContainingUnit.Width
            
            ' Example: a visible Custom width of exactly 9.25 is priced from this table, because
            ' the 12 1-4 tier below needs a value strictly above 9.25.
            fltBasePrice = Me.DataAccess.LookupPricingDim("Transom Arch 9 1-4", "0", fltWindowGroupWidth_In, 0, prrc, Me.m_iPriceBookID)
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71354, dblOldBasePrice, False)

        End If

        ' This tier tests the answers without visibility checks. Example: "Other" with Custom 10.0
        ' first matches the block above through its non-standard-width alternative when Q4 is
        ' visible, and so gets the 9 1-4 price. It then matches here because 9.25 < 10.0 <= 12.25,
        ' and this later write replaces the earlier price. Both history rows remain.
        If winProps.iShape = WindowTypes.R_71059 AndAlso winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" _
        AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue > 9.25 AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue <= 12.25 Then
            'J: Set Base Price from Pricing table 
            fltWindowGroupWidth_In = winPMC.ContainingUnit.Width
            
            ' This key is passed with a trailing space after "12 1-4". None of the other lookup
            ' keys in this routine has one.
            fltBasePrice = Me.DataAccess.LookupPricingDim("Transom Arch 12 1-4 ", "0", fltWindowGroupWidth_In, 0, prrc, Me.m_iPriceBookID)
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            ' This row follows any row the 9 1-4 tier already added for the same window, so the
            ' history can hold two base-price rows.
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71355, dblOldBasePrice, False)

        End If

        'Transom Half Moon 4-9/16
        If winProps.iShape = WindowTypes.R_71054 AndAlso winProps.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso Me.IsVisible(winProps.Q4_Frame_JambWidth) OrElse winProps.iShape = WindowTypes.R_71054 AndAlso winProps.QV3_Frame_BaseJambDepthAnswer = "4 9/16""" AndAlso Me.IsVisible(winProps.Q3_Frame_BaseJambDepth) Then
            'J: Set Base Price from Pricing table 
            fltWindowGroupWidth_In = winPMC.ContainingUnit.Width

            ' Same standard-depth test as the arch tier, but for shape R_71054. A match needs
            ' either the standard 4 5/8 jamb width or the 4 9/16 base depth, with that question
            ' visible.
            fltBasePrice = Me.DataAccess.LookupPricingDim("Transom Half Moon 4 9-16", "0", fltWindowGroupWidth_In, 0, prrc, Me.m_iPriceBookID)
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71356, dblOldBasePrice, False)

        End If

      
        'Transom Half Moon 9 1-4
        
        If winProps.iShape = WindowTypes.R_71054 AndAlso winProps.QV4_Frame_JambWidthAnswer <> "Unanswered" AndAlso Me.IsVisible(winProps.Q4_Frame_JambWidth) _
        AndAlso winProps.QV4_Frame_JambWidthAnswer <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso Me.IsVisible(winProps.Q4_Frame_JambWidth) _
        OrElse winProps.iShape = WindowTypes.R_71054 AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso Me.IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth) _
        OrElse winProps.iShape = WindowTypes.R_71054 AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso Me.IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth) _
        OrElse winProps.iShape = WindowTypes.R_71054 AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso Me.IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth) AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue <= 9.25 AndAlso Me.IsVisible(winProps.Q31_Frame_CustomJambOverallWidthFreeNumeric) AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue > 5.5 AndAlso Me.IsVisible(winProps.Q31_Frame_CustomJambOverallWidthFreeNumeric) Then
            'J: Set Base Price from Pricing table 
            fltWindowGroupWidth_In = winPMC.ContainingUnit.Width
            
            ' Comes after the half-moon standard tier and uses the same four alternatives as the
            ' arch 9 1-4 block. When both tiers match, this price is the one that stays.
            fltBasePrice = Me.DataAccess.LookupPricingDim("Transom Half Moon 9 1-4", "0", fltWindowGroupWidth_In, 0, prrc, Me.m_iPriceBookID)
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71357, dblOldBasePrice, False)

        End If

        ' No visibility checks here. For "Other" with a Custom width in (9.25, 12.25], this
        ' replaces the 9 1-4 price that the block above may already have set.
        If winProps.iShape = WindowTypes.R_71054 AndAlso winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue > 9.25 AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue <= 12.25 Then
            'J: Set Base Price from Pricing table 
            fltWindowGroupWidth_In = winPMC.ContainingUnit.Width

            ' The "Transom Half Moon 12 1-4" key has no trailing space, unlike the arch key for
            ' the same tier.
            fltBasePrice = Me.DataAccess.LookupPricingDim("Transom Half Moon 12 1-4", "0", fltWindowGroupWidth_In, 0, prrc, Me.m_iPriceBookID)
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71358, dblOldBasePrice, False)

        End If

        'transom extended Arch 4-9/16
        If winProps.iShape = WindowTypes.R_71060 AndAlso winProps.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso Me.IsVisible(winProps.Q4_Frame_JambWidth) OrElse winProps.iShape = WindowTypes.R_71060 AndAlso winProps.QV3_Frame_BaseJambDepthAnswer = "4 9/16""" AndAlso Me.IsVisible(winProps.Q3_Frame_BaseJambDepth) Then
            'J: Set Base Price from Pricing table 
            fltWindowGroupWidth_In = winPMC.ContainingUnit.Width

            ' For shape R_71060 the standard tier is decided the same way: the 4 5/8 jamb-width
            ' answer or the 4 9/16 base-depth answer, with its question visible.
            fltBasePrice = Me.DataAccess.LookupPricingDim("Transom Extended Arch 4 9-16", "0", fltWindowGroupWidth_In, 0, prrc, Me.m_iPriceBookID)
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71359, dblOldBasePrice, False)

        End If

        
        'transom extended Arch 9 1-4
        If winProps.iShape = WindowTypes.R_71060 AndAlso winProps.QV4_Frame_JambWidthAnswer <> "Unanswered" AndAlso Me.IsVisible(winProps.Q4_Frame_JambWidth) _
        AndAlso winProps.QV4_Frame_JambWidthAnswer <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso Me.IsVisible(winProps.Q4_Frame_JambWidth) _
        OrElse winProps.iShape = WindowTypes.R_71060 AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso Me.IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth) _
        OrElse winProps.iShape = WindowTypes.R_71060 AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso Me.IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth) _
        OrElse winProps.iShape = WindowTypes.R_71060 AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso Me.IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth) AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue <= 9.25 AndAlso Me.IsVisible(winProps.Q31_Frame_CustomJambOverallWidthFreeNumeric) AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue > 5.5 AndAlso Me.IsVisible(winProps.Q31_Frame_CustomJambOverallWidthFreeNumeric) Then
            'J: Set Base Price from Pricing table 
            fltWindowGroupWidth_In = winPMC.ContainingUnit.Width

            ' A Custom width of 5.5 fails the strict > 5.5 test, so it reaches this tier only
            ' through the non-standard jamb width alternative, and only when Q4 is visible.
            fltBasePrice = Me.DataAccess.LookupPricingDim("Transom Extended Arch 9 1-4", "0", fltWindowGroupWidth_In, 0, prrc, Me.m_iPriceBookID)
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71360, dblOldBasePrice, False)

        End If

        ' The width bounds are strict at 9.25 and inclusive at 12.25. So 9.25 stays in the tier
        ' above, and 12.25 is priced here from the extended-arch 12 1-4 table.
        If winProps.iShape = WindowTypes.R_71060 AndAlso winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" _
        AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue > 9.25 AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue <= 12.25 Then
            'J: Set Base Price from Pricing table 
            fltWindowGroupWidth_In = winPMC.ContainingUnit.Width

            ' Uses the unit width that this block has just read, so the result does not depend on
            ' which earlier blocks ran.
            fltBasePrice = Me.DataAccess.LookupPricingDim("Transom Extended Arch 12 1-4", "0", fltWindowGroupWidth_In, 0, prrc, Me.m_iPriceBookID)
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71361, dblOldBasePrice, False)

        End If

        'Transom Ellipse 4 9-16
        If winProps.iShape = WindowTypes.R_71061 AndAlso winProps.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso Me.IsVisible(winProps.Q4_Frame_JambWidth) OrElse winProps.iShape = WindowTypes.R_71061 AndAlso winProps.QV3_Frame_BaseJambDepthAnswer = "4 9/16""" AndAlso Me.IsVisible(winProps.Q3_Frame_BaseJambDepth) Then
            'J: Set Base Price from Pricing table 
            fltWindowGroupWidth_In = winPMC.ContainingUnit.Width

            ' Shape R_71061 follows the same three-tier pattern. This is its standard-depth tier,
            ' priced from the ellipse 4 9/16 table.
            fltBasePrice = Me.DataAccess.LookupPricingDim("Transom Ellipse 4 9-16", "0", fltWindowGroupWidth_In, 0, prrc, Me.m_iPriceBookID)
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71362, dblOldBasePrice, False)

        End If

        
        'transom ellipse 9 1-4
        If winProps.iShape = WindowTypes.R_71061 AndAlso winProps.QV4_Frame_JambWidthAnswer <> "Unanswered" AndAlso Me.IsVisible(winProps.Q4_Frame_JambWidth) _
        AndAlso winProps.QV4_Frame_JambWidthAnswer <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso Me.IsVisible(winProps.Q4_Frame_JambWidth) _
        OrElse winProps.iShape = WindowTypes.R_71061 AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso Me.IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth) _
        OrElse winProps.iShape = WindowTypes.R_71061 AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso Me.IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth) _
        OrElse winProps.iShape = WindowTypes.R_71061 AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso Me.IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth) AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue <= 9.25 AndAlso Me.IsVisible(winProps.Q31_Frame_CustomJambOverallWidthFreeNumeric) AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue > 5.5 AndAlso Me.IsVisible(winProps.Q31_Frame_CustomJambOverallWidthFreeNumeric) Then
            'J: Set Base Price from Pricing table 
            fltWindowGroupWidth_In = winPMC.ContainingUnit.Width

            ' Overwrites the ellipse standard price whenever both alternatives hold, because this
            ' block runs later.
            fltBasePrice = Me.DataAccess.LookupPricingDim("Transom Ellipse 9 1-4", "0", fltWindowGroupWidth_In, 0, prrc, Me.m_iPriceBookID)
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71363, dblOldBasePrice, False)

        End If

        ' Like the other 12 1-4 tiers, this applies only when the jamb width answer is exactly
        ' "Other (Jamb Extension Included)" and the extension answer is "Custom".
        If winProps.iShape = WindowTypes.R_71061 AndAlso winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue > 9.25 AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue <= 12.25 Then
            'J: Set Base Price from Pricing table 
            fltWindowGroupWidth_In = winPMC.ContainingUnit.Width

            ' Last table lookup in the routine. Every block after this one sets a fixed price
            ' instead of looking one up.
            fltBasePrice = Me.DataAccess.LookupPricingDim("Transom Ellipse 12 1-4", "0", fltWindowGroupWidth_In, 0, prrc, Me.m_iPriceBookID)
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71364, dblOldBasePrice, False)

        End If

        ' Runs after every tier block. So for shape R_71054 with "Other", "Custom" and a width
        ' above 12.25, it replaces any 9 1-4 price already set through the non-standard-width
        ' alternative. The bound is strict: 12.25 is still priced by the 12 1-4 tier.
        If winProps.iShape = WindowTypes.R_71054 AndAlso winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue > 12.25 Then
            fltBasePrice = 0.0F
            ' No table lookup and no unit width here. The price becomes the fixed value 999998,
            ' which a Single holds exactly, so the history row records exactly 999998.
            fltBasePrice = fltBasePrice + 999998
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            ' Adds a history row like the lookup blocks do, so this fixed price shows in the
            ' history the same way as a table price.
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71365, dblOldBasePrice, False)
        End If

        ' Same fixed-price rule as the block above, for shape R_71061. The shape tests are
        ' exclusive, so at most one of these four fixed-price blocks can match.
        If winProps.iShape = WindowTypes.R_71061 AndAlso winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue > 12.25 Then
            fltBasePrice = 0.0F
            ' Starting from 0.0F makes the result 999998 whatever price an earlier block left in
            ' the variable.
            fltBasePrice = fltBasePrice + 999998
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71366, dblOldBasePrice, False)
        End If

        ' Fixed-price case for shape R_71059. Example: a Custom width of 12.26 skips the arch 12
        ' 1-4 tier (12.26 > 12.25) and ends here.
        If winProps.iShape = WindowTypes.R_71059 AndAlso winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue > 12.25 Then
            fltBasePrice = 0.0F
            fltBasePrice = fltBasePrice + 999998
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            ' Its history number is 71367, one before the last block's 71368.
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71367, dblOldBasePrice, False)
        End If

        ' Fixed-price case for shape R_71060. Like the other three, it tests the answers without
        ' visibility checks.
        If winProps.iShape = WindowTypes.R_71060 AndAlso winProps.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso winProps.QV31_Frame_CustomJambOverallWidthFloatValue > 12.25 Then
            fltBasePrice = 0.0F
            fltBasePrice = fltBasePrice + 999998
            dblOldBasePrice = fltBasePrice
            winPMC.SetPriceModValue("Base Price", fltBasePrice)
            ' After this, winPMC holds the fixed price for any R_71060 window that matched,
            ' whatever the extended-arch tiers set before.
            Me.AddPricingHistory("Base Price", fltBasePrice, iUnit, -1, -1, -1, "=", 71368, dblOldBasePrice, False)
        End If

        ' Runs after all base-price blocks, so the R71062 routine sees the Base Price left by the
        ' last matching block. If no block matched, for example for a shape other than the four
        ' tested, this routine has not written Base Price or added history.
        If winProps.iPType = ProductTypes.V_Pricing Then
            ' All six arguments are passed on as received, including the three that the tiers
            ' above do not use.
            Call GeneratePriceMods_PB8_R71062(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

End Class
