' The rule framework's enums of ADP_Enumerations.vb (moved here: 253, the newer version, holds the rest of that file).
Public Enum FunctionDefinitionTypes
    NotSpecified = 0
    StandardFunction = 1
    ReflectedFunction = 2
End Enum
Public Enum LogicRuleTypes
    NotSpecified = 0
    Compare = 1
    Conjunction = 2
    IfThenElse = 3
    Custom = 4
End Enum
Public Enum MutatorRuleTypes
    NotSpecified = 0
    SubRoutineMutator = 1
    Custom = 2
End Enum
Public Enum ValueRuleTypes
    NotSpecified = 0
    StaticValue = 1
    FunctionLookup = 2
    Custom = 3
End Enum
