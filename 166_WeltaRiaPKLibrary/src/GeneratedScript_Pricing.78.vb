Option Strict Off
#If Not PARADIGM_DEBUG Then
Option Explicit On
#End If


Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Sets the "Triple Thermo" price mod for one unit. The 999999 add-on is set first, and a
    ''' frame-height band lookup then sets the same mod again. Heights below 6, or 36 and above,
    ''' match no band and keep 999999. The bands are half-open and do not overlap, so at most one
    ''' lookup runs. A height of exactly 12 uses the H12 table, not the first one.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R62725(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


    If True Then

        ' Rule: =ADDON(999999)
        If True Then


    ' 999999 is below 2^24, so a Single holds it exactly.
    Dim dTempConst62720 As Single = 0
    Dim dZ62720 As Single = 0
    Dim dOp62720 As Single = 0



    ' Evaluate the Expression (using Single Version)
    ' =ADDON(999999)
' =999999
dTempConst62720 = 999999


    ' Get the result
    dOp62720 = dTempConst62720

    dZ62720 = dOp62720
               
    ' Rule: =ADDON(999999)
    winPMC.SetPriceModValue("Triple Thermo", dZ62720)

    ' The history entry records the rule number and the constant next to the value set. A band
    ' that matches later records its own entry after this one.
    AddPricingHistory("Triple Thermo", dZ62720, iUnit, -1, WeltaRia.SubUnitTypes.DSU_NULL, -1.0F, "=", 62720, dTempConst62720, False)
    End If


    End If

        '
        ' Rules:
        ' $ThermoCost = LOOKUP("Transom Rect Triple LowE Wood", "0", $Width, 0)  (String Lookup)
        '


    If winProps.DV8_FrameHeightValue >= 6 AndAlso winProps.DV8_FrameHeightValue < 12 Then

        ' Rule: =LOOKUP("Transom Rect Triple LowE Wood", "0", $Width, 0)
        If True Then


    Dim dTempConst62721 As Single = 0
    Dim dZ62721 As Single = 0
    Dim dOp62721 As Single = 0


    ' Assume that the Operand is a function variable call
    Dim sLookupVar62721 As String = "Transom Rect Triple LowE Wood"
    ' The key "0" and the final 0 are the same for every band. Only the table name changes with
    ' height.
    Dim sLookupKey62721 As String = "0"

    Dim eReturnCode62721 As PricingReturnCodes = CType(0, PricingReturnCodes)
    ' The width comes from the unit that holds winPMC.
    dOp62721 = DataAccess.LookupPricingDim(sLookupVar62721, sLookupKey62721, winPMC.ContainingUnit.Width, 0, eReturnCode62721, m_iPriceBookID)

    dZ62721 = dOp62721
               
    ' Rule: =LOOKUP("Transom Rect Triple LowE Wood", "0", $Width, 0)
    winPMC.SetPriceModValue("Triple Thermo", dZ62721)

    AddPricingHistory("Triple Thermo", dZ62721, iUnit, -1, WeltaRia.SubUnitTypes.DSU_NULL, -1.0F, "=", 62721, dOp62721, False)
    End If


    End If

        '
        ' Rules:
        ' $ThermoCost = LOOKUP("Transom Rect Triple LowE Wood H12", "0", $Width, 0)  (String Lookup)
        '


    If winProps.DV8_FrameHeightValue >= 12 AndAlso winProps.DV8_FrameHeightValue < 20 Then

        ' Rule: =LOOKUP("Transom Rect Triple LowE Wood H12", "0", $Width, 0)
        If True Then


    Dim dTempConst62722 As Single = 0
    Dim dZ62722 As Single = 0
    Dim dOp62722 As Single = 0


    ' Assume that the Operand is a function variable call
    Dim sLookupVar62722 As String = "Transom Rect Triple LowE Wood H12"
    Dim sLookupKey62722 As String = "0"

    Dim eReturnCode62722 As PricingReturnCodes = CType(0, PricingReturnCodes)
    ' This is the same lookup as the 6 to 12 band, using the H12 table for heights from 12 up to
    ' 20.
    dOp62722 = DataAccess.LookupPricingDim(sLookupVar62722, sLookupKey62722, winPMC.ContainingUnit.Width, 0, eReturnCode62722, m_iPriceBookID)

    dZ62722 = dOp62722
               
    ' Rule: =LOOKUP("Transom Rect Triple LowE Wood H12", "0", $Width, 0)
    winPMC.SetPriceModValue("Triple Thermo", dZ62722)

    AddPricingHistory("Triple Thermo", dZ62722, iUnit, -1, WeltaRia.SubUnitTypes.DSU_NULL, -1.0F, "=", 62722, dOp62722, False)
    End If


    End If

        '
        ' Rules:
        ' $ThermoCost = LOOKUP("Transom Rect Triple LowE Wood H20", "0", $Width, 0)  (String Lookup)
        '


    If winProps.DV8_FrameHeightValue >= 20 AndAlso winProps.DV8_FrameHeightValue < 28 Then

        ' Rule: =LOOKUP("Transom Rect Triple LowE Wood H20", "0", $Width, 0)
        If True Then


    Dim dTempConst62723 As Single = 0
    Dim dZ62723 As Single = 0
    Dim dOp62723 As Single = 0


    ' Assume that the Operand is a function variable call
    Dim sLookupVar62723 As String = "Transom Rect Triple LowE Wood H20"
    Dim sLookupKey62723 As String = "0"

    Dim eReturnCode62723 As PricingReturnCodes = CType(0, PricingReturnCodes)
    ' This uses the H20 table for heights from 20 up to 28.
    dOp62723 = DataAccess.LookupPricingDim(sLookupVar62723, sLookupKey62723, winPMC.ContainingUnit.Width, 0, eReturnCode62723, m_iPriceBookID)

    dZ62723 = dOp62723
               
    ' Rule: =LOOKUP("Transom Rect Triple LowE Wood H20", "0", $Width, 0)
    winPMC.SetPriceModValue("Triple Thermo", dZ62723)

    AddPricingHistory("Triple Thermo", dZ62723, iUnit, -1, WeltaRia.SubUnitTypes.DSU_NULL, -1.0F, "=", 62723, dOp62723, False)
    End If


    End If

        '
        ' Rules:
        ' $ThermoCost = LOOKUP("Transom Rect Triple LowE Wood H28", "0", $Width, 0)  (String Lookup)
        '


    If winProps.DV8_FrameHeightValue >= 28 AndAlso winProps.DV8_FrameHeightValue < 36 Then

        ' Rule: =LOOKUP("Transom Rect Triple LowE Wood H28", "0", $Width, 0)
        If True Then


    Dim dTempConst62724 As Single = 0
    Dim dZ62724 As Single = 0
    Dim dOp62724 As Single = 0


    ' Assume that the Operand is a function variable call
    Dim sLookupVar62724 As String = "Transom Rect Triple LowE Wood H28"
    Dim sLookupKey62724 As String = "0"

    Dim eReturnCode62724 As PricingReturnCodes = CType(0, PricingReturnCodes)
    ' This uses the H28 table for heights from 28 up to 36.
    dOp62724 = DataAccess.LookupPricingDim(sLookupVar62724, sLookupKey62724, winPMC.ContainingUnit.Width, 0, eReturnCode62724, m_iPriceBookID)

    dZ62724 = dOp62724
               
    ' Rule: =LOOKUP("Transom Rect Triple LowE Wood H28", "0", $Width, 0)
    winPMC.SetPriceModValue("Triple Thermo", dZ62724)

    AddPricingHistory("Triple Thermo", dZ62724, iUnit, -1, WeltaRia.SubUnitTypes.DSU_NULL, -1.0F, "=", 62724, dOp62724, False)
    End If


    End If


    End Sub

End Class
