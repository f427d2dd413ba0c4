' Computes part identifier strings for window bill-of-materials parts by evaluating rules against
' the window's question answers. Each rule either replaces or appends a segment of the running
' result, then records a history entry with its rule id and the whole result so far. The case 484
' helpers receive a shared BOMRule, prebuilt window info and the current string, and repoint the
' rule's main properties before each check so that variable reads and lookups are tied to that
' rule. The other case methods build their own rule context from the window, its parent wrapping
' and its grille app. Lookups go through DataAccess.LookupAttribute, using a table id that matches
' the one given to SetLookupProperties, and two cases share a custom condition that is evaluated
' once and cached on the window info object.
Imports System
Imports System.Math
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.PKLibrary.HardwarePK
Imports ZALDETIA.DataAccess.ImportDefaults

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends jamb depth segments to the incoming rc instead of replacing it, so the caller's
    ''' prefix survives. Every segment here is optional: when the jamb width is Other with a Custom
    ''' extension and the overall width is 10.25 or less, rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case484_R85852(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC484) As String
        ' lookupValue only ever holds the latest segment, while rc accumulates them all.
        Dim lookupValue As String = String.Empty
        Dim lookupBaseValue As String = ""
        Dim lookupAttributes As String = ""

        Dim bRule As Boolean

        ' Main properties are set before the rule's variables are read, so CSRuleVariableValue
        ' runs in the context of rule 85849. Each later rule repeats this, and after return oRule
        ' is left holding the last id set (85851).
        oRule.SetMainProperties(85849, 0, 0, 484, 0, 0)


        ' The rule passes unless the jamb width is "Other (Jamb Extension Included)" and the
        ' extension width is also "Custom". The second read only happens when the first comparison
        ' fails. Custom widths are handled by the numeric rules below instead.
        bRule = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Question, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)")
        If Not bRule Then bRule = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Question, "Frame", "Other Jamb Extension Width")) <> "Custom")

        If bRule Then
            oRule.SetLookupProperties(431, 523, "Frame Jamb Depth Code (Slider and Extensions)")
            ' The lookup inputs are read under RuleSections.QuestionGroup, while the condition
            ' reads above use RuleSections.Question.
            lookupBaseValue = CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_BaseJambDepthAnswer", RuleVariableTypes.Answer, winProps.QV8_Frame_BaseJambDepthAnswer, RuleSections.QuestionGroup, "Frame", "Base Jamb Depth"))
            lookupAttributes = CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.QuestionGroup, "Frame", "Other Jamb Extension Width"))
            ' Base jamb depth is the lookup key and the extension width answer is the attribute.
            ' The table id "523" matches the second number passed to SetLookupProperties just
            ' above, and whatever the lookup returns is appended as is.
            lookupValue = DataAccess.LookupAttribute(lookupBaseValue, lookupAttributes, String.Empty, "523")
            rc &= lookupValue

            ' The logged value is the whole rc so far, not just the looked-up segment.
            Call AddHistoryLogEntryLookupTableRule(85849, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "Frame Jamb Depth Code (Slider and Extensions)")
        End If

        oRule.SetMainProperties(85850, 0, 0, 484, 0, 0)

        ' The two numeric rules split the custom overall width into disjoint bands, so at most one
        ' of "11" or "13" is appended. For example, 11.0 and 11.25 give "11", 11.5 gives "13", and
        ' 10.25 or below gives neither.
        bRule = CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV7_Frame_CustomJambOverallWidthFloatValue, RuleSections.Question, "Frame", "Custom Jamb Overall Width")) > 10.25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV7_Frame_CustomJambOverallWidthFloatValue, RuleSections.Question, "Frame", "Custom Jamb Overall Width")) <= 11.25

        If bRule Then
            lookupValue = "11"
            rc &= lookupValue

            Call AddHistoryLogEntryStandardValueRule(85850, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "11")
        End If
        oRule.SetMainProperties(85851, 0, 0, 484, 0, 0)

        ' Strictly above 11.25, so a width of exactly 11.25 stays in the "11" band of the previous
        ' rule.
        bRule = CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV7_Frame_CustomJambOverallWidthFloatValue, RuleSections.Question, "Frame", "Custom Jamb Overall Width")) > 11.25

        If bRule Then
            lookupValue = "13"
            rc &= lookupValue

            Call AddHistoryLogEntryStandardValueRule(85851, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "13")
        End If
        Return rc
    End Function  'GetWindowPartIDValue_Case484_R85852

    ''' <summary>
    ''' Starts a fresh part ID: the caller's rc is overwritten with "A___", then the base color code
    ''' and "VIC" are appended, followed by at most one jamb width segment. For example, a "6 5/8""
    ''' jamb gives "A___" + color code + "VIC" + "6.625".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case484_R88753(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC484) As String
        Dim lookupValue As String = String.Empty
        Dim lookupBaseValue As String = ""
        Dim bRule As Boolean

        ' The first rule has no condition, so the prefix, color lookup and "VIC" are always
        ' produced. The prefix is logged as Added because it creates the value, and every later
        ' step is logged as ModifiedValue.
        bRule = True
        If bRule Then
            lookupValue = "A___"
            rc = lookupValue
            Call AddHistoryLogEntryStandardValueRule(88752, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Parameter, "A___")

            oRule.SetMainProperties(88754, 0, 0, 484, 0, 0)
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            lookupBaseValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.QuestionGroup, "Base Color", "Base Color"))
            ' Only the base color answer keys the lookup in table "450"; no attributes are passed.
            lookupValue = DataAccess.LookupAttribute(lookupBaseValue, String.Empty, String.Empty, "450")
            rc &= lookupValue

            Call AddHistoryLogEntryLookupTableRule(88754, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "Slider PVC Base Color Code")
            lookupValue = "VIC"
            rc &= lookupValue
            Call AddHistoryLogEntryStandardValueRule(88755, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "VIC")
        End If
        oRule.SetMainProperties(88756, 0, 0, 484, 0, 0)

        ' Jamb width answers are compared as literal text including the inch mark, written as a
        ' doubled quote in VB. Any difference in the stored answer text means no segment is
        ' appended.
        bRule = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Question, "Frame", "Jamb Width")) = "5 3/8"""

        If bRule Then
            lookupValue = "5.5"
            rc &= lookupValue

            Call AddHistoryLogEntryStandardValueRule(88756, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "5.5")
        End If
        oRule.SetMainProperties(88757, 0, 0, 484, 0, 0)

        bRule = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Question, "Frame", "Jamb Width")) = "6 5/8"""

        If bRule Then
            lookupValue = "6.625"
            rc &= lookupValue

            Call AddHistoryLogEntryStandardValueRule(88757, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "6.625")
        End If
        oRule.SetMainProperties(88758, 0, 0, 484, 0, 0)

        ' 7.25 covers both the standard jamb and a custom overall width above 9.75 under
        ' Other/Custom. The later 8.25, 9.25 and 9.75 rules need Other with a fixed extension
        ' answer, so at most one width segment is appended. Other with Custom and 9.75 or less
        ' appends nothing.
        bRule = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Question, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)"
        If Not bRule Then bRule = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Question, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Question, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV7_Frame_CustomJambOverallWidthFloatValue, RuleSections.Question, "Frame", "Custom Jamb Overall Width")) > 9.75)

        If bRule Then
            lookupValue = "7.25"
            rc &= lookupValue

            Call AddHistoryLogEntryStandardValueRule(88758, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "7.25")
        End If
        oRule.SetMainProperties(88759, 0, 0, 484, 0, 0)

        ' Rules 88759 to 88761 differ only in the extension width text, each mapping a fractional
        ' inch answer to its decimal value. For example, "9 3/4"" (Extended to Interior)" gives
        ' "9.75".
        bRule = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Question, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Question, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)")

        If bRule Then
            lookupValue = "8.25"
            rc &= lookupValue

            Call AddHistoryLogEntryStandardValueRule(88759, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "8.25")
        End If
        oRule.SetMainProperties(88760, 0, 0, 484, 0, 0)

        bRule = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Question, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Question, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)")

        If bRule Then
            lookupValue = "9.25"
            rc &= lookupValue

            Call AddHistoryLogEntryStandardValueRule(88760, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "9.25")
        End If
        oRule.SetMainProperties(88761, 0, 0, 484, 0, 0)

        bRule = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Question, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Question, "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Interior)")

        If bRule Then
            lookupValue = "9.75"
            rc &= lookupValue

            Call AddHistoryLogEntryStandardValueRule(88761, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "9.75")
        End If
        Return rc
    End Function  'GetWindowPartIDValue_Case484_R88753

    ''' <summary>
    ''' Like R88753, this replaces the incoming rc, building "TH__" + interior aluminum color code
    ''' from table "453" + "PITV" with no conditions. Only the middle segment varies with the
    ''' window.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case484_R85857(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC484) As String
        Dim lookupValue As String = String.Empty
        Dim lookupBaseValue As String = ""

        Dim bRule As Boolean

        bRule = True
        If bRule Then
            lookupValue = "TH__"
            rc = lookupValue
            Call AddHistoryLogEntryStandardValueRule(85854, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Parameter, "TH__")

            oRule.SetMainProperties(85855, 0, 0, 484, 0, 0)
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
            lookupBaseValue = CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV9_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.QuestionGroup, "Base Color", "Interior Aluminum Base Color"))
            ' The interior aluminum base color answer alone keys this lookup, and an unmatched
            ' answer contributes whatever LookupAttribute returns for it.
            lookupValue = DataAccess.LookupAttribute(lookupBaseValue, String.Empty, String.Empty, "453")
            rc &= lookupValue
            Call AddHistoryLogEntryLookupTableRule(85855, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "Slider Aluminum Interior Color Code Simplified")

            lookupValue = "PITV"
            rc &= lookupValue
            Call AddHistoryLogEntryStandardValueRule(85856, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "PITV")
        End If
        Return rc
    End Function  'GetWindowPartIDValue_Case484_R85857

    ''' <summary>
    ''' Builds its own BOMRule tied to the window, its parent wrapping and its grille app, then
    ''' returns "RH__" + base color code from table "450" + "VECN". The lookup matches the one used
    ''' after "A___" in case 484, but with a different prefix and suffix.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case485(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim theWin As AWindow = SourceWindow
        Dim theWrapping As MIREVELWrapping = Nothing
        Dim theGrilleApp As AGrilleApp = Nothing
        Dim VsaRule As BOMRule

        theWrapping = theWin.ParentWrapping
        theGrilleApp = theWin.Grilleapp
        VsaRule = New BOMRule
        VsaRule.Window = theWin
        VsaRule.Wrapping = theWrapping
        VsaRule.GrilleApp = theGrilleApp

        Dim lookupValue As String = String.Empty
        Dim lookupBaseValue As String = ""
        Dim bRule As Boolean

        ' The window info is built from the window and supplies the answers read by the lookup
        ' below.
        Dim winProps As New WindowInfo_WNPC485(theWin)


        bRule = True
        If bRule Then
            lookupValue = "RH__"
            rc = lookupValue
            Call AddHistoryLogEntryStandardValueRule(69252, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Parameter, "RH__")

            VsaRule.SetMainProperties(69253, 0, 0, 485, 0, 0)
            VsaRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            lookupBaseValue = CSRuleVariableValue(VsaRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.QuestionGroup, "Base Color", "Base Color"))
            lookupValue = DataAccess.LookupAttribute(lookupBaseValue, String.Empty, String.Empty, "450")
            rc &= lookupValue
            Call AddHistoryLogEntryLookupTableRule(69253, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "Slider PVC Base Color Code")
            lookupValue = "VECN"
            rc &= lookupValue
            Call AddHistoryLogEntryStandardValueRule(69254, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ModifiedValue, BomHistoryTargets.Parameter, "VECN")

        End If
        Return rc
    End Function  'GetWindowPartIDValue_Case485

    ''' <summary>
    ''' Chooses between two whole part IDs by the custom condition "AcI821Cfx": true gives
    ''' "R---WCHCW/S" and false gives "AHCLASM". The two rules are complementary and each assigns rc
    ''' rather than appending, so exactly one value is returned.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case476(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim theWin As AWindow = SourceWindow
        Dim theWrapping As MIREVELWrapping = Nothing
        Dim theGrilleApp As AGrilleApp = Nothing
        Dim VsaRule As BOMRule
        theWrapping = theWin.ParentWrapping
        theGrilleApp = theWin.Grilleapp
        VsaRule = New BOMRule
        VsaRule.Window = theWin
        VsaRule.Wrapping = theWrapping
        VsaRule.GrilleApp = theGrilleApp

        Dim lookupValue As String = String.Empty
        Dim bRule As Boolean

        Dim winProps As New WindowInfo_WNPC476(theWin)
        ' Carries the source window and assembly id into the custom condition call.
        Dim lookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The condition is evaluated lazily and cached on winProps, with CFNotSet_ as the
        ' not-yet-computed flag. Clearing the flag after storing the result lets the second check
        ' below reuse it instead of calling CustomCondition again.
        If winProps.CFNotSet_AcI821Cfx Then
            winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(lookupRoutineAttributes))
            winProps.CFNotSet_AcI821Cfx = False
        End If
        bRule = winProps.CF_AcI821Cfx
        If bRule Then
            lookupValue = "R---WCHCW/S"
            rc = lookupValue
            Call AddHistoryLogEntryStandardValueRule(69030, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Parameter, "R---WCHCW/S")
        End If

        ' The flag was already cleared above, so this block does not re-evaluate. The negation
        ' below reads the same cached result, which keeps the two rules consistent.
        If winProps.CFNotSet_AcI821Cfx Then
            winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(lookupRoutineAttributes))
            winProps.CFNotSet_AcI821Cfx = False
        End If
        bRule = Not winProps.CF_AcI821Cfx
        If bRule Then
            lookupValue = "AHCLASM"
            rc = lookupValue
            Call AddHistoryLogEntryStandardValueRule(69031, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Parameter, "AHCLASM")
        End If
        Return rc
    End Function  'GetWindowPartIDValue_Case476

    ''' <summary>
    ''' Uses the same mapping as case 476 with the rules in the opposite order: false gives
    ''' "AHCLASM" (history 69032) and true gives "R---WCHCW/S" (history 69033). The order does not
    ''' change the result because only one rule fires.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case477(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim theWin As AWindow = SourceWindow
        Dim theWrapping As MIREVELWrapping = Nothing
        Dim theGrilleApp As AGrilleApp = Nothing
        Dim VsaRule As BOMRule
        theWrapping = theWin.ParentWrapping
        theGrilleApp = theWin.Grilleapp
        VsaRule = New BOMRule
        VsaRule.Window = theWin
        VsaRule.Wrapping = theWrapping
        VsaRule.GrilleApp = theGrilleApp

        Dim lookupValue As String = String.Empty
        Dim bRule As Boolean

        Dim winProps As New WindowInfo_WNPC477(theWin)
        Dim lookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If winProps.CFNotSet_AcI821Cfx Then
            winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(lookupRoutineAttributes))
            winProps.CFNotSet_AcI821Cfx = False
        End If
        bRule = Not winProps.CF_AcI821Cfx
        If bRule Then
            lookupValue = "AHCLASM"
            rc = lookupValue
            Call AddHistoryLogEntryStandardValueRule(69032, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Parameter, "AHCLASM")
        End If

        ' Skipped because the flag is already cleared, so the cached value from the first
        ' evaluation decides the second rule.
        If winProps.CFNotSet_AcI821Cfx Then
            winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(lookupRoutineAttributes))
            winProps.CFNotSet_AcI821Cfx = False
        End If
        bRule = winProps.CF_AcI821Cfx
        If bRule Then
            lookupValue = "R---WCHCW/S"
            rc = lookupValue
            Call AddHistoryLogEntryStandardValueRule(69033, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Parameter, "R---WCHCW/S")
        End If
        Return rc
    End Function  'GetWindowPartIDValue_Case477

    ''' <summary>
    ''' Returns the constant "AHCLSPRING" for every window; only the history rule id 69051
    ''' distinguishes it from case 479.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case478(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim theWin As AWindow = SourceWindow
        Dim theWrapping As MIREVELWrapping = Nothing
        Dim theGrilleApp As AGrilleApp = Nothing
        Dim VsaRule As BOMRule
        theWrapping = theWin.ParentWrapping
        theGrilleApp = theWin.Grilleapp
        VsaRule = New BOMRule
        VsaRule.Window = theWin
        VsaRule.Wrapping = theWrapping
        VsaRule.GrilleApp = theGrilleApp

        Dim lookupValue As String = String.Empty
        Dim bRule As Boolean

        bRule = True
        If bRule Then
            lookupValue = "AHCLSPRING"
            rc = lookupValue
            Call AddHistoryLogEntryStandardValueRule(69051, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Parameter, "AHCLSPRING")
        End If
        Return rc
    End Function  'GetWindowPartIDValue_Case478

    ''' <summary>
    ''' Same constant as case 478, logged under rule id 69052 instead.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case479(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim theWin As AWindow = SourceWindow
        Dim theWrapping As MIREVELWrapping = Nothing
        Dim theGrilleApp As AGrilleApp = Nothing
        Dim VsaRule As BOMRule
        theWrapping = theWin.ParentWrapping
        theGrilleApp = theWin.Grilleapp
        VsaRule = New BOMRule
        VsaRule.Window = theWin
        VsaRule.Wrapping = theWrapping
        VsaRule.GrilleApp = theGrilleApp

        Dim lookupValue As String = String.Empty
        Dim bRule As Boolean

        bRule = True
        If bRule Then
            lookupValue = "AHCLSPRING"
            rc = lookupValue
            Call AddHistoryLogEntryStandardValueRule(69052, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Parameter, "AHCLSPRING")
        End If
        Return rc
    End Function  'GetWindowPartIDValue_Case479

End Class
