Partial Public Class BrickmouldDimensionCalculator

    ' The product data the brickmould calculator names.
    ' The price book setting is the client's extra field 24, where 035's ClientPriceBookSetting and this class's pricing
    ' rules (PRICING_RULES_LOCATION_INDEX) read it. The grille appearances, the series and the client's region field are
    ' held by the product database, not by the checkout: they take values below zero, which no grille app, series or
    ' extra field has, so the cases that name them apply to none (a region field that is not there is read as none).

    Public Enum GrilleAppearanceTypes
        UnknownIncomplete = -1
        RectangularGrill = -2
        GeorgianGrill = -3
        SpacerOnly = -4
        CommonGrillDimensions = -5
        Flatglass = -6
    End Enum

    Public Enum SeriesList
        Profiles = -1
        VISTASlider = -2
        CLEARVUE = -3
    End Enum

    Public Enum clientProfileExtraFields
        clientPriceBookSetting = 24
        clientRegion = -1
    End Enum

End Class
