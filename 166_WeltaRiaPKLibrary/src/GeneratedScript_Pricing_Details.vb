' Applies one pricing rule for a single window unit by rewriting modifiers in the
' PriceModContainer it is given. It runs GeneratePriceMods_PB9_S1 first. Then, depending on frame
' height and a cached all-PVC-sill condition, it scales seven glass and panel modifiers by 1.2 and
' overrides the Screen modifier for some panel and sliding-door setups. Last, it hands off to
' GeneratePriceMods_PB9_R84360 for one aluminum extension answer. Each change is paired with an
' AddPricingHistory entry for the same unit.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System.Math
Imports System

Imports WeltaRia

Imports PKL.PriceRulesInterface

#If PK_TARGET_PLATFORM = "" Then
Imports PKL.DataAccessInterface
#Else
Imports ZALDETIA.UTILITY
#End If


Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing


  ''' <summary>
  ''' Every step writes to the same winPMC in a fixed order, so later steps and the called rules
  ''' see, and may overwrite, values set before them.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77036(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' bApply starts True, so the S1 rule always runs before any change made here.
    Dim bApply As Boolean = True

    If bApply Then
      GeneratePriceMods_PB9_S1(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' The multiplier applies when the visible frame height is above 81.188 and the sill is not all
    ' PVC, or above 81.5 and it is. For example, a height of 81.3 qualifies with a non-PVC sill
    ' but not with an all-PVC one.
    bApply = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
    If bApply Then

      ' The custom condition is evaluated at most once per winProps. Its result is cached in
      ' CF_IsAllPVCSill and the CFNotSet flag is cleared, so the check below reuses it.
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bApply = Not winProps.CF_IsAllPVCSill
    End If
    ' This is reached when the first threshold failed or the sill is all PVC, and it then requires
    ' both the all-PVC result and the stricter threshold.
    If Not bApply Then
      bApply = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
      If bApply Then

        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bApply = winProps.CF_IsAllPVCSill
      End If
    End If
    If bApply Then
      Dim sglCustomPrice As Single = 0.0
      Dim sglOrigPrice As Single
      ' Each block starts from 0 and adds 1.2, so the recorded original value is the factor 1.2,
      ' not the modifier's previous value.
      sglCustomPrice = sglCustomPrice + 1.2
      sglOrigPrice = sglCustomPrice
      ' This scales the existing modifier, so a value of 10 becomes 12, and the history entry
      ' records it with "x".
      sglCustomPrice = sglCustomPrice * winPMC.GetPriceModValue("Bronze Glass")
      winPMC.SetPriceModValue("Bronze Glass", sglCustomPrice)
      AddPricingHistory("Bronze Glass", sglCustomPrice, iUnit, -1, -1, -1, "x", 78694, sglOrigPrice, False)
      sglCustomPrice = 0.0
      sglCustomPrice = sglCustomPrice + 1.2
      sglOrigPrice = sglCustomPrice
      sglCustomPrice = sglCustomPrice * winPMC.GetPriceModValue("Custom Glass Price")
      winPMC.SetPriceModValue("Custom Glass Price", sglCustomPrice)
      AddPricingHistory("Custom Glass Price", sglCustomPrice, iUnit, -1, -1, -1, "x", 78695, sglOrigPrice, False)
      sglCustomPrice = 0.0
      sglCustomPrice = sglCustomPrice + 1.2
      sglOrigPrice = sglCustomPrice
      sglCustomPrice = sglCustomPrice * winPMC.GetPriceModValue("Prime LowE Glass")
      winPMC.SetPriceModValue("Prime LowE Glass", sglCustomPrice)
      AddPricingHistory("Prime LowE Glass", sglCustomPrice, iUnit, -1, -1, -1, "x", 90422, sglOrigPrice, False)
      sglCustomPrice = 0.0
      sglCustomPrice = sglCustomPrice + 1.2
      sglOrigPrice = sglCustomPrice
      sglCustomPrice = sglCustomPrice * winPMC.GetPriceModValue("Garden Panel")
      winPMC.SetPriceModValue("Garden Panel", sglCustomPrice)
      AddPricingHistory("Garden Panel", sglCustomPrice, iUnit, -1, -1, -1, "x", 78696, sglOrigPrice, False)
      sglCustomPrice = 0.0
      sglCustomPrice = sglCustomPrice + 1.2
      sglOrigPrice = sglCustomPrice
      sglCustomPrice = sglCustomPrice * winPMC.GetPriceModValue("Glue Chip Glass")
      winPMC.SetPriceModValue("Glue Chip Glass", sglCustomPrice)
      AddPricingHistory("Glue Chip Glass", sglCustomPrice, iUnit, -1, -1, -1, "x", 78697, sglOrigPrice, False)
      sglCustomPrice = 0.0
      sglCustomPrice = sglCustomPrice + 1.2
      sglOrigPrice = sglCustomPrice
      sglCustomPrice = sglCustomPrice * winPMC.GetPriceModValue("Low E Argon Glass")
      winPMC.SetPriceModValue("Low E Argon Glass", sglCustomPrice)
      AddPricingHistory("Low E Argon Glass", sglCustomPrice, iUnit, -1, -1, -1, "x", 78698, sglOrigPrice, False)
      sglCustomPrice = 0.0
      sglCustomPrice = sglCustomPrice + 1.2
      sglOrigPrice = sglCustomPrice
      sglCustomPrice = sglCustomPrice * winPMC.GetPriceModValue("Embossed Garden Panel")
      winPMC.SetPriceModValue("Embossed Garden Panel", sglCustomPrice)
      AddPricingHistory("Embossed Garden Panel", sglCustomPrice, iUnit, -1, -1, -1, "x", 78699, sglOrigPrice, False)
    End If
    ' AndAlso binds tighter than OrElse, so the case-insensitive "one" screen check applies only
    ' to the "Left & Right Operating Panels" answer. The two single-panel answers match on the
    ' panel answer alone.
    If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse
    winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse
    winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) _
        AndAlso (Not String.IsNullOrEmpty(winProps.QV35_Screen_ScreenOptionAnswer) AndAlso winProps.QV35_Screen_ScreenOptionAnswer.IndexOf("one", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(winProps.Q35_Screen_ScreenOption) Then
      Dim sglCustomPrice As Single = 0.0
      Dim sglOrigPrice As Single
      sglCustomPrice = sglCustomPrice + -105
      sglOrigPrice = sglCustomPrice
      ' The Screen modifier is replaced outright with -105 rather than scaled, and the history
      ' entry records it with "=".
      winPMC.SetPriceModValue("Screen", sglCustomPrice)
      AddPricingHistory("Screen", sglCustomPrice, iUnit, -1, -1, -1, "=", 77891, sglOrigPrice, False)
    End If
    ' The substring "no" also matches "None". Because "None" contains "one" too, both Screen
    ' blocks can match, and this later -211 then replaces -105.
    If winProps.iBasePType = ProductTypes.TripleSlidingDoor AndAlso (Not String.IsNullOrEmpty(winProps.QV35_Screen_ScreenOptionAnswer) AndAlso winProps.QV35_Screen_ScreenOptionAnswer.IndexOf("no", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(winProps.Q35_Screen_ScreenOption) OrElse
    winProps.iBasePType = ProductTypes.QuadSlidingDoor AndAlso (Not String.IsNullOrEmpty(winProps.QV35_Screen_ScreenOptionAnswer) AndAlso winProps.QV35_Screen_ScreenOptionAnswer.IndexOf("no", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(winProps.Q35_Screen_ScreenOption) OrElse
    False _
        Then
      Dim sglCustomPrice As Single = 0.0
      Dim sglOrigPrice As Single
      sglCustomPrice = sglCustomPrice + -211
      sglOrigPrice = sglCustomPrice
      winPMC.SetPriceModValue("Screen", sglCustomPrice)
      AddPricingHistory("Screen", sglCustomPrice, iUnit, -1, -1, -1, "=", 77892, sglOrigPrice, False)
    End If
    ' Only this exact answer triggers the chained rule, which runs last and so sees every change
    ' above.
    If winProps.QV36_Frame_LumaExteriorFrameExtensionAnswer = "1 3/8 Aluminum Extension" AndAlso IsVisible(winProps.Q36_Frame_LumaExteriorFrameExtension) Then

      GeneratePriceMods_PB9_R84360(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

  End Sub

End Class
