''' <summary>
''' The four attribute tables of a full description, as the keys of GetOtherDescriptionsToCreate's table IDs, which the
''' description builder reads back as 0 to 3 (FULL_DESC_OVERALL_TABLE_INDEX ... FULL_DESC_CONDITION_TABLE_INDEX).
''' </summary>
Public Enum DescriptionTableType
    Overall = 0
    Section = 1
    Item = 2
    Condition = 3
End Enum
