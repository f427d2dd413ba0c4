' Holds two integer enums for the partial class, one for filtering reasons and one for standard
' pattern types, each reserving zero for an unset value.
Imports ParadigmPlus = WeltaRia
Imports PKINT = ZALDETIA.Language
Imports PCSINT = ZALDETIA.ProductConstruction

Partial Public Class NonCS_WindowQuestionFiltering
    Inherits ParadigmPlus.VSAPKLibrary

#Region "Enums"
    ''' <summary>
    ''' Why a product definition is being filtered in/out.
    ''' </summary>
    Public Enum QAFilteringType As Integer
        NotSet = 0
        Window = 1
        Wrapping = 2
        GrilleApp = 3
    End Enum

    Public Enum StandardPatternTypes As Integer
        ''' <summary>
        ''' Zero is the default for an uninitialized field, so an unassigned pattern reads as
        ''' NotSpecified, distinct from an explicit None.
        ''' </summary>
        NotSpecified = 0
        None = 1
        Colonial = 2
        Prairie = 3
        DoublePrairie = 4
        Ladder = 5
        Sunburst = 6
        Spoke = 7
        Renaissance = 8
        Gothic = 9
        Scallops = 10
        Diamond = 11
    End Enum

#End Region

End Class
