''' <summary>
''' TwoDimensionalShapeMetadataLists enumeration
''' </summary>
''' <remarks></remarks>
Public Enum TwoDimensionalShapeMetadataLists
    ''' <summary>
    ''' StandardList is 0 and NotSpecified is 2, so an unset list reads as StandardList.
    ''' </summary>
    StandardList
    RailList
    NotSpecified
End Enum
