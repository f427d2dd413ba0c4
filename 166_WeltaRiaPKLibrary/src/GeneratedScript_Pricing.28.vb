' Prices a transom lite by its frame height and width, one set of price-book tables per glass
' type, and picks which glass pricing to run from the door-panel glazing answers. Each lookup
' routine sorts the frame height into one of four bands, each with its own table suffix: H06, H13,
' H20 or H28. It then looks up a price keyed on the containing unit's width and writes it to the
' shared "Lite Price" mod on the container. It also logs the step in the pricing history. Most
' routines overwrite "Lite Price", but the Low E routine adds to whatever is already there, so the
' order in which the routines run changes the final price.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


	''' <summary>
	''' Sets "Lite Price" for the Bronze Grey transom tables. The four height bands are disjoint, so
	''' at most one lookup runs per call. A frame height above 36 matches no band and leaves "Lite
	''' Price" and the history unchanged. The wrap, window-set and grille-app arguments are not read
	''' here.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB1_R56962(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, _
ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, _
ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, _
ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
		'Transom Rect PVC Bronze Grey H06
        Dim fVariable As Single
        Dim fPrice As Single
        ' The first band has no lower bound, so a zero or negative frame height also falls here
        ' and is priced from the H06 table.
        If winProps.DV66_FrameHeightValue <= 12.875F Then
            ' fPrice first holds the unit width as the lookup dimension and is then reused for the
            ' result. Option Strict Off lets Width be assigned to a Single without an explicit
            ' conversion.
            fPrice = winPMC.ContainingUnit.Width
            ' The table name picks the height band and the width is the dimension looked up. The
            ' remaining arguments are fixed, apart from the price book ID held on the instance.
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Bronze Grey H06", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        ' Keeps the raw table value so the history records what the lookup returned, apart
	        ' from what was stored.
	        fVariable = fPrice
        ' Assigns rather than adds, so any "Lite Price" set earlier for this container is
        ' replaced.
        winPMC.SetPriceModValue("Lite Price", fPrice)
        ' The "=" operator marks this history entry as an assignment. The number identifies the
        ' band's rule, one per band from 56958 to 56961.
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56958, fVariable)
        End If
        '3+
        If winProps.DV66_FrameHeightValue <= 19.875F AndAlso winProps.DV66_FrameHeightValue > 12.875F Then
            ' Lower bound is exclusive: a height of exactly 12.875 stays in the first band, while
            ' 12.9 or 19.875 lands here and uses the H13 table.
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Bronze Grey H13", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56959, fVariable)
        End If
        '4+
        If winProps.DV66_FrameHeightValue <= 27.875F AndAlso winProps.DV66_FrameHeightValue > 19.875F Then
            ' Covers heights over 19.875 up to and including 27.875, e.g. 24 uses the H20 table.
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Bronze Grey H20", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56960, fVariable)
        End If
        '5-6+
        If winProps.DV66_FrameHeightValue <= 36.0F AndAlso winProps.DV66_FrameHeightValue > 27.875F Then
            ' Last band tops out at 36. For example, 30 uses H28, while 36.5 runs no branch and
            ' prices nothing.
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Bronze Grey H28", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56961, fVariable)
        End If
	End Sub

	''' <summary>
	''' Same banding and overwrite behaviour as the Bronze Grey routine, but reads the Sandblast
	''' tables and logs rules 56972 to 56975.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB1_R56981(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, _
ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, _
ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, _
ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
		'Transom Rect PVC Sandblast H06
        Dim fVariable As Single
        Dim fPrice As Single
        ' Zero or negative heights fall into this first band as well.
        If winProps.DV66_FrameHeightValue <= 12.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Sandblast H06", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56972, fVariable)
        End If
        '3+
        If winProps.DV66_FrameHeightValue <= 19.875F AndAlso winProps.DV66_FrameHeightValue > 12.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Sandblast H13", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56973, fVariable)
        End If
        '4+
        If winProps.DV66_FrameHeightValue <= 27.875F AndAlso winProps.DV66_FrameHeightValue > 19.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Sandblast H20", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56974, fVariable)
        End If
        '5-6+
        If winProps.DV66_FrameHeightValue <= 36.0F AndAlso winProps.DV66_FrameHeightValue > 27.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Sandblast H28", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56975, fVariable)
        End If
	End Sub

	''' <summary>
	''' Pinhead version of the same pattern: four disjoint height bands, a width-keyed lookup, and
	''' an overwriting "Lite Price" logged as rules 56967 to 56970.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB1_R56976(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, _
ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, _
ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, _
ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
		'Transom Rect PVC Pinhead H06
        Dim fVariable As Single
        Dim fPrice As Single
        ' Only heights up to 12.875 reach the H06 table. Heights over 36 are left unpriced by
        ' every branch below.
        If winProps.DV66_FrameHeightValue <= 12.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Pinhead H06", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56967, fVariable)
        End If
        '3+
        If winProps.DV66_FrameHeightValue <= 19.875F AndAlso winProps.DV66_FrameHeightValue > 12.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Pinhead H13", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56968, fVariable)
        End If
        '4+
        If winProps.DV66_FrameHeightValue <= 27.875F AndAlso winProps.DV66_FrameHeightValue > 19.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Pinhead H20", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56969, fVariable)
        End If
        '5-6+
        If winProps.DV66_FrameHeightValue <= 36.0F AndAlso winProps.DV66_FrameHeightValue > 27.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Pinhead H28", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56970, fVariable)
        End If
	End Sub

	''' <summary>
	''' Glue Chip version of the same pattern, logging rules 56963 to 56966. It replaces any earlier
	''' "Lite Price" for this container.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB1_R56971(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, _
ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, _
ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, _
ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
		'Transom Rect PVC Glue Chip H06
        Dim fVariable As Single
        Dim fPrice As Single
        ' First band of four; the bands below share the same bounds as the other glass types.
        If winProps.DV66_FrameHeightValue <= 12.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Glue Chip H06", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56963, fVariable)
        End If
        '3+
        If winProps.DV66_FrameHeightValue <= 19.875F AndAlso winProps.DV66_FrameHeightValue > 12.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Glue Chip H13", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56964, fVariable)
        End If
        '4+
        If winProps.DV66_FrameHeightValue <= 27.875F AndAlso winProps.DV66_FrameHeightValue > 19.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Glue Chip H20", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56965, fVariable)
        End If
        '5-6+
        If winProps.DV66_FrameHeightValue <= 36.0F AndAlso winProps.DV66_FrameHeightValue > 27.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Glue Chip H28", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56966, fVariable)
        End If
	End Sub

	''' <summary>
	''' Unlike the other lookup routines, this one adds the Low E table value on top of the current
	''' "Lite Price" rather than replacing it. The result therefore depends on whether a glass-type
	''' price was set earlier on the same container. Bands and bounds match the other routines.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB1_R56982(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, _
ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, _
ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, _
ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
		'Transom Rect PVC Low E H06
        Dim fVariable As Single
        Dim fPrice As Single
        If winProps.DV66_FrameHeightValue <= 12.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Low E H06", "0", fPrice, 0.0!, 0, m_iPriceBookID)
            fVariable = fPrice
            ' Adds the existing mod value to the lookup. For example, a current "Lite Price" of 40
            ' and a table value of 25 give 65.
            fPrice = fPrice + winPMC.GetPriceModValue("Lite Price")
            ' Writes the summed value back, so a later routine that assigns "Lite Price" would
            ' discard this surcharge.
            winPMC.SetPriceModValue("Lite Price", fPrice)
            ' The "+" operator marks an additive step. The history gets the running total in
            ' fPrice and the Low E amount alone in fVariable, which is 65 and 25 in the example
            ' above.
            AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "+", 56977, fVariable)
        End If
        '3+
        If winProps.DV66_FrameHeightValue <= 19.875F AndAlso winProps.DV66_FrameHeightValue > 12.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Low E H13", "0", fPrice, 0.0!, 0, m_iPriceBookID)
            fVariable = fPrice
            fPrice = fPrice + winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "+", 56978, fVariable)
        End If
        '4+
        If winProps.DV66_FrameHeightValue > 19.875F AndAlso winProps.DV66_FrameHeightValue <= 27.875F Then
            ' Conditions are written lower bound first here, but the band is the same as
            ' elsewhere: over 19.875 up to 27.875.
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Low E H20", "0", fPrice, 0.0!, 0, m_iPriceBookID)
            fVariable = fPrice
            fPrice = fPrice + winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "+", 56979, fVariable)
        End If
        '5-6+
        If winProps.DV66_FrameHeightValue > 27.875F AndAlso winProps.DV66_FrameHeightValue <= 36.0F Then
            ' Heights over 36 match no branch, so no surcharge is added and "Lite Price" keeps its
            ' prior value.
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Low E H28", "0", fPrice, 0.0!, 0, m_iPriceBookID)
            fVariable = fPrice
            fPrice = fPrice + winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", fPrice)
            AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "+", 56980, fVariable)
        End If
	End Sub

	''' <summary>
	''' Triple Low E tables, same four bands, logging rules 56983 to 56986. It assigns rather than
	''' adds, so whatever "Lite Price" held before this call, including any Low E sum, is replaced.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB1_R56987(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, _
ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, _
ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, _
ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
		'Transom Rect PVC Triple Low E H06
        Dim fVariable As Single
        Dim fPrice As Single
        ' A height at or under 12.875, including zero, uses the H06 table.
        If winProps.DV66_FrameHeightValue <= 12.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Triple Low E H06", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56983, fVariable)
        End If
        '3+
        If winProps.DV66_FrameHeightValue <= 19.875F AndAlso winProps.DV66_FrameHeightValue > 12.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Triple Low E H13", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56984, fVariable)
        End If
        '4+
        If winProps.DV66_FrameHeightValue <= 27.875F AndAlso winProps.DV66_FrameHeightValue > 19.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Triple Low E H20", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56985, fVariable)
        End If
        '5-6+
        If winProps.DV66_FrameHeightValue <= 36.0F AndAlso winProps.DV66_FrameHeightValue > 27.875F Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = MyBase.DataAccess.LookupPricingDim("Transom Rect PVC Triple Low E H28", "0", fPrice, 0.0!, 0, m_iPriceBookID)
	        fVariable = fPrice
        winPMC.SetPriceModValue("Lite Price", fPrice)
        AddPricingHistory("Lite Price", fPrice, iUnit, -1.0!, 0, -1.0!, "=", 56986, fVariable)
        End If
	End Sub

	''' <summary>
	''' Chooses which glass-pricing routines to run from the door-panel answers. The checks are
	''' independent Ifs rather than an If/ElseIf chain, so more than one routine can run in a single
	''' call. Those routines run in the written order, which matters where later ones add to or
	''' replace "Lite Price".
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB1_R64819(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, _
ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, _
ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, _
ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
		' Bronze and Grey share one routine, so both answers price the same way.
		If winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Bronze" _
OrElse winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Grey" Then
			GeneratePriceMods_PB1_R57000(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Only one glazing-type answer can match at a time, so at most one of these four
		' glazing-type calls runs. An answer such as "Clear" matches none of them.
		If winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" Then
			GeneratePriceMods_PB1_R57005(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" Then
			GeneratePriceMods_PB1_R57010(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" Then
			GeneratePriceMods_PB1_R57012(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Keyed on the energetic-glass answer alone, so this call runs whatever the glazing type
		' is. It always comes after any glazing-type call above, so it sees whatever "Lite Price"
		' they left.
		If winProps.QV54_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" Then
			GeneratePriceMods_PB1_R57017(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' All three answers must match, so a triple sealed unit with any tint other than Clear is
		' not handled by this branch. When it does match, the Low E/Argon check above has also
		' passed, so R57017 has already run before this call.
		If winProps.QV51_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" _
AndAlso winProps.QV52_DoorPanel_StandardGlazingTypeAnswer = "Clear" _
AndAlso winProps.QV54_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" Then
			GeneratePriceMods_PB1_R57021(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

End Class
