' Works out the panel and moulding price modifiers for one door or window unit from the
' questionnaire answers carried on winProps. Each rule method checks its cases in order. When a
' case's answers match and its questions are visible, it either gets a price from
' DataAccess.LookupPricingAttr for the active price book or builds the value itself. It then
' writes the value into winPMC under a modifier name and logs a history row tagged with iUnit and
' a rule number. Cases later in a method overwrite earlier ones that share a modifier name. The
' moulding method's multiply step reads the value its earlier cases left in winPMC, so the order
' of cases matters.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
#Region " For supporting JIT compilation of PK pricing rules created outside of VBA (file automatically generated -- do not modify)"


    ''' <summary>
    ''' Sets the "Noble Panel" modifier for the door slab and the sidelite according to the paint
    ''' finish, and zeroes "Glass Moulding" for the PVC/aluminum moulding. Every case that matches
    ''' writes to winPMC, so the last matching case decides the final value. For example, a door
    ''' with "Executive Panel" and paint "Exterior" matches R1 and then R3, so the stored value
    ''' comes from the "Paint One Side" lookup, but history keeps both rows (71155 and 71157).
    ''' </summary>
    <JitInPKCachingAttribute()> private Sub GeneratePriceMods_PB8_R71019(ByVal wrapProps as WrapInfo_PB8, ByVal wsProps as WindowSetInfo_PB8, ByVal winProps as WindowInfo_PB8, ByVal gaProps as GrilleAppInfo_PB8, ByVal winPMC as PriceModContainer, ByVal iUnit As Integer)
        ' Holds the price of the case being run; it is reassigned in every case that matches, so
        ' no value carries over between cases.
        Dim dVal As Single
        ' Copied from dVal before it is stored, so the history row records the same figure that
        ' was written to winPMC.
        Dim dHistoryVAlue As Single
        
        'NOTE: This class is automatically generated; however, the outer code, defining the function name and arguments,
        'is not automatically generated.  It needs to be defined manually.
        'Generation of code for: Noble Panel
        Dim sHistoryAttr1 As String = ""
        ' Starts empty and is set only inside a matching case, right before that case's lookup.
        Dim sHistoryAttr2 As String = ""
        ' Names the pricing table row group the lookup searches; each case sets its own string.
        Dim filter As String = ""
        
        'case R1
        If (winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") AndAlso (IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle)) Then
        
            ' The door's executive panel answer and glass moulding answer become the two
            ' attributes the lookup matches on, and they are also passed on to history.
            sHistoryAttr1 = winProps.QV135_DoorPanel_ExecutivePanelAnswer
            sHistoryAttr2 = winProps.QV123_DoorPanel_GlassMouldingAnswer
            ' The filter text has to match the stored pricing attribute name character for
            ' character, spacing included, or the lookup will not find the row.
            filter = "Noble Panel - White141"
            
            ' The filter, the constant "0", the two answer attributes and m_iPriceBookID together
            ' choose the price, so the same answers can give different prices in different price
            ' books.
            dVal = DataAccess.LookupPricingAttr(filter, "0", sHistoryAttr1, sHistoryAttr2, m_iPriceBookID)
            dHistoryVAlue = dVal
            ' Sets rather than adds, so a later matching case for "Noble Panel" replaces this
            ' value.
            winPMC.SetPriceModValue("Noble Panel", dVal)
            ' The "=" operator and the three -1 arguments mark this row as a plain assignment;
            ' 71155 identifies this case in the history.
            Me.AddPricingHistory("Noble Panel", dVal, iUnit, -1, -1, -1, "=", 71155, dHistoryVAlue, False)
        
        
        End if
        
        'case R2
        If (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) Then
        
            ' Same as R1 but for the sidelite, using the sidelite's own executive panel and
            ' moulding answers. If the door also matched R1, this overwrites the door's value for
            ' "Noble Panel".
            sHistoryAttr1 = winProps.QV137_SidelitePanel_SideliteExecutivePanelAnswer
            sHistoryAttr2 = winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer
            ' The "- Sidelite" suffix chooses the sidelite rows for the same style of price.
            filter = "Noble Panel - White141 - Sidelite"
            
            dVal = DataAccess.LookupPricingAttr(filter, "0", sHistoryAttr1, sHistoryAttr2, m_iPriceBookID)
            dHistoryVAlue = dVal
            ' Both door and sidelite cases write to the single "Noble Panel" slot, so with both
            ' panels present only the sidelite value stays in winPMC.
            winPMC.SetPriceModValue("Noble Panel", dVal)
            Me.AddPricingHistory("Noble Panel", dVal, iUnit, -1, -1, -1, "=", 71156, dHistoryVAlue, False)
        
        
        End if
        
        'case R3
        If (winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") AndAlso (IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle)) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Exterior") AndAlso (IsVisible(winProps.Q66_ColorFinish_Paint)) OrElse (winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") AndAlso (IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle)) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Interior") AndAlso (IsVisible(winProps.Q66_ColorFinish_Paint)) Then
        
            ' AndAlso binds tighter than OrElse, so the condition reads as (door Executive Panel
            ' and paint "Exterior") or (door Executive Panel and paint "Interior"). Either
            ' single-side paint answer gets this price.
            sHistoryAttr1 = winProps.QV135_DoorPanel_ExecutivePanelAnswer
            sHistoryAttr2 = winProps.QV123_DoorPanel_GlassMouldingAnswer
            ' Single-side paint has its own filter, so it replaces the unpainted R1 price rather
            ' than adding to it.
            filter = "Noble Panel - White141 - Paint One Side"
            
            dVal = DataAccess.LookupPricingAttr(filter, "0", sHistoryAttr1, sHistoryAttr2, m_iPriceBookID)
            dHistoryVAlue = dVal
            ' Runs after R1 and R2, so for a door painted on one side this paint price is the one
            ' kept unless a later sidelite case matches.
            winPMC.SetPriceModValue("Noble Panel", dVal)
            Me.AddPricingHistory("Noble Panel", dVal, iUnit, -1, -1, -1, "=", 71157, dHistoryVAlue, False)
        
        
        End if
        
        'case R4
        If (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Exterior") AndAlso (IsVisible(winProps.Q66_ColorFinish_Paint)) OrElse (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Interior") AndAlso (IsVisible(winProps.Q66_ColorFinish_Paint)) Then
        
            ' Sidelite version of R3, with the same grouping of AndAlso before OrElse across the
            ' two single-side paint answers.
            sHistoryAttr1 = winProps.QV137_SidelitePanel_SideliteExecutivePanelAnswer
            sHistoryAttr2 = winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer
            filter = "Noble Panel - White141 - Paint One Side - Sidelite"
            
            dVal = DataAccess.LookupPricingAttr(filter, "0", sHistoryAttr1, sHistoryAttr2, m_iPriceBookID)
            dHistoryVAlue = dVal
            ' Being later than R3, this sidelite paint price takes the "Noble Panel" slot whenever
            ' both door and sidelite are painted on one side.
            winPMC.SetPriceModValue("Noble Panel", dVal)
            Me.AddPricingHistory("Noble Panel", dVal, iUnit, -1, -1, -1, "=", 71158, dHistoryVAlue, False)
        
        
        End if
        
        'case R5
        If (winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") AndAlso (IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle)) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso (IsVisible(winProps.Q66_ColorFinish_Paint)) Then
        
            ' Only the exact answer "Yes (Exterior and Interior Different)" matches here, so it
            ' cannot overlap R3, R4 or R7.
            sHistoryAttr1 = winProps.QV135_DoorPanel_ExecutivePanelAnswer
            sHistoryAttr2 = winProps.QV123_DoorPanel_GlassMouldingAnswer
            ' Two-color paint on both sides is priced from its own filter group.
            filter = "Noble Panel - Paint Ext_Int - 2 Colors"
            
            dVal = DataAccess.LookupPricingAttr(filter, "0", sHistoryAttr1, sHistoryAttr2, m_iPriceBookID)
            dHistoryVAlue = dVal
            ' Replaces any earlier "Noble Panel" value set for the same door.
            winPMC.SetPriceModValue("Noble Panel", dVal)
            Me.AddPricingHistory("Noble Panel", dVal, iUnit, -1, -1, -1, "=", 71159, dHistoryVAlue, False)
        
        
        End if
        
        'case R6
        If (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso (IsVisible(winProps.Q66_ColorFinish_Paint)) Then
        
            ' Sidelite counterpart of R5, which uses the sidelite executive panel and sidelite
            ' moulding answers.
            sHistoryAttr1 = winProps.QV137_SidelitePanel_SideliteExecutivePanelAnswer
            sHistoryAttr2 = winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer
            ' The string differs from R5's only by the "- Sidelite" suffix.
            filter = "Noble Panel - Paint Ext_Int - 2 Colors - Sidelite"
            
            dVal = DataAccess.LookupPricingAttr(filter, "0", sHistoryAttr1, sHistoryAttr2, m_iPriceBookID)
            dHistoryVAlue = dVal
            winPMC.SetPriceModValue("Noble Panel", dVal)
            Me.AddPricingHistory("Noble Panel", dVal, iUnit, -1, -1, -1, "=", 71160, dHistoryVAlue, False)
        
        
        End if
        
        'case R7
        If (winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") AndAlso (IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle)) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso (IsVisible(winProps.Q66_ColorFinish_Paint)) Then
        
            ' Matches only the answer "Yes (Exterior and Interior Same)", which is separate from
            ' the two-color answer in R5 and R6.
            sHistoryAttr1 = winProps.QV135_DoorPanel_ExecutivePanelAnswer
            sHistoryAttr2 = winProps.QV123_DoorPanel_GlassMouldingAnswer
            ' One color on both sides is priced separately from the two-color case.
            filter = "Noble Panel - Paint Ext_Int - Same Color"
            
            dVal = DataAccess.LookupPricingAttr(filter, "0", sHistoryAttr1, sHistoryAttr2, m_iPriceBookID)
            dHistoryVAlue = dVal
            winPMC.SetPriceModValue("Noble Panel", dVal)
            Me.AddPricingHistory("Noble Panel", dVal, iUnit, -1, -1, -1, "=", 71161, dHistoryVAlue, False)
        
        
        End if
        
        'case R8
        If (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso (IsVisible(winProps.Q66_ColorFinish_Paint)) Then
        
            ' Sidelite counterpart of R7.
            sHistoryAttr1 = winProps.QV137_SidelitePanel_SideliteExecutivePanelAnswer
            sHistoryAttr2 = winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer
            ' This filter has no space after the last hyphen, unlike the other sidelite filters;
            ' it is used exactly as written for the lookup.
            filter = "Noble Panel - Paint Ext_Int - Same Color -Sidelite"
            
            dVal = DataAccess.LookupPricingAttr(filter, "0", sHistoryAttr1, sHistoryAttr2, m_iPriceBookID)
            dHistoryVAlue = dVal
            winPMC.SetPriceModValue("Noble Panel", dVal)
            ' Rule 71162 is the last "Noble Panel" writer here, so when it matches, its value is
            ' final.
            Me.AddPricingHistory("Noble Panel", dVal, iUnit, -1, -1, -1, "=", 71162, dHistoryVAlue, False)
        
        
        End if
        
        'case R9
        If (winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") AndAlso (IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle)) AndAlso (winProps.QV123_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext") AndAlso (IsVisible(winProps.Q123_DoorPanel_GlassMoulding)) OrElse (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext") AndAlso (IsVisible(winProps.Q124_SidelitePanel_SideliteGlassMoulding)) Then
        
            ' No lookup happens here; a door or a sidelite with the "PVC Interior / Aluminum Ext"
            ' moulding sets "Glass Moulding" to a flat 0. One match on either side is enough
            ' because the two groups are joined by OrElse.
            dVal = 0
            dHistoryVAlue = dVal
            ' Writes to a different modifier name, so it leaves the "Noble Panel" value untouched.
            winPMC.SetPriceModValue("Glass Moulding", dVal)
            Me.AddPricingHistory("Glass Moulding", dVal, iUnit, -1, -1, -1, "=", 71166, dHistoryVAlue, False)
        
        
        End if
        
    End Sub

    ''' <summary>
    ''' Prices "Prestige Moulding" from the door or sidelite moulding style, doubles it when a
    ''' moulding is installed on both sides, and when paint is chosen, hands the same arguments to
    ''' GeneratePriceMods_PB8_R73274.
    ''' </summary>
    <JitInPKCachingAttribute()> private Sub GeneratePriceMods_PB8_R73245(ByVal wrapProps as WrapInfo_PB8, ByVal wsProps as WindowSetInfo_PB8, ByVal winProps as WindowInfo_PB8, ByVal gaProps as GrilleAppInfo_PB8, ByVal winPMC as PriceModContainer, ByVal iUnit As Integer)
        ' Reused by the lookup cases and by the multiplier step in R3.
        Dim dVal As Single
        ' In R3 this holds the multiplier and not the result, so the history row logs the factor
        ' that was applied.
        Dim dHistoryVAlue As Single
        
        'NOTE: This class is automatically generated; however, the outer code, defining the function name and arguments,
        'is not automatically generated.  It needs to be defined manually.
        'Generation of code for: Prestige Moulding
        Dim sHistoryAttr1 As String = ""
        ' Only the first attribute is used in this method; the second is set to String.Empty
        ' before each lookup.
        Dim sHistoryAttr2 As String = ""
        ' Set per case to choose the door or sidelite moulding price group.
        Dim filter As String = ""
        
        'case R1
        If (winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab") AndAlso (IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle)) AndAlso (winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q138_DoorPanel_PrestigeMouldingStyle)) AndAlso (winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q138_DoorPanel_PrestigeMouldingStyle)) OrElse (winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab") AndAlso (IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle)) AndAlso (winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q138_DoorPanel_PrestigeMouldingStyle)) AndAlso (winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q138_DoorPanel_PrestigeMouldingStyle)) OrElse (winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab") AndAlso (IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle)) AndAlso (winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q138_DoorPanel_PrestigeMouldingStyle)) AndAlso (winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q138_DoorPanel_PrestigeMouldingStyle)) Then
        
            ' The condition is three OrElse groups, one for each door slab style, and each
            ' requires a visible moulding style answer other than "Unanswered" and "None".
            sHistoryAttr1 = winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer
            sHistoryAttr2 = String.Empty
            ' Door moulding prices are looked up by the chosen style alone.
            filter = "Prestige Moulding - Door Panel"
            
            ' The price book id takes part in the key, the same way as in the panel rules.
            dVal = DataAccess.LookupPricingAttr(filter, "0", sHistoryAttr1, sHistoryAttr2, m_iPriceBookID)

            dHistoryVAlue = dVal
            winPMC.SetPriceModValue("Prestige Moulding", dVal)
            ' History rule 73244 is lower than this method's own 73245, as given.
            Me.AddPricingHistory("Prestige Moulding", dVal, iUnit, -1, -1, -1, "=", 73244, dHistoryVAlue, False)
        
        
        End if
        
        'case R2
        If (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle)) AndAlso (winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle)) OrElse (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle)) AndAlso (winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle)) OrElse (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle)) AndAlso (winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle)) OrElse (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle)) AndAlso (winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle)) OrElse (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle)) AndAlso (winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle)) Then
        
            ' The sidelite groups list the accepted sidelite styles, and each one needs a real
            ' moulding answer; if the door also matched R1, this overwrites its value.
            sHistoryAttr1 = winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer
            sHistoryAttr2 = String.Empty
            ' Sidelite moulding uses its own filter group, separate from the door's.
            filter = "Prestige Moulding - Sidelite"
            
            dVal = DataAccess.LookupPricingAttr(filter, "0", sHistoryAttr1, sHistoryAttr2, m_iPriceBookID)

            dHistoryVAlue = dVal
            ' This sets the base value that R3 may then double.
            winPMC.SetPriceModValue("Prestige Moulding", dVal)
            ' Logged as an assignment so the history shows the price before any doubling.
            Me.AddPricingHistory("Prestige Moulding", dVal, iUnit, -1, -1, -1, "=", 73246, dHistoryVAlue, False)
        
        
        End if
        
        'case R3
        If (winProps.QV140_DoorPanel_PrestigeMouldingInstallationAnswer = "Both Sides") AndAlso (IsVisible(winProps.Q140_DoorPanel_PrestigeMouldingInstallation)) OrElse (winProps.QV141_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer = "Both Sides") AndAlso (IsVisible(winProps.Q141_SidelitePanel_SidelitePrestigeMouldingInstallation)) Then
        
            ' Starting from 0 and adding 2 gives a factor of 2 rather than a looked-up price.
            dVal = 0
            dVal += 2
            ' Records the factor 2 before it is applied, which matches the "x" operator in the
            ' history row.
            dHistoryVAlue = dVal
            ' Multiplies whatever R1 or R2 left in winPMC. For example, a stored 35 becomes 70.
            ' The OrElse means the value is doubled only once even when both door and sidelite are
            ' "Both Sides".
            dVal *= winPMC.GetPriceModValue("Prestige Moulding")
            winPMC.SetPriceModValue("Prestige Moulding", dVal)
            ' The "x" tells history readers that this row scales the existing value instead of
            ' setting a new one.
            Me.AddPricingHistory("Prestige Moulding", dVal, iUnit, -1, -1, -1, "x", 73247, dHistoryVAlue, False)
        
        
        End if
        
        'case R4
        If (winProps.QV66_ColorFinish_PaintAnswer <> "No") AndAlso (IsVisible(winProps.Q66_ColorFinish_Paint)) AndAlso (winProps.QV66_ColorFinish_PaintAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q66_ColorFinish_Paint)) Then
        
            ' Runs last, after any doubling, and only when the paint answer is visible and is
            ' neither "No" nor "Unanswered". The same unit and containers are passed on unchanged.
            GeneratePriceMods_PB8_R73274(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        
        End if
        
    End Sub

#End Region
End Class
