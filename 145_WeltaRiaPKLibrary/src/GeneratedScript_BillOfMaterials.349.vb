' Builds a smart-code string for window assembly instructions under case 752 by running a fixed
' sequence of rules against a window's answers and appending a short code fragment for each rule
' that matches. Every function takes the code built so far as rc, extends or replaces it, and
' returns the new string. Because rc is passed ByVal, callers must use the return value. Most rule
' blocks first call SetMainProperties on the one shared BOMRule, and SetLookupProperties for
' lookups, before CSRuleVariableValue reads answers through it. Each added fragment is logged with
' its rule number and the running string, and the block order fixes the fragment order.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports WeltaRia.Core
Imports WeltaRia.Carrier
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Window Assembly Instructions "

    ''' <summary>
    ''' Appends, in this order: a two-letter colour code from the exterior/interior base colour
    ''' pair, a glazing code, a door glazing fragment from a nested function, two database lookup
    ''' values with a custom grille code between them, a screen-side letter and an "X" for two
    ''' screens. Only the lookup block runs unconditionally. The other blocks add nothing when their
    ''' condition fails, so any of those fragments may be absent.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R66871(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
    ByVal gaProps As GrilleAppInfo_WNAIV752, ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' This function is only called by GetWindowInstructionValue_Case752, 
        ' so no need to log any results (the instruction function will log)
        Dim result As Boolean
        ' sCalcValue holds only the most recent fragment, while rc accumulates all of them.
        Dim sCalcValue As String = String.Empty
        ' ext and intr are the two keys for each lookup, and both lookup rules below reuse them.
        Dim ext As String = ""
        Dim intr As String = ""

        ' Rule 66882 is of type Standard Value (1) 
        ' Rule 66882 has 4 questions assigned
        oRule.SetMainProperties(66882, 0, 752, 0, 0, 0)
        ' Each colour rule matches either of two exterior/interior pairs. The first pair is tested
        ' here. Under Option Strict Off the 1/0 assignments below are converted to True/False in
        ' the Boolean result.
        result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", 1, winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)")
        ' AndAlso skips reading the interior colour when the exterior test already failed.
        If (result AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV26_BaseColor_InteriorAluminumBaseColorAnswer", 1, winProps.QV26_BaseColor_InteriorAluminumBaseColorAnswer, 0, "Base Color", "Interior Aluminum Base Color")) = "White #141") Then
            result = 1
        Else
            result = 0
        End If
        ' Only when the first pair did not match is the second pair, with the K-numbered colour
        ' names, tested.
        If Not result Then
            result = CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", 1, winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)"
            If (result AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV26_BaseColor_InteriorAluminumBaseColorAnswer", 1, winProps.QV26_BaseColor_InteriorAluminumBaseColorAnswer, 0, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)") Then
                result = 1
            Else
                result = 0
            End If
        End If
        ' The four colour rules use distinct exterior/interior combinations, and each answer can
        ' equal only one string, so at most one of WH, WB, BW, BR is appended.
        If (result) Then
            sCalcValue = "WH"
            rc += sCalcValue
            ' The log receives rc after the fragment was added, so the entry records the whole
            ' running string rather than just "WH".
            AddHistoryLogEntryStandardValueRule(66882, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "WH")
        End If

        ' Rule 66948 is of type Standard Value (1) 
        ' Rule 66948 has 4 questions assigned
        oRule.SetMainProperties(66948, 0, 752, 0, 0, 0)
        ' Same two-pair pattern as the previous rule, with white outside and brown inside, giving
        ' "WB".
        result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", 1, winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)")
        If (result AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV26_BaseColor_InteriorAluminumBaseColorAnswer", 1, winProps.QV26_BaseColor_InteriorAluminumBaseColorAnswer, 0, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (A19)") Then
            result = 1
        Else
            result = 0
        End If
        If Not result Then
            result = CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", 1, winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)"
            If (result AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV26_BaseColor_InteriorAluminumBaseColorAnswer", 1, winProps.QV26_BaseColor_InteriorAluminumBaseColorAnswer, 0, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)") Then
                result = 1
            Else
                result = 0
            End If
        End If
        If (result) Then
            sCalcValue = "WB"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(66948, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "WB")
        End If

        ' Rule 66949 is of type Standard Value (1) 
        ' Rule 66949 has 4 questions assigned
        oRule.SetMainProperties(66949, 0, 752, 0, 0, 0)
        ' Brown exterior with white interior, in either naming, gives "BW".
        result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", 1, winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)")
        If (result AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV26_BaseColor_InteriorAluminumBaseColorAnswer", 1, winProps.QV26_BaseColor_InteriorAluminumBaseColorAnswer, 0, "Base Color", "Interior Aluminum Base Color")) = "White #141") Then
            result = 1
        Else
            result = 0
        End If
        If Not result Then
            result = CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", 1, winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)"
            If (result AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV26_BaseColor_InteriorAluminumBaseColorAnswer", 1, winProps.QV26_BaseColor_InteriorAluminumBaseColorAnswer, 0, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)") Then
                result = 1
            Else
                result = 0
            End If
        End If
        If (result) Then
            sCalcValue = "BW"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(66949, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "BW")
        End If

        ' Rule 66883 is of type Standard Value (1) 
        ' Rule 66883 has 4 questions assigned
        oRule.SetMainProperties(66883, 0, 752, 0, 0, 0)
        ' Brown on both sides, in either naming, gives "BR".
        result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", 1, winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)")
        If (result AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV26_BaseColor_InteriorAluminumBaseColorAnswer", 1, winProps.QV26_BaseColor_InteriorAluminumBaseColorAnswer, 0, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (A19)") Then
            result = 1
        Else
            result = 0
        End If
        If Not result Then
            result = CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_ExteriorAluminumBaseColorAnswer", 1, winProps.QV8_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)"
            If (result AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV26_BaseColor_InteriorAluminumBaseColorAnswer", 1, winProps.QV26_BaseColor_InteriorAluminumBaseColorAnswer, 0, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)") Then
                result = 1
            Else
                result = 0
            End If
        End If
        If (result) Then
            sCalcValue = "BR"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(66883, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "BR")
        End If

        ' Rule 66870 is of type Standard Value (1) 
        ' Rule 66870 has 1 question assigned
        oRule.SetMainProperties(66870, 0, 752, 0, 0, 0)
        ' The three glazing rules compare one answer with three different strings, so at most one
        ' of TS, TT, SS is appended.
        result = CSRuleVariableValue(oRule, New RuleVariable("QV13_Glass_GlazingMethodAnswer", 1, winProps.QV13_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"
        If (result) Then
            sCalcValue = "TS"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(66870, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "TS")
        End If

        ' Rule 66872 is of type Standard Value (1) 
        ' Rule 66872 has 1 question assigned
        oRule.SetMainProperties(66872, 0, 752, 0, 0, 0)
        result = CSRuleVariableValue(oRule, New RuleVariable("QV13_Glass_GlazingMethodAnswer", 1, winProps.QV13_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"
        If (result) Then
            sCalcValue = "TT"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(66872, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "TT")
        End If

        ' Rule 66873 is of type Standard Value (1) 
        ' Rule 66873 has 1 question assigned
        oRule.SetMainProperties(66873, 0, 752, 0, 0, 0)
        result = CSRuleVariableValue(oRule, New RuleVariable("QV13_Glass_GlazingMethodAnswer", 1, winProps.QV13_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Single Exterior & Interior"
        If (result) Then
            sCalcValue = "SS"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(66873, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "SS")
        End If

        ' Rule 70961 is of type Standard Value (1) 
        ' Rule 70961 has 1 question assigned
        oRule.SetMainProperties(70961, 0, 0, 0, 0, 0)
        ' The door answer picks which nested function adds a glazing fragment. The two door
        ' strings differ, so at most one nested function runs. The nested glazing strings differ
        ' from the three tested above, so a single glazing answer yields a fragment from one set
        ' at most.
        result = CSRuleVariableValue(oRule, New RuleVariable("QV27_Frame_CompleteDoorAnswer", 1, winProps.QV27_Frame_CompleteDoorAnswer, 0, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)"
        If (result) Then
            ' The nested function returns the extended string, which replaces rc here. That
            ' function resets oRule for each of its own rules.
            rc = GetWindowInstructionValue_Case752_R70961(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Rule 70966 is of type Standard Value (1) 
        ' Rule 70966 has 1 question assigned
        oRule.SetMainProperties(70966, 0, 0, 0, 0, 0)
        ' Half-door counterpart of the previous rule, using hyphenated fragments instead.
        result = CSRuleVariableValue(oRule, New RuleVariable("QV27_Frame_CompleteDoorAnswer", 1, winProps.QV27_Frame_CompleteDoorAnswer, 0, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)"
        If (result) Then
            rc = GetWindowInstructionValue_Case752_R70966(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Rule 66942 is of type Lookup Table (3) 
        oRule.SetMainProperties(66942, 0, 752, 0, 0, 0)
        ' result is forced True, so this block runs for every window. Its three fragments are
        ' always appended in this order: glass lookup, custom grille code, capping lookup.
        result = True
        If (result) Then
            ' Lookup properties are set on the shared rule object before its answers are read for
            ' this lookup.
            oRule.SetLookupProperties(402, 485, "Smart Code 2PLUS2 Glass")
            ext = CSRuleVariableValue(oRule, New RuleVariable("QV28_Glass_ExteriorPanelGlassTypeAnswer", 1, winProps.QV28_Glass_ExteriorPanelGlassTypeAnswer, 1, "Glass", "Exterior Panel Glass Type"))
            intr = CSRuleVariableValue(oRule, New RuleVariable("QV29_Glass_InteriorPanelGlassTypeAnswer", 1, winProps.QV29_Glass_InteriorPanelGlassTypeAnswer, 1, "Glass", "Interior Panel Glass Type"))
            ' Exterior and interior glass types are the two keys into attribute table "485", and
            ' the third key is empty. Whatever the lookup returns is appended as it is.
            sCalcValue = DataAccess.LookupAttribute(ext, intr, String.Empty, "485")
            ' The calculated value was just a "DB Lookup", so an "Answer Your Value" was not entered for a Lookup value.
            rc += sCalcValue
            AddHistoryLogEntryLookupTableRule(66942, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "Smart Code 2PLUS2 Glass")
            ' The custom function receives the routine attributes rather than a single answer. Its
            ' result is logged under rule 74322, which gets no SetMainProperties call of its own,
            ' so oRule still holds the settings for rule 66942 at this point.
            sCalcValue = CustomBOMValue("GenerateSliderGrillSmartCode", New CustomBOMValueParam(oAttributes))
            rc += sCalcValue
            AddHistoryLogEntryCustomFunctionRule(74322, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "GenerateSliderGrillSmartCode")

            ' Rule 66945 is of type Lookup Table (3) 
            ' Rule 66945 has 2 questions assigned
            oRule.SetMainProperties(66945, 0, 752, 0, 0, 0)
            ' This rule is nested in the same always-true block, so it also runs every time.
            ' Calling SetMainProperties again switches the shared rule object to 66945 before its
            ' two answers are read.
            oRule.SetLookupProperties(433, 530, "Smart Code 2PLUS2 Exterior Capping Code")
            ext = CSRuleVariableValue(oRule, New RuleVariable("QV30_Frame_ExteriorFrameMaterialAnswer", 1, winProps.QV30_Frame_ExteriorFrameMaterialAnswer, 1, "Frame", "Exterior Frame Material"))
            intr = CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_AssemblyAnswer", 1, winProps.QV9_UnitType_AssemblyAnswer, 1, "Unit Type", "Assembly"))
            ' Exterior frame material and unit assembly are the keys into table "530". Because ext
            ' and intr are overwritten, the glass keys are gone after this point.
            sCalcValue = DataAccess.LookupAttribute(ext, intr, String.Empty, "530")
            ' The calculated value was just a "DB Lookup", so an "Answer Your Value" was not entered for a Lookup value.
            rc += sCalcValue
            AddHistoryLogEntryLookupTableRule(66945, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "Smart Code 2PLUS2 Exterior Capping Code")
        End If

        ' Rule 66946 is of type Standard Value (1) 
        ' Rule 66946 has 1 question assigned
        oRule.SetMainProperties(66946, 0, 752, 0, 0, 0)
        ' Left and Right are tested against the same answer, so at most one of "L" or "R" is
        ' appended, and any other answer adds nothing.
        result = CSRuleVariableValue(oRule, New RuleVariable("QV23_Screen_ScreenSideAnswer", 1, winProps.QV23_Screen_ScreenSideAnswer, 0, "Screen", "Screen Side")) = "Left"
        If (result) Then
            sCalcValue = "L"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(66946, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "L")
        End If
        ' Rule 66947 is of type Standard Value (1) 
        ' Rule 66947 has 1 question assigned
        oRule.SetMainProperties(66947, 0, 752, 0, 0, 0)
        result = CSRuleVariableValue(oRule, New RuleVariable("QV23_Screen_ScreenSideAnswer", 1, winProps.QV23_Screen_ScreenSideAnswer, 0, "Screen", "Screen Side")) = "Right"
        If (result) Then
            sCalcValue = "R"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(66947, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "R")
        End If

        ' Rule 72232 is of type Standard Value (1) 
        ' Rule 72232 has 1 question assigned
        oRule.SetMainProperties(72232, 0, 752, 0, 0, 0)
        ' Either two-screen option appends a single "X". The second read happens only when the
        ' first did not match.
        result = CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", 1, winProps.QV21_Screen_ScreenOptionAnswer, 0, "Screen", "Screen Option")) = "Two Screens"
        If Not result Then
            result = CSRuleVariableValue(oRule, New RuleVariable("QV21_Screen_ScreenOptionAnswer", 1, winProps.QV21_Screen_ScreenOptionAnswer, 0, "Screen", "Screen Option")) = "Two Sliding Screens"
        End If
        If (result) Then
            sCalcValue = "X"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(72232, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "X")
        End If

        ' Example: with incoming rc "P", both colours "White (K-1285)", door "Half Door (1 Set of
        ' Panel)", glazing "Exterior Set Only, Thermo", screen side "Right" and option "Two
        ' Sliding Screens", the return is "P", then "WH", "T-", the table 485 result, the custom
        ' grille code, the table 530 result, "R" and "X".
        GetWindowInstructionValue_Case752_R66871 = rc
    End Function
    ''' <summary>
    ''' Appends the complete-door glazing fragment. Each rule compares the same glazing answer with
    ''' a different string, so at most one of "Sx", "Tx", "xT", "xS" is appended. Nothing is added
    ''' for any other glazing value, including the three the caller handles itself.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R70961(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
    ByVal gaProps As GrilleAppInfo_WNAIV752, ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim result As Boolean
        Dim sCalcValue As String = String.Empty

        ' Rule 70957 is of type Standard Value (1) 
        ' Rule 70957 has 1 question assigned
        oRule.SetMainProperties(70957, 0, 752, 0, 0, 0)
        ' Each rule here calls SetMainProperties with 752 before reading, replacing the settings
        ' the caller left on oRule for rule 70961.
        result = CSRuleVariableValue(oRule, New RuleVariable("QV13_Glass_GlazingMethodAnswer", 1, winProps.QV13_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Exterior Set Only, Single"
        If (result) Then
            sCalcValue = "Sx"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(70957, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "Sx")
        End If

        ' Rule 70958 is of type Standard Value (1) 
        ' Rule 70958 has 1 question assigned
        oRule.SetMainProperties(70958, 0, 752, 0, 0, 0)
        result = CSRuleVariableValue(oRule, New RuleVariable("QV13_Glass_GlazingMethodAnswer", 1, winProps.QV13_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Exterior Set Only, Thermo"
        If (result) Then
            sCalcValue = "Tx"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(70958, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "Tx")
        End If

        ' Rule 70959 is of type Standard Value (1) 
        ' Rule 70959 has 1 question assigned
        oRule.SetMainProperties(70959, 0, 752, 0, 0, 0)
        result = CSRuleVariableValue(oRule, New RuleVariable("QV13_Glass_GlazingMethodAnswer", 1, winProps.QV13_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Interior Set Only, Thermo"
        If (result) Then
            sCalcValue = "xT"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(70959, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "xT")
        End If

        ' Rule 70960 is of type Standard Value (1) 
        ' Rule 70960 has 1 question assigned
        oRule.SetMainProperties(70960, 0, 752, 0, 0, 0)
        result = CSRuleVariableValue(oRule, New RuleVariable("QV13_Glass_GlazingMethodAnswer", 1, winProps.QV13_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Interior Set Only, Single"
        If (result) Then
            sCalcValue = "xS"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(70960, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "xS")
        End If

        ' Returns rc with at most one fragment added, and the caller assigns it back.
        GetWindowInstructionValue_Case752_R70961 = rc
    End Function
    ''' <summary>
    ''' Runs the same four glazing tests as the complete-door function, but with fragments "S-",
    ''' "T-", "-T", "-S", and at most one is appended. Example: glazing "Interior Set Only, Single"
    ''' turns an incoming "PWH" into "PWH-S".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R70966(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
    ByVal gaProps As GrilleAppInfo_WNAIV752, ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim result As Boolean
        Dim sCalcValue As String = String.Empty

        ' Rule 70962 is of type Standard Value (1) 
        ' Rule 70962 has 1 question assigned
        oRule.SetMainProperties(70962, 0, 752, 0, 0, 0)
        ' Each rule resets the shared rule object to its own number before reading the glazing
        ' answer.
        result = CSRuleVariableValue(oRule, New RuleVariable("QV13_Glass_GlazingMethodAnswer", 1, winProps.QV13_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Exterior Set Only, Single"
        If (result) Then
            sCalcValue = "S-"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(70962, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "S-")
        End If

        ' Rule 70963 is of type Standard Value (1) 
        ' Rule 70963 has 1 question assigned
        oRule.SetMainProperties(70963, 0, 752, 0, 0, 0)
        result = CSRuleVariableValue(oRule, New RuleVariable("QV13_Glass_GlazingMethodAnswer", 1, winProps.QV13_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Exterior Set Only, Thermo"
        If (result) Then
            sCalcValue = "T-"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(70963, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "T-")
        End If

        ' Rule 70964 is of type Standard Value (1) 
        ' Rule 70964 has 1 question assigned
        oRule.SetMainProperties(70964, 0, 752, 0, 0, 0)
        result = CSRuleVariableValue(oRule, New RuleVariable("QV13_Glass_GlazingMethodAnswer", 1, winProps.QV13_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Interior Set Only, Thermo"
        If (result) Then
            sCalcValue = "-T"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(70964, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "-T")
        End If

        ' Rule 70965 is of type Standard Value (1) 
        ' Rule 70965 has 1 question assigned
        oRule.SetMainProperties(70965, 0, 752, 0, 0, 0)
        result = CSRuleVariableValue(oRule, New RuleVariable("QV13_Glass_GlazingMethodAnswer", 1, winProps.QV13_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Interior Set Only, Single"
        If (result) Then
            sCalcValue = "-S"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(70965, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "-S")
        End If

        ' Returns the possibly extended string, which the caller must store back into its own rc.
        GetWindowInstructionValue_Case752_R70966 = rc
    End Function

    ''' <summary>
    ''' Builds the parts smart code. It always appends a lookup on the unit type. When the
    ''' internal-only options answer is "Yes" and the unit type is "Frame Only", it then overwrites
    ''' the whole string with the Internal Product SKU answer.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R72075(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
    ByVal gaProps As GrilleAppInfo_WNAIV752, ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' This function is only called by GetWindowInstructionValue_Case752, 
        ' so no need to log any results (the instruction function will log)
        Dim result As Boolean
        Dim sCalcValue As String = String.Empty
        ' lut is the single key for the parts lookup.
        Dim lut As String = ""

        ' Rule 72074 is of type Lookup Table (3) 
        ' Rule 72074 has 1 question assigned
        oRule.SetMainProperties(72074, 0, 752, 0, 0, 0)
        ' result is forced True, so the unit-type lookup into table "531" runs every time.
        result = True
        If (result) Then
            oRule.SetLookupProperties(434, 531, "SLider Smart Code - Parts")
            lut = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_UnitTypeAnswer", 1, winProps.QV5_UnitType_UnitTypeAnswer, 1, "Unit Type", "Unit Type"))
            ' Unit type is the only key, and the second and third keys are empty.
            sCalcValue = DataAccess.LookupAttribute(lut, String.Empty, String.Empty, "531")
            ' The calculated value was just a "DB Lookup", so an "Answer Your Value" was not entered for a Lookup value.
            rc += sCalcValue
            AddHistoryLogEntryLookupTableRule(72074, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "SLider Smart Code - Parts")
        End If

        ' Rule 72268 has 2 questions assigned
        oRule.SetMainProperties(72268, 0, 752, 0, 0, 0)
        ' Both conditions must hold, and AndAlso skips reading the unit type when the options
        ' answer is not "Yes".
        result = CSRuleVariableValue(oRule, New RuleVariable("QV31_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", 1, winProps.QV31_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, 0, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes"
        If result AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_UnitTypeAnswer", 1, winProps.QV5_UnitType_UnitTypeAnswer, 0, "Unit Type", "Unit Type")) = "Frame Only" Then
            result = 1
        Else
            result = 0
        End If
        If (result) Then
            sCalcValue = GetWindowQuestionCurrentStringValue(oAttributes, "Unit Type", "Internal Product SKU")
            ' This is a plain assignment, not +=, so the incoming rc and the lookup fragment just
            ' appended are both discarded. Example: rc "P" plus lookup "Q" gives "PQ", but when
            ' this rule matches the return is only the SKU string.
            rc = sCalcValue
            ' This entry is logged as a virtual function rule with the Reference action and the
            ' question's group and name, unlike the Compute entries elsewhere.
            AddHistoryLogEntryVirtualFunctionRule(72268, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Reference, BomHistoryTargets.CalculatedValue, "Get Question String Value (Window)", "Unit Type", "Internal Product SKU")
        End If

        GetWindowInstructionValue_Case752_R72075 = rc
    End Function

    ''' <summary>
    ''' Appends a call-height suffix from a numeric window value. No question is read, so oRule is
    ''' never updated here and the settings from the previous rule remain on it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case752_R89720(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
    ByVal gaProps As GrilleAppInfo_WNAIV752, ByVal winProps As WindowInfo_WNAIV752, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' This function is only called by GetWindowInstructionValue_Case752, 
        ' so no need to log any results (the instruction function will log)
        Dim result As Boolean
        Dim sCalcValue As String = String.Empty

        ' Rule 89713 is of type Standard Value (1) 
        ' Rule 89713 has 1 question assigned
        result = winProps.DV32_CallHeightValue = 81.5F
        ' Uses exact Single equality. Both 81.5 and 81.0 are exactly representable, so those
        ' stored values compare true, while a nearby value such as 81.49 matches neither rule and
        ' adds nothing.
        If (result) Then
            sCalcValue = "-81.5"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(89713, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "-81.5")
        End If

        ' Rule 89721 is of type Standard Value (1) 
        ' Rule 89721 has 1 question assigned
        result = winProps.DV32_CallHeightValue = 81.0F
        ' 81.0 differs from 81.5, so at most one suffix is appended. Example: rc "PQ" with a
        ' height of 81.0 returns "PQ-23".
        If (result) Then
            sCalcValue = "-23"
            rc += sCalcValue
            AddHistoryLogEntryStandardValueRule(89721, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Compute, BomHistoryTargets.CalculatedValue, "-23")
        End If

        ' Returns rc unchanged when the height is neither 81.5 nor 81.0.
        GetWindowInstructionValue_Case752_R89720 = rc
    End Function

#End Region

End Class
