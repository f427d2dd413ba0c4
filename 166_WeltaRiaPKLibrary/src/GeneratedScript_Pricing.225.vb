' Computes per-window shipping-and-handling and lift-and-slide handle price modifiers. It first
' wraps each window set, window and grille app in info objects, then passes those arrays to
' GeneratePriceMods_PB9_S2 before the per-window rules here run. For each window it looks up the
' first window set that contains it, then tests rules in a fixed order against that window's
' answers. Matching rules write into the window's price-mod container and log a pricing-history
' entry. Order matters in the handle group: a later rule overwrites an earlier value, and the
' mulled rule multiplies whatever value is already stored.
Imports WeltaRia.Interface
Imports WeltaRia.BusinessObjects
Imports WeltaRia.BusinessObjectsInterface
Imports WeltaRia.PartSearchLibrary
Imports WeltaRia.FrameAssistant
Imports System.Linq
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    <JitInPKCaching()> _
    Public Sub GeneratePriceMods_PB9()
        ' With no windows there is nothing to price, so no arrays are built and no rules run.
        If m_Common.Windows.Count = 0 Then
            Exit Sub
        End If
        Dim dTempSum As Single
        Dim dIndivPrice As Single


        Dim grilleAppInfo As GrilleAppInfo_PB9
        Dim windowSetInfoArray() As WindowSetInfo_PB9
        Dim windowInfoArray() As WindowInfo_PB9
        Dim grilleAppInfoArray() As GrilleAppInfo_PB9
        Dim associatedWindowSetInfo As WindowSetInfo_PB9 = Nothing
        ' windowSetInfoArray is index-aligned with m_Common.WindowSets, one wrapper per set.
        ReDim windowSetInfoArray(m_Common.WindowSets.Count - 1)
        Dim array_count As Integer
        For array_count = 0 To m_Common.WindowSets.Count - 1
            windowSetInfoArray(array_count) = New WindowSetInfo_PB9(m_Common.WindowSets(array_count))
        Next array_count
        ReDim windowInfoArray(m_Common.Windows.Count - 1)
        ReDim grilleAppInfoArray(m_Common.Windows.Count - 1)
        Dim thisWindow As AWindow
        ' windowInfoArray and grilleAppInfoArray share the index of m_Common.Windows, so
        ' WindowCount below selects matching entries in both arrays and in m_lUnitPriceMods.
        For array_count = 0 To m_Common.Windows.Count - 1
            thisWindow = m_Common.Windows(array_count)
            windowInfoArray(array_count) = New WindowInfo_PB9(thisWindow)
            grilleAppInfoArray(array_count) = New GrilleAppInfo_PB9(thisWindow.Grilleapp)
        Next array_count
        ' *******************************************************
        ' Begin Code generated from Rules Studio for Pricing Rules
        ' *******************************************************
        ' ---------------------------------------------------
        ' Begin generating code for Case Group- Shipping and Handling
        ' ---------------------------------------------------
        If True Then
            ' The helper runs before any per-window rule below and receives the same wrapper
            ' arrays.
            GeneratePriceMods_PB9_S2(windowSetInfoArray, windowInfoArray, grilleAppInfoArray)
        End If

        Dim WindowCount As Integer
        For WindowCount = 0 To m_Common.Windows.Count - 1
            ' This window's modifier container; each SetPriceModValue call below replaces the
            ' named value stored in it.
            Dim dicMyPriceMods As NonCS_Pricing.PriceModContainer = m_lUnitPriceMods(WindowCount)
            Dim windowInfo As WindowInfo_PB9 = windowInfoArray(WindowCount)
            grilleAppInfo = grilleAppInfoArray(WindowCount)
            ' ---- Code generated from Case 'Fin Panel Select' ----

            Dim setCount As Integer
            ' The loop stops at the first window set whose Windows collection contains this
            ' window, leaving that set in associatedWindowSetInfo.
            For setCount = 0 To m_lWindowsetPriceMods.Count - 1
                If windowSetInfoArray(setCount).windowSet.Windows.Contains(windowInfo.oWindow) Then
                    associatedWindowSetInfo = windowSetInfoArray(setCount)
                    Exit For
                End If
            Next
            ' A vertical pivot unit in series 1 shipped knocked down gets a flat 245, but only
            ' when the assembly question is visible and its answer matches exactly.
            If (windowInfo.iPType = ProductTypes.VerticalPivot AndAlso windowInfo.iSeriesID = 1 AndAlso windowInfo.QV45_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled, Handle Installed)" AndAlso IsVisible(windowInfo.Q45_UnitType_Assembly)) Then
                dTempSum = 0
                dTempSum = dTempSum + (245)
                dIndivPrice = dTempSum
                dicMyPriceMods.SetPriceModValue("Shipping and Handling", dTempSum)
                ' The entry records the modifier name, amount, window index and "=" as the
                ' operation, so the history shows a flat assignment.
                AddPricingHistory("Shipping and Handling", dTempSum, WindowCount, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 77889, dIndivPrice, False)
            End If
            ' ---- Code generated from Case 'Bay Select' ----

            If (windowInfo.iPType = ProductTypes.Bay AndAlso windowInfo.iSeriesID = 1 AndAlso windowInfo.QV45_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled, Handle Installed)" AndAlso IsVisible(windowInfo.Q45_UnitType_Assembly)) Then
                ' A window has only one product type, so this Bay rule and the vertical pivot rule
                ' above never both apply to the same window.
                dTempSum = 0
                dTempSum = dTempSum + (319)
                dIndivPrice = dTempSum
                dicMyPriceMods.SetPriceModValue("Shipping and Handling", dTempSum)
                AddPricingHistory("Shipping and Handling", dTempSum, WindowCount, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 77890, dIndivPrice, False)
            End If
            ' ---------------------------------------------------
            ' End generating code for Case Group- Shipping and Handling
            ' ---------------------------------------------------
            ' ---------------------------------------------------
            ' Begin generating code for Case Group- Lift and Slide Handle
            ' ---------------------------------------------------
            ' ---- Code generated from Case 'Select' ----

            If (windowInfo.QV14_Hardware_LockTypeAnswer = "Lift & Slide Handle" AndAlso IsVisible(windowInfo.Q14_Hardware_LockType)) Then
                ' Any window with a visible Lift & Slide Handle lock type gets a base handle price
                ' of 1887.
                dTempSum = 0
                dTempSum = dTempSum + (1887)
                dIndivPrice = dTempSum
                dicMyPriceMods.SetPriceModValue("Lift and Slide Handle", dTempSum)
                AddPricingHistory("Lift and Slide Handle", dTempSum, WindowCount, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 79941, dIndivPrice, False)
            End If

            ' Frames taller than 81.1875 also satisfy the previous rule, so this later rule
            ' overwrites 1887 with 2070.
            If (windowInfo.DV3_FrameHeightValue > 81.1875F AndAlso IsVisible(windowInfo.D3_FrameHeightFree)) AndAlso (windowInfo.QV14_Hardware_LockTypeAnswer = "Lift & Slide Handle" AndAlso IsVisible(windowInfo.Q14_Hardware_LockType)) Then
                dTempSum = 0
                dTempSum = dTempSum + (2070)
                dIndivPrice = dTempSum
                dicMyPriceMods.SetPriceModValue("Lift and Slide Handle", dTempSum)
                AddPricingHistory("Lift and Slide Handle", dTempSum, WindowCount, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "=", 80387, dIndivPrice, False)
            End If
            ' ---- Code generated from Case 'Mulled selection' ----

            If (windowInfo.iPType = ProductTypes.Bay OrElse (windowInfo.iPType = ProductTypes.VerticalPivot AndAlso windowInfo.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(windowInfo.Q6_UnitType_OperatingPanelExteriorView))) Then
                ' This condition does not check the lock type. It applies to every Bay window, and
                ' to vertical pivot windows with visible left and right operating panels.
                dTempSum = 0
                dTempSum = dTempSum + (2.0F)
                dIndivPrice = dTempSum
                ' The factor 2 is multiplied by the handle value already stored. For example, 2070
                ' becomes 4140 and 1887 becomes 3774. dIndivPrice keeps the factor 2.
                dTempSum *= dicMyPriceMods.GetPriceModValue("Lift and Slide Handle")
                dicMyPriceMods.SetPriceModValue("Lift and Slide Handle", dTempSum)
                ' "x" marks this entry as a multiplication rather than an assignment.
                AddPricingHistory("Lift and Slide Handle", dTempSum, WindowCount, -1.0F, SubUnitTypes.NotSpecified, -1.0F, "x", 79942, dIndivPrice, False)
            End If
            ' ---------------------------------------------------
            ' End generating code for Case Group- Lift and Slide Handle
            ' ---------------------------------------------------
        Next
        ' *******************************************************
        ' End Code generated from Rules Studio for Pricing Rules
        ' *******************************************************
    End Sub
End Class
