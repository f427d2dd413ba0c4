' Sets window price modifiers for sill finish, sill extension, brickmould and nail fin from a
' window's frame answers. Each pricing method compares answer strings and, on a match, looks up a
' price by a named table and the containing unit's width through DataAccess.LookupPricingDim in
' price book m_iPriceBookID. It stores that price on winPMC under a modifier name with
' SetPriceModValue, then logs it with AddPricingHistory. Two dispatch methods choose which
' sill-extension method runs from series numbers. Blocks are separate If statements rather than
' ElseIf, so when several match, their writes to the same modifier name happen in source order.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    ''' <summary>
    ''' Prices the "Sill Finish" modifier only for an aluminum sill. Both tests compare the same
    ''' finish property against different literals, so at most one block runs per call. Any other
    ''' sill type or finish leaves the modifier untouched.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R63128(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim lookupValue As Single
' And evaluates both comparisons even when the first fails. That costs nothing here, since both
' sides are plain string reads.
If (winProps.QV44_Frame_SillTypeAnswer = "Aluminum Sill" And winProps.QV45_Frame_SillFinishAnswer = "Clear Annodized") Then
	' R63128 - Y CO
	Dim dblPDValue As Single
	Dim temp_Value As Single
	Dim temp_String As String
	
	temp_String = "Panel SL Wide Sash Clear Anodized Sill"
temp_Value = winPMC.ContainingUnit.Width
	' Only the table name and the width change between calls in this file; the "0", 0, omitted and
	' price-book arguments are the same everywhere. So a 36-wide unit gets the value that the
	' clear-sill table returns for 36.
	lookupValue = DataAccess.LookupPricingDim(temp_String, "0", temp_Value, 0,  , m_iPriceBookID)
	' dblPDValue is a copy of the looked-up value. It is passed to AddPricingHistory next to
	' lookupValue, so the history receives the same number twice.
	dblPDValue = lookupValue
	winPMC.SetPriceModValue("Sill Finish", lookupValue)
	' Each block passes its own numeric id to AddPricingHistory. That keeps the clear and
	' champagne entries apart in the history even though both use the modifier name "Sill Finish".
	AddPricingHistory("Sill Finish", lookupValue, iUnit, -1, WeltaRia.SubUnitTypes.suNone, -1, "=", 63783, dblPDValue, False)
End If
If (winProps.QV44_Frame_SillTypeAnswer = "Aluminum Sill" And winProps.QV45_Frame_SillFinishAnswer = "Champagne Anodized") Then
	' R63128 - Y CO
	Dim dblPDValue As Single
	Dim temp_Value As Single
	Dim temp_String As String
	
	temp_String = "Panel SL Wide Sash Champagne Anodized Sill"
temp_Value = winPMC.ContainingUnit.Width
	lookupValue = DataAccess.LookupPricingDim(temp_String, "0", temp_Value, 0,  , m_iPriceBookID)
	dblPDValue = lookupValue
	winPMC.SetPriceModValue("Sill Finish", lookupValue)
	AddPricingHistory("Sill Finish", lookupValue, iUnit, -1, WeltaRia.SubUnitTypes.suNone, -1, "=", 63784, dblPDValue, False)
End If


    End Sub


    ''' <summary>
    ''' Prices "Sill Extension" from the sill finish together with the anodized extension answer.
    ''' Clear finish accepts 1 1/4" and 1 1/2" extensions, loose or not. Champagne accepts only the
    ''' two 1 1/4" answers, so a champagne 1 1/2" extension writes nothing here.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R62962(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim lookupValue As Single
' A doubled quote inside a VB literal is one quote character, so the answer compared is 1 1/4"
' Anodized Sill Extension. The text must match the stored answer exactly, suffix " - Loose"
' included.
If ((winProps.QV45_Frame_SillFinishAnswer = "Clear Annodized") And (winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" Or winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" Or winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/2"" Anodized Sill Extension" Or winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/2"" Anodized Sill Extension - Loose")) Then
	' R62962 - Y R
	Dim dblPDValue As Single
	Dim temp_Value As Single
	Dim temp_String As String
	
	temp_String = "Slider PVC Sill Extension Clear"
temp_Value = winPMC.ContainingUnit.Width
	lookupValue = DataAccess.LookupPricingDim(temp_String, "0", temp_Value, 0,  , m_iPriceBookID)
	dblPDValue = lookupValue
	winPMC.SetPriceModValue("Sill Extension", lookupValue)
	AddPricingHistory("Sill Extension", lookupValue, iUnit, -1, WeltaRia.SubUnitTypes.suNone, -1, "=", 63852, dblPDValue, False)
End If
If ((winProps.QV45_Frame_SillFinishAnswer = "Champagne Anodized") And (winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" Or winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose")) Then
	' R62962 - Y R
	Dim dblPDValue As Single
	Dim temp_Value As Single
	Dim temp_String As String
	
	temp_String = "Slider PVC Sill Extension Champagne"
temp_Value = winPMC.ContainingUnit.Width
	lookupValue = DataAccess.LookupPricingDim(temp_String, "0", temp_Value, 0,  , m_iPriceBookID)
	dblPDValue = lookupValue
	winPMC.SetPriceModValue("Sill Extension", lookupValue)
	AddPricingHistory("Sill Extension", lookupValue, iUnit, -1, WeltaRia.SubUnitTypes.suNone, -1, "=", 63853, dblPDValue, False)
End If


    End Sub



    ''' <summary>
    ''' Dispatches on two different sources, the window set's iWSSeries and the window's own
    ''' iSeriesID. The two tests are independent Ifs, so if both values fall in their sets, R63129
    ''' runs first and R63130 runs second.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R62963(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

' Series 4 or 5 on the window set routes to R63129.
If (wsProps.iWSSeries = 4 Or wsProps.iWSSeries = 5) Then
	GeneratePriceMods_PB7_R63129(wsProps, winProps, gaProps, winPMC, iUnit)
End If
' Window series 6, 19 or 2 routes to R63130.
If (winProps.iSeriesID = 6 Or winProps.iSeriesID = 19 Or winProps.iSeriesID = 2) Then
	GeneratePriceMods_PB7_R63130(wsProps, winProps, gaProps, winPMC, iUnit)
End If


    End Sub


    ''' <summary>
    ''' Same finish-and-extension pattern as R62962, but it looks in the "Ren S2" extension tables
    ''' and accepts only the 1 1/4" extension answers for both finishes.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R63129(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim lookupValue As Single
If ((winProps.QV45_Frame_SillFinishAnswer = "Clear Annodized") And (winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" Or winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose")) Then
	' R63129 - Y R
	Dim dblPDValue As Single
	Dim temp_Value As Single
	Dim temp_String As String
	
	temp_String = "Panel SL Ren S2 Sill Ext Clear Ann."
temp_Value = winPMC.ContainingUnit.Width
	lookupValue = DataAccess.LookupPricingDim(temp_String, "0", temp_Value, 0,  , m_iPriceBookID)
	dblPDValue = lookupValue
	winPMC.SetPriceModValue("Sill Extension", lookupValue)
	AddPricingHistory("Sill Extension", lookupValue, iUnit, -1, WeltaRia.SubUnitTypes.suNone, -1, "=", 63790, dblPDValue, False)
End If
If ((winProps.QV45_Frame_SillFinishAnswer = "Champagne Anodized") And (winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" Or winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose")) Then
	' R63129 - Y R
	Dim dblPDValue As Single
	Dim temp_Value As Single
	Dim temp_String As String
	
	temp_String = "Panel SL Ren S2 Sill Ext Champagne Ann."
temp_Value = winPMC.ContainingUnit.Width
	lookupValue = DataAccess.LookupPricingDim(temp_String, "0", temp_Value, 0,  , m_iPriceBookID)
	dblPDValue = lookupValue
	winPMC.SetPriceModValue("Sill Extension", lookupValue)
	AddPricingHistory("Sill Extension", lookupValue, iUnit, -1, WeltaRia.SubUnitTypes.suNone, -1, "=", 63791, dblPDValue, False)
End If


    End Sub


    ''' <summary>
    ''' Sets "Sill Extension" from finish and extension, then may reset it to zero when the
    ''' brickmould answer mentions brickmould. The third block comes last on purpose. A brickmould
    ''' unit that also matched a finish block ends with a final write of 0, and both entries appear
    ''' in the pricing history.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R63130(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim lookupValue As Single
If ((winProps.QV45_Frame_SillFinishAnswer = "Clear Annodized") And (winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" Or winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose")) Then
	' R63130 - N CO
	Dim dblPDValue As Single
	Dim temp_Value As Single
	Dim temp_String As String
	
	temp_String = "Panel SL Wide Sash Clear Anodized Sill"
temp_Value = winPMC.ContainingUnit.Width
	lookupValue = DataAccess.LookupPricingDim(temp_String, "0", temp_Value, 0,  , m_iPriceBookID)
	dblPDValue = lookupValue
	winPMC.SetPriceModValue("Sill Extension", lookupValue)
	AddPricingHistory("Sill Extension", lookupValue, iUnit, -1, WeltaRia.SubUnitTypes.suNone, -1, "=", 63787, dblPDValue, False)
End If
If ((winProps.QV45_Frame_SillFinishAnswer = "Champagne Anodized") And (winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" Or winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose")) Then
	' R63130 - N CO
	Dim dblPDValue As Single
	Dim temp_Value As Single
	Dim temp_String As String
	
	temp_String = "Panel SL Wide Sash Champagne Anodized Sill Ext"
temp_Value = winPMC.ContainingUnit.Width
	lookupValue = DataAccess.LookupPricingDim(temp_String, "0", temp_Value, 0,  , m_iPriceBookID)
	dblPDValue = lookupValue
	winPMC.SetPriceModValue("Sill Extension", lookupValue)
	AddPricingHistory("Sill Extension", lookupValue, iUnit, -1, WeltaRia.SubUnitTypes.suNone, -1, "=", 63788, dblPDValue, False)
End If
' LCase before Like makes the wildcard match case-insensitive. For example, "PVC Brickmould, Ext
' Sill 1 1/4""" becomes "pvc brickmould, ext sill 1 1/4""", which contains "brickmould" and
' matches. "Nail Fin Only" does not match.
If (LCase(winProps.QV12_Frame_BrickmouldorNailFinAnswer) Like "*brickmould*") Then
	' R63130 - N CO
	Dim dblPDValue As Single
	' No table lookup here; the zero is written directly so the modifier and its history entry
	' both show 0.
	lookupValue = 0
	dblPDValue = lookupValue
	winPMC.SetPriceModValue("Sill Extension", lookupValue)
	AddPricingHistory("Sill Extension", lookupValue, iUnit, -1, WeltaRia.SubUnitTypes.suNone, -1, "=", 63789, dblPDValue, False)
End If


    End Sub


    ''' <summary>
    ''' Prices brickmould or nail fin from one answer property. Every block compares that property
    ''' against different literals, so at most one block runs. The brickmould variants write the
    ''' "Brickmould" modifier, while "Nail Fin Only" writes the separate "Nail Fin" modifier.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R62966(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim lookupValue As Single
If (winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""") Then
	' R62966 - Y R
	Dim dblPDValue As Single
	Dim temp_Value As Single
	Dim temp_String As String
	
	temp_String = "Slider PVC Brickmould REG"
temp_Value = winPMC.ContainingUnit.Width
	lookupValue = DataAccess.LookupPricingDim(temp_String, "0", temp_Value, 0,  , m_iPriceBookID)
	dblPDValue = lookupValue
	winPMC.SetPriceModValue("Brickmould", lookupValue)
	AddPricingHistory("Brickmould", lookupValue, iUnit, -1, WeltaRia.SubUnitTypes.suNone, -1, "=", 63854, dblPDValue, False)
End If
' Nail-fin and J-trim brickmould answers share one price table.
If (winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" Or winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""") Then
	' R62966 - Y R
	Dim dblPDValue As Single
	Dim temp_Value As Single
	Dim temp_String As String
	
	temp_String = "Slider PVC Brickmould NF or J"
temp_Value = winPMC.ContainingUnit.Width
	lookupValue = DataAccess.LookupPricingDim(temp_String, "0", temp_Value, 0,  , m_iPriceBookID)
	dblPDValue = lookupValue
	winPMC.SetPriceModValue("Brickmould", lookupValue)
	AddPricingHistory("Brickmould", lookupValue, iUnit, -1, WeltaRia.SubUnitTypes.suNone, -1, "=", 63855, dblPDValue, False)
End If
' The 1 1/4" and 1 1/2" wood-capped answers share the same table. The 2" wood-capped and contour
' answers use the separate table in the next block.
If (winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" Or winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""") Then
	' R62966 - Y R
	Dim dblPDValue As Single
	Dim temp_Value As Single
	Dim temp_String As String
	
	temp_String = "Slider PVC Brickmould WOOD CAPPED"
temp_Value = winPMC.ContainingUnit.Width
	lookupValue = DataAccess.LookupPricingDim(temp_String, "0", temp_Value, 0,  , m_iPriceBookID)
	dblPDValue = lookupValue
	winPMC.SetPriceModValue("Brickmould", lookupValue)
	AddPricingHistory("Brickmould", lookupValue, iUnit, -1, WeltaRia.SubUnitTypes.suNone, -1, "=", 63856, dblPDValue, False)
End If
If (winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 2""" Or winProps.QV12_Frame_BrickmouldorNailFinAnswer = "Contour PVC Capped Wood Brickmould 2""") Then
	' R62966 - Y R
	Dim dblPDValue As Single
	Dim temp_Value As Single
	Dim temp_String As String
	
	temp_String = "Slider PVC Brickmould WOOD CAPPED 2 inches"
temp_Value = winPMC.ContainingUnit.Width
	lookupValue = DataAccess.LookupPricingDim(temp_String, "0", temp_Value, 0,  , m_iPriceBookID)
	dblPDValue = lookupValue
	winPMC.SetPriceModValue("Brickmould", lookupValue)
	AddPricingHistory("Brickmould", lookupValue, iUnit, -1, WeltaRia.SubUnitTypes.suNone, -1, "=", 64922, dblPDValue, False)
End If
' AndAlso short-circuits, so IsVisible is called only when the answer is "Nail Fin Only". If the
' question is not visible, no nail-fin price is set even though the answer text matches.
If (winProps.QV12_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) Then
	' R62966 - Y R
	Dim dblPDValue As Single
	Dim temp_Value As Single
	Dim temp_String As String
	
	temp_String = "Slider PVC Brickmould Nail Fin"
temp_Value = winPMC.ContainingUnit.Width
	lookupValue = DataAccess.LookupPricingDim(temp_String, "0", temp_Value, 0,  , m_iPriceBookID)
	dblPDValue = lookupValue
	winPMC.SetPriceModValue("Nail Fin", lookupValue)
	AddPricingHistory("Nail Fin", lookupValue, iUnit, -1, WeltaRia.SubUnitTypes.suNone, -1, "=", 63857, dblPDValue, False)
End If


    End Sub


    ''' <summary>
    ''' Routes by the window's iSeriesID: series 5 or 4 goes to R63131, and series 2, 19 or 6 goes
    ''' to R63132. The two sets share no value, so at most one target runs per call. Any other
    ''' series sets nothing.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R62967(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

If (winProps.iSeriesID = 5 Or winProps.iSeriesID = 4) Then
	GeneratePriceMods_PB7_R63131(wsProps, winProps, gaProps, winPMC, iUnit)
End If
If (winProps.iSeriesID = 2 Or winProps.iSeriesID = 19 Or winProps.iSeriesID = 6) Then
	GeneratePriceMods_PB7_R63132(wsProps, winProps, gaProps, winPMC, iUnit)
End If


    End Sub


End Class
