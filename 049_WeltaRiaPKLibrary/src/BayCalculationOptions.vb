' Holds one grow-keeping choice that applies to a bay calculation.
Option Explicit On
Public Structure BayCalculationOptions
    Public KeepGrowStatus As KeepGrowOptions
End Structure
