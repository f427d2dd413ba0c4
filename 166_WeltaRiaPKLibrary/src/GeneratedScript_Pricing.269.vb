' Grille, screen, reinforcement and exterior-frame-extension charges are priced here for one
' window unit, as methods added to a pricing class that inherits NonCS_Pricing. Each routine
' receives window-set, window and grille-application property objects, a PriceModContainer and a
' unit index, then tests the product type and option codes. Matching rules write a named modifier
' with SetPriceModValue and log the same value through AddPricingHistory, along with an operator
' symbol and a rule number. A value is either a fixed constant or a DataAccess.LookupPricingDim
' result keyed by the containing unit's width and m_iPriceBookID. Within a routine, later blocks
' can overwrite a modifier or read it back with GetPriceModValue to multiply or add to it, so
' block order decides the final value.
Imports ZALDETIA.DataLayer
Imports ZALDETIA.BusinessLayer
Imports ZALDETIA.LanguageLayer
Imports ZALDETIA.ServiceLayer
Imports ZALDETIA.ServiceInterfaces
Imports ZALDETIA.ProductModel
Imports ZALDETIA.ProductModel.ProductSearch
Imports ZALDETIA.ProductModel.Constants
Imports ZALDETIA.Foundation.Utility

Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

		''' <summary>
		''' Sets the "Grille Price" modifier from the grille application code iGAI, the grille
		''' pattern code iGPI and the product type. The If blocks are not exclusive and nothing is
		''' reset between them, so when several match, the last one decides the stored price and
		''' each match adds its own history row. When none match, no grille price is written. Each
		''' "(type And iGAI = 1 And iGPI = n) Or (type And iGAI = 2 And iGPI = n)" test amounts to:
		''' that type, iGPI = n, and iGAI being 1 or 2.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77271(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
			'Script_ID: 77271

  ' Begin Calculation

  'Slider Luma Grilles Rect or Georg STD dbl
	If (winProps.iPType = ProductTypes.WOOD_SWING And gaProps.iGAI = 1 And winProps.iGPI = 1) Or (winProps.iPType = ProductTypes.WOOD_SWING And gaProps.iGAI = 2 And winProps.iGPI = 1) Then
   ' The unit width is the lookup key. LookupPricingDim returns the price from the named table in
   ' the current price book, and that price replaces the width in the same variable. For "=" rows,
   ' the pc_ copy passed to history is identical to the stored price.
   Dim db_grille_10 AS Single = winPMC.ContainingUnit.Width
   db_grille_10 = DataAccess.LookupPricingDim("Slider Luma Grilles Rect or Georg STD dbl", "0", db_grille_10, 0, Nothing, m_iPriceBookID)
   dim pc_grille_10 as Single = db_grille_10
   winPMC.SetPriceModValue("Grille Price", db_grille_10)
   AddPricingHistory("Grille Price", db_grille_10, iUnit, , , , "=", 78682,pc_grille_10)
End If

  'Slider Luma Grilles Rect or Georg STD Trip
	If (winProps.iPType = ProductTypes.WOOD_CASEMENT And gaProps.iGAI = 1 And winProps.iGPI = 1) Or (winProps.iPType = ProductTypes.WOOD_CASEMENT And gaProps.iGAI = 2 And winProps.iGPI = 1) Then
   Dim db_grille_34 AS Single = winPMC.ContainingUnit.Width
   db_grille_34 = DataAccess.LookupPricingDim("Slider Luma Grilles Rect or Georg STD tripl", "0", db_grille_34, 0, Nothing, m_iPriceBookID)
   dim pc_grille_34 as Single = db_grille_34
   winPMC.SetPriceModValue("Grille Price", db_grille_34)
   AddPricingHistory("Grille Price", db_grille_34, iUnit, , , , "=", 78683,pc_grille_34)
End If

  'Slider Luma Grilles Rect or Georg SDL
	If (winProps.iPType = ProductTypes.WOOD_TILT And gaProps.iGAI = 1 And winProps.iGPI = 1) Or (winProps.iPType = ProductTypes.WOOD_TILT And gaProps.iGAI = 2 And winProps.iGPI = 1) Then
   
   ' Fixed-price pattern used by most blocks: start at 0, add the constant, and store it with "=",
   ' so this rule yields 706 for WOOD_TILT with iGAI 1 or 2 and iGPI 1.
   dim gp_grille_24 as single = 0
   gp_grille_24 = gp_grille_24 + 706   
   dim pc_grille_24 as Single = gp_grille_24
   winPMC.SetPriceModValue("Grille Price", gp_grille_24)
   AddPricingHistory("Grille Price", gp_grille_24, iUnit, , , , "=", 78684,pc_grille_24)
End If

  'Slider Luma Grilles Rect or Georg 1" BORDER
	If (winProps.iPType = ProductTypes.WOOD_SWING And gaProps.iGAI = 1 And winProps.iGPI = 2) Or (winProps.iPType = ProductTypes.WOOD_SWING And gaProps.iGAI = 2 And winProps.iGPI = 2) Then
   ' Swing units with iGAI 1 or 2 and iGPI 2 are priced by width from the BORDER table, while
   ' casement and tilt units with the same codes take the fixed 441 and 588 below.
   Dim db_grille_12 AS Single = winPMC.ContainingUnit.Width
   db_grille_12 = DataAccess.LookupPricingDim("Slider Luma Grilles Rect or Georg BORDER", "0", db_grille_12, 0, Nothing, m_iPriceBookID)
   dim pc_grille_12 as Single = db_grille_12
   winPMC.SetPriceModValue("Grille Price", db_grille_12)
   AddPricingHistory("Grille Price", db_grille_12, iUnit, , , , "=", 78679,pc_grille_12)
End If

  'Slider Luma Grilles Rect or Georg 1" BORDER
	If (winProps.iPType = ProductTypes.WOOD_CASEMENT And gaProps.iGAI = 1 And winProps.iGPI = 2) Or (winProps.iPType = ProductTypes.WOOD_CASEMENT And gaProps.iGAI = 2 And winProps.iGPI = 2) Then
   
   dim gp_grille_25 as single = 0
   gp_grille_25 = gp_grille_25 + 441   
   dim pc_grille_25 as Single = gp_grille_25
   winPMC.SetPriceModValue("Grille Price", gp_grille_25)
   AddPricingHistory("Grille Price", gp_grille_25, iUnit, , , , "=", 78680,pc_grille_25)
End If

  'Slider Luma Grilles Rect or Georg 1" BORDER
	If (winProps.iPType = ProductTypes.WOOD_TILT And gaProps.iGAI = 1 And winProps.iGPI = 2) Or (winProps.iPType = ProductTypes.WOOD_TILT And gaProps.iGAI = 2 And winProps.iGPI = 2) Then
   
   dim gp_grille_21 as single = 0
   gp_grille_21 = gp_grille_21 + 588   
   dim pc_grille_21 as Single = gp_grille_21
   winPMC.SetPriceModValue("Grille Price", gp_grille_21)
   AddPricingHistory("Grille Price", gp_grille_21, iUnit, , , , "=", 78681,pc_grille_21)
End If

  'Slider Luma Grilles SLIMLINE STD
	If (winProps.iPType = ProductTypes.WOOD_SWING And gaProps.iGAI = 1 And winProps.iGPI = 5) Or (winProps.iPType = ProductTypes.WOOD_SWING And gaProps.iGAI = 2 And winProps.iGPI = 5) Then
   
   ' For iGPI 5 with iGAI 1 or 2, swing units start at 78 here. The swing rule further down can
   ' then raise the price to 118 for wide frames.
   dim gp_grille_112 as single = 0
   gp_grille_112 = gp_grille_112 + 78   
   dim pc_grille_112 as Single = gp_grille_112
   winPMC.SetPriceModValue("Grille Price", gp_grille_112)
   AddPricingHistory("Grille Price", gp_grille_112, iUnit, , , , "=", 78675,pc_grille_112)
End If

  'Slider Luma Grilles SLIMLINE STD
	If (winProps.iPType = ProductTypes.WOOD_CASEMENT And gaProps.iGAI = 1 And winProps.iGPI = 5) Or (winProps.iPType = ProductTypes.WOOD_CASEMENT And gaProps.iGAI = 2 And winProps.iGPI = 5) Then
   
   dim gp_grille_108 as single = 0
   gp_grille_108 = gp_grille_108 + 118   
   dim pc_grille_108 as Single = gp_grille_108
   winPMC.SetPriceModValue("Grille Price", gp_grille_108)
   AddPricingHistory("Grille Price", gp_grille_108, iUnit, , , , "=", 78676,pc_grille_108)
End If

  'Slider Luma Grilles SLIMLINE STD
	If (winProps.iPType = ProductTypes.WOOD_SWING And winProps.DV9_FrameWidthValue >= 94 And IsVisible(winProps.D9_FrameWidthFree) = True) And (gaProps.iGAI = 1) And winProps.iGPI = 5 Or (winProps.iPType = ProductTypes.WOOD_SWING And winProps.DV9_FrameWidthValue >= 94 And IsVisible(winProps.D9_FrameWidthFree) = True) And (gaProps.iGAI = 2) And winProps.iGPI = 5 Then
   
   ' VB And binds tighter than Or, so this condition reads as: swing type, frame width value at
   ' least 94, D9_FrameWidthFree visible, iGPI 5, and iGAI 1 or 2. Because it comes after the 78
   ' rule for the same codes, a swing unit with a width of 94 ends at 118 and has two history
   ' rows, one for 78 and one for 118.
   dim gp_grille_140 as single = 0
   gp_grille_140 = gp_grille_140 + 118   
   dim pc_grille_140 as Single = gp_grille_140
   winPMC.SetPriceModValue("Grille Price", gp_grille_140)
   AddPricingHistory("Grille Price", gp_grille_140, iUnit, , , , "=", 78677,pc_grille_140)
End If

  'Slider Luma Grilles SLIMLINE STD
	If (winProps.iPType = ProductTypes.WOOD_TILT And gaProps.iGAI = 1 And winProps.iGPI = 5) Or (winProps.iPType = ProductTypes.WOOD_TILT And gaProps.iGAI = 2 And winProps.iGPI = 5) Then
   
   dim gp_grille_102 as single = 0
   gp_grille_102 = gp_grille_102 + 157   
   dim pc_grille_102 as Single = gp_grille_102
   winPMC.SetPriceModValue("Grille Price", gp_grille_102)
   AddPricingHistory("Grille Price", gp_grille_102, iUnit, , , , "=", 78678,pc_grille_102)
End If

  'Slider Luma Grilles Georg 1" STD                      REDUCED
	If (winProps.iPType = ProductTypes.WOOD_SWING And gaProps.iGAI = 3 And winProps.iGPI = 2) Then
   
   ' iGAI 3 blocks each test a single iGAI value. Swing with iGPI 2 is 404 and casement is 608,
   ' and tilt with iGPI 2 is 809 in the next block.
   dim gp_grille_52 as single = 0
   gp_grille_52 = gp_grille_52 + 404   
   dim pc_grille_52 as Single = gp_grille_52
   winPMC.SetPriceModValue("Grille Price", gp_grille_52)
   AddPricingHistory("Grille Price", gp_grille_52, iUnit, , , , "=", 78669,pc_grille_52)
End If

  'Slider Luma Grilles Georg 1" STD                      REDUCED
	If (winProps.iPType = ProductTypes.WOOD_CASEMENT And gaProps.iGAI = 3 And winProps.iGPI = 2) Then
   
   dim gp_grille_50 as single = 0
   gp_grille_50 = gp_grille_50 + 608   
   dim pc_grille_50 as Single = gp_grille_50
   winPMC.SetPriceModValue("Grille Price", gp_grille_50)
   AddPricingHistory("Grille Price", gp_grille_50, iUnit, , , , "=", 78670,pc_grille_50)
End If

  'WOOD-MAGNUM WINDOW
	If (winProps.iPType = ProductTypes.WOOD_TILT And gaProps.iGAI = 3 And winProps.iGPI = 2) Then
   
   dim gp_grille_54 as single = 0
   gp_grille_54 = gp_grille_54 + 809   
   dim pc_grille_54 as Single = gp_grille_54
   winPMC.SetPriceModValue("Grille Price", gp_grille_54)
   AddPricingHistory("Grille Price", gp_grille_54, iUnit, , , , "=", 78671,pc_grille_54)
End If

  'Slider Luma Grilles Georg 1in STD Mag POCRET 9 OR 3-WIDE
	If (winProps.iPType = ProductTypes.WOOD_TILT And gaProps.iGAI = 3 And winProps.iGPI = 1) Then
   
   dim gp_grille_56 as single = 0
   gp_grille_56 = gp_grille_56 + 970   
   dim pc_grille_56 as Single = gp_grille_56
   winPMC.SetPriceModValue("Grille Price", gp_grille_56)
   AddPricingHistory("Grille Price", gp_grille_56, iUnit, , , , "=", 78685,pc_grille_56)
End If

  'Slider Luma Grilles Georg 1in STD Mag POCRET
	If (winProps.iPType = ProductTypes.WOOD_SWING And gaProps.iGAI = 3 And winProps.iGPI = 1) Then
   ' iGAI 3 with iGPI 1 is width-priced for swing from the double table and for casement from the
   ' triple table, but tilt takes the fixed 970 above.
   Dim db_grille_58 AS Single = winPMC.ContainingUnit.Width
   db_grille_58 = DataAccess.LookupPricingDim("Slider Luma Grilles Georg 1in STD dbl", "0", db_grille_58, 0, Nothing, m_iPriceBookID)
   dim pc_grille_58 as Single = db_grille_58
   winPMC.SetPriceModValue("Grille Price", db_grille_58)
   AddPricingHistory("Grille Price", db_grille_58, iUnit, , , , "=", 78686,pc_grille_58)
End If

	' Casement counterpart of the preceding swing lookup. It uses the triple table with the same
	' width key and price book.
	If (winProps.iPType = ProductTypes.WOOD_CASEMENT And gaProps.iGAI = 3 And winProps.iGPI = 1) Then
   Dim db_grille_60 AS Single = winPMC.ContainingUnit.Width
   db_grille_60 = DataAccess.LookupPricingDim("Slider Luma Grilles Georg 1in STD Triple", "0", db_grille_60, 0, Nothing, m_iPriceBookID)
   dim pc_grille_60 as Single = db_grille_60
   winPMC.SetPriceModValue("Grille Price", db_grille_60)
   AddPricingHistory("Grille Price", db_grille_60, iUnit, , , , "=", 78687,pc_grille_60)
End If

  'Slider Luma Grilles Georg 1" STD SlimLine REDUCED
	If (winProps.iPType = ProductTypes.WOOD_SWING And gaProps.iGAI = 3 And winProps.iGPI = 5) Then
   
   ' iGAI 3 with iGPI 5 gives fixed prices by type: swing 108, casement 162, tilt 216.
   dim gp_grille_62 as single = 0
   gp_grille_62 = gp_grille_62 + 108   
   dim pc_grille_62 as Single = gp_grille_62
   winPMC.SetPriceModValue("Grille Price", gp_grille_62)
   AddPricingHistory("Grille Price", gp_grille_62, iUnit, , , , "=", 78672,pc_grille_62)
End If

  'Slider Luma Grilles Georg 1" STD SlimLine REDUCED
	If (winProps.iPType = ProductTypes.WOOD_CASEMENT And gaProps.iGAI = 3 And winProps.iGPI = 5) Then
   
   dim gp_grille_75 as single = 0
   gp_grille_75 = gp_grille_75 + 162   
   dim pc_grille_75 as Single = gp_grille_75
   winPMC.SetPriceModValue("Grille Price", gp_grille_75)
   AddPricingHistory("Grille Price", gp_grille_75, iUnit, , , , "=", 78673,pc_grille_75)
End If

  'Slider Luma Grilles Georg 1" STD SlimLine REDUCED
	If (winProps.iPType = ProductTypes.WOOD_TILT And gaProps.iGAI = 3 And winProps.iGPI = 5) Then
   
   dim gp_grille_83 as single = 0
   gp_grille_83 = gp_grille_83 + 216   
   dim pc_grille_83 as Single = gp_grille_83
   winPMC.SetPriceModValue("Grille Price", gp_grille_83)
   AddPricingHistory("Grille Price", gp_grille_83, iUnit, , , , "=", 78674,pc_grille_83)
End If

  'Slider Luma Grilles SLIMLINE For 2" PROFILES
    If (winProps.iPType = ProductTypes.WOOD_SWING And gaProps.iGAI = 4 And winProps.iGPI = 2) Then
   
   ' iGAI 4 with iGPI 2 gives fixed prices by type: swing 453, casement 681, tilt 907.
   dim gp_grille_40 as single = 0
   gp_grille_40 = gp_grille_40 + 453   
   dim pc_grille_40 as Single = gp_grille_40
   winPMC.SetPriceModValue("Grille Price", gp_grille_40)
   AddPricingHistory("Grille Price", gp_grille_40, iUnit, , , , "=", 78662,pc_grille_40)
End If

  'Slider Luma Grilles SLIMLINE For 2" PROFILES
    If (winProps.iPType = ProductTypes.WOOD_CASEMENT And gaProps.iGAI = 4 And winProps.iGPI = 2) Then
   
   dim gp_grille_42 as single = 0
   gp_grille_42 = gp_grille_42 + 681   
   dim pc_grille_42 as Single = gp_grille_42
   winPMC.SetPriceModValue("Grille Price", gp_grille_42)
   AddPricingHistory("Grille Price", gp_grille_42, iUnit, , , , "=", 78663,pc_grille_42)
End If

  'Slider Luma Grilles SLIMLINE For 2" PROFILES
    If (winProps.iPType = ProductTypes.WOOD_TILT And gaProps.iGAI = 4 And winProps.iGPI = 2) Then
   
   dim gp_grille_44 as single = 0
   gp_grille_44 = gp_grille_44 + 907   
   dim pc_grille_44 as Single = gp_grille_44
   winPMC.SetPriceModValue("Grille Price", gp_grille_44)
   AddPricingHistory("Grille Price", gp_grille_44, iUnit, , , , "=", 78664,pc_grille_44)
End If

  'Slider Luma Grilles SLIMLINE For 2" PROFILES
    If (winProps.iPType = ProductTypes.WOOD_SWING And gaProps.iGAI = 4 And winProps.iGPI = 1) Or (winProps.iPType = ProductTypes.WOOD_CASEMENT And gaProps.iGAI = 4 And winProps.iGPI = 1) Then
   ' Swing and casement share one width-keyed SlimLine STD table for iGAI 4 with iGPI 1. Tilt
   ' takes the fixed 1088 in the next block.
   Dim db_grille_82 AS Single = winPMC.ContainingUnit.Width
   db_grille_82 = DataAccess.LookupPricingDim("Slider Luma Grilles SlimLine STD", "0", db_grille_82, 0, Nothing, m_iPriceBookID)
   dim pc_grille_82 as Single = db_grille_82
   winPMC.SetPriceModValue("Grille Price", db_grille_82)
   AddPricingHistory("Grille Price", db_grille_82, iUnit, , , , "=", 78665,pc_grille_82)
End If

  'Slider Luma Grilles SLIMLINE For 2" PROFILES
    If (winProps.iPType = ProductTypes.WOOD_TILT And gaProps.iGAI = 4 And winProps.iGPI = 1) Then
   
   dim gp_grille_86 as single = 0
   gp_grille_86 = gp_grille_86 + 1088   
   dim pc_grille_86 as Single = gp_grille_86
   winPMC.SetPriceModValue("Grille Price", gp_grille_86)
   AddPricingHistory("Grille Price", gp_grille_86, iUnit, , , , "=", 78666,pc_grille_86)
End If

  'Slider Luma Grilles SLIMLINE For 2" PROFILES
	If (gaProps.iGAI = 4 And winProps.iGPI = 5) Then
   ' This rule checks no product type, so it prices every unit with iGAI 4 and iGPI 5 from the
   ' VALANCIA table by width.
   Dim db_grille_102 AS Single = winPMC.ContainingUnit.Width
   db_grille_102 = DataAccess.LookupPricingDim("Slider Luma Grilles SlimLine VALANCIA", "0", db_grille_102, 0, Nothing, m_iPriceBookID)
   dim pc_grille_102 as Single = db_grille_102
   winPMC.SetPriceModValue("Grille Price", db_grille_102)
   AddPricingHistory("Grille Price", db_grille_102, iUnit, , , , "=", 78667,pc_grille_102)
End If

  'Slider Luma Grilles SLIMLINE For 2" PROFILES
    If (winProps.iPType = ProductTypes.WOOD_TILT And gaProps.iGAI = 4 And winProps.iGPI = 5) Then
   
   ' For WOOD_TILT with iGAI 4 and iGPI 5, this block runs after the width lookup above and
   ' overwrites its result with 235. The history therefore keeps both the looked-up value and 235.
   dim gp_grille_94 as single = 0
   gp_grille_94 = gp_grille_94 + 235   
   dim pc_grille_94 as Single = gp_grille_94
   winPMC.SetPriceModValue("Grille Price", gp_grille_94)
   AddPricingHistory("Grille Price", gp_grille_94, iUnit, , , , "=", 78668,pc_grille_94)
End If
		End Sub

		''' <summary>
		''' Sets the "Aluminum Mesh" screen charge. A base price is written unless the screen answer
		''' excludes screens, and the base is doubled when the answer mentions "Two".
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77272(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
			'Script_ID: 77272

		  	If (String.IsNullOrEmpty(winProps.QV35_Screen_ScreenOptionAnswer) = False AndAlso winProps.QV35_Screen_ScreenOptionAnswer.IndexOf("No Screen", StringComparison.InvariantCultureIgnoreCase) >= 0) = False Then
  ' Begin Calculation

  '--- SCREEN PRICING
   dim gp_screen_1 as single = 0
   ' The guard skips this base price only when the answer is non-empty and contains "No Screen",
   ' ignoring case. A null or empty answer therefore still gets the 86 mesh charge.
   gp_screen_1 = gp_screen_1 + 86
   dim pc_screen_1 as Single = gp_screen_1
   winPMC.SetPriceModValue("Aluminum Mesh", gp_screen_1)
   AddPricingHistory("Aluminum Mesh", gp_screen_1, iUnit, , , , "=", 78083,pc_screen_1)
End If

	' Case-insensitive substring test. An answer such as "Two Screens" passes it and also passes
	' the base-price guard, so 86 is stored first and then multiplied here.
	If (String.IsNullOrEmpty(winProps.QV35_Screen_ScreenOptionAnswer) = False AndAlso winProps.QV35_Screen_ScreenOptionAnswer.IndexOf("Two", StringComparison.InvariantCultureIgnoreCase) >= 0) = True Then
   dim gp_screen_2 as single = 0
   gp_screen_2 = gp_screen_2 + 2
   ' pc_screen_2 keeps the factor 2 before the multiply, so the history row carries operand 2 with
   ' operator "x" and the result, for example 2 × 86 = 172. The multiply reads the container, so
   ' it depends on the base rule above running first.
   dim pc_screen_2 as Single = gp_screen_2
   gp_screen_2 = gp_screen_2 * winPMC.GetPriceModValue("Aluminum Mesh")
   winPMC.SetPriceModValue("Aluminum Mesh", gp_screen_2)
   AddPricingHistory("Aluminum Mesh", gp_screen_2, iUnit, , , , "x", 78084,pc_screen_2)
End If
		End Sub

		''' <summary>
		''' Sets a fixed "Reinforcement" charge by product type: 74 for WOOD_SWING and 110 for
		''' WOOD_CASEMENT. This method writes no reinforcement value for any other type, such as
		''' WOOD_TILT.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77087(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
			'Script_ID: 77087

		  	If (winProps.iPType = ProductTypes.WOOD_SWING) Then
  ' BEGIN CALCULATION
   dim gp_reinf_1 as single = 0
   ' Constant pattern: 0 plus 74, stored and logged with "=" so the history operand equals the
   ' stored price.
   gp_reinf_1 = gp_reinf_1 + 74
   dim pc_reinf_1 as Single = gp_reinf_1
   winPMC.SetPriceModValue("Reinforcement", gp_reinf_1)
   AddPricingHistory("Reinforcement", gp_reinf_1, iUnit, , , , "=", 78078,pc_reinf_1)
End If

	If (winProps.iPType = ProductTypes.WOOD_CASEMENT) Then
  ' BEGIN CALCULATION
   dim gp_reinf_2 as single = 0
   ' Casement reinforcement is 110. The two type tests cannot both match, so at most one
   ' reinforcement row is written.
   gp_reinf_2 = gp_reinf_2 + 110
   dim pc_reinf_2 as Single = gp_reinf_2
   winPMC.SetPriceModValue("Reinforcement", gp_reinf_2)
   AddPricingHistory("Reinforcement", gp_reinf_2, iUnit, , , , "=", 78079,pc_reinf_2)
End If
		End Sub

		''' <summary>
		''' Builds the "Exterior Frame Extension" charge in two steps. A base is set by product
		''' type, then an overlay surcharge is added on top for tall frames, and the surcharge step
		''' only makes sense after the base step.
		''' </summary>
		<WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R84249(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
			'Script_ID: 84249

		  	If (winProps.iPType = ProductTypes.WOOD_SWING) Then
  ' BEGIN CALCULATION

  'WINGINGS
   dim gp_extfrm_1 as single = 0
   ' Swing base is 441, written with "=" so it replaces any earlier value of this modifier.
   gp_extfrm_1 = gp_extfrm_1 + 441
   dim pc_extfrm_1 as Single = gp_extfrm_1
   winPMC.SetPriceModValue("Exterior Frame Extension", gp_extfrm_1)
   AddPricingHistory("Exterior Frame Extension", gp_extfrm_1, iUnit, , , , "=", 84248,pc_extfrm_1)
End If

	If (winProps.iPType = ProductTypes.WOOD_TILT) OrElse (winProps.iPType = ProductTypes.WOOD_CASEMENT) Then
  ' BEGIN CALCULATION

  'WINGINGS
   dim gp_extfrm_2 as single = 0
   ' Tilt and casement share a base of 588. OrElse short-circuits, so the casement comparison is
   ' skipped when the type is already WOOD_TILT.
   gp_extfrm_2 = gp_extfrm_2 + 588
   dim pc_extfrm_2 as Single = gp_extfrm_2
   winPMC.SetPriceModValue("Exterior Frame Extension", gp_extfrm_2)
   AddPricingHistory("Exterior Frame Extension", gp_extfrm_2, iUnit, , , , "=", 84250,pc_extfrm_2)
End If

	' The surcharge applies only when the frame height value is above 81 (so exactly 81 does not
	' qualify) and D3_FrameHeightFree is visible. It is evaluated independently of the product
	' type blocks above.
	If (winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) = True) Then

  '1-7/8" OVERLAY
   dim gp_extfrm_3 as single = 0
   ' pc_extfrm_3 holds 98 before the addition, so history records operand 98 with "+" next to the
   ' new total.
   gp_extfrm_3 = gp_extfrm_3 + 98
   dim pc_extfrm_3 as Single = gp_extfrm_3
   ' Adds the surcharge to the value already stored, for example 588 + 98 = 686 for a tall tilt or
   ' casement frame, or 441 + 98 = 539 for a swing frame. For other product types, the sum uses
   ' whatever the container already holds for this modifier.
   gp_extfrm_3 = gp_extfrm_3 + winPMC.GetPriceModValue("Exterior Frame Extension")
   winPMC.SetPriceModValue("Exterior Frame Extension", gp_extfrm_3)
   AddPricingHistory("Exterior Frame Extension", gp_extfrm_3, iUnit, , , , "+", 84251,pc_extfrm_3)
End If
		End Sub
    End Class
