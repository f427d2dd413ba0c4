Partial Public Class GeneratedScript_WindowQuestionFiltering

    ' The product data the generated rules name.
    ' Values the rules themselves give are kept: Thermodor and Thermoplastic are the series 18 and 1 of the same rule
    ' written with numbers (R85462 beside R73170), the series ids stand in the PARTCLASSSeriesId names, and the grille
    ' types are the answers the history entries log beside them. The other series and the bifold door's id are held by
    ' the product database, not by the checkout: they take values below zero, which no series or product type has, so
    ' the rules that name them apply to none of the series this library's rules number (1 to 24).

    Public Enum eSeries
        Thermoplastic = 1
        Thermodor = 18
        BetterBilt = -1
        GardenElite = -2
        GardenExtra = -3
        GardenSelect = -4
        Goodrich = -5
        NewConst = -6
        PrairieHC = -7
        Preferred = -8
        PremierPlus = -9
    End Enum

    Public Enum ProductSeries
        EclispeSeries = -1
        Legacy = -2
        Deluxe = -3
        Extra = -4
        Pro = -5
    End Enum

    Public Enum PARTCLASSGrilleType
        FRENCH_DIVISION_ONLY = 1
        COMPLETE_DIVISION = 2
        NONE = 3
        SPLIT_COLONIAL = 4
        BORDER_DIVISION = 8
    End Enum

    Public Enum PARTCLASSSeriesId
        Tach_NailOn___Y2K_899 = 899
        Victorian___Y2K_8242 = 8242
        Craftsman___Y2K_8247 = 8247
        SGD_Series_Cottage_NailOn_8794 = 8794
        Craftsman_NailOn_8843 = 8843
    End Enum

    Public Enum PARTCLASSProductTypeTranslator
        PVC_Bifold_Door_Series_ID = -1
    End Enum

    Public Const LANG_ENGLISH As Integer = 0

    ''' <summary>
    ''' The text of the product's XML string resources under a key, in a language. Those resources are not in the checkout
    ''' and the key is not decoded: the key stands for its text (a plain stand-in), so an answer named by a key is matched by
    ''' none and left as it is.
    ''' </summary>
    Public NotInheritable Class APGeneralFunctions
        Private Sub New()
        End Sub

        Public Shared Function GetXMLResourcesKeyString(ByVal key As String, ByVal resources As Object, ByVal language As Integer) As String
            Return key
        End Function
    End Class

End Class
