' Builds hardware part-ID strings for three window cases by joining fixed code fragments with a
' color code read from a lookup table. The fragments are chosen from the window's paint and
' exterior-color answers and, in one case, its series ID. Each function binds a new BOMRule to the
' window, its parent wrapping and its grille app, and wraps the window in a case-specific
' WindowInfo object to read answers. It then runs its rules in a fixed order, calling
' SetMainProperties before each rule with a number that the history entry reuses when the rule
' fires. Every appended fragment is logged together with the ID built so far, and the finished
' string is returned.
Option Explicit On

Imports WeltaRia
Imports WeltaRia.PKLibrary.VerifyVersion_BillOfMaterials
Imports WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window_Info"

    ''' Get the PartID value for a Window part
    ''' The AWindow to Verify
    ''' The assembly id that will be assigned to the parts created
    ''' The part id to use for the last figure component so the client knows where to put the parts back
    Private Function GetWindowPartIDValue_Case455(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        ' Accumulator for the part ID: the first rule overwrites it with the prefix, and each
        ' later matching rule appends one fragment.
        Dim sCurrentPartID As String = String.Empty
        Dim bomRule As BOMRule
        Dim AeroWindow As AWindow
        Dim AeroWindowWrapping As MIREVELWrapping
        Dim AeroWindowGrilleApp As AGrilleApp

        ' SourceWindow must not be Nothing, because ParentWrapping and Grilleapp are read from it
        ' straight away.
        AeroWindow = SourceWindow
        AeroWindowWrapping = Nothing
        AeroWindowGrilleApp = Nothing

        AeroWindowWrapping = AeroWindow.ParentWrapping
        AeroWindowGrilleApp = AeroWindow.Grilleapp

        ' Create a BOMRule object that will allow us to test our BOM rule tables against Aero window
        bomRule = New BOMRule

        ' The rule object carries the window, wrapping and grille app, so every
        ' CSRuleVariableValue call below evaluates answers against this one window.
        bomRule.Window = AeroWindow
        bomRule.Wrapping = AeroWindowWrapping
        bomRule.GrilleApp = AeroWindowGrilleApp

        Dim VariableValue As String
        Dim tempValue As String = String.Empty
        VariableValue = ""

        ' Figure out what PartID is needed for this window


        Dim myWindow As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC455(AeroWindow)
        ' Starts True so the first rule fires unconditionally; every later rule reassigns it
        ' before its If.
        Dim myRule As Boolean = True

        If myRule Then ' Hardware - Get Value from Table
            tempValue = "BH__"
            ' A plain assignment, not an append: this makes "BH__" the prefix that every later
            ' fragment follows.
            sCurrentPartID = tempValue

            ' AssemblyID and PartID are used only in the history entries; they never change the
            ' returned string.
            AddHistoryLogEntryStandardValueRule(68619, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_GetValue, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "BH__")
        End If

        ' The rule number set here is the same one passed to this rule's history entry below, so
        ' keep the two in step when editing.
        bomRule.SetMainProperties(87346, 0, 0, 455, 0, 0)

        ' True for any paint answer other than "Exterior"; the three blocks after it all require
        ' "Exterior", so between them every paint answer is covered.
        myRule = CSRuleVariableValue(bomRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, myWindow.QV2_ColorFinish_PaintAnswer, RuleSections.Color_F, "Color / Finish", "Paint")) <> "Exterior"

        If myRule Then ' Hardware - Base On Interior Aluminum Color - Exterior
            ' The lookup properties are set before the answer is evaluated, and the 501 passed
            ' here matches the attribute argument given to LookupAttribute below.
            bomRule.SetLookupProperties(413, 501, "Slider Wide Sash Aluminum Color Codes")
            VariableValue = CSRuleVariableValue(bomRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, myWindow.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color"))
            ' The exterior aluminum base-color answer is the key into the lookup, and whatever
            ' comes back is appended as the color fragment.
            tempValue = DataAccess.LookupAttribute(VariableValue, "", "", "501")
            sCurrentPartID = sCurrentPartID & tempValue

            ' Logged with the lookup table name instead of the fragment, and with the accumulated
            ' ID, which is "BH__" followed by the looked-up code.
            AddHistoryLogEntryLookupTableRule(87346, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "Slider Wide Sash Aluminum Color Codes")
        End If
        bomRule.SetMainProperties(87998, 0, 0, 455, 0, 0)

        ' AndAlso short-circuits, so when paint is not "Exterior" no exterior-color answer is
        ' evaluated. With paint "Exterior" and any color other than the three named ones, this
        ' rule appends "VW".
        myRule = CSRuleVariableValue(bomRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, myWindow.QV2_ColorFinish_PaintAnswer, RuleSections.Color_F, "Color / Finish", "Paint")) = "Exterior" AndAlso
          CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso
          CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" AndAlso
          CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) <> "A-33 gentek slate"

        If myRule Then ' Hardware - Base On Interior Aluminum Color - Exterior
            tempValue = "VW"
            sCurrentPartID = sCurrentPartID & tempValue

            AddHistoryLogEntryStandardValueRule(87998, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "VW")
        End If
        bomRule.SetMainProperties(87349, 0, 0, 455, 0, 0)

        ' This rule and the next two each require a different named exterior color. Provided each
        ' answer evaluates the same every time it is read, exactly one color fragment is appended
        ' per window, counting the lookup and "VW" rules. Example: paint "Exterior" with "A-19
        ' gentek commercial brown" leaves "BH__BR" at this point.
        myRule = CSRuleVariableValue(bomRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, myWindow.QV2_ColorFinish_PaintAnswer, RuleSections.Color_F, "Color / Finish", "Paint")) = "Exterior" AndAlso
          (CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")

        If myRule Then ' Hardware - Base On Interior Aluminum Color - Exterior
            tempValue = "BR"
            sCurrentPartID = sCurrentPartID & tempValue

            AddHistoryLogEntryStandardValueRule(87349, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "BR")
        End If
        bomRule.SetMainProperties(87350, 0, 0, 455, 0, 0)

        ' Same pattern as the brown rule, keyed on "A-23 gentek black" and appending "BK".
        myRule = CSRuleVariableValue(bomRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, myWindow.QV2_ColorFinish_PaintAnswer, RuleSections.Color_F, "Color / Finish", "Paint")) = "Exterior" AndAlso
          (CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) = "A-23 gentek black")

        If myRule Then ' Hardware - Base On Interior Aluminum Color - Exterior
            tempValue = "BK"
            sCurrentPartID = sCurrentPartID & tempValue

            AddHistoryLogEntryStandardValueRule(87350, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "BK")
        End If
        bomRule.SetMainProperties(87351, 0, 0, 455, 0, 0)

        ' Same pattern again, keyed on "A-33 gentek slate" and appending "SL".
        myRule = CSRuleVariableValue(bomRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, myWindow.QV2_ColorFinish_PaintAnswer, RuleSections.Color_F, "Color / Finish", "Paint")) = "Exterior" AndAlso
          (CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) = "A-33 gentek slate")

        If myRule Then ' Hardware - Base On Interior Aluminum Color - Exterior
            tempValue = "SL"
            sCurrentPartID = sCurrentPartID & tempValue

            AddHistoryLogEntryStandardValueRule(87351, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "SL")
        End If
        ' Spring Latch
        myRule = True
        ' Runs for every window in this case and closes the ID with "ECH". Paint "Exterior" with
        ' "A-23 gentek black" yields "BH__BKECH", while a non-Exterior paint yields "BH__", then
        ' the looked-up code, then "ECH".
        If myRule Then ' Hardware - Get Value from Table
            tempValue = "ECH"
            sCurrentPartID = sCurrentPartID & tempValue

            AddHistoryLogEntryStandardValueRule(68628, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "ECH")
        End If


        ' The returned string is exactly the concatenation logged in the last history entry.
        Return sCurrentPartID

    End Function

    ''' Get the PartID value for a Window part
    ''' The AWindow to Verify
    ''' The assembly id that will be assigned to the parts created
    ''' The part id to use for the last figure component so the client knows where to put the parts back
    Private Function GetWindowPartIDValue_Case454(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        ' Same accumulator pattern as case 455: the prefix, one color fragment, "TTH", and an
        ' optional "-2" suffix.
        Dim sCurrentPartID As String = String.Empty
        Dim bomRule As BOMRule
        Dim AeroWindow As AWindow
        Dim AeroWindowWrapping As MIREVELWrapping
        Dim AeroWindowGrilleApp As AGrilleApp

        AeroWindow = SourceWindow
        AeroWindowWrapping = Nothing
        AeroWindowGrilleApp = Nothing

        ' Read before the rule object is filled, so a Nothing SourceWindow fails here, before any
        ' rule runs.
        AeroWindowWrapping = AeroWindow.ParentWrapping
        AeroWindowGrilleApp = AeroWindow.Grilleapp

        ' Create a BOMRule object that will allow us to test our BOM rule tables against Aero window
        bomRule = New BOMRule

        bomRule.Window = AeroWindow
        bomRule.Wrapping = AeroWindowWrapping
        bomRule.GrilleApp = AeroWindowGrilleApp

        Dim VariableValue As String
        Dim tempValue As String = String.Empty
        VariableValue = ""

        ' Figure out what PartID is needed for this window


        Dim myWindow As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC454(AeroWindow)
        ' Makes the prefix rule unconditional, as in case 455.
        Dim myRule As Boolean = True

        If myRule Then ' Hardware - Get Value from Table
            tempValue = "BH__"
            sCurrentPartID = tempValue

            AddHistoryLogEntryStandardValueRule(68620, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_GetValue, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "BH__")
        End If

        bomRule.SetMainProperties(87353, 0, 0, 454, 0, 0)

        ' Same non-Exterior lookup rule as case 455, with this case's own rule number and answers
        ' read from WindowInfo_WNPC454.
        myRule = CSRuleVariableValue(bomRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, myWindow.QV2_ColorFinish_PaintAnswer, RuleSections.Color_F, "Color / Finish", "Paint")) <> "Exterior"

        If myRule Then ' Hardware - Base On Interior Aluminum Color - Exterior
            bomRule.SetLookupProperties(413, 501, "Slider Wide Sash Aluminum Color Codes")
            VariableValue = CSRuleVariableValue(bomRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, myWindow.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color"))
            tempValue = DataAccess.LookupAttribute(VariableValue, "", "", "501")
            sCurrentPartID = sCurrentPartID & tempValue

            AddHistoryLogEntryLookupTableRule(87353, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "Slider Wide Sash Aluminum Color Codes")
        End If
        bomRule.SetMainProperties(89783, 0, 0, 454, 0, 0)

        ' Unlike case 455, the catch-all exterior color is split by series: a series ID other than
        ' 24 appends "VW", and the next rule appends "WH" for series 24. The series test comes
        ' first, so for the other series none of the answers are evaluated.
        myRule = myWindow.iSeriesID <> 24 AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, myWindow.QV2_ColorFinish_PaintAnswer, RuleSections.Color_F, "Color / Finish", "Paint")) = "Exterior" AndAlso
          CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso
          CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" AndAlso
          CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) <> "A-33 gentek slate"

        If myRule Then ' Hardware - Base On Interior Aluminum Color - Exterior
            tempValue = "VW"
            sCurrentPartID = sCurrentPartID & tempValue

            AddHistoryLogEntryStandardValueRule(89783, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "VW")
        End If
        bomRule.SetMainProperties(89784, 0, 0, 454, 0, 0)

        ' Mirrors the rule above with the series test inverted, so at most one of "VW" and "WH"
        ' can fire for a given window.
        myRule = myWindow.iSeriesID = 24 AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, myWindow.QV2_ColorFinish_PaintAnswer, RuleSections.Color_F, "Color / Finish", "Paint")) = "Exterior" AndAlso
          CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso
          CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" AndAlso
          CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) <> "A-33 gentek slate"

        If myRule Then ' Hardware - Base On Interior Aluminum Color - Exterior
            tempValue = "WH"
            sCurrentPartID = sCurrentPartID & tempValue

            AddHistoryLogEntryStandardValueRule(89784, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "WH")
        End If
        bomRule.SetMainProperties(87356, 0, 0, 454, 0, 0)

        ' The three named colors append "BR", "BK" or "SL" whatever the series ID.
        myRule = CSRuleVariableValue(bomRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, myWindow.QV2_ColorFinish_PaintAnswer, RuleSections.Color_F, "Color / Finish", "Paint")) = "Exterior" AndAlso
          (CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")

        If myRule Then ' Hardware - Base On Interior Aluminum Color - Exterior
            tempValue = "BR"
            sCurrentPartID = sCurrentPartID & tempValue

            AddHistoryLogEntryStandardValueRule(87356, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "BR")
        End If
        bomRule.SetMainProperties(87357, 0, 0, 454, 0, 0)

        myRule = CSRuleVariableValue(bomRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, myWindow.QV2_ColorFinish_PaintAnswer, RuleSections.Color_F, "Color / Finish", "Paint")) = "Exterior" AndAlso
          (CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) = "A-23 gentek black")

        If myRule Then ' Hardware - Base On Interior Aluminum Color - Exterior
            tempValue = "BK"
            sCurrentPartID = sCurrentPartID & tempValue

            AddHistoryLogEntryStandardValueRule(87357, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "BK")
        End If
        bomRule.SetMainProperties(87358, 0, 0, 454, 0, 0)

        myRule = CSRuleVariableValue(bomRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, myWindow.QV2_ColorFinish_PaintAnswer, RuleSections.Color_F, "Color / Finish", "Paint")) = "Exterior" AndAlso
          (CSRuleVariableValue(bomRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, myWindow.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Color_F, "Color / Finish", "Exterior Color")) = "A-33 gentek slate")

        If myRule Then ' Hardware - Base On Interior Aluminum Color - Exterior
            tempValue = "SL"
            sCurrentPartID = sCurrentPartID & tempValue

            AddHistoryLogEntryStandardValueRule(87358, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "SL")
        End If
        ' Sash Lock Handle
        myRule = True
        ' Appended for every window in this case, after whichever color fragment matched.
        If myRule Then ' Hardware - Get Value from Table
            tempValue = "TTH"
            sCurrentPartID = sCurrentPartID & tempValue

            AddHistoryLogEntryStandardValueRule(68626, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "TTH")
        End If

        ' Series 24 adds "-2" after "TTH". Series 24 with paint "Exterior" and "A-33 gentek slate"
        ' gives "BH__SLTTH-2", while series 10 with the same answers gives "BH__SLTTH".
        myRule = myWindow.iSeriesID = 24
        If myRule Then ' Hardware - Get Value from Table
            tempValue = "-2"
            sCurrentPartID = sCurrentPartID & tempValue

            ' The history entry records the full ID, suffix included.
            AddHistoryLogEntryStandardValueRule(89067, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "-2")
        End If
        ' For series 24 the result always ends in "TTH-2", because the "-2" rule runs last.
        Return sCurrentPartID

    End Function

    ''' Get the PartID value for a Window part
    ''' The AWindow to Verify
    ''' The assembly id that will be assigned to the parts created
    ''' The part id to use for the last figure component so the client knows where to put the parts back
    Private Function GetWindowPartIDValue_Case456(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        ' Accumulator built in three steps, all inside the single block below: the prefix, the
        ' looked-up color code, then "TCH".
        Dim sCurrentPartID As String = String.Empty
        Dim bomRule As BOMRule
        Dim AeroWindow As AWindow
        Dim AeroWindowWrapping As MIREVELWrapping
        Dim AeroWindowGrilleApp As AGrilleApp

        AeroWindow = SourceWindow
        AeroWindowWrapping = Nothing
        AeroWindowGrilleApp = Nothing

        AeroWindowWrapping = AeroWindow.ParentWrapping
        AeroWindowGrilleApp = AeroWindow.Grilleapp

        ' Create a BOMRule object that will allow us to test our BOM rule tables against Aero window
        bomRule = New BOMRule

        bomRule.Window = AeroWindow
        bomRule.Wrapping = AeroWindowWrapping
        ' The rule object is filled the same way as in the other cases, though here only one
        ' answer is evaluated.
        bomRule.GrilleApp = AeroWindowGrilleApp

        Dim VariableValue As String
        Dim tempValue As String = String.Empty
        VariableValue = ""

        ' Figure out what PartID is needed for this window


        Dim myWindow As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC456(AeroWindow)
        ' Unlike cases 454 and 455, this case has no conditional rules: the whole ID is built
        ' inside this one always-true block.
        Dim myRule As Boolean = True

        If myRule Then ' Hardware - Get Value from Table
            tempValue = "BH__"
            sCurrentPartID = tempValue

            AddHistoryLogEntryStandardValueRule(68621, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_GetValue, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "BH__")

            ' The rule number is set inside the block, just before the only evaluation in this
            ' case, and the lookup history entry reuses it.
            bomRule.SetMainProperties(68622, 0, 0, 456, 0, 0)

            bomRule.SetLookupProperties(413, 501, "Slider Wide Sash Aluminum Color Codes")
            ' Reads the QV2 base-color property of WindowInfo_WNPC456, not the QV4 property used
            ' by the other two cases; the lookup table and attribute 501 are the same.
            VariableValue = CSRuleVariableValue(bomRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, myWindow.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color"))
            tempValue = DataAccess.LookupAttribute(VariableValue, "", "", "501")
            sCurrentPartID = sCurrentPartID & tempValue

            AddHistoryLogEntryLookupTableRule(68622, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "Slider Wide Sash Aluminum Color Codes")

            ' Top Channel
            tempValue = "TCH"
            ' Example: if the lookup returns code X for the base color, the result is "BH__", then
            ' X, then "TCH".
            sCurrentPartID = sCurrentPartID & tempValue

            AddHistoryLogEntryStandardValueRule(68623, sCurrentPartID, AssemblyID, -1, PartID, -1, PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BOM_LookupTable, PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Part, "TCH")
        End If
        ' The color code is the only fragment here that depends on the window; the prefix and
        ' suffix are fixed.
        Return sCurrentPartID

    End Function
#End Region

End Class
