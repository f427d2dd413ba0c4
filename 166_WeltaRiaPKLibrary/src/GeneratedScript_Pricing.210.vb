' Prices the glass of transom windows by shape and glazing choices, writing a single "Lite Price"
' modifier into the window's PriceModContainer. GeneratePriceMods_PB8_R71062 reads winProps.iShape
' and passes all six arguments unchanged to one handler per transom shape: arch, ellipse, extended
' arch or half moon. Each handler looks up a price in a named dimension table, keyed by a unit
' dimension and the price book in m_iPriceBookID. It then sets, adds to or replaces "Lite Price"
' and logs each change with AddPricingHistory. The handlers share no state except that container
' value, so the order of steps inside each handler decides the final price.
Imports System
Imports System.Math
Imports System.DateTime
Imports ZALDETIA.Data
Imports ZALDETIA.Language
Imports ZALDETIA.DataTier
Imports ZALDETIA.DataTier.ParadigmPlus
Imports ZALDETIA.BusinessLogicTier
Imports ZALDETIA.FoundationTier.BusinessObjects
Imports ZALDETIA.FoundationTier.Common
Imports ZALDETIA.FoundationTier.Common.BaseClasses
Imports ZALDETIA.FoundationTier.Common.Delegates
Imports ZALDETIA.FoundationTier.Interfaces
Imports ZALDETIA.BusinessLogicTier.BaseClasses
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.Information
Imports Microsoft.VisualBasic.Interaction
Imports Microsoft.VisualBasic.VB6
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.Conversion
Imports Microsoft.VisualBasic.CompilerServices
Imports RulesEngine

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Extra fields"

#End Region

#Region "Groups and Wraps"
#End Region

#Region "JIT Methods"

    ''' <summary>
    ''' Dispatches on the window shape. Each shape test is a separate If rather than an ElseIf
    ''' chain. For a shape other than the four transom types, nothing is priced here and "Lite
    ''' Price" keeps whatever value it already had.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71062(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.iShape = WindowTypes.Transom_Arch) Then
            GeneratePriceMods_PB8_R71065(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iShape = WindowTypes.Transom_Ellipse) Then
            GeneratePriceMods_PB8_R71066(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iShape = WindowTypes.Transom_ExtendedArch) Then
            GeneratePriceMods_PB8_R71067(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iShape = WindowTypes.Transom_HalfMoon) Then
            GeneratePriceMods_PB8_R71068(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Prices arch transom glass in three stages: a base price from the standard glazing type, an
    ''' optional Low E/Argon surcharge added on top, and an optional triple sealed unit price that
    ''' replaces the total. All lookups are keyed on the containing unit's width.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71065(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' nPrice is Single, so looked-up prices and the Low-E sum are carried at single precision
        ' before they are stored.
        Dim nPrice As Single
        Dim nModValue As Single
        ' The four glazing-type blocks test one string against different literals, so at most one
        ' of them fires. If the answer matches none of them, this stage leaves "Lite Price"
        ' untouched, and a later "+" step adds to whatever value was already stored.
        If ((winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Bronze") _
                    OrElse (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Grey")) Then
            nModValue = winPMC.ContainingUnit.Width
            ' The dimension value goes in as the third argument; the price book is taken from the
            ' inherited field m_iPriceBookID, so lookups follow whichever book the pricing object
            ' was set up with.
            nPrice = DataAccess.LookupPricingDim("Transom Arch Glass - Bronze or Grey", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71547)
        End If
        If (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip") Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Arch Glass - Glue Chip", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71548)
        End If
        If (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Pinhead") Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Arch Glass - Pinhead", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71549)
        End If
        If (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Sandblast") Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Arch Glass - Sandblast", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71550)
        End If
        ' The Low-E answer counts only while its question is visible, so a leftover answer on a
        ' hidden question adds nothing. The same rule guards the triple sealed unit step below.
        If ((winProps.QV120_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") _
                    AndAlso IsVisible(winProps.Q120_DoorPanel_EnergeticGlass)) Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Arch Glass - LowE Argon", "0", nModValue, 0, 0, m_iPriceBookID)
            ' Adds to the current "Lite Price" instead of overwriting it. For example, if the
            ' Bronze lookup gave 120 and the Low-E lookup gives 45, "Lite Price" becomes 165.
            nPrice += winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", nPrice)
            ' The "+" history entry records the new running total, 165 in the example above, not
            ' the 45 increment.
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "+", 71551)
        End If
        ' Runs last and uses "=", so a visible "Triple Sealed Unit" answer replaces any base or
        ' Low-E price set above. Continuing the example, a triple lookup of 210 leaves "Lite
        ' Price" at 210, not 375.
        If ((winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit") _
                    AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod)) Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Arch Glass- Triple LowE", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71552)
        End If
    End Sub

    ''' <summary>
    ''' Prices ellipse transom glass with the same three-stage order as the arch handler: base
    ''' glazing price, Low-E added to it, then a triple sealed unit price that overrides it. Only
    ''' the table names and history numbers differ.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71066(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim nPrice As Single
        Dim nModValue As Single
        ' Bronze and Grey share one table; each other glazing type has its own. Every lookup here
        ' is keyed on the containing unit's width.
        If ((winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Bronze") _
                    OrElse (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Grey")) Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - Bronze or Grey", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71553)
        End If
        If (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip") Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - Glue Chip", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71554)
        End If
        If (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Pinhead") Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - Pinhead", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71555)
        End If
        If (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Sandblast") Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - Sandblast", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71556)
        End If
        ' Adds the Low-E price to the ellipse base price, only when the energetic-glass question
        ' is visible.
        If ((winProps.QV120_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") _
                    AndAlso IsVisible(winProps.Q120_DoorPanel_EnergeticGlass)) Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - LowE Argon", "0", nModValue, 0, 0, m_iPriceBookID)
            nPrice += winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "+", 71557)
        End If
        ' Placed after the Low-E step so that its "=" assignment is the final value whenever a
        ' triple sealed unit is chosen and visible.
        If ((winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit") _
                    AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod)) Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - Triple LowE", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71558)
        End If
    End Sub

    ''' <summary>
    ''' Prices extended-arch transom glass following the same sequence as the arch and ellipse
    ''' handlers, with width as the key for every lookup.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71067(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim nPrice As Single
        Dim nModValue As Single
        If ((winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Bronze") _
                    OrElse (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Grey")) Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Bronze or Grey", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71559)
        End If
        If (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip") Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Glue Chip", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71560)
        End If
        If (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Pinhead") Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Pinhead", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71561)
        End If
        If (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Sandblast") Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Sandblast", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71562)
        End If
        ' Combines with the base price already in "Lite Price"; reordering this block after the
        ' triple step would add Low-E on top of the triple price instead of being overwritten by
        ' it.
        If ((winProps.QV120_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") _
                    AndAlso IsVisible(winProps.Q120_DoorPanel_EnergeticGlass)) Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - LowE Argon", "0", nModValue, 0, 0, m_iPriceBookID)
            nPrice += winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "+", 71563)
        End If
        ' Overrides any earlier "Lite Price" for this extended-arch window when a triple sealed
        ' unit is selected and its question is visible.
        If ((winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit") _
                    AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod)) Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Extended Arch Glass - Triple LowE", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71564)
        End If
    End Sub

    ''' <summary>
    ''' Prices half-moon transom glass with the same set/add/override sequence as the other
    ''' handlers. Its table names use no hyphen separators, so the names must match the lookup
    ''' tables exactly as written.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71068(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim nPrice As Single
        Dim nModValue As Single
        If ((winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Bronze") _
                    OrElse (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Grey")) Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Half Moon Glass Bronze Or Grey", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71565)
        End If
        If (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip") Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Half Moon Glass Glue Chip", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71566)
        End If
        If (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Pinhead") Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Half Moon Glass Pinhead", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71567)
        End If
        ' The Sandblast lookup in this handler is keyed on the containing unit's height, while
        ' every other lookup in the file uses width, so the sandblast table for half moons is read
        ' by height values.
        If (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Sandblast") Then
            nModValue = winPMC.ContainingUnit.Height
            nPrice = DataAccess.LookupPricingDim("Transom Half Moon Glass Sandblast", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71568)
        End If
        ' Adds the half-moon Low-E price to the base price. If no glazing type matched above, the
        ' sum uses whatever "Lite Price" held before this handler ran.
        If ((winProps.QV120_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") _
                    AndAlso IsVisible(winProps.Q120_DoorPanel_EnergeticGlass)) Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Half Moon Glass LowE Argon", "0", nModValue, 0, 0, m_iPriceBookID)
            nPrice += winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "+", 71569)
        End If
        ' Final step for half moons; a visible triple sealed unit answer sets "Lite Price"
        ' outright, discarding the base and Low-E amounts.
        If ((winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit") _
                    AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod)) Then
            nModValue = winPMC.ContainingUnit.Width
            nPrice = DataAccess.LookupPricingDim("Transom Half Moon Glass Triple LowE", "0", nModValue, 0, 0, m_iPriceBookID)
            winPMC.SetPriceModValue("Lite Price", nPrice)
            AddPricingHistory("Lite Price", nPrice, iUnit, -1, 0, -1, "=", 71570)
        End If
    End Sub
#End Region

End Class
