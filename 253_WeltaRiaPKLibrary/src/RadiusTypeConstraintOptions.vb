''' <summary>
''' RadiusTypeConstraintOptions enumeration
''' </summary>
''' <remarks></remarks>
Public Enum RadiusTypeConstraintOptions
    ''' <summary>
    ''' HalfCircle is 0, so an unset option reads as HalfCircle.
    ''' </summary>
    HalfCircle
    InvertedHalfCircle
    QuarterCircle
    InvertedQuarterCircle
End Enum
