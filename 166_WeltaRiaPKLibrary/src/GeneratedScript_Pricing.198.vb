' Pricing rules for door and sidelite glass panels. Each private method reads answers from the
' window properties and writes a named price modifier, mostly "Lite Price", into the shared
' PriceModContainer, logging each write through AddPricingHistory with an operator and an operand.
' An answer test counts only when IsVisible also reports its question as visible. Some rules set
' the price outright, from a constant or from a DataAccess.LookupPricingAttr lookup keyed by
' answers and the price book ID. Others subtract from or multiply the current value, so they
' depend on an earlier rule having set it. Dispatcher rules R74694, R74762 and R74837 call child
' rules, which makes the order of writes inside each chain matter.
Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

    ''' <summary>
    ''' Sets Lite Price to the flat 2029 when the door glass size is 20 x 64 and the glazing method
    ''' is Elevation Vent with either Georgian or Rectangular grills. Both blocks write the same
    ''' value and differ only in the history argument they log.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74774(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RuleID:  74774
        'RuleName:  Glass Panel price Elevation Vent w Georgian Grill 20x64
        'RuleBackground:  CBR 35996

        Dim temp_Value As Single
        ' val is the operand the history records, while temp_Value is the resulting price written
        ' to the container.
        Dim val As Single
        ' WinProps and winProps are the same parameter, because Visual Basic names are
        ' case-insensitive. Each answer comparison is paired with IsVisible, so an answer to a
        ' hidden question does not match.
        If ( _
         WinProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Georgian Grills" AndAlso _
         IsVisible(WinProps.Q117_DoorPanel_StandardGlazingMethod))   _
         AndAlso   _
         ( _
         WinProps.QV118_DoorPanel_GlassSizeAnswer = "20 x 64" AndAlso _
         IsVisible(WinProps.Q118_DoorPanel_GlassSize) _
         ) _
         Then
            ' Starting from 0 and adding val makes this an assignment. Any Lite Price set earlier
            ' is replaced rather than added to, which matches the "=" operator logged below.
            temp_Value = 0
            val = 2029
            temp_Value = temp_Value + val
            winPMC.SetPriceModValue("Lite Price", temp_Value)
            ' The next-to-last argument differs from the RuleID in the header. It is 74621 here
            ' and 74779 in the second block, and this is the only difference between the two
            ' history entries.
            AddPricingHistory("Lite Price", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 74621, val)
        End If

        ' This is a separate If, not an ElseIf. The two glazing-method answers exclude each other,
        ' so at most one block fires, and either one writes 2029.
        If ( _
         WinProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Rectangular Grills" AndAlso _
         IsVisible(WinProps.Q117_DoorPanel_StandardGlazingMethod))   _
         AndAlso   _
         ( _
         WinProps.QV118_DoorPanel_GlassSizeAnswer = "20 x 64" AndAlso _
         IsVisible(WinProps.Q118_DoorPanel_GlassSize) _
         ) _
         Then
            temp_Value = 0
            val = 2029
            temp_Value = temp_Value + val
            winPMC.SetPriceModValue("Lite Price", temp_Value)
            AddPricingHistory("Lite Price", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 74779, val)
        End If

    End Sub
    ''' <summary>
    ''' The If True block always runs, so Lite Price becomes 490 whenever this method is called,
    ''' overwriting any earlier value. Any condition for applying it must be checked before the
    ''' call.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74869(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RuleID:  74869
        'RuleName:  Glass Panel price: STD Triple Door
        'RuleBackground:  CBR 35996

        Dim temp_Value As Single
        Dim val As Single
        If True Then
            temp_Value = 0
            val = 490
            temp_Value = temp_Value + val
            winPMC.SetPriceModValue("Lite Price", temp_Value)
            AddPricingHistory("Lite Price", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 74868, val)
        End If

    End Sub
    ''' <summary>
    ''' Replaces Lite Price with a table price for any unit whose operation/venting answer is
    ''' neither Direct Set Sidelite nor Transom. The lookup passes the table name, "0", a composite
    ''' key and the glass size, scoped to m_iPriceBookID.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74776(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RuleID:  74776
        'RuleName:  Price Standard Door Glass Insert on Door
        'RuleBackground:  Pricing Table (LookupPricingAttr)

        Dim temp_Value As Single
        Dim val As Single
        Dim str1 As String = ""
        Dim str2 As String = ""
        Dim str3 As String = ""
        If winProps.QV13_UnitType_OperationVentingAnswer <> "Direct Set Sidelite" AndAlso winProps.QV13_UnitType_OperationVentingAnswer <> "Transom" Then
            ' The key joins the glazing type and energetic-glass answers with "||". For example,
            ' Clear with an energetic answer X gives "Clear||X".
            str1 = winProps.QV119_DoorPanel_StandardGlazingTypeAnswer & "||" & winProps.QV120_DoorPanel_EnergeticGlassAnswer
            str2 = winProps.QV118_DoorPanel_GlassSizeAnswer
            str3 = "Standard Glass Insert Door"
            val = DataAccess.LookupPricingAttr(str3, "0", str1, str2, m_iPriceBookID)
            ' Whatever LookupPricingAttr returns becomes the Lite Price directly, replacing any
            ' earlier value instead of adding to it.
            temp_Value = val
            winPMC.SetPriceModValue("Lite Price", temp_Value)
            AddPricingHistory("Lite Price", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 71124, val)
        End If

    End Sub
    ''' <summary>
    ''' Same shape as R74776, but limited to Clear glazing and reading the STD Triple Glass door
    ''' panel table, keyed by glazing method and then glass size. If both rules run for one unit,
    ''' whichever runs later decides the Lite Price.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74775(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RuleID:  74775
        'RuleName:  Price STD Triple Door Glass
        'RuleBackground:  Pricing Table (LookupPricingAttr)

        Dim temp_Value As Single
        Dim val As Single
        Dim str1 As String = ""
        Dim str2 As String = ""
        Dim str3 As String = ""
        ' The line continuation puts the Clear test in the same AndAlso chain, so all three
        ' conditions must hold. None of them is paired with an IsVisible check.
        If winProps.QV13_UnitType_OperationVentingAnswer <> "Direct Set Sidelite" AndAlso winProps.QV13_UnitType_OperationVentingAnswer <> "Transom" _
        AndAlso winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Clear" Then
            str1 = winProps.QV117_DoorPanel_StandardGlazingMethodAnswer
            str2 = winProps.QV118_DoorPanel_GlassSizeAnswer
            str3 = "STD Triple Glass door panel"
            val = DataAccess.LookupPricingAttr(str3, "0", str1, str2, m_iPriceBookID)
            temp_Value = val
            winPMC.SetPriceModValue("Lite Price", temp_Value)
            AddPricingHistory("Lite Price", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 71967, val)
        End If

    End Sub

    ''' <summary>
    ''' This dispatcher sets no price itself. It runs R74872 for the Half Moon With Georgian Grills
    ''' and half-moon size case, and R74716 for the vent glazing methods. Both Ifs are evaluated,
    ''' but the second one's method list does not include the half-moon method, so at most one child
    ''' runs.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74694(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RuleID:  74694
        'RuleName:  Add Moon Grill Door
        'RuleBackground:  CBR 36652

        If ( _
         WinProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
         IsVisible(WinProps.Q108_DoorPanel_DoorGlassFamily))   _
         AndAlso   _
         ( _
         WinProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Half Moon With Georgian Grills" AndAlso _
         IsVisible(WinProps.Q117_DoorPanel_StandardGlazingMethod)   _
         AndAlso   _
         ( _
         WinProps.QV118_DoorPanel_GlassSizeAnswer = "21 5/8 x 9 3/4 Half Moon" AndAlso _
         IsVisible(WinProps.Q118_DoorPanel_GlassSize) _
         )) _
         Then
            'GenerateTemplates
            GeneratePriceMods_PB8_R74872(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' AndAlso binds tighter than OrElse, so this reads as four alternatives. Each requires a
        ' visible Standard Complete Line family plus one visible method: Low E/Argon Vent,
        ' Elevation Vent, or Elevation Vent With Georgian or Rectangular Grills.
        If ( _
         WinProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
         IsVisible(WinProps.Q108_DoorPanel_DoorGlassFamily))   _
         AndAlso   _
         ( _
         WinProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent" AndAlso _
         IsVisible(WinProps.Q117_DoorPanel_StandardGlazingMethod) _
         ) OrElse _
         ( _
         WinProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
         IsVisible(WinProps.Q108_DoorPanel_DoorGlassFamily))   _
         AndAlso   _
         ( _
         WinProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent" AndAlso _
         IsVisible(WinProps.Q117_DoorPanel_StandardGlazingMethod) _
         ) OrElse _
         ( _
         WinProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
         IsVisible(WinProps.Q108_DoorPanel_DoorGlassFamily))   _
         AndAlso   _
         ( _
         WinProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Georgian Grills" AndAlso _
         IsVisible(WinProps.Q117_DoorPanel_StandardGlazingMethod) _
         ) OrElse _
         ( _
         WinProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
         IsVisible(WinProps.Q108_DoorPanel_DoorGlassFamily))   _
         AndAlso   _
         ( _
         WinProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Rectangular Grills" AndAlso _
         IsVisible(WinProps.Q117_DoorPanel_StandardGlazingMethod) _
         ) _
         Then
            'GenerateTemplates
            GeneratePriceMods_PB8_R74716(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Discounts the current Lite Price instead of setting it, so it must run after a rule that has
    ''' set the base price. Each step logs "-" with the amount taken off.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74872(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RuleID:  74872
        'RuleName:  Panel price change: Door Horizontal: Sash Lite from Half moon
        'RuleBackground:  CBR 36652

        Dim temp_Value As Single
        Dim val As Single
        If winProps.iPType = ProductTypes.Door Then
            temp_Value = 0
            val = 46
            ' The temp_Value = 0 above is overwritten here by reading the current Lite Price and
            ' subtracting 46. A Door at 1000 becomes 954.
            temp_Value = winPMC.GetPriceModValue("Lite Price") - val
            winPMC.SetPriceModValue("Lite Price", temp_Value)
            AddPricingHistory("Lite Price", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "-", 74873, val)
        End If


        ' This check is independent of the Door test. A visible Half Moon size takes a further 160
        ' off, so a Door at 1000 ends at 954 - 160 = 794.
        If WinProps.QV118_DoorPanel_GlassSizeAnswer = "21 5/8 x 9 3/4 Half Moon" _
         AndAlso _
         IsVisible(WinProps.Q118_DoorPanel_GlassSize) Then
            temp_Value = 0
            val = 160
            temp_Value = winPMC.GetPriceModValue("Lite Price") - val
            winPMC.SetPriceModValue("Lite Price", temp_Value)
            AddPricingHistory("Lite Price", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "-", 74871, val)
        End If


    End Sub
    ''' <summary>
    ''' Sets the Screen modifier to 152 for the listed door product types, then passes the
    ''' size-specific Lite Price discounts to R74717. Screen is assigned, so any earlier Screen
    ''' value is replaced.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74716(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RuleID:  74716
        'RuleName:  Inch charge for the rectangle grill for door screen
        'RuleBackground:  The grill hight is 36"

        Dim temp_Value As Single
        Dim val As Single
        ' This test names ProductTypes.Doors and ProductTypes.HSF_DOORW_PVC. R74717 and R74872
        ' test ProductTypes.Door instead, so a unit can meet one check and not the other.
        If winProps.iPType = ProductTypes.Doors OrElse winProps.iPType = ProductTypes.HSF_DOORW_PVC Then
            temp_Value = 0
            val = 152
            temp_Value = temp_Value + val
            winPMC.SetPriceModValue("Screen", temp_Value)
            AddPricingHistory("Screen", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 74832, val)
        End If


        ' Only the 22 x 36 and 22 x 48 sizes reach R74717. Other sizes keep the Screen charge and
        ' an unchanged Lite Price.
        If (WinProps.QV118_DoorPanel_GlassSizeAnswer = "22 x 36" AndAlso _
           IsVisible(WinProps.Q118_DoorPanel_GlassSize)) _
        OrElse (WinProps.QV118_DoorPanel_GlassSizeAnswer = "22 x 48" AndAlso _
              IsVisible(WinProps.Q118_DoorPanel_GlassSize)) Then
            GeneratePriceMods_PB8_R74717(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Subtracts from the existing Lite Price: 46 for a Door, then 236 for 22 x 36 or 619 for 22 x
    ''' 48. A Door of size 22 x 48 at 1000 ends at 1000 - 46 - 619 = 335. Nothing here keeps the
    ''' result from going below zero.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74717(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RuleID:  74717
        'RuleName:  Inch charge for the rectangle grill for door 

        Dim temp_Value As Single
        Dim val As Single
        If winProps.iPType = ProductTypes.Door Then
            temp_Value = 0
            val = 46
            temp_Value = winPMC.GetPriceModValue("Lite Price") - val
            winPMC.SetPriceModValue("Lite Price", temp_Value)
            AddPricingHistory("Lite Price", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "-", 74828, val)
        End If


        ' The two size checks compare one answer against different strings, so at most one of 236
        ' or 619 is taken off.
        If WinProps.QV118_DoorPanel_GlassSizeAnswer = "22 x 36" _
         AndAlso _
         IsVisible(WinProps.Q118_DoorPanel_GlassSize) Then
            temp_Value = 0
            val = 236
            temp_Value = winPMC.GetPriceModValue("Lite Price") - val
            winPMC.SetPriceModValue("Lite Price", temp_Value)
            AddPricingHistory("Lite Price", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "-", 74718, val)
        End If


        If WinProps.QV118_DoorPanel_GlassSizeAnswer = "22 x 48" _
         AndAlso _
         IsVisible(WinProps.Q118_DoorPanel_GlassSize) Then
            temp_Value = 0
            val = 619
            temp_Value = winPMC.GetPriceModValue("Lite Price") - val
            winPMC.SetPriceModValue("Lite Price", temp_Value)
            AddPricingHistory("Lite Price", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "-", 74719, val)
        End If

    End Sub
    ''' <summary>
    ''' Sets Lite Price to 999998 unconditionally, then lets the sidelite glazing method choose a
    ''' child rule that replaces it with a table price. If neither child is called, or the chosen
    ''' child's own guard fails, 999998 stays as the Lite Price.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74762(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RuleID:  74762
        'RuleName:  Add Sidelite: Glass Panel Price
        'RuleBackground:  Ref sheet: New Pricing Framework Workbook1

        Dim temp_Value As Single
        Dim val As Single
        If True Then
            temp_Value = 0
            val = 999998
            temp_Value = temp_Value + val
            winPMC.SetPriceModValue("Lite Price", temp_Value)
            AddPricingHistory("Lite Price", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 71969, val)
        End If

        ' Double and Triple Sealed Unit are different answers to the same question, so at most one
        ' of the two children runs.
        If ( _
         WinProps.QV110_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso _
         IsVisible(WinProps.Q110_SidelitePanel_SideliteStandardGlazingMethod) _
         ) _
         Then
            GeneratePriceMods_PB8_R74777(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If ( _
         WinProps.QV110_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso _
         IsVisible(WinProps.Q110_SidelitePanel_SideliteStandardGlazingMethod) _
         ) _
         Then
            GeneratePriceMods_PB8_R74778(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Replaces Lite Price with a table lookup for every unit except Direct Set Sidelite. Unlike
    ''' the door version R74776, this rule does not exclude Transom.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74777(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RuleID:  74777
        'RuleName:  Price Standard Sidelite Glass Insert

        Dim temp_Value As Single
        Dim val As Single
        Dim str1 As String = ""
        Dim str2 As String = ""
        Dim str3 As String = ""
        If winProps.QV13_UnitType_OperationVentingAnswer <> "Direct Set Sidelite" Then
            ' The composite key follows the same "type||energetic" pattern as R74776, but uses the
            ' sidelite questions.
            str1 = winProps.QV111_SidelitePanel_SideliteStandardGlazingTypeAnswer & "||" & winProps.QV113_SidelitePanel_SideliteEnergeticGlassAnswer
            str2 = winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer
            str3 = "Standard Glass Insert Sidelite"
            val = DataAccess.LookupPricingAttr(str3, "0", str1, str2, m_iPriceBookID)
            temp_Value = val
            winPMC.SetPriceModValue("Lite Price", temp_Value)
            AddPricingHistory("Lite Price", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 71125, val)
        End If

    End Sub
    ''' <summary>
    ''' Triple-glass sidelite price. It requires Standard Complete Line family and Clear glazing in
    ''' addition to the Direct Set Sidelite exclusion, with no IsVisible checks.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74778(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RuleID:  74778
        'RuleName:  Price STD Triple Sidelite Glass

        Dim temp_Value As Single
        Dim val As Single
        Dim str1 As String = ""
        Dim str2 As String = ""
        Dim str3 As String = ""
        If winProps.QV13_UnitType_OperationVentingAnswer <> "Direct Set Sidelite" _
        AndAlso winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" _
        AndAlso winProps.QV111_SidelitePanel_SideliteStandardGlazingTypeAnswer = "Clear" Then
            ' The lookup gets glass size first and glazing method second, which is the reverse of
            ' the order R74775 uses for doors.
            str1 = winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer
            str2 = winProps.QV110_SidelitePanel_SideliteStandardGlazingMethodAnswer
            str3 = "STD triple Glass Sidelite"
            val = DataAccess.LookupPricingAttr(str3, "0", str1, str2, m_iPriceBookID)
            temp_Value = val
            winPMC.SetPriceModValue("Lite Price", temp_Value)
            AddPricingHistory("Lite Price", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 71968, val)
        End If

    End Sub
    ''' <summary>
    ''' Scales the current Lite Price by a multiplier from CustomValue("GetDecliteMultiplier"). That
    ''' call receives the price container and price book, and the history logs the multiplier with
    ''' "x".
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R84835(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RuleID:  84835
        'RuleName:  Apply Declite multiplier
        'RuleBackground:  Apply Color

        Dim temp_Value As Single
        Dim val As Single
        If True Then
            val = CustomValue("GetDecliteMultiplier", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            temp_Value = val
            ' The multiplier applies to whatever Lite Price holds now, so this must follow the
            ' rules that set and discount it. For example, 1.13 times 1983 gives 2240.79.
            temp_Value = temp_Value * winPMC.GetPriceModValue("Lite Price")
            ' Math.Round to one decimal turns 2240.79 into 2240.8 before the value is stored. Its
            ' default midpoint mode sends exact halves to the even tenth.
            temp_Value = Math.Round(temp_Value, 1)
            winPMC.SetPriceModValue("Lite Price", temp_Value)
            AddPricingHistory("Lite Price", temp_Value, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "x", 79612, val)
        End If
    End Sub
    ''' <summary>
    ''' Calls R74822 when the door glass moulding is visible and is none of Unanswered, Flat Resin,
    ''' Woodgrain Finish Resin or No Glass Moulding. It also calls it when the sidelite moulding is
    ''' visible and is none of No Glass Moulding, Unanswered or Flat Resin.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74837(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RuleID:  74837
        'RuleName:  If glass moulding have been selected
        'RuleBackground:  Run the moulding for door, thickness>1/64 , sidelite, transom unit

        If ( _
         WinProps.QV123_DoorPanel_GlassMouldingAnswer <> "Unanswered" AndAlso _
         IsVisible(WinProps.Q123_DoorPanel_GlassMoulding) _
         ) AndAlso _
         ( _
         WinProps.QV123_DoorPanel_GlassMouldingAnswer <> "Flat Resin Glass Moulding" AndAlso _
         IsVisible(WinProps.Q123_DoorPanel_GlassMoulding) _
         ) AndAlso _
         ( _
         WinProps.QV123_DoorPanel_GlassMouldingAnswer <> "Woodgrain Finish Resin Glass Moulding" AndAlso _
         IsVisible(WinProps.Q123_DoorPanel_GlassMoulding) _
         ) AndAlso _
         ( _
         WinProps.QV123_DoorPanel_GlassMouldingAnswer <> "No Glass Moulding" AndAlso _
         IsVisible(WinProps.Q123_DoorPanel_GlassMoulding) _
         ) OrElse _
         ( _
         WinProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer <> "No Glass Moulding" AndAlso _
         IsVisible(WinProps.Q124_SidelitePanel_SideliteGlassMoulding) _
         ) AndAlso _
         ( _
         WinProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer <> "Unanswered" AndAlso _
         IsVisible(WinProps.Q124_SidelitePanel_SideliteGlassMoulding) _
         ) AndAlso _
         ( _
         WinProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer <> "Flat Resin Glass Moulding" AndAlso _
         IsVisible(WinProps.Q124_SidelitePanel_SideliteGlassMoulding) _
         ) Then
            ' Reached through (four door tests) OrElse (three sidelite tests), since AndAlso binds
            ' tighter than OrElse. Unlike the door group, the sidelite group does not exclude
            ' Woodgrain Finish Resin Glass Moulding.
            GeneratePriceMods_PB8_R74822(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub


End Class
