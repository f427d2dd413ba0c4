' Computes bill-of-materials code strings for five part IDs (277, 265, 266, 267 and 268), one
' private function per part, each returning the text built by that part's value rules. Every
' function wraps the incoming window, its parent wrapping and its grille in a BOMRule, then runs
' its rules in a fixed order. Each rule either assigns a fragment to the running result or appends
' one, and records the result so far in the history log. Custom conditions are cached on a
' per-call WindowInfo object through a not-set flag, so each is evaluated at most once per call.
' Lookup fragments come from DataAccess.LookupAttribute, with criteria built by
' CSRuleVariableValue from a question answer.
Option Explicit On
Option Strict On

Imports WeltaRia.PKLibrary.GeneratedScript_BOM_Helper
Imports WeltaRia.PKInterface.ZALDETIAWindowInfo

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Part 499"

    ''' <summary>
    ''' Extension Jamb Post
    ''' </summary>
    Private Function GetWindowPartIDValue_Case277(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Builds the code from a fixed "HA___" prefix plus one of two tails, chosen by the custom
        ' condition AcI712Cs. When the condition is false, the tail is the frame color lookup
        ' result followed by "VICF". When it is true, the tail is "W" then "VICS". For example, a
        ' window for which the condition holds yields "HA___WVICS" whatever its frame color answer
        ' is.
        Dim mLocalWindow As AWindow = SourceWindow
        Dim mLocalWrapping As MIREVELWrapping = Nothing
        Dim mLocalGrille As AGrilleApp = Nothing

        ' ParentWrapping and Grilleapp are read straight from the window, so a Nothing
        ' SourceWindow makes this first member access throw.
        mLocalWrapping = mLocalWindow.ParentWrapping
        mLocalGrille = mLocalWindow.Grilleapp

        Dim mvarBOMRuleResult As String = String.Empty
        Dim lstrResultValue As String = String.Empty
        Dim lblnDoValueRule As Boolean
        Dim mcocLookupRoutineAttributes As BOMLookupRoutineAttributes
        Dim mClassOBJ As BOMRule

        ' The BOMRule carries the window context into CSRuleVariableValue; its rule ID and lookup
        ' settings are filled in later by SetMainProperties and SetLookupProperties.
        mClassOBJ = New BOMRule
        mClassOBJ.Window = mLocalWindow
        mClassOBJ.Wrapping = mLocalWrapping
        mClassOBJ.GrilleApp = mLocalGrille

        Dim tempLookupCriteria As String = String.Empty

        ' Created fresh on each call, this object supplies both the question answers read below
        ' and the cached AcI712Cs result with its not-set flag.
        Dim mclsWindowInfo As New WindowInfo_WNPC277(mLocalWindow)
        ' Every CustomCondition call in this function is built from this one set of lookup-routine
        ' attributes for the source window and assembly.
        mcocLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The default rule is unconditional, so the result always starts with "HA___". It is
        ' logged with the Add action because it begins the string; every later fragment is logged
        ' as AddPart.
        lblnDoValueRule = True 'Default WNPC Value (No Secondary Preprocessing Value Rules)
        If lblnDoValueRule Then
            lstrResultValue = "HA___"
            mvarBOMRuleResult = lstrResultValue
            AddHistoryLogEntryStandardValueRule(51870, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        ' Rule 51871 identifies the lookup rule below, both on the BOMRule passed to
        ' CSRuleVariableValue and in the lookup's history entry.
        mClassOBJ.SetMainProperties(51871, 0, 0, 277, 0, 0)

        '====================================================================================================
        ' Changeset 126561:
        ' ValueRule 68219, "Frame PVC Color Code (EntranceDoor)", assembly 'LibWH_L', part 277, "InAssemblyID('LibWH_L') And InPartID(277)"
        'Primary Values:
        '1: LookupRoutine (0 = Disabled) | Table | Surface 1 | Source | Filter 1 | Filter 2 | Return | Criteria                                                                                                                              | Common Criteria String
        '       601 = Enabled                335            382                                        'Color / Finish'!'Frame Options Color'='QV2_ColorFinish_FrameOptionsColorAnswer'
        '====================================================================================================

        If mclsWindowInfo.CFNotSet_AcI712Cs Then
            ' CustomCondition runs only while the not-set flag is raised, and the flag is lowered
            ' right after. The two identical guards further down therefore reuse this cached value
            ' instead of evaluating the condition again.
            mclsWindowInfo.CF_AcI712Cs = CustomCondition("AcI712Cs", New CustomBOMValueConditionParam(mcocLookupRoutineAttributes))
            mclsWindowInfo.CFNotSet_AcI712Cs = False
        End If
        ' The lookup branch runs only when AcI712Cs is false, which makes it the exact complement
        ' of the "W"/"VICS" branch below.
        lblnDoValueRule = Not mclsWindowInfo.CF_AcI712Cs
        If lblnDoValueRule Then
            mClassOBJ.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")

            ' The lookup criteria come from the Frame Options Color answer, tagged with its Color
            ' / Finish section and captions.
            tempLookupCriteria = CSRuleVariableValue(mClassOBJ, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Sec1ColorFinish, "Color / Finish", "Frame Options Color"))

            ' Attribute "382" is fetched using only the criteria, with both filters empty. The
            ' returned text is appended as is, so an empty or Nothing return adds nothing between
            ' the prefix and "VICF".
            lstrResultValue = _
                DataAccess.LookupAttribute(tempLookupCriteria, String.Empty, String.Empty, "382")

            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            ' Lookup rules log the rule name rather than the fragment, together with the running
            ' result.
            AddHistoryLogEntryLookupTableRule(51871, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, "Frame PVC Color Code (EntranceDoor)")
        End If

        ' The first block has already lowered the flag, so this guard is skipped and the branch
        ' reads the cached AcI712Cs value.
        If mclsWindowInfo.CFNotSet_AcI712Cs Then
            mclsWindowInfo.CF_AcI712Cs = CustomCondition("AcI712Cs", New CustomBOMValueConditionParam(mcocLookupRoutineAttributes))
            mclsWindowInfo.CFNotSet_AcI712Cs = False
        End If
        lblnDoValueRule = mclsWindowInfo.CF_AcI712Cs
        ' Two fragments are appended in order, and each is logged separately with the result so
        ' far: first "HA___W", then "HA___WVICS".
        If lblnDoValueRule Then
            lstrResultValue = "W"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(72818, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
            lstrResultValue = "VICS"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(61765, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        If mclsWindowInfo.CFNotSet_AcI712Cs Then
            mclsWindowInfo.CF_AcI712Cs = CustomCondition("AcI712Cs", New CustomBOMValueConditionParam(mcocLookupRoutineAttributes))
            mclsWindowInfo.CFNotSet_AcI712Cs = False
        End If
        ' The same cached value, negated. In the false case the result ends with "VICF", giving
        ' for example "HA___" + lookup result + "VICF".
        lblnDoValueRule = Not mclsWindowInfo.CF_AcI712Cs
        If lblnDoValueRule Then
            lstrResultValue = "VICF"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(61766, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        ' Only one of the two tails can be present, because both branches read the same cached
        ' condition value.
        Return mvarBOMRuleResult
    End Function

    Private Function GetWindowPartIDValue_Case265(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Always returns the constant "HMP-EXTENSION-95", logged as rule 84607 with the Add
        ' action, regardless of any answers on the window.
        Dim mLocalWindow As AWindow = SourceWindow
        Dim mLocalWrapping As MIREVELWrapping = Nothing
        Dim mLocalGrille As AGrilleApp = Nothing

        mLocalWrapping = mLocalWindow.ParentWrapping
        mLocalGrille = mLocalWindow.Grilleapp

        '====================================================================================================
        ' Changeset 126440:
        ' ValueRule 72329, "HMP-Extension - 95mm", assembly 'LibWH', part 265, "InAssemblyID('LibWH') And InPartID(265)"
        ' Primary Values:
        '   1: "HMP-EXTENSION-95"
        '====================================================================================================

        Dim mvarBOMRuleResult As String = String.Empty
        Dim mClassOBJ As BOMRule

        mClassOBJ = New BOMRule
        mClassOBJ.Window = mLocalWindow
        mClassOBJ.Wrapping = mLocalWrapping
        mClassOBJ.GrilleApp = mLocalGrille

        Dim lstrResultValue As String = String.Empty
        Dim lblnDoValueRule As Boolean

        ' The flag is forced True, so this block always runs and the returned string is never
        ' empty.
        lblnDoValueRule = True 'Default WNPC Value (No Secondary Preprocessing Value Rules)
        If lblnDoValueRule Then
            lstrResultValue = "HMP-EXTENSION-95"
            mvarBOMRuleResult = lstrResultValue
            AddHistoryLogEntryStandardValueRule(84607, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        Return mvarBOMRuleResult
    End Function

    Private Function GetWindowPartIDValue_Case266(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Chooses one of three codes by overwriting: each matching rule assigns rather than
        ' appends, so the last one that matches wins. The GetSframeCode value applies when
        ' IsSFrameInTrackpoint is true and "Novatech_PTO" when it is false. A single space
        ' replaces either of them when IsFullSideliteWithFixedSizeDecorativeGlass is true.
        Dim mLocalWindow As AWindow = SourceWindow
        Dim mLocalWrapping As MIREVELWrapping = Nothing
        Dim mLocalGrille As AGrilleApp = Nothing

        mLocalWrapping = mLocalWindow.ParentWrapping
        mLocalGrille = mLocalWindow.Grilleapp

        '====================================================================================================
        ' Changeset 126561:
        ' ValueRule 67206, "S-Frame extension", assembly 'LibWH_L', part 266, "InAssemblyID('LibWH_L') And InPartID(266)"
        ' Primary Values:
        '   1: GetSframeCode()
        '   2: "Novatech_PTO"
        '   3: " "
        '====================================================================================================
        Dim mvarBOMRuleResult As String = String.Empty
        Dim mClassOBJ As BOMRule

        mClassOBJ = New BOMRule
        mClassOBJ.Window = mLocalWindow
        mClassOBJ.Wrapping = mLocalWrapping
        mClassOBJ.GrilleApp = mLocalGrille

        ' This per-call WindowInfo caches both custom conditions used here, each behind its own
        ' not-set flag.
        Dim mclsWindowInfo As New WindowInfo_WNPC266(mLocalWindow)
        Dim mcocLookupRoutineAttributes As BOMLookupRoutineAttributes

        Dim lstrResultValue As String = String.Empty
        Dim lblnDoValueRule As Boolean

        mcocLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' IsSFrameInTrackpoint is evaluated here once. The identical guard below reads the cached
        ' value, so exactly one of the next two branches assigns the result.
        If mclsWindowInfo.CFNotSet_IsSFrameInTrackpoint Then
            mclsWindowInfo.CF_IsSFrameInTrackpoint = CustomCondition("IsSFrameInTrackpoint", New CustomBOMValueConditionParam(mcocLookupRoutineAttributes))
            mclsWindowInfo.CFNotSet_IsSFrameInTrackpoint = False
        End If
        lblnDoValueRule = mclsWindowInfo.CF_IsSFrameInTrackpoint
        If lblnDoValueRule Then
            ' The code comes from the custom value function GetSframeCode and is logged as a
            ' custom-function rule under that function's name.
            lstrResultValue = CustomBOMValue("GetSframeCode", New CustomBOMValueParam(mcocLookupRoutineAttributes))
            mvarBOMRuleResult = lstrResultValue
            AddHistoryLogEntryCustomFunctionRule(49715, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.BOMPart, "GetSframeCode")
        End If

        If mclsWindowInfo.CFNotSet_IsSFrameInTrackpoint Then
            mclsWindowInfo.CF_IsSFrameInTrackpoint = CustomCondition("IsSFrameInTrackpoint", New CustomBOMValueConditionParam(mcocLookupRoutineAttributes))
            mclsWindowInfo.CFNotSet_IsSFrameInTrackpoint = False
        End If
        lblnDoValueRule = Not mclsWindowInfo.CF_IsSFrameInTrackpoint
        If lblnDoValueRule Then
            lstrResultValue = "Novatech_PTO"
            ' Assigns rather than appends, and logs with Add, because this branch is the
            ' alternative start of the result when the S-frame condition is false.
            mvarBOMRuleResult = lstrResultValue
            AddHistoryLogEntryStandardValueRule(49716, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        ' The sidelite condition is evaluated independently of the trackpoint one. When true, it
        ' replaces whatever the earlier branch produced; an S-frame window with a full sidelite
        ' therefore returns " ", not its S-frame code.
        If mclsWindowInfo.CFNotSet_IsFullSideliteWithFixedSizeDecorativeGlass Then
            mclsWindowInfo.CF_IsFullSideliteWithFixedSizeDecorativeGlass = CustomCondition("IsFullSideliteWithFixedSizeDecorativeGlass", New CustomBOMValueConditionParam(mcocLookupRoutineAttributes))
            mclsWindowInfo.CFNotSet_IsFullSideliteWithFixedSizeDecorativeGlass = False
        End If
        lblnDoValueRule = mclsWindowInfo.CF_IsFullSideliteWithFixedSizeDecorativeGlass
        If lblnDoValueRule Then
            lstrResultValue = " "
            mvarBOMRuleResult = lstrResultValue
            AddHistoryLogEntryStandardValueRule(66675, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        ' The result is the GetSframeCode value, "Novatech_PTO", or a single space, depending on
        ' the last rule that matched.
        Return mvarBOMRuleResult
    End Function

    ''' <summary>
    ''' SUB SILL
    ''' </summary>
    Private Function GetWindowPartIDValue_Case267(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Appends fragments in a fixed order: "AA___", the frame color lookup result, an optional
        ' "C" or "W", then "VCBM-" or "VBMC-", and finally an optional "2" or "1.5". For example,
        ' a sliding base type with the answer Contour PVC Capped Wood Brickmould 2" gives "AA___"
        ' + lookup + "W" + "VCBM-" + "2".
        Dim mLocalWindow As AWindow = SourceWindow
        Dim mLocalWrapping As MIREVELWrapping = Nothing
        Dim mLocalGrille As AGrilleApp = Nothing

        mLocalWrapping = mLocalWindow.ParentWrapping
        mLocalGrille = mLocalWindow.Grilleapp

        '====================================================================================================
        ' Changeset 126929:
        ' ValueRule 68492, "Sub-Sill : Faro Color Code", assembly 'LibWH_F', part 267, "InAssemblyID('LibWH_F') And InPartID(267)"
        '1: LookupRoutine (0 = Disabled) | Table | Surface 1 | Source | Filter 1 | Filter 2 | Return | Criteria                                                                                                                              | Common Criteria String
        '       601 = Enabled                335            382                                        'Color / Finish'!'Frame Options Color'='QV2_ColorFinish_FrameOptionsColorAnswer'
        ' ValueRule 69460, "Subsill PVC - C", assembly 'LibWH_VS', part 267, "InAssemblyID('LibWH_VS') And InPartID(267)"
        ' Primary Values:
        '   1: IsStringEmpty('StringBasePType')
        '   2: OR(AND(StringCount('StringBasePType','sliding'),IsStringEmpty('QV4_Frame_BrickmouldorNailFinAnswer')),AND(StringCount('StringBasePType','sliding'),NOT(Compare('QV4_Frame_BrickmouldorNailFinAnswer','PVC Capped Wood Brickmould, Ext Sill 1 1/4"', 0)),NOT(IsStringEmpty('QV4_Frame_BrickmouldorNailFinAnswer')),StringCount('QV4_Frame_BrickmouldorNailFinAnswer','PVC'),NOT(Compare('QV6_BaseColor_BaseColorAnswer','Cream White #137', 3))))
        '   3: "C"
        ' ValueRule 50337, "Sub-Sill Frame Assembly Code", assembly 'LibWH_F', part 267, "InAssemblyID('LibWH_F') And InPartID(267)"
        '1: "AA___"
        ' ValueRule 69463, "SSBM-W", assembly 'LibWH_VS', part 267, "InAssemblyID('LibWH_VS') And InPartID(267)"
        ' Primary Values:
        '   1: IsStringEmpty('StringBasePType')
        '   2: OR(AND(StringCount('StringBasePType','sliding'),IsStringEmpty('QV4_Frame_BrickmouldorNailFinAnswer')),AND(StringCount('StringBasePType','sliding'),NOT(Compare('QV4_Frame_BrickmouldorNailFinAnswer','PVC Capped Wood Brickmould, Ext Sill 1 1/4"', 0)),NOT(IsStringEmpty('QV4_Frame_BrickmouldorNailFinAnswer')),StringCount('QV4_Frame_BrickmouldorNailFinAnswer','PVC'),NOT(Compare('QV6_BaseColor_BaseColorAnswer','Cream White #137', 3))))
        '   3: "W"
        ' ValueRule 50339, "Sub-Sill Vinyl Capped Wood Brickmould Sill Extension First 2 Inches", assembly 'LibWH', part 267, "InAssemblyID('LibWH') And InPartID(267)"
        '1: "VCBM-", where 'QV4_Frame_BrickmouldorNailFinAnswer')='Contour PVC Capped Wood Brickmould 2"'
        ' ValueRule 75497, "Sub-Sill Vinyl Capped Wood Brickmould Sill Extension Last Bit If <999", assembly 'LibWH', part 267, "InAssemblyID('LibWH') And InPartID(267)"
        '1: "VBMC-", where 'QV4_Frame_BrickmouldorNailFinAnswer')<>'Contour PVC Capped Wood Brickmould 2"'
        ' ValueRule 69428, "Sub-Sill PVC Brickmould - 2", assembly 'LibWH_VS', part 267, "InAssemblyID('LibWH_VS') And InPartID(267)"
        '1: "2", where OR('QV4_Frame_BrickmouldorNailFinAnswer')='PVC Capped Wood Brickmould, Ext Sill 2"',CSRuleVariableValue('QV4_Frame_BrickmouldorNailFinAnswer')='Contour PVC Capped Wood Brickmould 2"')
        ' ValueRule 69429, "Sub-Sill PVC Brickmould: 1.5", assembly 'LibWH_VS', part 267, "InAssemblyID('LibWH_VS') And InPartID(267)"
        '1: "1.5", where 'QV4_Frame_BrickmouldorNailFinAnswer')='PVC Capped Wood Brickmould, 1 1/2"'
        '====================================================================================================
        Dim mclsWindowInfo As New WindowInfo_WNPC267(mLocalWindow)
        'Preprocessing replaced with WindowInfo Class wrapper

        Dim mvarBOMRuleResult As String = String.Empty
        Dim lstrResultValue As String = String.Empty
        Dim lblnDoValueRule As Boolean
        Dim tempLookupCriteria As String = String.Empty
        Dim mClassOBJ As BOMRule = Nothing

        mClassOBJ = New BOMRule
        mClassOBJ.Window = mLocalWindow
        mClassOBJ.Wrapping = mLocalWrapping
        mClassOBJ.GrilleApp = mLocalGrille

        ' The unconditional default writes "AA___" and, in the same block, appends the frame color
        ' lookup, so both are always present at the start of the result.
        lblnDoValueRule = True 'Default Case Value (No Secondary Preprocessing Value Rules)
        If lblnDoValueRule Then
            lstrResultValue = "AA___"
            mvarBOMRuleResult = lstrResultValue
            AddHistoryLogEntryStandardValueRule(50337, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.BOMPart, lstrResultValue)

            ' The prefix is logged under 50337 and the lookup under 50338. SetMainProperties
            ' switches the BOMRule to the lookup's ID before CSRuleVariableValue builds the
            ' criteria.
            mClassOBJ.SetMainProperties(50338, 0, 0, 267, 0, 0)
            mClassOBJ.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")

            tempLookupCriteria = CSRuleVariableValue(mClassOBJ, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Sec1ColorFinish, "Color / Finish", "Frame Options Color"))

            ' Fetches attribute "382", matching the return column given to SetLookupProperties,
            ' with empty filters. An empty or Nothing return leaves the result as just "AA___" at
            ' this point.
            lstrResultValue = _
                DataAccess.LookupAttribute(tempLookupCriteria, String.Empty, String.Empty, "382")

            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryLookupTableRule(50338, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, "Frame PVC Color Code (EntranceDoor)")
        End If

        ' Each later rule first points the shared BOMRule at its own ID, so every
        ' CSRuleVariableValue call in that rule's conditions is made with that rule's context.
        mClassOBJ.SetMainProperties(69460, 0, 0, 267, 0, 0)
        ' The "C" rule needs all of the following: the base product type contains "sliding" in any
        ' case; the brickmould answer is not the Ext Sill 1 1/4" option, is non-empty and starts
        ' with "PVC" in any case; and the base color equals "Cream White #137". The IsNullOrEmpty
        ' test keeps IndexOf from running on Nothing.
        lblnDoValueRule = Not String.IsNullOrEmpty(mclsWindowInfo.sBasePType) AndAlso _
            (mclsWindowInfo.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        lblnDoValueRule = lblnDoValueRule AndAlso _
            Not (CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")
        ' AndAlso short-circuits, so StartsWith is reached only after the emptiness test on the
        ' answer has passed. Each CSRuleVariableValue call here is a fresh evaluation with a new
        ' RuleVariable.
        lblnDoValueRule = lblnDoValueRule AndAlso _
            Not String.IsNullOrEmpty(CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin"))) AndAlso _
            CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")).StartsWith("PVC", StringComparison.InvariantCultureIgnoreCase)
        lblnDoValueRule = lblnDoValueRule AndAlso _
            CSRuleVariableValue(mClassOBJ, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV6_BaseColor_BaseColorAnswer, RuleSections.Sec0BaseColor, "Base Color", "Base Color")) = "Cream White #137"
        If lblnDoValueRule Then
            lstrResultValue = "C"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(69460, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        mClassOBJ.SetMainProperties(69463, 0, 0, 267, 0, 0)
        ' The "W" rule repeats the first three "C" tests but needs the base color to differ from
        ' "Cream White #137". A sliding window with a qualifying PVC answer therefore gets "C" or
        ' "W", decided by its color.
        lblnDoValueRule = Not String.IsNullOrEmpty(mclsWindowInfo.sBasePType) AndAlso _
            (mclsWindowInfo.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        lblnDoValueRule = lblnDoValueRule AndAlso _
            Not (CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")
        lblnDoValueRule = lblnDoValueRule AndAlso _
            Not String.IsNullOrEmpty(CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin"))) AndAlso _
            CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")).StartsWith("PVC", StringComparison.InvariantCultureIgnoreCase)
        lblnDoValueRule = lblnDoValueRule AndAlso _
            Not (CSRuleVariableValue(mClassOBJ, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV6_BaseColor_BaseColorAnswer, RuleSections.Sec0BaseColor, "Base Color", "Base Color")) = "Cream White #137")
        ' Fallback path: when the primary test fails, "W" is still appended for a sliding base
        ' type with the Contour 2" answer. That answer can never pass the primary test, because it
        ' does not start with "PVC". A sliding window with the Ext Sill 1 1/4" answer or an empty
        ' answer gets neither letter.
        If Not lblnDoValueRule Then
            lblnDoValueRule = Not String.IsNullOrEmpty(mclsWindowInfo.sBasePType) AndAlso _
                (mclsWindowInfo.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
            lblnDoValueRule = lblnDoValueRule AndAlso _
                CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2"""
        End If
        If lblnDoValueRule Then
            lstrResultValue = "W"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(69463, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        mClassOBJ.SetMainProperties(50339, 0, 0, 267, 0, 0)
        ' The Contour PVC Capped Wood Brickmould 2" answer selects "VCBM-". The next rule tests
        ' the negation of the same comparison, so any other answer, including an empty one,
        ' selects "VBMC-" instead.
        lblnDoValueRule = CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2"""
        If lblnDoValueRule Then
            lstrResultValue = "VCBM-"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(50339, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        mClassOBJ.SetMainProperties(75497, 0, 0, 267, 0, 0)
        lblnDoValueRule = Not CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2"""
        If lblnDoValueRule Then
            lstrResultValue = "VBMC-"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(75497, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        mClassOBJ.SetMainProperties(69428, 0, 0, 267, 0, 0)
        ' Either the Ext Sill 2" answer or the Contour 2" answer appends "2"; OrElse skips the
        ' second evaluation when the first one matches.
        lblnDoValueRule = (CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2""") OrElse (CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2""")
        If lblnDoValueRule Then
            lstrResultValue = "2"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(69428, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        mClassOBJ.SetMainProperties(69429, 0, 0, 267, 0, 0)
        ' Only the 1 1/2" answer appends "1.5", and it is a different literal from the two "2"
        ' answers, so at most one size is added. Example: a non-sliding window with this answer
        ' yields "AA___" + lookup + "VBMC-" + "1.5".
        lblnDoValueRule = CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, 1 1/2"""
        If lblnDoValueRule Then
            lstrResultValue = "1.5"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(69429, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        Return mvarBOMRuleResult
    End Function

    Private Function GetWindowPartIDValue_Case268(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Builds the same sequence of fragments as the part 267 function, using part 268's rule
        ' IDs. Here the "VBMC-" rule is tested before the "VCBM-" rule. Their tests are negations
        ' of one comparison, so only one of them appends and this order does not change the
        ' result.
        Dim mLocalWindow As AWindow = SourceWindow
        Dim mLocalWrapping As MIREVELWrapping = Nothing
        Dim mLocalGrille As AGrilleApp = Nothing

        mLocalWrapping = mLocalWindow.ParentWrapping
        mLocalGrille = mLocalWindow.Grilleapp

        '====================================================================================================
        ' Changeset 126929:
        ' ValueRule 68516, "Top-Sill : Faro Colour Code", assembly 'LibWH_SW', part 268, "InAssemblyID('LibWH_SW') And InPartID(268)"
        '    Primary Values:
        '        1: LookupRoutine (0 = Disabled) | Table | Surface 1 | Source | Filter 1 | Filter 2 | Return | Criteria                                                                                                                              | Common Criteria String
        '               601 = Enabled                335            382                                        'Color / Finish'!'Frame Options Color'='QV2_ColorFinish_FrameOptionsColorAnswer'
        ' ValueRule 69461, "Topsill PVC - C", assembly 'LibWH_VF', part 268, "InAssemblyID('LibWH_VF') And InPartID(268)"
        '    Primary Values:
        '        1: IsStringEmpty('StringBasePType')
        '        2: OR(AND(StringCount('StringBasePType','sliding'),IsStringEmpty('QV4_Frame_BrickmouldorNailFinAnswer')),AND(StringCount('StringBasePType','sliding'),NOT(Compare('QV4_Frame_BrickmouldorNailFinAnswer','PVC Capped Wood Brickmould, Ext Sill 1 1/4"', 0)),NOT(IsStringEmpty('QV4_Frame_BrickmouldorNailFinAnswer')),StringCount('QV4_Frame_BrickmouldorNailFinAnswer','PVC'),NOT(Compare('QV6_BaseColor_BaseColorAnswer','Cream White #137', 3))))
        '        3: "C"
        ' ValueRule 50341, "Top-Sill Frame Assembly Code", assembly 'LibWH_F', part 268, "InAssemblyID('LibWH_F') And InPartID(268)"
        '1: "AA___"
        ' ValueRule 69464, "TSBM-W", assembly 'LibWH_VF', part 268, "InAssemblyID('LibWH_VF') And InPartID(268)"
        ' Primary Values:
        '   1: IsStringEmpty('StringBasePType')
        '   2: OR(AND(StringCount('StringBasePType','sliding'),IsStringEmpty('QV4_Frame_BrickmouldorNailFinAnswer')),AND(StringCount('StringBasePType','sliding'),NOT(Compare('QV4_Frame_BrickmouldorNailFinAnswer','PVC Capped Wood Brickmould, Ext Sill 1 1/4"', 0)),NOT(IsStringEmpty('QV4_Frame_BrickmouldorNailFinAnswer')),StringCount('QV4_Frame_BrickmouldorNailFinAnswer','PVC'),NOT(Compare('QV6_BaseColor_BaseColorAnswer','Cream White #137', 3))))
        '   3: "W"
        ' ValueRule 50343, "Top-Sill Vinyl Capped Wood Brickmould Sill Extension First 2 Inches", assembly 'LibWH', part 268, "InAssemblyID('LibWH') And InPartID(268)"
        '1: "VCBM-", where 'QV4_Frame_BrickmouldorNailFinAnswer')='Contour PVC Capped Wood Brickmould 2"'
        ' ValueRule 75498, "Top-Sill Vinyl Capped Wood Brickmould Sill Extension Last Bit If <999", assembly 'LibWH', part 268, "InAssemblyID('LibWH') And InPartID(268)"
        '1: "VCBM-", where 'QV4_Frame_BrickmouldorNailFinAnswer')='Contour PVC Capped Wood Brickmould 2"'
        ' ValueRule 69430, "Top-Sill Vinyl Capped Wood Brickmould Sill Extension Last Bit If <999", assembly 'LibWH_VF', part 268, "InAssemblyID('LibWH_VF') And InPartID(268)"
        '1: "VBMC-", where 'QV4_Frame_BrickmouldorNailFinAnswer')<>'Contour PVC Capped Wood Brickmould 2"'
        ' ValueRule 69431, "Top-Sill PVC Brickmould - 2", assembly 'LibWH_VF', part 268, "InAssemblyID('LibWH_VF') And InPartID(268)"
        '1: "2", where OR('QV4_Frame_BrickmouldorNailFinAnswer')='PVC Capped Wood Brickmould, Ext Sill 2"',CSRuleVariableValue('QV4_Frame_BrickmouldorNailFinAnswer')='Contour PVC Capped Wood Brickmould 2""')
        ' ValueRule 69432, "Top-Sill PVC Brickmould: 1.5 inch", assembly 'LibWH_VF', part 268, "InAssemblyID('LibWH_VF') And InPartID(268)"
        '1: "1.5", where 'QV4_Frame_BrickmouldorNailFinAnswer')='PVC Capped Wood Brickmould, 1 1/2""'
        '====================================================================================================

        Dim mclsWindowInfo As New WindowInfo_WNPC268(mLocalWindow)
        'Preprocessing replaced with WindowInfo Class wrapper
        Dim mvarBOMRuleResult As String = String.Empty
        Dim lstrResultValue As String = String.Empty
        Dim lblnDoValueRule As Boolean
        Dim tempLookupCriteria As String = String.Empty
        Dim mClassOBJ As BOMRule = Nothing

        mClassOBJ = New BOMRule
        mClassOBJ.Window = mLocalWindow
        mClassOBJ.Wrapping = mLocalWrapping
        mClassOBJ.GrilleApp = mLocalGrille

        ' Forced True: the "AA___" prefix and the lookup below always run, so the result always
        ' starts with the prefix.
        lblnDoValueRule = True 'Default Case Value (No Secondary Preprocessing Value Rules)
        If lblnDoValueRule Then
            lstrResultValue = "AA___"
            mvarBOMRuleResult = lstrResultValue
            ' The prefix is logged under ID 50341, while the lookup below sets and logs 50342.
            AddHistoryLogEntryStandardValueRule(50341, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.BOMPart, lstrResultValue)

            mClassOBJ.SetMainProperties(50342, 0, 0, 268, 0, 0)
            mClassOBJ.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")

            tempLookupCriteria = CSRuleVariableValue(mClassOBJ, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Sec1ColorFinish, "Color / Finish", "Frame Options Color"))

            ' The color code found for the frame options color answer is appended directly after
            ' the prefix.
            lstrResultValue = _
                DataAccess.LookupAttribute(tempLookupCriteria, String.Empty, String.Empty, "382")

            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryLookupTableRule(50342, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, "Frame PVC Color Code (EntranceDoor)")
        End If

        mClassOBJ.SetMainProperties(69461, 0, 0, 268, 0, 0)
        ' The same "C" test as for part 267: a sliding base type, a non-empty PVC answer other
        ' than Ext Sill 1 1/4", and the base color Cream White #137.
        lblnDoValueRule = Not String.IsNullOrEmpty(mclsWindowInfo.sBasePType) AndAlso _
            (mclsWindowInfo.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        lblnDoValueRule = lblnDoValueRule AndAlso _
            Not (CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")
        lblnDoValueRule = lblnDoValueRule AndAlso _
            Not String.IsNullOrEmpty(CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin"))) AndAlso _
            CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")).StartsWith("PVC", StringComparison.InvariantCultureIgnoreCase)
        lblnDoValueRule = lblnDoValueRule AndAlso _
            CSRuleVariableValue(mClassOBJ, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV6_BaseColor_BaseColorAnswer, RuleSections.Sec0BaseColor, "Base Color", "Base Color")) = "Cream White #137"
        If lblnDoValueRule Then
            lstrResultValue = "C"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(69461, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        mClassOBJ.SetMainProperties(69464, 0, 0, 268, 0, 0)
        lblnDoValueRule = Not String.IsNullOrEmpty(mclsWindowInfo.sBasePType) AndAlso _
            (mclsWindowInfo.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        lblnDoValueRule = lblnDoValueRule AndAlso _
            Not (CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")
        lblnDoValueRule = lblnDoValueRule AndAlso _
            Not String.IsNullOrEmpty(CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin"))) AndAlso _
            CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")).StartsWith("PVC", StringComparison.InvariantCultureIgnoreCase)
        ' Differs from the "C" rule only in this last test, which requires a base color other than
        ' Cream White #137.
        lblnDoValueRule = lblnDoValueRule AndAlso _
            Not (CSRuleVariableValue(mClassOBJ, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV6_BaseColor_BaseColorAnswer, RuleSections.Sec0BaseColor, "Base Color", "Base Color")) = "Cream White #137")
        ' Fallback for the Contour 2" answer on a sliding base type, which the primary "W" test
        ' rejects because that answer does not start with "PVC".
        If Not lblnDoValueRule Then
            lblnDoValueRule = Not String.IsNullOrEmpty(mclsWindowInfo.sBasePType) AndAlso _
                (mclsWindowInfo.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
            lblnDoValueRule = lblnDoValueRule AndAlso _
                CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2"""
        End If
        If lblnDoValueRule Then
            lstrResultValue = "W"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(69464, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        mClassOBJ.SetMainProperties(69430, 0, 0, 268, 0, 0)
        ' Any answer other than Contour 2", including an empty one, appends "VBMC-" here, before
        ' the size fragment.
        lblnDoValueRule = Not CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2"""
        If lblnDoValueRule Then
            lstrResultValue = "VBMC-"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(69430, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        mClassOBJ.SetMainProperties(75498, 0, 0, 268, 0, 0)
        lblnDoValueRule = CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2"""
        If lblnDoValueRule Then
            lstrResultValue = "VCBM-"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(75498, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        mClassOBJ.SetMainProperties(69431, 0, 0, 268, 0, 0)
        ' Example: a non-sliding window with the Ext Sill 2" answer yields "AA___" + lookup +
        ' "VBMC-" + "2", with no color letter.
        lblnDoValueRule = (CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2""") OrElse (CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2""")
        If lblnDoValueRule Then
            lstrResultValue = "2"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(69431, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        mClassOBJ.SetMainProperties(69432, 0, 0, 268, 0, 0)
        ' The 1 1/2" answer appends "1.5" as the last fragment. Answers such as Ext Sill 1 1/4"
        ' add no size at all.
        lblnDoValueRule = CSRuleVariableValue(mClassOBJ, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionAnswer, mclsWindowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Sec0Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, 1 1/2"""
        If lblnDoValueRule Then
            lstrResultValue = "1.5"
            mvarBOMRuleResult = mvarBOMRuleResult & lstrResultValue
            AddHistoryLogEntryStandardValueRule(69432, mvarBOMRuleResult, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPart, BomHistoryTargets.BOMPart, lstrResultValue)
        End If

        ' Returns the prefix plus every fragment that matched; the history log holds one entry for
        ' each rule that contributed.
        Return mvarBOMRuleResult
    End Function

#End Region

End Class
