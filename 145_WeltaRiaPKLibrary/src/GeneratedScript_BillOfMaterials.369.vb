' Builds bill-of-materials instruction values as strings for window instruction cases 439, 525 and
' 113 by running an ordered series of rules, each of which either replaces or appends to a running
' result. Each rule sets its identifiers on a BOMRule and tests conditions built from user answers
' read through CSRuleVariableValue and from named custom conditions. It then writes either a fixed
' text or a DataAccess.LookupAttribute result and records a history entry under the rule number.
' The case 439 helpers take the running string and return the extended one, so R62066 passes its
' result on to R62068. Both share one WindowInfo_WNAIV439 whose CF_ fields cache custom-condition
' results behind CFNotSet_ flags. Cases 525 and 113 each build their own BOMRule and window info
' from a source window and start from an empty string.
Option Strict Off
Option Explicit On

Imports WeltaRia.DataAccessInterface
Imports System.Math

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends "COMP" when the sidelite answer is "PVC Direct Set" and either the pair
    ''' A11I517C3/A11I521Csl or the pair A11I517C4/A11I522Csl both hold. It then hands the string to
    ''' R62068 when (A11I517C3 and not A11I521Csl), or the answer is not "PVC Direct Set", or
    ''' (A11I517C4 and not A11I522Csl). Example: PVC Direct Set, A11I517C3 true, A11I521Csl true,
    ''' A11I517C4 false appends COMP and skips R62068. With A11I521Csl false instead, COMP is
    ''' skipped and R62068 runs. Any non-PVC answer never gets COMP but always reaches R62068.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case439_R62066(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim rcTemp As String = String.Empty

        ' Set the Basic Rule parameters
        oRule.SetMainProperties(62065, 0, 439, 0, 0, 0)

        ' The answer is tested before any custom condition, so for non-PVC units none of the four
        ' conditions is computed by this first rule.
        Dim bgo As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.UserInput, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Conditions, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
        If bgo Then
            ' Lazy cache: CustomCondition is called only while the CFNotSet_ flag is set. Once the
            ' flag is cleared, later checks on this winProps, here or in R62068, reuse the stored
            ' result instead of evaluating again.
            If winProps.CFNotSet_A11I517C3 Then
                winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C3 = False
            End If
            bgo = winProps.CF_A11I517C3
        End If
        If bgo Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            bgo = winProps.CF_A11I521Csl
        End If
        ' Second alternative of the OR, reached only when the C3 pair failed or the answer
        ' differs; it re-reads the answer and then tests the C4/A11I522Csl pair.
        If Not bgo Then
            bgo = (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.UserInput, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Conditions, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
            If bgo Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                bgo = winProps.CF_A11I517C4
            End If
            If bgo Then
                If winProps.CFNotSet_A11I522Csl Then
                    winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Csl = False
                End If
                bgo = winProps.CF_A11I522Csl
            End If
        End If
        If bgo Then
            rcTemp = "COMP"
            ' Appends rather than replaces, so the rc passed in by the caller stays as the prefix,
            ' and the history entry logs the string after the append.
            rc &= rcTemp
            AddHistoryLogEntryStandardValueRule(62065, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "COMP")
        End If

        ' Set the Basic Rule parameters
        oRule.SetMainProperties(62068, 0, 0, 0, 0, 0)

        ' Unlike rule 62065, this condition starts with A11I517C3 and no answer check, so that
        ' condition is computed here even for non-PVC units.
        If winProps.CFNotSet_A11I517C3 Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
        End If
        bgo = winProps.CF_A11I517C3
        If bgo Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            bgo = Not winProps.CF_A11I521Csl
        End If
        ' Reached when A11I517C3 is false or A11I521Csl is true; any answer other than PVC Direct
        ' Set makes the rule fire whatever the custom conditions say.
        If Not bgo Then
            bgo = (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.UserInput, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Conditions, "Unit Type", "Direct Set Sidelite Options")) <> "PVC Direct Set")
        End If
        ' Last alternative, tried only for a PVC Direct Set answer whose C3 branch failed.
        If Not bgo Then
            If winProps.CFNotSet_A11I517C4 Then
                winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C4 = False
            End If
            bgo = winProps.CF_A11I517C4
            If bgo Then
                If winProps.CFNotSet_A11I522Csl Then
                    winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Csl = False
                End If
                bgo = Not winProps.CF_A11I522Csl
            End If
        End If
        If bgo Then
            ' The continuation returns the extended string, and it must be assigned back to rc
            ' because the string is passed by value.
            rc = GetWindowInstructionValue_Case439_R62068(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends "FX" when (A11I517C3 and (A11I521Cfd or IsSlab3CustomCutWidth)) or (A11I517C4 and
    ''' (A11I522Cfd or IsSlab4CustomCutWidth)). It then appends the frame weatherstrip code when a
    ''' side holds with neither flag: (A11I517C3 and not A11I521Cfd and not IsSlab3CustomCutWidth)
    ''' or the same test for the C4 side. Both can fire. Example: A11I517C3 and A11I521Cfd true,
    ''' A11I517C4 true with both C4 flags false, gives rc &amp; "FX" &amp; the weatherstrip code.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case439_R62068(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim rcTemp As String = String.Empty

        Dim lookupValue As String = ""

        If winProps.CFNotSet_A11I517C3 Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
        End If
        ' No SetMainProperties comes before this first rule, so oRule still holds the 62068
        ' settings made by the caller while it is evaluated; its history entry uses 62067.
        Dim bgo As Boolean = winProps.CF_A11I517C3
        If bgo Then
            If winProps.CFNotSet_A11I521Cfd Then
                winProps.CF_A11I521Cfd = CustomCondition("A11I521Cfd", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cfd = False
            End If
            bgo = winProps.CF_A11I521Cfd
        End If
        ' The OR chain checks A11I517C3 again; the cache makes the repeat a flag test once the
        ' value is set.
        If Not bgo Then
            If winProps.CFNotSet_A11I517C3 Then
                winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C3 = False
            End If
            bgo = winProps.CF_A11I517C3
            If bgo Then
                If winProps.CFNotSet_IsSlab3CustomCutWidth Then
                    winProps.CF_IsSlab3CustomCutWidth = CustomCondition("IsSlab3CustomCutWidth", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSlab3CustomCutWidth = False
                End If
                bgo = winProps.CF_IsSlab3CustomCutWidth
            End If
        End If
        ' The C4 side is tried only when neither C3 alternative held, and its two alternatives
        ' mirror the C3 ones.
        If Not bgo Then
            If winProps.CFNotSet_A11I517C4 Then
                winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C4 = False
            End If
            bgo = winProps.CF_A11I517C4
            If bgo Then
                If winProps.CFNotSet_A11I522Cfd Then
                    winProps.CF_A11I522Cfd = CustomCondition("A11I522Cfd", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Cfd = False
                End If
                bgo = winProps.CF_A11I522Cfd
            End If
        End If
        If Not bgo Then
            If winProps.CFNotSet_A11I517C4 Then
                winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C4 = False
            End If
            bgo = winProps.CF_A11I517C4
            If bgo Then
                If winProps.CFNotSet_IsSlab4CustomCutWidth Then
                    winProps.CF_IsSlab4CustomCutWidth = CustomCondition("IsSlab4CustomCutWidth", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSlab4CustomCutWidth = False
                End If
                bgo = winProps.CF_IsSlab4CustomCutWidth
            End If
        End If
        If bgo Then
            rcTemp = "FX"
            rc &= rcTemp
            AddHistoryLogEntryStandardValueRule(62067, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "FX")
        End If

        ' Set the Basic Rule parameters
        oRule.SetMainProperties(62069, 0, 439, 0, 0, 0)

        If winProps.CFNotSet_A11I517C3 Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
        End If
        ' Negated form of the FX test: each Not narrows the C3 branch, and a false at any step
        ' falls through to the C4 branch.
        bgo = winProps.CF_A11I517C3
        If bgo Then
            If winProps.CFNotSet_A11I521Cfd Then
                winProps.CF_A11I521Cfd = CustomCondition("A11I521Cfd", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cfd = False
            End If
            bgo = Not winProps.CF_A11I521Cfd
        End If
        If bgo Then
            If winProps.CFNotSet_IsSlab3CustomCutWidth Then
                winProps.CF_IsSlab3CustomCutWidth = CustomCondition("IsSlab3CustomCutWidth", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsSlab3CustomCutWidth = False
            End If
            bgo = Not winProps.CF_IsSlab3CustomCutWidth
        End If
        If Not bgo Then
            If winProps.CFNotSet_A11I517C4 Then
                winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C4 = False
            End If
            bgo = winProps.CF_A11I517C4
            If bgo Then
                If winProps.CFNotSet_A11I522Cfd Then
                    winProps.CF_A11I522Cfd = CustomCondition("A11I522Cfd", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Cfd = False
                End If
                bgo = Not winProps.CF_A11I522Cfd
            End If
            If bgo Then
                If winProps.CFNotSet_IsSlab4CustomCutWidth Then
                    winProps.CF_IsSlab4CustomCutWidth = CustomCondition("IsSlab4CustomCutWidth", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSlab4CustomCutWidth = False
                End If
                bgo = Not winProps.CF_IsSlab4CustomCutWidth
            End If
        End If
        ' A true result here means at least one present side has neither cut flag, which is the
        ' case FX did not cover for that side.
        If bgo Then
            ' Set the Lookup properties
            oRule.SetLookupProperties(277, 321, "Frame Weatherstrip Code")
            ' The weatherstrip answer is read as a Results variable and becomes the key for the
            ' lookup; attribute "321" matches the second SetLookupProperties argument.
            lookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.UserInput, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Results, "Frame", "Weatherstrip"))
            rcTemp = DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "321")
            rc &= rcTemp

            AddHistoryLogEntryLookupTableRule(62069, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "Frame Weatherstrip Code")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Builds a three-part value: a first part that replaces rc, then "w", then an appended second
    ''' part. Rules 62070 and 62073 are exact complements (Magnetic and A11I520Crt, versus not
    ''' A11I520Crt or not Magnetic), so exactly one replaces rc and the incoming rc is always
    ''' discarded. Rules 62075 and 62077 are complements on A11I521Clt in the same way. Example:
    ''' Magnetic Weatherstrip, A11I520Crt true, A11I521Clt false gives "COMP-MAG" &amp; "w" &amp;
    ''' the 321 lookup of "Magnetic Weatherstrip".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case439_R62071(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim rcTemp As String = String.Empty

        Dim lookupValue As String = ""

        ' Set the Basic Rule parameters
        oRule.SetMainProperties(62070, 0, 439, 0, 0, 0)

        Dim bgo As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.UserInput, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Conditions, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
        If bgo Then
            If winProps.CFNotSet_A11I520Crt Then
                winProps.CF_A11I520Crt = CustomCondition("A11I520Crt", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Crt = False
            End If
            bgo = winProps.CF_A11I520Crt
        End If
        If bgo Then
            rcTemp = "COMP-MAG"
            ' Replacement: whatever the caller passed in is dropped at this point.
            rc = rcTemp
            AddHistoryLogEntryStandardValueRule(62070, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replacement, BomHistoryTargets.Value, "COMP-MAG")
        End If

        ' Set the Basic Rule parameters
        oRule.SetMainProperties(62073, 0, 439, 0, 0, 0)

        ' When the answer was Magnetic, A11I520Crt is already cached from rule 62070; otherwise it
        ' is computed here for the first time.
        If winProps.CFNotSet_A11I520Crt Then
            winProps.CF_A11I520Crt = CustomCondition("A11I520Crt", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Crt = False
        End If
        bgo = Not winProps.CF_A11I520Crt
        ' Only when A11I520Crt held is the answer checked, so this branch fires for Magnetic units
        ' only if the custom condition failed.
        If Not bgo Then
            bgo = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.UserInput, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Conditions, "Frame", "Weatherstrip")) <> "Magnetic Weatherstrip")
        End If
        If bgo Then
            ' Set the Lookup properties
            oRule.SetLookupProperties(277, 321, "Frame Weatherstrip Code")
            lookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.UserInput, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Results, "Frame", "Weatherstrip"))
            rcTemp = DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "321")
            ' Also a replacement, so the first part of the result is either COMP-MAG or this
            ' lookup, never both.
            rc = rcTemp

            AddHistoryLogEntryLookupTableRule(62073, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replacement, BomHistoryTargets.Value, "Frame Weatherstrip Code")
        End If

        ' Unconditional separator, logged as rule 62074; no SetMainProperties is made for it, so
        ' oRule keeps the 62073 settings.
        bgo = True
        If bgo Then
            rcTemp = "w"
            rc &= rcTemp
            AddHistoryLogEntryStandardValueRule(62074, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "w")
        End If

        ' Set the Basic Rule parameters
        oRule.SetMainProperties(62075, 0, 439, 0, 0, 0)

        ' Same shape as rule 62070, but it tests A11I521Clt and appends, so it builds the part
        ' after "w".
        bgo = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.UserInput, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Conditions, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
        If bgo Then
            If winProps.CFNotSet_A11I521Clt Then
                winProps.CF_A11I521Clt = CustomCondition("A11I521Clt", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Clt = False
            End If
            bgo = winProps.CF_A11I521Clt
        End If
        If bgo Then
            rcTemp = "COMP-MAG"
            rc &= rcTemp
            AddHistoryLogEntryStandardValueRule(62075, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "COMP-MAG")
        End If

        ' Set the Basic Rule parameters
        oRule.SetMainProperties(62077, 0, 439, 0, 0, 0)

        If winProps.CFNotSet_A11I521Clt Then
            winProps.CF_A11I521Clt = CustomCondition("A11I521Clt", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Clt = False
        End If
        ' Complement of rule 62075, so exactly one of COMP-MAG and the lookup code follows "w".
        bgo = Not winProps.CF_A11I521Clt
        If Not bgo Then
            bgo = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.UserInput, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Conditions, "Frame", "Weatherstrip")) <> "Magnetic Weatherstrip")
        End If
        If bgo Then
            ' Set the Lookup properties
            oRule.SetLookupProperties(277, 321, "Frame Weatherstrip Code")
            lookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.UserInput, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Results, "Frame", "Weatherstrip"))
            rcTemp = DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "321")
            rc &= rcTemp

            AddHistoryLogEntryLookupTableRule(62077, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "Frame Weatherstrip Code")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Computes a frame thickness value in which later rules override earlier ones. The 325 lookup
    ''' of the frame thickness answer is the default, AssemblyID 13 replaces it with "1.1875", and a
    ''' Wood Extension Type of "To Be Painted" replaces either with "0.75". Example: assembly 13
    ''' with To Be Painted returns "0.75"; assembly 13 with any other extension type returns
    ''' "1.1875".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case525(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
                        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim lookupValue As String = String.Empty
        Dim currentWindow As AWindow = Nothing
        Dim currentWrapping As MIREVELWrapping = Nothing
        Dim currentGrilleApp As AGrilleApp = Nothing
        Dim oBOMRule As BOMRule = Nothing

        Dim frameThickness As String = String.Empty

        currentWindow = SourceWindow
        currentWrapping = Nothing 'SourceWrapping

        currentGrilleApp = Nothing 'SourceGrilleApp
        ' Wrapping and grille app come from the source window, which overwrites the Nothing
        ' assignments just above.
        currentWrapping = currentWindow.ParentWrapping
        currentGrilleApp = currentWindow.Grilleapp

        ' A new BOMRule is made for each call and bound to this window, its wrapping and grille
        ' app; it is passed to every CSRuleVariableValue below.
        oBOMRule = New BOMRule
        oBOMRule.Window = currentWindow
        oBOMRule.Wrapping = currentWrapping
        oBOMRule.GrilleApp = currentGrilleApp

        Dim bgo As Boolean

        Dim winProps As New WindowInfo_WNAIV525(currentWindow)

        ' Set the Basic Rule parameters
        oBOMRule.SetMainProperties(43461, 0, 525, 0, 0, 0)

        bgo = True
        If bgo Then
            oBOMRule.SetLookupProperties(281, 325, "Frame Thickness Numeric")
            frameThickness = CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_FrameThicknessAnswer", RuleVariableTypes.UserInput, winProps.QV2_Frame_FrameThicknessAnswer, RuleSections.Results, "Frame", "Frame Thickness"))
            ' Attribute "325" matches the second SetLookupProperties argument; the result replaces
            ' the empty starting rc.
            lookupValue = DataAccess.LookupAttribute(frameThickness, String.Empty, String.Empty, "325")
            rc = lookupValue

            AddHistoryLogEntryLookupTableRule(43461, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replacement, BomHistoryTargets.Value, "Frame Thickness Numeric")
        End If

        ' A plain assembly comparison with no custom condition; it is logged as rule 44550 while
        ' oBOMRule still holds the 43461 settings.
        bgo = (AssemblyID = 13)
        If bgo Then
            lookupValue = "1.1875"
            rc = lookupValue
            AddHistoryLogEntryStandardValueRule(44550, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replacement, BomHistoryTargets.Value, "1.1875")
        End If

        ' Set the Basic Rule parameters
        oBOMRule.SetMainProperties(43462, 0, 525, 0, 0, 0)

        ' Evaluated last, so a "To Be Painted" answer wins over both earlier values.
        bgo = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_Frame_WoodExtensionTypeAnswer", RuleVariableTypes.UserInput, winProps.QV3_Frame_WoodExtensionTypeAnswer, RuleSections.Conditions, "Frame", "Wood Extension Type")) = "To Be Painted")
        If bgo Then
            lookupValue = "0.75"
            rc = lookupValue
            AddHistoryLogEntryStandardValueRule(43462, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replacement, BomHistoryTargets.Value, "0.75")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Builds the frame wrapping code from the 92 lookup of the Brickmould or Nail Fin answer, then
    ''' appends suffixes. "-NOVATECH" is added for "Special BM for Shapes" on a unit passing
    ''' HasWeldedPVCUnit. "- INST." or "- LOOSE" follows from the installation answer, and since
    ''' these compare against different strings, at most one of them applies. Example: Special BM
    ''' for Shapes, welded, Loose Brickmould gives code &amp; "-NOVATECH" &amp; "- LOOSE".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case113(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
                        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim lookupValue As String = String.Empty
        Dim currentWindow As AWindow = Nothing
        Dim currentWrapping As MIREVELWrapping = Nothing
        Dim currentGrilleApp As AGrilleApp = Nothing
        Dim boBOMLookUpAttr As BOMLookupRoutineAttributes = Nothing
        Dim oBOMRule As BOMRule = Nothing

        Dim answerSideVal As String = ""
        currentWindow = SourceWindow
        currentWrapping = Nothing 'SourceWrapping

        currentGrilleApp = Nothing 'SourceGrilleApp
        currentWrapping = currentWindow.ParentWrapping
        currentGrilleApp = currentWindow.Grilleapp

        oBOMRule = New BOMRule
        oBOMRule.Window = currentWindow
        oBOMRule.Wrapping = currentWrapping
        oBOMRule.GrilleApp = currentGrilleApp

        Dim bgo As Boolean

        Dim winProps As New WindowInfo_WNAIV113(currentWindow)

        ' Built from the source window and assembly, these attributes feed the HasWeldedPVCUnit
        ' custom condition below.
        boBOMLookUpAttr = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Set the Basic Rule parameters
        oBOMRule.SetMainProperties(5520, 0, 113, 0, 0, 0)

        bgo = True
        If bgo Then
            oBOMRule.SetLookupProperties(72, 92, "Frame Wrapping Code")
            answerSideVal = CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.UserInput, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Results, "Frame", "Brickmould or Nail Fin"))
            ' Attribute "92" matches the second SetLookupProperties argument; the result replaces
            ' the empty starting rc, and each later rule appends to it.
            lookupValue = DataAccess.LookupAttribute(answerSideVal, String.Empty, String.Empty, "92")
            rc = lookupValue

            AddHistoryLogEntryLookupTableRule(5520, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replacement, BomHistoryTargets.Value, "Frame Wrapping Code")
        End If

        ' Set the Basic Rule parameters
        oBOMRule.SetMainProperties(59270, 0, 113, 0, 0, 0)

        bgo = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.UserInput, winProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Conditions, "Frame", "Brickmould or Nail Fin")) = "Special BM for Shapes")
        If bgo Then
            ' The winProps is created in this call, so the flag guard runs HasWeldedPVCUnit at
            ' most once here, and only for the Special BM for Shapes answer.
            If winProps.CFNotSet_HasWeldedPVCUnit Then
                winProps.CF_HasWeldedPVCUnit = CustomCondition("HasWeldedPVCUnit", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(boBOMLookUpAttr))
                winProps.CFNotSet_HasWeldedPVCUnit = False
            End If
            bgo = winProps.CF_HasWeldedPVCUnit
        End If
        If bgo Then
            lookupValue = "-NOVATECH"
            rc &= lookupValue
            AddHistoryLogEntryStandardValueRule(59270, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "-NOVATECH")
        End If

        ' Set the Basic Rule parameters
        oBOMRule.SetMainProperties(50948, 0, 113, 0, 0, 0)

        ' Appended after any "-NOVATECH", so suffix order follows rule order.
        bgo = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_Frame_BrickmouldInstallationAnswer", RuleVariableTypes.UserInput, winProps.QV3_Frame_BrickmouldInstallationAnswer, RuleSections.Conditions, "Frame", "Brickmould Installation")) = "Installed Brickmould")
        If bgo Then
            lookupValue = "- INST."
            rc &= lookupValue
            AddHistoryLogEntryStandardValueRule(50948, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "- INST.")
        End If

        ' Set the Basic Rule parameters
        oBOMRule.SetMainProperties(50949, 0, 113, 0, 0, 0)

        ' Read separately from rule 50948; an installation answer matching neither string adds no
        ' suffix.
        bgo = (CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_Frame_BrickmouldInstallationAnswer", RuleVariableTypes.UserInput, winProps.QV3_Frame_BrickmouldInstallationAnswer, RuleSections.Conditions, "Frame", "Brickmould Installation")) = "Loose Brickmould")
        If bgo Then
            lookupValue = "- LOOSE"
            rc &= lookupValue
            AddHistoryLogEntryStandardValueRule(50949, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Value, "- LOOSE")
        End If

        Return rc
    End Function

End Class
