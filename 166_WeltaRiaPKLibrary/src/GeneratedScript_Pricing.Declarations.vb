' Declarations the generated pricing rules use and no file of the chain holds, written from their callers: the
' "not applicable" arguments of AddPricingHistory (its comment: "pass -1 for not applicable"; the sub-unit type None),
' the custom-condition fields of the PB7 and PB9 unit caches (filled by CustomCondition as the rules run), the price
' mod kinds and the price-line trace that rules name, and the dimensional lookups called with a Double size, the
' height or the return code left out.
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    Protected Const UNDEFINED_VALUE As Single = -1
    Protected Const pksNA As SubUnitTypes = CType(-1, SubUnitTypes)
    Protected Const SubUnitTypeNone As SubUnitTypes = SubUnitTypes.NotSpecified
    Protected Const do_not_care As PricingReturnCodes = CType(0, PricingReturnCodes)

    ' The kinds of price mods (the script generator's PriceModTypes), of which 228's rules declare locals.
    Protected Enum PriceModTypeConstants
        NotSet = 0
        PerWrapping
        PerUnit
        PerContinuousMull
        PerUnitToUnitMull
        PerGlass
        PerSlab
        PerMull
        PerIntermediateStile
        PerIntermediateRail
        PerStile
        PerRail
        PerWoodPanel
    End Enum

    ''' <summary>Marks the price line a rule runs (182's rules): traced while pricing keeps its history (the
    ''' data layer's debug mode), which it answers.</summary>
    Protected Function TrakIt(ByVal PriceLine As String) As Boolean
        If HistoryEnabled Then Trace.WriteLine(PriceLine)
        Return HistoryEnabled
    End Function

    Partial Private Class WindowInfo_PB7
        Public CF_IsClientGroupRONA, CF_IsClientGroupLOWES, CF_IsClientGroupCOUPA, CF_IsClientGroupTIMBR, CF_IsClientGroupBMR,
            CF_IsClientGroupILDCO, CF_IsClientGroupVERD, CF_IsClientGroupRDQC, CF_IsClientGroupMATERIO As Boolean
    End Class

    Partial Private Class WindowInfo_PB9
        Public CF_IsClientGroupRONA As Boolean
        Public CFNotSet_IsClientGroupRONA As Boolean = True
    End Class
End Class

Friend Module PricingLookups
    ''' <summary>The price of a size in a dimensional price table, as the data layer looks it up with the width and height
    ''' as it takes them (999999 where the table holds no price for that size).</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function LookupPricingDim(ByVal da As IDataAccess, ByVal PriceCode As String, ByVal PriceGroup As String, ByVal Width As Double,
                                     Optional ByVal Height As Double = 0, Optional ByVal ReturnCode As Integer = 0,
                                     Optional ByVal priceBook As Integer = 0) As Single
        Dim code As PricingReturnCodes = CType(ReturnCode, PricingReturnCodes)
        Return da.LookupPricingDim(PriceCode, PriceGroup, CSng(Width), CSng(Height), code, priceBook)
    End Function
End Module
