' Sets the "Base Price" price modifier for a rectangular welded-PVC transom frame. It picks a
' price table from the frame height and the jamb width, then looks up the price by the containing
' unit's width. A single method holds a flat run of independent If blocks. Each block tests
' product type, shape, material, a height band and a jamb-width tier. On a match it calls
' DataAccess.LookupPricingDim, stores the result through SetPriceModValue on the passed container,
' and records it with AddPricingHistory. The class field m_iPriceBookID selects the price book,
' and Option Strict Off allows an implicit narrowing conversion when the lookup result is assigned
' to a Single.
Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
       Inherits NonCS_Pricing

#Region "Sorted Generated Scripts"


       ''' <summary>
       ''' Runs every block in source order, because the blocks are not chained with ElseIf, so all
       ''' conditions are evaluated even after one has matched. winProps supplies the type, shape,
       ''' height, material and jamb answers; winPMC supplies the width and receives the price;
       ''' iUnit tags the history entry. When nothing matches, the method returns without touching
       ''' winPMC or the history: for example a height above 36, a material other than "Welded PVC",
       ''' or a custom jamb width above 13.5 with no standard answer. When two blocks match, each
       ''' runs its lookup and both calls in turn.
       ''' </summary>
       <JitInPKCaching()> _
       Private Sub GeneratePriceMods_PB1_R56927(ByVal wrapProps As WrapInfo_PB1, _
                                            ByVal wsProps As WindowSetInfo_PB1, _
                                            ByVal winProps As WindowInfo_PB1, _
                                            ByVal gaProps As GrilleAppInfo_PB1, _
                                            ByVal winPMC As PriceModContainer, _
                                            ByVal iUnit As Integer)

           ' Holds the looked-up price; every block assigns it before use, so it carries nothing
           ' from one block to the next.
           Dim basePrice As Single
           ' Despite its name, every block loads this from winPMC.ContainingUnit.Width, so the
           ' price tables are indexed by the unit's width, not its height.
           Dim baseLineHeight As Single
           ' First height band: 27.875 < height <= 36. VB's And binds tighter than Or, so the
           ' condition reads as three alternatives, each repeating the type, shape, height and
           ' material tests: standard answer "4 5/8", standard answer "5 1/2", or a custom jamb
           ' width below 6.25. And and Or do not short-circuit, so every operand is evaluated. A
           ' custom width of 0 also passes the below-6.25 test.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 36) And _
              (winProps.DV66_FrameHeightValue > 27.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue > 27.875) And _
              (winProps.DV66_FrameHeightValue <= 36) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 36) And _
              (winProps.DV66_FrameHeightValue > 27.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue < 6.25) Then
               ' Worked example: height 30, answer "5 1/2" (Standard Jamb Width - No Extension),
               ' and a unit 48 wide match the second alternative, so 48 becomes the dimension
               ' looked up in the table labelled H28 6.25.
               baseLineHeight = winPMC.ContainingUnit.Width
               ' The arguments are the table name, "0", the dimension, 0, an omitted optional
               ' argument and the current price book. Only the table name differs between blocks,
               ' and it alone carries the chosen height band and jamb tier.
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H28 6.25", "0", baseLineHeight, 0, , m_iPriceBookID)
               ' Writes the price under the "Base Price" key on the container passed in; this is
               ' how the result leaves the method, since a Sub returns nothing.
               winPMC.SetPriceModValue("Base Price", basePrice)
               ' Logs the same value with operator "=" and the constant 56945. Each block passes
               ' its own constant, so a history entry can be traced to the block that wrote it.
               ' The three -1 arguments are identical in every block.
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56945, basePrice)
           End If
           ' Second tier of the 27.875 to 36 band. It matches standard answers "6 5/8" or "7 1/4",
           ' or a custom width above 6.25 and at most 8.875, and uses the table labelled H28 6.375
           ' with history constant 56946.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 36) And _
              (winProps.DV66_FrameHeightValue > 27.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 36) And _
              (winProps.DV66_FrameHeightValue > 27.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 36) And _
              (winProps.DV66_FrameHeightValue > 27.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 8.875) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 6.25) Then
               ' All band and tier limits are multiples of 1/8, so they are exact in binary
               ' floating point and boundary values behave as written. A height of exactly 27.875
               ' belongs to the next band down, not this one.
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H28 6.375", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56946, basePrice)
           End If
           ' From this tier on, only the custom width is tested, with no standard-answer
           ' alternatives. A width above 8.875 up to 9.75 selects the table labelled H28 9.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 36) And _
              (winProps.DV66_FrameHeightValue > 27.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 9.75) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 8.875) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H28 9", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56947, basePrice)
           End If
           ' Custom width above 9.75 up to 11.5; for example, height 33 with width 10.5 selects
           ' the table labelled H28 9.875 and logs 56948.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 36) And _
              (winProps.DV66_FrameHeightValue > 27.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 11.5) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 9.75) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H28 9.875", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56948, basePrice)
           End If
           ' Last tier of the top band: custom width above 11.5 up to 13.5, table H28 11.625,
           ' constant 56949.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 36) And _
              (winProps.DV66_FrameHeightValue > 27.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 13.5) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 11.5) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H28 11.625", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56949, basePrice)
           End If
           ' Second height band, 19.875 < height <= 27.875. It repeats the same five jamb tiers
           ' with tables labelled H20 and history constants 56939 to 56943. The first tier again
           ' accepts "4 5/8" or "5 1/2", or a custom width below 6.25.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 27.875) And _
              (winProps.DV66_FrameHeightValue > 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue > 19.875) And _
              (winProps.DV66_FrameHeightValue <= 27.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 27.875) And _
              (winProps.DV66_FrameHeightValue > 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue < 6.25) Then
               ' Worked example: height 24 and answer "4 5/8" (Standard Jamb Width - No Extension)
               ' send the unit width to table H20 6.25 and log 56939.
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H20 6.25", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56939, basePrice)
           End If
           ' Second tier of the H20 band: standard answers "6 5/8" or "7 1/4", or a custom width
           ' above 6.25 up to 8.875. It logs 56940.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 27.875) And _
              (winProps.DV66_FrameHeightValue > 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 27.875) And _
              (winProps.DV66_FrameHeightValue > 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 27.875) And _
              (winProps.DV66_FrameHeightValue > 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 8.875) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 6.25) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H20 6.375", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56940, basePrice)
           End If
           ' Custom width above 8.875 up to 9.75 in the H20 band; for example, 9.5 selects table
           ' H20 9.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 27.875) And _
              (winProps.DV66_FrameHeightValue > 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 9.75) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 8.875) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H20 9", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56941, basePrice)
           End If
           ' Custom width above 9.75 up to 11.5 in the H20 band, logged as 56942.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 27.875) And _
              (winProps.DV66_FrameHeightValue > 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 11.5) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 9.75) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H20 9.875", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56942, basePrice)
           End If
           ' Custom width above 11.5 up to 13.5, the last H20 tier, logged as 56943.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 27.875) And _
              (winProps.DV66_FrameHeightValue > 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 13.5) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 11.5) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H20 11.625", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56943, basePrice)
           End If
           ' Third height band, 12.875 < height <= 19.875, using tables labelled H13 and history
           ' constants 56933 to 56937. Here the two height limits are written lower bound first;
           ' the order does not change the result, because every operand is evaluated and And
           ' gives the same Boolean either way.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue > 12.875) And _
              (winProps.DV66_FrameHeightValue <= 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue > 12.875) And _
              (winProps.DV66_FrameHeightValue <= 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue > 12.875) And _
              (winProps.DV66_FrameHeightValue <= 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue < 6.25) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H13 6.25", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56933, basePrice)
           End If
           ' Second tier of the H13 band: "6 5/8" or "7 1/4", or a custom width above 6.25 up to
           ' 8.875, logged as 56934.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 19.875) And _
              (winProps.DV66_FrameHeightValue > 12.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue > 12.875) And _
              (winProps.DV66_FrameHeightValue <= 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue > 12.875) And _
              (winProps.DV66_FrameHeightValue <= 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 8.875) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 6.25) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H13 6.375", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56934, basePrice)
           End If
           ' Custom width above 8.875 up to 9.75; for example, height 15 with width 9.5 selects
           ' table H13 9 and logs 56935.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue > 12.875) And _
              (winProps.DV66_FrameHeightValue <= 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 9.75) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 8.875) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H13 9", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56935, basePrice)
           End If
           ' Custom width above 9.75 up to 11.5; for example, height 15 with width 10 selects
           ' table H13 9.875 and logs 56936.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue > 12.875) And _
              (winProps.DV66_FrameHeightValue <= 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 11.5) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 9.75) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H13 9.875", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56936, basePrice)
           End If
           ' Custom width above 11.5 up to 13.5, the last H13 tier, logged as 56937.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue > 12.875) And _
              (winProps.DV66_FrameHeightValue <= 19.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 13.5) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 11.5) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H13 11.625", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56937, basePrice)
           End If
           ' Lowest band has only an upper limit, so any height up to 12.875, including 0 or a
           ' negative value, falls here and uses tables labelled H10. The first tier takes the
           ' same three alternatives as the other bands and logs 56926.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 12.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 12.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 12.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue < 6.25) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H10 6.25", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56926, basePrice)
           End If
           ' Second tier of the H10 band: "6 5/8" or "7 1/4", or a custom width above 6.25 up to
           ' 8.875, logged as 56928.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 12.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 12.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV17_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)") Or _
              (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 12.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 8.875) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 6.25) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H10 6.375", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56928, basePrice)
           End If
           ' Custom width above 8.875 up to 9.75 in the H10 band; for example, height 10 with
           ' width 9 selects table H10 9 and logs 56929.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 12.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 9.75) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 8.875) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H10 9", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56929, basePrice)
           End If
           ' Custom width above 9.75 up to 11.5 in the H10 band, logged as 56930.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 12.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 11.5) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 9.75) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H10 9.875", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56930, basePrice)
           End If
           ' Last block of the method: custom width above 11.5 up to 13.5 in the H10 band, table
           ' H10 11.625, constant 56931. After it the method ends, leaving whatever the matching
           ' blocks wrote, or nothing.
           If (winProps.iPType = ProductTypes.TransomFrame) And _
              (winProps.iShape = WindowTypes.Rectangle) And _
              (winProps.DV66_FrameHeightValue <= 12.875) And _
              (winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC") And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 13.5) And _
              (winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 11.5) Then
               baseLineHeight = winPMC.ContainingUnit.Width
               basePrice = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H10 11.625", "0", baseLineHeight, 0, , m_iPriceBookID)
               winPMC.SetPriceModValue("Base Price", basePrice)
               Me.AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 56931, basePrice)
           End If

       End Sub

#End Region
   End Class
