' Sets price-book-4 price modifiers on one window's PriceModContainer: a grille price chosen by
' grille style and pattern, and sill finish and sill extension prices chosen by answer text and
' window series. Each rule that applies looks up a price from a named table using the containing
' unit's width and the current price book, writes it under a fixed modifier name with
' SetPriceModValue, and records the same value with AddPricingHistory. Two of the methods only
' route by series to other rule methods. The grille rules share a cached "IsTypicalGrillePattern"
' result that is stored on winProps, and one sill rule reads back and reduces a value that the
' earlier blocks in its own method wrote.
Imports System.Security.Permissions
Imports System.Runtime.CompilerServices

Imports WeltaRia.HelperUtils
Imports WeltaRia.Interface
Imports WeltaRia.Data
Imports WeltaRia.PKLibrary.PriceModConditions
Imports WeltaRia.Pricing
Imports WeltaRia.Pricing.Interface

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "PriceBook 4"
    ''' <summary>
    ''' Prices the grille when a grille style and pattern pair matches and the custom
    ''' typical-pattern condition holds. iGAI and iGPI each hold one value, so at most one of the
    ''' pairs below can match, and at most one block writes "Grille Price" on each call.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60129(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' fBU holds the unit width that is passed to the lookup, and fCalcValue holds the price
        ' returned for it.
        Dim fBU, fCalcValue As Single
        ' bCondition is reused by every block and is reassigned at the start of each one, so a
        ' result from one pattern never carries into the next.
        Dim bCondition As Boolean


        ' Checks the Geometric style first. If that check fails, either because the style differs
        ' or because the typical-pattern condition is false, the Standard check below runs
        ' instead. Both styles lead to the same table.
        bCondition = (gaProps.iGAI = GrilleStyle_PB4.Geometric AndAlso winProps.iGPI = GrillePatterns_PB4.Diamond)
        If bCondition Then
            ' CustomCondition is evaluated only while the not-set flag is True. The flag is then
            ' cleared, so every later block and every later call on this winProps reuses
            ' CF_IsTypicalGrillePattern without evaluating it again.
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        ' When the Geometric pair did match but the typical-pattern condition was False, this
        ' Standard check also fails, because iGAI cannot equal both styles. The cached condition
        ' is not evaluated again.
        If Not bCondition Then
            bCondition = (gaProps.iGAI = GrilleStyle_PB4.Standard AndAlso winProps.iGPI = GrillePatterns_PB4.Diamond)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If bCondition Then
            ' The width is the only value that varies in the lookup. The other lookup arguments
            ' are fixed, and one optional argument is left out.
            fBU = winPMC.ContainingUnit.Width

            fCalcValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Rect Geo Border", "0", fBU, 0, , m_iPriceBookID)
            ' "=" in the history entry marks that the modifier is assigned outright rather than
            ' adjusted. The same value is passed both as the result and as the operand.
            winPMC.SetPriceModValue("Grille Price", fCalcValue)
            Me.AddPricingHistory("Grille Price", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 60128, fCalcValue, False)

        End If

        ' The Prairie pair repeats the Geometric-then-Standard fallback, and it prices from the
        ' "STD" table.
        bCondition = (gaProps.iGAI = GrilleStyle_PB4.Geometric AndAlso winProps.iGPI = GrillePatterns_PB4.Prairie)
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bCondition Then
            bCondition = (gaProps.iGAI = GrilleStyle_PB4.Standard AndAlso winProps.iGPI = GrillePatterns_PB4.Prairie)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If bCondition Then
            fBU = winPMC.ContainingUnit.Width

            fCalcValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Rect Geo STD", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", fCalcValue)
            Me.AddPricingHistory("Grille Price", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 60127, fCalcValue, False)

        End If

        ' The Valencia pair repeats the same fallback, and it prices from the Valencia table.
        bCondition = (gaProps.iGAI = GrilleStyle_PB4.Geometric AndAlso winProps.iGPI = GrillePatterns_PB4.Valencia)
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bCondition Then
            bCondition = (gaProps.iGAI = GrilleStyle_PB4.Standard AndAlso winProps.iGPI = GrillePatterns_PB4.Valencia)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If bCondition Then
            fBU = winPMC.ContainingUnit.Width

            fCalcValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Rect Geo Valencia", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", fCalcValue)
            Me.AddPricingHistory("Grille Price", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 60126, fCalcValue, False)

        End If

        ' The OnePoint style has no Standard fallback. A false result here leaves the modifier
        ' untouched for this pattern.
        bCondition = (gaProps.iGAI = GrilleStyle_PB4.OnePoint AndAlso winProps.iGPI = GrillePatterns_PB4.Diamond)
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If bCondition Then
            fBU = winPMC.ContainingUnit.Width

            fCalcValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Geo 1po Border", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", fCalcValue)
            Me.AddPricingHistory("Grille Price", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 60125, fCalcValue, False)

        End If

        bCondition = (gaProps.iGAI = GrilleStyle_PB4.OnePoint AndAlso winProps.iGPI = GrillePatterns_PB4.Prairie)
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If bCondition Then
            fBU = winPMC.ContainingUnit.Width

            fCalcValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Geo 1po STD", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", fCalcValue)
            Me.AddPricingHistory("Grille Price", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 60124, fCalcValue, False)

        End If

        bCondition = (gaProps.iGAI = GrilleStyle_PB4.OnePoint AndAlso winProps.iGPI = GrillePatterns_PB4.Valencia)
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If bCondition Then
            fBU = winPMC.ContainingUnit.Width

            fCalcValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Geo 1po Valencia", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", fCalcValue)
            Me.AddPricingHistory("Grille Price", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 60123, fCalcValue, False)

        End If

        ' The SLimline pairs follow the same single-style shape as the OnePoint pairs. Each
        ' pattern maps to its own table.
        bCondition = (gaProps.iGAI = GrilleStyle_PB4.SLimline AndAlso winProps.iGPI = GrillePatterns_PB4.Diamond)
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If bCondition Then
            fBU = winPMC.ContainingUnit.Width

            fCalcValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Slimline Border", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", fCalcValue)
            Me.AddPricingHistory("Grille Price", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 60122, fCalcValue, False)

        End If

        bCondition = (gaProps.iGAI = GrilleStyle_PB4.SLimline AndAlso winProps.iGPI = GrillePatterns_PB4.Prairie)
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If bCondition Then
            fBU = winPMC.ContainingUnit.Width

            fCalcValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Slimline STD", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", fCalcValue)
            Me.AddPricingHistory("Grille Price", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 60121, fCalcValue, False)

        End If

        bCondition = (gaProps.iGAI = GrilleStyle_PB4.SLimline AndAlso winProps.iGPI = GrillePatterns_PB4.Valencia)
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If bCondition Then
            fBU = winPMC.ContainingUnit.Width

            fCalcValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Slimline Valencia", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", fCalcValue)
            Me.AddPricingHistory("Grille Price", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 60120, fCalcValue, False)

        End If

    End Sub


    ''' <summary>
    ''' Sets "Sill Finish" for an aluminum sill from the clear or champagne anodized table. For the
    ''' WoodGlideOut series it then reduces that value. The two finish blocks test different answer
    ''' text, so at most one of them sets the value.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60214(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fBU, fCalcValue As Single

        ' The answers are compared to literal text, so the value is set only when the answer
        ' strings equal these literals exactly.
        If (winProps.QV19_Frame_SillTypeAnswer = "Aluminum Sill") _
        AndAlso (winProps.QV16_Frame_SillFinishAnswer = "Clear Annodized") _
        Then

            fBU = winPMC.ContainingUnit.Width

            fCalcValue = DataAccess.LookupPricingDim("Slider PVC Sill Clear Anodized", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Sill Finish", fCalcValue)
            Me.AddPricingHistory("Sill Finish", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 59370, fCalcValue, False)

        End If

        If (winProps.QV19_Frame_SillTypeAnswer = "Aluminum Sill") _
        AndAlso (winProps.QV16_Frame_SillFinishAnswer = "Champagne Anodized") _
        Then

            fBU = winPMC.ContainingUnit.Width

            fCalcValue = DataAccess.LookupPricingDim("Slider PVC Sill Champagne Anodized", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Sill Finish", fCalcValue)
            Me.AddPricingHistory("Sill Finish", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 59371, fCalcValue, False)

        End If

        ' This must run after the two blocks above, because it adjusts whatever "Sill Finish"
        ' holds at this point. It runs only for an aluminum sill with an anodized finish, so one of
        ' the two blocks above has set the value it adjusts.
        If (winProps.iSeriesID = WindowSeries_PB4.WoodGlideOut) _
        AndAlso (winProps.QV19_Frame_SillTypeAnswer = "Aluminum Sill") _
        AndAlso (winProps.QV16_Frame_SillFinishAnswer = "Clear Annodized" _
            OrElse winProps.QV16_Frame_SillFinishAnswer = "Champagne Anodized") _
        Then
            ' Example: with a champagne finish, suppose the earlier block stored 30 and the clear
            ' table gives 20 at this width. "Sill Finish" becomes 30 − 20 = 10. With a clear
            ' finish, the stored value came from this same table at the same width, so the result
            ' is zero whenever the lookup returns the same value both times.
            fBU = winPMC.ContainingUnit.Width
            fCalcValue = DataAccess.LookupPricingDim("Slider PVC Sill Clear Anodized", "0", fBU, 0, , m_iPriceBookID)
            ' fBU is reused to hold the difference, so it no longer holds the width after this
            ' line. The history entry records the difference as the result, "-" as the operation,
            ' and the subtracted lookup value as the operand.
            fBU = winPMC.GetPriceModValue("Sill Finish") - fCalcValue
            winPMC.SetPriceModValue("Sill Finish", fBU)
            Me.AddPricingHistory("Sill Finish", fBU, iUnit, -1, SubUnitTypes.None, -1, "-", 60605, fCalcValue, False)

        End If

    End Sub

    ''' <summary>
    ''' Routes by series to one of two sill-finish rule sets. The series lists are disjoint, so at
    ''' most one of the two calls runs. Any series outside these lists sets nothing here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60141(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.iSeriesID = WindowSeries_PB4.BXDoulbeHung) _
         OrElse (winProps.iSeriesID = WindowSeries_PB4.BXHopper) _
         Then

            ' The BX double hung and hopper series use the rule set that prices from the "Ren S2"
            ' sill tables.
            GeneratePriceMods_PB4_R60145(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        If (winProps.iSeriesID = WindowSeries_PB4.EXDoubleHung) _
        OrElse (winProps.iSeriesID = WindowSeries_PB4.WoodEZSwing) _
        OrElse (winProps.iSeriesID = WindowSeries_PB4.WoodGlideOut) _
        Then

            ' These three series use the rule set that prices from the wide-sash sill tables.
            GeneratePriceMods_PB4_R60142(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Sets "Sill Finish" from the "Ren S2" clear or champagne anodized sill table, and only for an
    ''' aluminum sill. The finish answer cannot match both literals, so at most one block writes.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60145(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fBU, fCalcValue As Single

        If (winProps.QV19_Frame_SillTypeAnswer = "Aluminum Sill") _
        AndAlso (winProps.QV16_Frame_SillFinishAnswer = "Clear Annodized") _
        Then

            fBU = winPMC.ContainingUnit.Width

            ' The modifier is assigned rather than added to, so any earlier "Sill Finish" value is
            ' replaced.
            fCalcValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Sill Clear Ann.", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Sill Finish", fCalcValue)
            Me.AddPricingHistory("Sill Finish", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 60144, fCalcValue, False)

        End If

        If (winProps.QV19_Frame_SillTypeAnswer = "Aluminum Sill") _
        AndAlso (winProps.QV16_Frame_SillFinishAnswer = "Champagne Anodized") _
         Then

            fBU = winPMC.ContainingUnit.Width

            fCalcValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Sill Champagne Ann.", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Sill Finish", fCalcValue)
            Me.AddPricingHistory("Sill Finish", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 60143, fCalcValue, False)

        End If

    End Sub

    ''' <summary>
    ''' Has the same structure as the method above, but prices from the wide-sash sill tables.
    ''' Because the dispatcher splits by series, only one of the two sets "Sill Finish" for a given
    ''' window.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60142(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fBU, fCalcValue As Single

        If (winProps.QV19_Frame_SillTypeAnswer = "Aluminum Sill") _
        AndAlso (winProps.QV16_Frame_SillFinishAnswer = "Clear Annodized") _
         Then

            fBU = winPMC.ContainingUnit.Width

            ' The width is the dimension used for the lookup here too, so wider units read a
            ' different row of the same table.
            fCalcValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Clear Anodized Sill", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Sill Finish", fCalcValue)
            Me.AddPricingHistory("Sill Finish", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 60140, fCalcValue, False)

        End If

        If (winProps.QV19_Frame_SillTypeAnswer = "Aluminum Sill") _
         AndAlso (winProps.QV16_Frame_SillFinishAnswer = "Champagne Anodized") _
         Then

            fBU = winPMC.ContainingUnit.Width

            fCalcValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Champagne Anodized Sill", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Sill Finish", fCalcValue)
            Me.AddPricingHistory("Sill Finish", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 60139, fCalcValue, False)

        End If

    End Sub

    ''' <summary>
    ''' Sets "Sill Extension" from the clear or champagne extension table. The sill type is not
    ''' checked, only the finish answer and the extension answer.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60215(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fBU, fCalcValue As Single

        ' AndAlso binds more tightly than OrElse. The test therefore reads as (clear finish and
        ' attached extension) or (clear finish and loose extension), so both extension answers get
        ' the same clear price.
        If (winProps.QV16_Frame_SillFinishAnswer = "Clear Annodized") _
         AndAlso (winProps.QV20_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension") _
         OrElse (winProps.QV16_Frame_SillFinishAnswer = "Clear Annodized") _
         AndAlso (winProps.QV20_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose") _
         Then

            fBU = winPMC.ContainingUnit.Width

            ' The doubled quote inside each literal is an escaped quote character, so the answer
            ' text must contain a single inch mark.
            fCalcValue = DataAccess.LookupPricingDim("Slider PVC Sill Extension Clear", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Sill Extension", fCalcValue)
            Me.AddPricingHistory("Sill Extension", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 59373, fCalcValue, False)

        End If

        ' This block is the champagne counterpart with the same precedence. It cannot run together
        ' with the clear block, because the finish answer holds only one value.
        If (winProps.QV16_Frame_SillFinishAnswer = "Champagne Anodized") _
         AndAlso (winProps.QV20_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension") _
         OrElse (winProps.QV16_Frame_SillFinishAnswer = "Champagne Anodized") _
         AndAlso (winProps.QV20_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose") _
         Then

            fBU = winPMC.ContainingUnit.Width

            fCalcValue = DataAccess.LookupPricingDim("Slider PVC Sill Extension Champagne", "0", fBU, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Sill Extension", fCalcValue)
            Me.AddPricingHistory("Sill Extension", fCalcValue, iUnit, -1, SubUnitTypes.None, -1, "=", 59372, fCalcValue, False)

        End If

    End Sub

    ''' <summary>
    ''' Routes by series to one of two rule methods in the same way as the sill-finish dispatcher
    ''' above. It uses the same two disjoint series groups, listed in a different order, so at most
    ''' one call runs.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60149(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.iSeriesID = WindowSeries_PB4.BXDoulbeHung) _
         OrElse (winProps.iSeriesID = WindowSeries_PB4.BXHopper) _
         Then

            ' The BX double hung and hopper series take this branch.
            GeneratePriceMods_PB4_R60154(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        If (winProps.iSeriesID = WindowSeries_PB4.WoodEZSwing) _
         OrElse (winProps.iSeriesID = WindowSeries_PB4.WoodGlideOut) _
         OrElse (winProps.iSeriesID = WindowSeries_PB4.EXDoubleHung) _
         Then

            ' The WoodEZSwing, WoodGlideOut and EX double hung series take this branch. It does
            ' not depend on the order in which the three tests are written.
            GeneratePriceMods_PB4_R60150(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

#End Region

End Class
