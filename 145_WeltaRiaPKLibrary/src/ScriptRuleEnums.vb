' The enums the generated rules (145) pass to BOMRule.SetMainProperties, which no file of the chain declared: each
' member's value is the rule, assembly or part id its name carries, or 0 for the "not set" slots, as the other rules
' pass them.

''' <summary>The rule ids that the rules of assembly 907 set and log under.</summary>
Public Enum CSRuleI
        RuleI_49349 = 49349
        RuleI_49354 = 49354
        RuleI_49379 = 49379
        RuleI_49384 = 49384
        RuleI_49389 = 49389
        RuleI_49394 = 49394
        RuleI_71649 = 71649
        RuleI_71650 = 71650
        RuleI_71651 = 71651
        RuleI_71689 = 71689
        RuleI_71692 = 71692
        RuleI_71695 = 71695
        RuleI_71746 = 71746
        RuleI_81345 = 81345
End Enum

Public Enum CSRuleS
    RuleS_0 = 0
End Enum

Public Enum CSRuleA
    RuleA_907 = 907
End Enum

Public Enum CSRuleN
    RuleN_0 = 0
End Enum

Public Enum CSRuleA2
    RuleA2_0 = 0
End Enum

Public Enum CSRuleAlias
    RuleAlias_0 = 0
End Enum

Namespace Global.WeltaRia.Constants
    ''' <summary>Who set a rule's value; NotSet_ for a rule of the script itself.</summary>
    Public Enum eHardcodedBy
        NotSet_ = 0
    End Enum

    Public Enum eRuleCategory
        None = 0
    End Enum

    Public Enum eBomRank
        Primary = 0
    End Enum

    Public Enum eHeaderOfParentBom
        NotSet = 0
    End Enum
End Namespace
