' Sets price-modifier values and records each assignment in the pricing history through
' AddPricingHistory. The order-level rule always stores 999999 as "Mastergrain Frame" in the
' shared common container. When the unit type is answered "Mastergrain Frame" and that question is
' visible, it replaces that value with a table lookup. The unit-level rule sets a subunit's
' "Grille Price" to zero for certain door panel glass sizes and logs it against that unit and
' subunit.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Price Order PriceMods"
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R76982(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1)

        'QuestionKey = 76982, QuestionText = Mastergrain Frame Upcharges 79, IsVasAdjusted = False 
        'QuestionKey = 76982, QuestionText = Mastergrain Frame Upcharges 79, IsVasAdjusted = False 

        Dim StrikeValue, Value As Single
        ' StrDiscard3 carries the name of the pricing table, and StrCombo1 and StrCombo2 carry the
        ' two lookup keys.
        Dim StrCombo1, StrCombo2, StrDiscard3 As String

        StrCombo1 = ""
        StrCombo2 = ""
        StrDiscard3 = ""

        ' This block always runs, so "Mastergrain Frame" holds 999999 unless the conditional block
        ' below overwrites it with a later SetPriceModValue call.
        If True Then

            Value = 0
            Value += 999999

            StrikeValue = Value

            m_CommonPriceMods.SetPriceModValue("Mastergrain Frame", Value)
            Call AddPricingHistory("Mastergrain Frame", Value, -1, -1, CType(-1, SubUnitTypes), -1, "=", 76071,
                    StrikeValue, False)
        End If

        If winProps.QV139_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q139_UnitType_MastergrainFrame) Then

            ' The first key joins configuration and base product type with "||"; the second key is
            ' the jamb width answer.
            StrCombo1 = winProps.iPConf & "||" & winProps.iBasePType
            StrCombo2 = winProps.QV17_Frame_JambWidthAnswer
            StrDiscard3 = "Mastergrain Frame Upcharges 79"

            Value = Me.DataAccess.LookupPricingAttr(StrDiscard3, "0", StrCombo1, StrCombo2, m_iPriceBookID)

            StrikeValue = Value

            m_CommonPriceMods.SetPriceModValue("Mastergrain Frame", Value)
            ' Rule id 76977 here versus 76071 above lets the history show whether the default or
            ' the looked-up value was applied.
            Call AddPricingHistory("Mastergrain Frame", Value, -1, -1, CType(-1, SubUnitTypes), -1, "=", 76977,
                    StrikeValue, False)
        End If

    End Sub
#End Region


#Region "Unit PriceMods"
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R61278(ByVal wrapProps As WrapInfo_PB1, _
                    ByVal wsProps As WindowSetInfo_PB1, _
                    ByVal winProps As WindowInfo_PB1, _
                    ByVal gaProps As GrilleAppInfo_PB1, _
                    ByVal winPMC As PriceModContainer, _
                    ByVal iUnit As Integer, _
                    ByVal subPMC As PriceModContainer, _
                    ByVal subunitProps As GlassInfo_PB1, _
                    ByVal iSubUnit As Integer)

        'QuestionKey = 61276, QuestionText = Grille Price, IsVasAdjusted = True 
        'QuestionKey = 61276, QuestionText = Grille Price, IsVasAdjusted = True    Door  

        Dim StrikeValue, Value As Single

        'Swing Panel Glass Size if it is in Vas
        'Rule Id = 61276
        If subunitProps.iPType = ProductTypes.Door AndAlso _
            subunitProps.QV132_DoorPanel_GlassSizeAnswer = "22 x 36" AndAlso IsVisible(subunitProps.Q132_DoorPanel_GlassSize) OrElse _
            subunitProps.iPType = ProductTypes.Door AndAlso subunitProps.QV132_DoorPanel_GlassSizeAnswer = "22 x 48" AndAlso IsVisible(subunitProps.Q132_DoorPanel_GlassSize) OrElse _
            subunitProps.QV132_DoorPanel_GlassSizeAnswer = "20 x 64" AndAlso IsVisible(subunitProps.Q132_DoorPanel_GlassSize) OrElse _
            subunitProps.QV132_DoorPanel_GlassSizeAnswer = "22 x 64" AndAlso IsVisible(subunitProps.Q132_DoorPanel_GlassSize) _
            Then

            ' AndAlso binds tighter than OrElse, so only the two 22-wide sizes check for a door
            ' type, while "20 x 64" and "22 x 64" match for any product type.
            Value = 0
            StrikeValue = Value
            subPMC.SetPriceModValue("Grille Price", Value)
            Call AddPricingHistory("Grille Price", Value, iUnit, iSubUnit, SubUnitTypes.Glass, -1, "=", 61276,
                StrikeValue, False)
        End If


    End Sub
#End Region

End Class
