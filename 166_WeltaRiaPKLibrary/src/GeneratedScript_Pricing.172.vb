' Builds per-window paint price modifiers by reading answers and visibility from a WindowInfo_PB7
' and writing named values into a PriceModContainer, logging each write with AddPricingHistory.
' GeneratePriceMods_PB7_R64848 fills "Paint - 1 Side" and a flat "Paint - Handle" charge.
' GeneratePriceMods_PB7_R64850 fills "Paint - Handle" and "Paint - 2 Sides". When the
' mortise-handle answer is "Yes" and visible, each of these hands off to a helper (R82976 or
' R82978) that subtracts from the handle amount already stored, so the caller must have set that
' value first. Within a method the blocks run top to bottom, and a later matching block overwrites
' an earlier one's value because each uses SetPriceModValue.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.VSAPKLibrary

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Writes "Paint - 1 Side" from one of three lookup matrices chosen by door model and series,
    ''' then the flat handle charge, then the handle reductions. The three paint blocks share one
    ''' container key, so the last block whose condition holds decides the stored price.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64848(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' nPrice is the value written to the container; dbPrice is the amount passed as the last
        ' history argument, equal to nPrice for "=" entries and to the operand for "-" entries.
        Dim nPrice, dbPrice As Single
        
        ' Every lookup block assigns all three keys before calling LookupPricingAttr, so these
        ' empty starting values are never passed to a lookup.
        Dim sPriceMatrixType As String = "", sPriceMatrixKey1 As String = ""
        Dim sPriceMatrixKey2 As String = ""
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1325
        If winProps.QV38_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(winProps.Q38_Garden_DoorModel) OrElse _
               winProps.QV38_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(winProps.Q38_Garden_DoorModel) Then
            ' iPType is converted implicitly to String, which Option Strict Off permits; together
            ' with the paint answer it forms the two keys into the chosen matrix.
            sPriceMatrixKey1 = winProps.iPType
            sPriceMatrixKey2 = winProps.QV48_ColorFinish_PaintAnswer
            sPriceMatrixType = "Paint STYL 1 Side"
            'Get the price based on Price Type and Category and values : 63879
            nPrice = DataAccess.LookupPricingAttr(sPriceMatrixType, "0", sPriceMatrixKey1, sPriceMatrixKey2, m_iPriceBookID)
            ' The looked-up price is both the stored value and the history amount, and "=" records
            ' it as a replacement rather than an adjustment.
            dbPrice = nPrice
            winPMC.SetPriceModValue("Paint - 1 Side", nPrice)
            AddPricingHistory("Paint - 1 Side", nPrice, iUnit, , SubUnitTypes.NoSubUnits, , "=", 63879, dbPrice)
        End If
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1327
        If winProps.QV38_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q38_Garden_DoorModel) OrElse _
               winProps.QV38_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q38_Garden_DoorModel) Then
            sPriceMatrixKey1 = winProps.iPType
            sPriceMatrixKey2 = winProps.QV48_ColorFinish_PaintAnswer
            ' Embossed and Flat models use the garden slider matrix but write the same "Paint - 1
            ' Side" key, so they compete with the other blocks for one slot.
            sPriceMatrixType = "Slider Paint Garden - 1 side"
            'Get the price based on Price Type and Category and values : 63881
            nPrice = DataAccess.LookupPricingAttr(sPriceMatrixType, "0", sPriceMatrixKey1, sPriceMatrixKey2, m_iPriceBookID)
            dbPrice = nPrice
            winPMC.SetPriceModValue("Paint - 1 Side", nPrice)
            AddPricingHistory("Paint - 1 Side", nPrice, iUnit, , SubUnitTypes.NoSubUnits, , "=", 63881, dbPrice)
        End If
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1329
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 18 OrElse _
               winProps.QV38_Garden_DoorModelAnswer <> "Embossed" AndAlso winProps.QV38_Garden_DoorModelAnswer <> "Flat" AndAlso _
               winProps.QV38_Garden_DoorModelAnswer <> "Cambered Top" AndAlso winProps.QV38_Garden_DoorModelAnswer <> "Round Top" OrElse _
               winProps.iSeriesID = 24 Then
            ' AndAlso binds tighter than OrElse, so this reads: series 1, 18, 19 or 24, or a model
            ' answer outside the four named ones, with no visibility check. Example: series 19
            ' with a visible "Round Top" passes the first block and this one; this lookup runs
            ' later and replaces the STYL price.
            sPriceMatrixKey1 = winProps.iPType
            sPriceMatrixKey2 = winProps.QV48_ColorFinish_PaintAnswer
            sPriceMatrixType = "Slider Paint - 1 Side"
            'Get the price based on Price Type and Category and values : 63880
            nPrice = DataAccess.LookupPricingAttr(sPriceMatrixType, "0", sPriceMatrixKey1, sPriceMatrixKey2, m_iPriceBookID)
            dbPrice = nPrice
            winPMC.SetPriceModValue("Paint - 1 Side", nPrice)
            AddPricingHistory("Paint - 1 Side", nPrice, iUnit, , SubUnitTypes.NoSubUnits, , "=", 63880, dbPrice)
        End If
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1331
        If winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes" AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle) OrElse _
               winProps.QV46_Hardware_LockColorAnswer = "Black Ext Black Int" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso _
               winProps.QV51_ColorFinish_PaintMortiseHandleAnswer <> "Yes" AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle) OrElse _
               winProps.QV46_Hardware_LockColorAnswer = "Euro Black Ext Black Int" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso _
               winProps.QV51_ColorFinish_PaintMortiseHandleAnswer <> "Yes" AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle) OrElse _
               winProps.QV46_Hardware_LockColorAnswer = "Contemporary Black Ext Black Int" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso _
               winProps.QV51_ColorFinish_PaintMortiseHandleAnswer <> "Yes" AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle) Then
            ' Grouped by AndAlso, the condition is: handle answer "Yes" and visible, or one of
            ' three black lock colours with paint "Interior" and a visible handle answer other
            ' than "Yes". Either way a fixed 61 is set rather than a matrix lookup.
            nPrice = 0
            nPrice = nPrice + 61
            dbPrice = nPrice
            winPMC.SetPriceModValue("Paint - Handle", nPrice)
            AddPricingHistory("Paint - Handle", nPrice, iUnit, , SubUnitTypes.NoSubUnits, , "=", 89272, dbPrice)
        End If
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1333
        If winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes" AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle) Then
            ' Runs only after 61 has been stored above, because the helper subtracts from the
            ' current "Paint - Handle" value. A visible "Yes" always satisfies the first
            ' alternative of the previous condition, so the helper starts from 61.
            GeneratePriceMods_PB7_R82976(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Reduces "Paint - Handle" by 61 for colour-matched locks in two gentek colours, checking the
    ''' interior colour in the first block and the exterior colour in the second. The blocks are
    ''' independent, and each matching one subtracts from whatever value is stored at that moment.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82976(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' For "-" entries dbPrice holds the 61 removed, while nPrice ends as the remaining handle
        ' amount.
        Dim nPrice, dbPrice As Single
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1335
        If winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ Regular Backplate" AndAlso IsVisible(winProps.Q40_Hardware_LockType) AndAlso _
               winProps.QV46_Hardware_LockColorAnswer = "Color Match" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV49_ColorFinish_InteriorColorAnswer = "A-19 gentek commercial brown" AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor) OrElse _
               winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate" AndAlso IsVisible(winProps.Q40_Hardware_LockType) AndAlso _
               winProps.QV46_Hardware_LockColorAnswer = "Color Match" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV49_ColorFinish_InteriorColorAnswer = "A-19 gentek commercial brown" AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor) Then
            nPrice = 0
            nPrice = nPrice + 61
            dbPrice = nPrice
            ' GetPriceModValue reads the amount stored by the caller. Example: with 61 stored, 61
            ' - 61 leaves 0, which is written back and logged with "-" and the operand 61.
            nPrice = winPMC.GetPriceModValue("Paint - Handle") - nPrice
            winPMC.SetPriceModValue("Paint - Handle", nPrice)
            AddPricingHistory("Paint - Handle", nPrice, iUnit, , SubUnitTypes.NoSubUnits, , "-", 82973, dbPrice)
        End If
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1337
        If winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate" AndAlso IsVisible(winProps.Q40_Hardware_LockType) AndAlso _
               winProps.QV46_Hardware_LockColorAnswer = "Color Match" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV50_ColorFinish_ExteriorColorAnswer = "A-19 gentek commercial brown" AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) OrElse _
               winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate" AndAlso IsVisible(winProps.Q40_Hardware_LockType) AndAlso _
               winProps.QV46_Hardware_LockColorAnswer = "Color Match" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV50_ColorFinish_ExteriorColorAnswer = "A-23 gentek black" AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) Then
            ' Both alternatives require the "D" backplate lock and differ only in exterior colour,
            ' A-19 or A-23; the regular backplate is not checked in this block.
            nPrice = 0
            nPrice = nPrice + 61
            dbPrice = nPrice
            ' The value is read again rather than taken from the first block, so a reduction made
            ' there carries into this one.
            nPrice = winPMC.GetPriceModValue("Paint - Handle") - nPrice
            winPMC.SetPriceModValue("Paint - Handle", nPrice)
            AddPricingHistory("Paint - Handle", nPrice, iUnit, , SubUnitTypes.NoSubUnits, , "-", 82977, dbPrice)
        End If
        
    End Sub

    ''' <summary>
    ''' Sets the 61 handle charge when the handle answer is "Yes", applies the R82978 reductions,
    ''' then writes "Paint - 2 Sides" from one of three matrices. Block order differs from
    ''' GeneratePriceMods_PB7_R64848: here the series-based slider block comes before the garden
    ''' block, so the garden price wins for visible Embossed or Flat models.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64850(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim nPrice, dbPrice As Single
        
        ' Each lookup block below overwrites all three keys before its lookup, so no key leaks
        ' from one block into the next.
        Dim sPriceMatrixType As String = "", sPriceMatrixKey1 As String = ""
        Dim sPriceMatrixKey2 As String = ""
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1339
        If winProps.QV46_Hardware_LockColorAnswer = "Color Match" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes" AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle) OrElse _
               winProps.QV46_Hardware_LockColorAnswer = "White ext White Int" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes" AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle) OrElse _
               winProps.QV46_Hardware_LockColorAnswer = "Euro White Ext White Int" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes" AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle) OrElse _
               winProps.QV46_Hardware_LockColorAnswer = "Contemporary White Ext White Int" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes" AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle) Then
            ' Color Match and the three white lock colours take this "=" entry with rule 89270;
            ' every other visible lock colour takes the next block with 82346. Both charge the
            ' same 61, so only the logged rule number differs.
            nPrice = 0
            nPrice = nPrice + 61
            dbPrice = nPrice
            winPMC.SetPriceModValue("Paint - Handle", nPrice)
            AddPricingHistory("Paint - Handle", nPrice, iUnit, , SubUnitTypes.NoSubUnits, , "=", 89270, dbPrice)
        End If
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1341
        If winProps.QV46_Hardware_LockColorAnswer <> "Color Match" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV46_Hardware_LockColorAnswer <> "White ext White Int" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV46_Hardware_LockColorAnswer <> "Euro White Ext White Int" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV46_Hardware_LockColorAnswer <> "Contemporary White Ext White Int" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes" AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle) Then
            ' Each inequality is paired with a visibility check, so a hidden lock-colour question
            ' sets no handle charge in either block; the helper below then subtracts nothing
            ' either, since its conditions also require that question visible.
            nPrice = 0
            nPrice = nPrice + 61
            dbPrice = nPrice
            winPMC.SetPriceModValue("Paint - Handle", nPrice)
            AddPricingHistory("Paint - Handle", nPrice, iUnit, , SubUnitTypes.NoSubUnits, , "=", 82346, dbPrice)
        End If
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1342
        If winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes" AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle) Then
            ' Called after one of the two blocks above has stored 61, so any subtraction starts
            ' from that amount.
            GeneratePriceMods_PB7_R82978(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1344
        If winProps.QV38_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(winProps.Q38_Garden_DoorModel) OrElse _
               winProps.QV38_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(winProps.Q38_Garden_DoorModel) Then
            ' Cambered Top and Round Top use the STYL matrix, keyed the same way as the one-side
            ' lookup but writing "Paint - 2 Sides".
            sPriceMatrixKey1 = winProps.iPType
            sPriceMatrixKey2 = winProps.QV48_ColorFinish_PaintAnswer
            sPriceMatrixType = "Paint STYL 2 Sides"
            'Get the price based on Price Type and Category and values : 63877
            nPrice = DataAccess.LookupPricingAttr(sPriceMatrixType, "0", sPriceMatrixKey1, sPriceMatrixKey2, m_iPriceBookID)
            dbPrice = nPrice
            winPMC.SetPriceModValue("Paint - 2 Sides", nPrice)
            AddPricingHistory("Paint - 2 Sides", nPrice, iUnit, , SubUnitTypes.NoSubUnits, , "=", 63877, dbPrice)
        End If
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1346
        If winProps.QV38_Garden_DoorModelAnswer <> "Embossed" AndAlso winProps.QV38_Garden_DoorModelAnswer <> "Flat" AndAlso _
               winProps.QV38_Garden_DoorModelAnswer <> "Cambered Top" AndAlso winProps.QV38_Garden_DoorModelAnswer <> "Round Top" OrElse _
               winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 18 OrElse _
               winProps.iSeriesID = 24 Then
            ' Same grouping as the one-side series block: series 1, 18, 19 or 24, or a model
            ' answer outside the four named ones. Example: series 18 with a visible "Round Top"
            ' overwrites the STYL price here, while series 18 with a visible "Embossed" is
            ' overwritten in turn by the garden block that follows.
            sPriceMatrixKey1 = winProps.iPType
            sPriceMatrixKey2 = winProps.QV48_ColorFinish_PaintAnswer
            sPriceMatrixType = "Slider Paint - 2 sides"
            'Get the price based on Price Type and Category and values : 63884
            nPrice = DataAccess.LookupPricingAttr(sPriceMatrixType, "0", sPriceMatrixKey1, sPriceMatrixKey2, m_iPriceBookID)
            dbPrice = nPrice
            winPMC.SetPriceModValue("Paint - 2 Sides", nPrice)
            AddPricingHistory("Paint - 2 Sides", nPrice, iUnit, , SubUnitTypes.NoSubUnits, , "=", 63884, dbPrice)
        End If
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1348
        If winProps.QV38_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q38_Garden_DoorModel) OrElse _
               winProps.QV38_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q38_Garden_DoorModel) Then
            sPriceMatrixKey1 = winProps.iPType
            sPriceMatrixKey2 = winProps.QV48_ColorFinish_PaintAnswer
            ' Matrix type strings are passed to the lookup exactly as written, so their spelling
            ' and case select the matrix.
            sPriceMatrixType = "Slider Paint Garden - 2 Sides"
            'Get the price based on Price Type and Category and values : 63885
            nPrice = DataAccess.LookupPricingAttr(sPriceMatrixType, "0", sPriceMatrixKey1, sPriceMatrixKey2, m_iPriceBookID)
            dbPrice = nPrice
            winPMC.SetPriceModValue("Paint - 2 Sides", nPrice)
            AddPricingHistory("Paint - 2 Sides", nPrice, iUnit, , SubUnitTypes.NoSubUnits, , "=", 63885, dbPrice)
        End If
        
    End Sub

    ''' <summary>
    ''' The same reduction pattern as GeneratePriceMods_PB7_R82976, but keyed on the
    ''' QV52_ColorFinish_PaintColor answer. The second block also admits a "Level 40 Handle"
    ''' lock with "Color Match" when that colour is "A-19 gentek commercial brown".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82978(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' For each "-" entry nPrice ends as the remaining handle amount and dbPrice holds the 61
        ' removed.
        Dim nPrice, dbPrice As Single
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1350
        If winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ Regular Backplate" AndAlso IsVisible(winProps.Q40_Hardware_LockType) AndAlso _
               winProps.QV46_Hardware_LockColorAnswer = "Color Match" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV52_ColorFinish_PaintColorAnswer = "A-19 gentek commercial brown" AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor) OrElse _
               winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate" AndAlso IsVisible(winProps.Q40_Hardware_LockType) AndAlso _
               winProps.QV46_Hardware_LockColorAnswer = "Color Match" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV52_ColorFinish_PaintColorAnswer = "A-19 gentek commercial brown" AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor) Then
            nPrice = 0
            nPrice = nPrice + 61
            dbPrice = nPrice
            ' Example: with 61 stored by GeneratePriceMods_PB7_R64850, this leaves 0. The two
            ' blocks require different lock types, so at most one subtraction applies in this
            ' method.
            nPrice = winPMC.GetPriceModValue("Paint - Handle") - nPrice
            winPMC.SetPriceModValue("Paint - Handle", nPrice)
            AddPricingHistory("Paint - Handle", nPrice, iUnit, , SubUnitTypes.NoSubUnits, , "-", 82979, dbPrice)
        End If
        
        '$KEY_PRICESECTION&price_type=pm_task&script_range=PrcTsk32-PrcTsk45,PrcTsk48-PrcTsk51,PrcTsk53-PrcTsk89,PrcTsk91-PrcTsk93&sync_date=08/23/99&line=1352
        If winProps.QV40_Hardware_LockTypeAnswer = "Level 40 Handle w/ ""D"" Backplate" AndAlso IsVisible(winProps.Q40_Hardware_LockType) AndAlso _
               winProps.QV46_Hardware_LockColorAnswer = "Color Match" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV52_ColorFinish_PaintColorAnswer = "A-19 gentek commercial brown" AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor) OrElse _
               winProps.QV40_Hardware_LockTypeAnswer = "Level 40 Handle w/ ""D"" Backplate" AndAlso IsVisible(winProps.Q40_Hardware_LockType) AndAlso _
               winProps.QV46_Hardware_LockColorAnswer = "Color Match" AndAlso IsVisible(winProps.Q46_Hardware_LockColor) AndAlso _
               winProps.QV52_ColorFinish_PaintColorAnswer = "A-23 gentek black" AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor) Then
            ' Here the lock type is fixed and the alternatives differ only in paint colour, A-19
            ' or A-23, the same pattern as the exterior-colour block in
            ' GeneratePriceMods_PB7_R82976.
            nPrice = 0
            nPrice = nPrice + 61
            dbPrice = nPrice
            ' Reads the current stored amount, so the result depends on the caller having stored
            ' the 61 handle charge first.
            nPrice = winPMC.GetPriceModValue("Paint - Handle") - nPrice
            winPMC.SetPriceModValue("Paint - Handle", nPrice)
            AddPricingHistory("Paint - Handle", nPrice, iUnit, , SubUnitTypes.NoSubUnits, , "-", 82974, dbPrice)
        End If
        
    End Sub

End Class
