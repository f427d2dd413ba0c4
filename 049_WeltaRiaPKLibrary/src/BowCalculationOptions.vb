' Holds one grow-keeping choice that applies to a bow calculation.
Option Explicit On

Public Structure BowCalculationOptions
    Public KeepGrowStatus As KeepGrowOptions
End Structure
