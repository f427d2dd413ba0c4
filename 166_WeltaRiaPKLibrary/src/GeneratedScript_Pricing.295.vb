' Sets glass and base price modifiers for transom units by writing named values into a
' PriceModContainer and logging each write with AddPricingHistory. GeneratePriceMods_PB9_R77100
' caches two jamb-range custom conditions on winProps, sets Base Price from an arch table keyed on
' the unit width, then calls the arch glass methods whose door panel answers match. Each glass
' method first writes the fixed value 999998 to its modifier and then, in most cases, replaces it
' with a value looked up by unit size in the current price book. The glazing type methods and the
' Low E/Argon methods are picked by separate tests, so one method from each group can run for the
' same unit.
Option Strict Off
Option Explicit On
Imports System.Math
Imports WeltaRia.PKLibrary.Script_Shared
Imports WeltaRia.PKLibrary.Script_VB_Interop

Partial Public Class GeneratedScript_Pricing
	Inherits WeltaRia.PKLibrary.NonCS_Pricing
	
	
	''' <summary>
	''' Writes 999998 to Low E Argon Glass every time, then replaces it from the half moon Low E
	''' Argon table only when the energetic glass answer is Low E/Argon and that question is
	''' visible; otherwise the fixed value is the last one set and logged.
	''' </summary>
	<JitInPKCaching()>  _
	Private Sub GeneratePriceMods_PB9_R77111(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' dFinalPrice is assigned from dPrice just before each log call, so history receives the
		' same figure as both the price and the final price.
		Dim dFinalPrice As Single
		Dim dPrice As Single
		If(True) Then
			' Starting at 0 and adding 999998 gives exactly 999998, because a Single holds whole
			' numbers up to 16,777,216 without rounding.
			dPrice=0
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dPrice += 999998
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Low E Argon Glass", dPrice)
			' Each history entry carries its own number, 78221 for the fixed write and 78222 for
			' the lookup below, so the two writes to the same modifier can be told apart in the
			' history.
			AddPricingHistory("Low E Argon Glass", dPrice, iUnit, -1, -1, -1, "=", 78221, dFinalPrice, False)
		End If
		If(winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass)) Then
			' The width is loaded into the price variable only to serve as the lookup key; after
			' the next line the variable holds the table result instead of the width.
			dPrice = winPMC.ContainingUnit.Width
			' The lookup is scoped by m_iPriceBookID, so the same width can give different results
			' in different price books.
			dPrice=DataAccess.LookupPricingDim("Transom Half Moon Glass LowE Argon", "0", dPrice, 0, 0, m_iPriceBookID)
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Low E Argon Glass", dPrice)
			AddPricingHistory("Low E Argon Glass", dPrice, iUnit, -1, -1, -1, "=", 78222, dFinalPrice, False)
		End If
	End Sub
	
	''' <summary>
	''' Both writes to Sandblast Glass happen unconditionally, so the half moon table result always
	''' replaces the fixed value.
	''' </summary>
	<JitInPKCaching()>  _
	Private Sub GeneratePriceMods_PB9_R77112(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dFinalPrice As Single
		Dim dPrice As Single
		If(True) Then
			dPrice=0
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dPrice += 999998
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Sandblast Glass", dPrice)
			AddPricingHistory("Sandblast Glass", dPrice, iUnit, -1, -1, -1, "=", 78223, dFinalPrice, False)
			' Height, not Width, is the lookup key here; every other lookup in this class uses the
			' unit width.
			dPrice = winPMC.ContainingUnit.Height
			dPrice=DataAccess.LookupPricingDim("Transom Half Moon Glass Sandblast", "0", dPrice, 0, 0, m_iPriceBookID)
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Sandblast Glass", dPrice)
			AddPricingHistory("Sandblast Glass", dPrice, iUnit, -1, -1, -1, "=", 78224, dFinalPrice, False)
		End If
	End Sub
	
	''' <summary>
	''' Sets a fixed Bronze Glass value, then sets it again from the shared half moon bronze or
	''' grey table.
	''' </summary>
	<JitInPKCaching()>  _
	Private Sub GeneratePriceMods_PB9_R77113(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dFinalPrice As Single
		Dim dPrice As Single
		If(True) Then
			dPrice=0
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dPrice += 999998
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Bronze Glass", dPrice)
			AddPricingHistory("Bronze Glass", dPrice, iUnit, -1, -1, -1, "=", 78225, dFinalPrice, False)
			' The half moon bronze or grey table is keyed on width, and its result overwrites the
			' fixed value recorded just above.
			dPrice = winPMC.ContainingUnit.Width
			dPrice=DataAccess.LookupPricingDim("Transom Half Moon Glass Bronze Or Grey", "0", dPrice, 0, 0, m_iPriceBookID)
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Bronze Glass", dPrice)
			AddPricingHistory("Bronze Glass", dPrice, iUnit, -1, -1, -1, "=", 78226, dFinalPrice, False)
		End If
	End Sub
	
	''' <summary>
	''' Follows the same pattern as the Low E Argon half moon method but writes Triple Thermo; the
	''' triple table lookup only happens under the same Low E/Argon visibility test, otherwise
	''' 999998 remains.
	''' </summary>
	<JitInPKCaching()>  _
	Private Sub GeneratePriceMods_PB9_R77114(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dFinalPrice As Single
		Dim dPrice As Single
		If(True) Then
			dPrice=0
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dPrice += 999998
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Triple Thermo", dPrice)
			AddPricingHistory("Triple Thermo", dPrice, iUnit, -1, -1, -1, "=", 78227, dFinalPrice, False)
		End If
		If(winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass)) Then
			dPrice = winPMC.ContainingUnit.Width
			dPrice=DataAccess.LookupPricingDim("Transom Half Moon Glass Triple LowE", "0", dPrice, 0, 0, m_iPriceBookID)
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Triple Thermo", dPrice)
			AddPricingHistory("Triple Thermo", dPrice, iUnit, -1, -1, -1, "=", 78228, dFinalPrice, False)
		End If
	End Sub
	
	''' <summary>
	''' Prices the arch transom: Base Price comes from one of two width tables chosen by jamb-range
	''' conditions, then the answered glazing options decide which arch glass methods add their
	''' modifiers.
	''' </summary>
	<JitInPKCaching()>  _
	Private Sub GeneratePriceMods_PB9_R77100(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dFinalPrice As Single
		Dim dPrice As Single
		' CustomCondition is evaluated once per winProps: after the result is stored, the NotSet
		' flag is cleared, so later calls with the same winProps reuse CF_isTopliteJamb55925
		' instead of evaluating again.
		If(winProps.CFNotSet_isTopliteJamb55925) Then
			winProps.CF_isTopliteJamb55925 = CustomCondition("isTopliteJamb(5.5|9.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_isTopliteJamb55925 = False
		End If
		' When the 5.5 to 9.25 jamb condition holds, Base Price is looked up from the arch 5-9
		' table by width and logged under 77937.
		If(winProps.CF_isTopliteJamb55925) Then
			dPrice = winPMC.ContainingUnit.Width
			dPrice=DataAccess.LookupPricingDim("Transom Arch 5-9", "0", dPrice, 0, 0, m_iPriceBookID)
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Base Price", dPrice)
			AddPricingHistory("Base Price", dPrice, iUnit, -1, -1, -1, "=", 77937, dFinalPrice, False)
		End If
		' The same evaluate-once caching is applied to the 9.26 to 12.25 range, with its own pair
		' of fields on winProps.
		If(winProps.CFNotSet_isTopliteJamb9261225) Then
			winProps.CF_isTopliteJamb9261225 = CustomCondition("isTopliteJamb(9.26|12.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_isTopliteJamb9261225 = False
		End If
		' The two jamb tests are independent blocks; if both conditions hold, Base Price is
		' written twice and the 9-12 table result is written last.
		If(winProps.CF_isTopliteJamb9261225) Then
			dPrice = winPMC.ContainingUnit.Width
			dPrice=DataAccess.LookupPricingDim("Transom Arch 9-12", "0", dPrice, 0, 0, m_iPriceBookID)
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Base Price", dPrice)
			AddPricingHistory("Base Price", dPrice, iUnit, -1, -1, -1, "=", 77938, dFinalPrice, False)
		End If
		' An answer counts only if it matches exactly and its question is visible, so a stored
		' answer on a hidden question is ignored. Since these five tests compare the same answer
		' with different strings, at most one of the Bronze, Glue Chip, Grey, Pinhead and
		' Sandblast methods runs.
		If(winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType)) Then
			GeneratePriceMods_PB9_R77115(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If(winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType)) Then
			GeneratePriceMods_PB9_R77116(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Grey is sent to its own method, which reads the same bronze or grey table as the Bronze
		' method but writes Grey Glass.
		If(winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType)) Then
			GeneratePriceMods_PB9_R77117(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Low E/Argon pricing also needs a visible glazing method answer; Double Sealed Unit leads
		' to the Low E Argon Glass method.
		If(winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass) AndAlso winProps.QV64_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q64_DoorPanel_StandardGlazingMethod)) Then
			GeneratePriceMods_PB9_R77118(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If(winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType)) Then
			GeneratePriceMods_PB9_R77119(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If(winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType)) Then
			GeneratePriceMods_PB9_R77120(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Triple Sealed Unit leads to the Triple Thermo method; because the glazing method answer
		' cannot equal both strings, this call and the Double Sealed Unit call never both run.
		If(winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass) AndAlso winProps.QV64_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q64_DoorPanel_StandardGlazingMethod)) Then
			GeneratePriceMods_PB9_R77121(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub
	
	''' <summary>
	''' Both writes are unconditional, so the arch bronze or grey table result, keyed on width, is
	''' always the final Bronze Glass value.
	''' </summary>
	<JitInPKCaching()>  _
	Private Sub GeneratePriceMods_PB9_R77115(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dFinalPrice As Single
		Dim dPrice As Single
		If(True) Then
			dPrice=0
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dPrice += 999998
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Bronze Glass", dPrice)
			' History numbers come in pairs per method, here 78201 for the fixed write and 78202
			' for the table write.
			AddPricingHistory("Bronze Glass", dPrice, iUnit, -1, -1, -1, "=", 78201, dFinalPrice, False)
			dPrice = winPMC.ContainingUnit.Width
			dPrice=DataAccess.LookupPricingDim("Transom Arch Glass - Bronze or Grey", "0", dPrice, 0, 0, m_iPriceBookID)
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Bronze Glass", dPrice)
			AddPricingHistory("Bronze Glass", dPrice, iUnit, -1, -1, -1, "=", 78202, dFinalPrice, False)
		End If
	End Sub
	
	''' <summary>
	''' Glue Chip Glass ends as the arch glue chip table value for the unit width, after the fixed
	''' 999998 has been set and logged.
	''' </summary>
	<JitInPKCaching()>  _
	Private Sub GeneratePriceMods_PB9_R77116(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dFinalPrice As Single
		Dim dPrice As Single
		If(True) Then
			dPrice=0
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dPrice += 999998
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Glue Chip Glass", dPrice)
			AddPricingHistory("Glue Chip Glass", dPrice, iUnit, -1, -1, -1, "=", 78203, dFinalPrice, False)
			dPrice = winPMC.ContainingUnit.Width
			dPrice=DataAccess.LookupPricingDim("Transom Arch Glass - Glue Chip", "0", dPrice, 0, 0, m_iPriceBookID)
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Glue Chip Glass", dPrice)
			AddPricingHistory("Glue Chip Glass", dPrice, iUnit, -1, -1, -1, "=", 78204, dFinalPrice, False)
		End If
	End Sub
	
	''' <summary>
	''' This method looks up the same table name as the Bronze method, so for a given width and
	''' price book Grey Glass and Bronze Glass receive the same value.
	''' </summary>
	<JitInPKCaching()>  _
	Private Sub GeneratePriceMods_PB9_R77117(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dFinalPrice As Single
		Dim dPrice As Single
		If(True) Then
			dPrice=0
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dPrice += 999998
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Grey Glass", dPrice)
			AddPricingHistory("Grey Glass", dPrice, iUnit, -1, -1, -1, "=", 78205, dFinalPrice, False)
			dPrice = winPMC.ContainingUnit.Width
			dPrice=DataAccess.LookupPricingDim("Transom Arch Glass - Bronze or Grey", "0", dPrice, 0, 0, m_iPriceBookID)
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Grey Glass", dPrice)
			AddPricingHistory("Grey Glass", dPrice, iUnit, -1, -1, -1, "=", 78206, dFinalPrice, False)
		End If
	End Sub
	
	''' <summary>
	''' Runs only for Low E/Argon on a double sealed unit, and ends with the arch Low E Argon table
	''' value in Low E Argon Glass.
	''' </summary>
	<JitInPKCaching()>  _
	Private Sub GeneratePriceMods_PB9_R77118(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dFinalPrice As Single
		Dim dPrice As Single
		If(True) Then
			dPrice=0
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dPrice += 999998
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Low E Argon Glass", dPrice)
			AddPricingHistory("Low E Argon Glass", dPrice, iUnit, -1, -1, -1, "=", 78207, dFinalPrice, False)
			dPrice = winPMC.ContainingUnit.Width
			dPrice=DataAccess.LookupPricingDim("Transom Arch Glass - LowE Argon", "0", dPrice, 0, 0, m_iPriceBookID)
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Low E Argon Glass", dPrice)
			AddPricingHistory("Low E Argon Glass", dPrice, iUnit, -1, -1, -1, "=", 78208, dFinalPrice, False)
		End If
	End Sub
	
	''' <summary>
	''' Pinhead Glass is set first to the fixed value and then to the arch pinhead table value for
	''' the width, with a log entry for each write.
	''' </summary>
	<JitInPKCaching()>  _
	Private Sub GeneratePriceMods_PB9_R77119(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dFinalPrice As Single
		Dim dPrice As Single
		If(True) Then
			dPrice=0
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dPrice += 999998
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Pinhead Glass", dPrice)
			AddPricingHistory("Pinhead Glass", dPrice, iUnit, -1, -1, -1, "=", 78209, dFinalPrice, False)
			dPrice = winPMC.ContainingUnit.Width
			dPrice=DataAccess.LookupPricingDim("Transom Arch Glass - Pinhead", "0", dPrice, 0, 0, m_iPriceBookID)
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Pinhead Glass", dPrice)
			AddPricingHistory("Pinhead Glass", dPrice, iUnit, -1, -1, -1, "=", 78210, dFinalPrice, False)
		End If
	End Sub
	
	''' <summary>
	''' Unlike the half moon Sandblast method, which keys on height, this arch version keys its
	''' Sandblast Glass lookup on width.
	''' </summary>
	<JitInPKCaching()>  _
	Private Sub GeneratePriceMods_PB9_R77120(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dFinalPrice As Single
		Dim dPrice As Single
		If(True) Then
			dPrice=0
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dPrice += 999998
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Sandblast Glass", dPrice)
			AddPricingHistory("Sandblast Glass", dPrice, iUnit, -1, -1, -1, "=", 78211, dFinalPrice, False)
			dPrice = winPMC.ContainingUnit.Width
			dPrice=DataAccess.LookupPricingDim("Transom Arch Glass - Sandblast", "0", dPrice, 0, 0, m_iPriceBookID)
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Sandblast Glass", dPrice)
			AddPricingHistory("Sandblast Glass", dPrice, iUnit, -1, -1, -1, "=", 78212, dFinalPrice, False)
		End If
	End Sub
	
	''' <summary>
	''' Runs only for Low E/Argon on a triple sealed unit and writes Triple Thermo, finishing with
	''' the arch triple Low E table value for the unit width.
	''' </summary>
	<JitInPKCaching()>  _
	Private Sub GeneratePriceMods_PB9_R77121(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim dFinalPrice As Single
		Dim dPrice As Single
		If(True) Then
			dPrice=0
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dPrice += 999998
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Triple Thermo", dPrice)
			AddPricingHistory("Triple Thermo", dPrice, iUnit, -1, -1, -1, "=", 78213, dFinalPrice, False)
			dPrice = winPMC.ContainingUnit.Width
			dPrice=DataAccess.LookupPricingDim("Transom Arch Glass- Triple LowE", "0", dPrice, 0, 0, m_iPriceBookID)
			'Price is Size sensitive or Hypercube
			'$C$ LineCode=5
			dFinalPrice=dPrice
			'$C$ Multiply
			
			winPMC.SetPriceModValue("Triple Thermo", dPrice)
			AddPricingHistory("Triple Thermo", dPrice, iUnit, -1, -1, -1, "=", 78214, dFinalPrice, False)
		End If
	End Sub
	
End Class
