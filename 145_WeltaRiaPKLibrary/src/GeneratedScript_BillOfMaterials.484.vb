' Builds part-number strings for three window part cases by joining fixed text segments picked
' from the window's configuration answers, and records each step in the BOM history. Each method
' wraps the window, its parent wrapping and its grille app in a BOMRule context. It then seeds the
' result with an unconditional Define segment and runs a series of independent single-case Select
' blocks. Each block appends its segment when its test holds and logs an Append entry.
' SetMainProperties is called on the context before each conditional block, so answers are read
' under that block's rule properties, and block order fixes segment order in the result.
Imports WeltaRia.ApplicationFrameWork
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.ParameterLoading
Imports WeltaRia.PKLibrary.UpdatedFunctions

Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

#Region "GeneratedFunctions"

#Region "Assembly Generated Script"

#Region "Window Generated Script"

#Region "Part Number"

    ''' <summary>
    ''' Builds the part string as "AA___", then a colour code looked up from the frame options
    ''' colour answer, then optional frame segments. For example, a non-sliding window whose
    ''' brickmould answer is "PVC Capped Wood Brickmould, Ext Sill 2"" skips the two sliding-only
    ''' blocks and ends as "AA___" &amp; lookup &amp; "VBMC-" &amp; "2". A sliding Contour window
    ''' with the same colour gives "AA___" &amp; lookup &amp; "W" &amp; "VCBM-" &amp; "2".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case269(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strValue As String = String.Empty
        Dim theWindow As AWindow = SourceWindow
        Dim theParentWrapping As MIREVELWrapping = Nothing
        Dim theGrilleApp As AGrilleApp = Nothing
        theParentWrapping = theWindow.ParentWrapping
        theGrilleApp = theWindow.Grilleapp
        ' The same context object is reused by every rule in the method and is handed to each
        ' CSRuleVariableValue call, so its Window, Wrapping and GrilleApp must be set before any
        ' answer is read.
        Dim currentObj As New BOMRule
        currentObj.Window = theWindow
        currentObj.Wrapping = theParentWrapping
        currentObj.GrilleApp = theGrilleApp

        ' Holds the frame colour answer that becomes the key for the attribute lookup below.
        Dim lookupValue As String
        Dim valToAppend As String = String.Empty
        lookupValue = ""
        ' Supplies the current answer values that are passed into each RuleVariable. The other
        ' string arguments of RuleVariable name the section and question the answer belongs to.
        Dim windowInfo As New WindowInfo_WNPC269(theWindow)
        Select Case True
            Case True
                ' Case True always runs, so every result starts with this prefix, and strValue is
                ' assigned rather than appended so the string restarts here.
                valToAppend = "AA___"
                strValue = valToAppend
                ' History entries record the running string after the step together with the
                ' segment itself, so the log shows how the final value was built.
                AddHistoryLogEntryStandardValueRule(50341, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Define, BomHistoryTargets.Part, "AA___")
                ' Set after the Define entry and before the lookup, so the context carries the id
                ' that the following lookup history entry uses.
                currentObj.SetMainProperties(50343, 0, 0, 269, 0, 0)
                currentObj.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
                lookupValue = CSRuleVariableValue(currentObj, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, windowInfo.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Frame Options Color"))
                ' The lookup result is appended as returned, with no check, so whatever
                ' LookupAttribute yields for this answer becomes part of the part number. Its last
                ' argument repeats the second number given to SetLookupProperties.
                valToAppend = DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "382")
                strValue &= valToAppend
                AddHistoryLogEntryLookupTableRule(50343, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "Frame PVC Color Code (EntranceDoor)")
        End Select
        ' Set outside the Select so the rule properties are in place before the condition reads
        ' any answers.
        currentObj.SetMainProperties(69462, 0, 0, 269, 0, 0)
        Select Case True
            ' Appends "C" only for a sliding base type whose brickmould answer is non-empty,
            ' starts with "PVC", is not the Ext Sill 1 1/4 option, and whose base colour is
            ' exactly "Cream White #137". The null test comes first, and AndAlso stops there, so
            ' IndexOf is never called on Nothing. The brickmould answer is fetched again for each
            ' test rather than held in a variable.
            Case Not String.IsNullOrEmpty(windowInfo.sBasePType) AndAlso windowInfo.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso CSRuleVariableValue(currentObj, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, windowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) <> "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(currentObj, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, windowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin"))) AndAlso CSRuleVariableValue(currentObj, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, windowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")).StartsWith("PVC", StringComparison.InvariantCultureIgnoreCase) AndAlso CSRuleVariableValue(currentObj, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, windowInfo.QV6_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color")) = "Cream White #137"
                valToAppend = "C"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(69462, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "C")
        End Select
        currentObj.SetMainProperties(69465, 0, 0, 269, 0, 0)
        Select Case True
            ' Appends "W" for a sliding window in two cases. The first is the same PVC brickmould
            ' test as the "C" block but with any base colour other than Cream White. The second is
            ' the Contour 2" brickmould. The first case excludes "C" by colour, and "Contour…"
            ' fails StartsWith("PVC"), so "C" and "W" never both appear.
            Case (Not String.IsNullOrEmpty(windowInfo.sBasePType) AndAlso windowInfo.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso CSRuleVariableValue(currentObj, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, windowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) <> "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(currentObj, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, windowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin"))) AndAlso CSRuleVariableValue(currentObj, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, windowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")).StartsWith("PVC", StringComparison.InvariantCultureIgnoreCase) AndAlso CSRuleVariableValue(currentObj, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, windowInfo.QV6_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color")) <> "Cream White #137") OrElse (Not String.IsNullOrEmpty(windowInfo.sBasePType) AndAlso windowInfo.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso CSRuleVariableValue(currentObj, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, windowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2""")
                valToAppend = "W"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(69465, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "W")
        End Select
        currentObj.SetMainProperties(69433, 0, 0, 269, 0, 0)
        Select Case True
            ' This test and the next one are complementary on the same brickmould answer. For a
            ' given answer exactly one of "VBMC-" and "VCBM-" is appended, including when the
            ' answer is empty.
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, windowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) <> "Contour PVC Capped Wood Brickmould 2"""
                valToAppend = "VBMC-"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(69433, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "VBMC-")
        End Select
        currentObj.SetMainProperties(75499, 0, 0, 269, 0, 0)
        Select Case True
            ' Only the Contour 2" brickmould takes this variant prefix; it also receives the "2"
            ' size below.
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, windowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2"""
                valToAppend = "VCBM-"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(75499, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "VCBM-")
        End Select
        currentObj.SetMainProperties(69434, 0, 0, 269, 0, 0)
        Select Case True
            ' Both 2" brickmould options add the size digit "2". The Ext Sill 1 1/4 option and
            ' other answers add no size here.
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, windowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2""" OrElse CSRuleVariableValue(currentObj, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, windowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2"""
                valToAppend = "2"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(69434, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "2")
        End Select
        currentObj.SetMainProperties(69435, 0, 0, 269, 0, 0)
        Select Case True
            ' Only the exact 1 1/2" brickmould answer adds "1.5". It cannot match the same answer
            ' as the "2" block, so at most one size segment is appended.
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV4_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, windowInfo.QV4_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, 1 1/2"""
                valToAppend = "1.5"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(69435, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "1.5")
        End Select
        ' The result is never empty, because the "AA___" prefix is always present.
        Return strValue
    End Function

    ''' <summary>
    ''' Always returns the constant "PTO_GRANITESILL" and logs it as a Define entry. No answers are
    ''' read, so the window's configuration does not affect the value.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case270(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strValue As String = String.Empty
        Dim theWindow As AWindow = SourceWindow
        Dim theParentWrapping As MIREVELWrapping = Nothing
        Dim theGrilleApp As AGrilleApp = Nothing
        theParentWrapping = theWindow.ParentWrapping
        theGrilleApp = theWindow.Grilleapp
        Dim currentObj As New BOMRule
        currentObj.Window = theWindow
        currentObj.Wrapping = theParentWrapping
        currentObj.GrilleApp = theGrilleApp

        Dim valToAppend As String = String.Empty
        Select Case True
            Case True
                ' The Define action marks this as the whole value rather than an appended segment.
                valToAppend = "PTO_GRANITESILL"
                strValue = valToAppend
                AddHistoryLogEntryStandardValueRule(50637, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Define, BomHistoryTargets.Part, "PTO_GRANITESILL")
        End Select
        Return strValue
    End Function

    ''' <summary>
    ''' Builds "HW-HA-" + handle model code + "-" + finish code. For example, handle "Capri" with
    ''' finish "Satin Nickel" gives "HW-HA-CAPRI45-SN". A handle answer that matches none of the
    ''' listed names leaves no model code, giving "HW-HA--SN". An unmatched finish leaves the string
    ''' ending in "-".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case259(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strValue As String = String.Empty
        Dim theWindow As AWindow = SourceWindow
        Dim theParentWrapping As MIREVELWrapping = Nothing
        Dim theGrilleApp As AGrilleApp = Nothing
        theParentWrapping = theWindow.ParentWrapping
        theGrilleApp = theWindow.Grilleapp
        Dim currentObj As New BOMRule
        currentObj.Window = theWindow
        currentObj.Wrapping = theParentWrapping
        currentObj.GrilleApp = theGrilleApp

        Dim valToAppend As String = String.Empty
        ' Answers here come from the WNPC259 window info, which supplies the handle type and
        ' finish answers used below.
        Dim windowInfo As New WindowInfo_WNPC259(theWindow)
        Select Case True
            Case True
                ' Unconditional prefix; assigning rather than appending makes it the start of the
                ' string.
                valToAppend = "HW-HA-"
                strValue = valToAppend
                AddHistoryLogEntryStandardValueRule(84610, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Define, BomHistoryTargets.Part, "HW-HA-")
        End Select
        ' Each handle block sets its own rule properties before reading the handle type answer.
        currentObj.SetMainProperties(84611, 0, 0, 259, 0, 0)
        Select Case True
            ' Comparisons use = against exact answer texts. Each handle block tests a different
            ' text, so one answer appends at most one model code.
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV2_Hardware_MultiPointHandleTypeAnswer", RuleVariableTypes.Answer, windowInfo.QV2_Hardware_MultiPointHandleTypeAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Type")) = "Allegro"
                valToAppend = "ALLEGRO30"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84611, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "ALLEGRO30")
        End Select
        currentObj.SetMainProperties(84614, 0, 0, 259, 0, 0)
        Select Case True
            ' "Venice Narrow" maps to VENISE30 while "Venise" maps to VENISE45 below. The two
            ' answers differ in spelling and width, and each is matched exactly.
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV2_Hardware_MultiPointHandleTypeAnswer", RuleVariableTypes.Answer, windowInfo.QV2_Hardware_MultiPointHandleTypeAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Type")) = "Venice Narrow"
                valToAppend = "VENISE30"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84614, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "VENISE30")
        End Select
        currentObj.SetMainProperties(84615, 0, 0, 259, 0, 0)
        Select Case True
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV2_Hardware_MultiPointHandleTypeAnswer", RuleVariableTypes.Answer, windowInfo.QV2_Hardware_MultiPointHandleTypeAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Type")) = "Torino Narrow"
                valToAppend = "TORINO30"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84615, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "TORINO30")
        End Select
        currentObj.SetMainProperties(84616, 0, 0, 259, 0, 0)
        Select Case True
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV2_Hardware_MultiPointHandleTypeAnswer", RuleVariableTypes.Answer, windowInfo.QV2_Hardware_MultiPointHandleTypeAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Type")) = "Capri"
                valToAppend = "CAPRI45"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84616, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "CAPRI45")
        End Select
        currentObj.SetMainProperties(84617, 0, 0, 259, 0, 0)
        Select Case True
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV2_Hardware_MultiPointHandleTypeAnswer", RuleVariableTypes.Answer, windowInfo.QV2_Hardware_MultiPointHandleTypeAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Type")) = "Venise"
                valToAppend = "VENISE45"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84617, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "VENISE45")
        End Select
        currentObj.SetMainProperties(84618, 0, 0, 259, 0, 0)
        Select Case True
            ' "Torino" (45) and "Torino Narrow" (30) are separate answers, so neither block
            ' matches the other's text.
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV2_Hardware_MultiPointHandleTypeAnswer", RuleVariableTypes.Answer, windowInfo.QV2_Hardware_MultiPointHandleTypeAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Type")) = "Torino"
                valToAppend = "TORINO45"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84618, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "TORINO45")
        End Select
        currentObj.SetMainProperties(85318, 0, 0, 259, 0, 0)
        Select Case True
            ' Last handle option. Any handle answer not listed above adds nothing before the
            ' separator.
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV2_Hardware_MultiPointHandleTypeAnswer", RuleVariableTypes.Answer, windowInfo.QV2_Hardware_MultiPointHandleTypeAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Type")) = "Roma"
                valToAppend = "ROMA55"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(85318, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "ROMA55")
        End Select
        ' The separator is always appended, whether or not a handle code matched. No
        ' SetMainProperties call comes before it, so the context keeps the previous block's
        ' properties, while the history entry uses its own id.
        Select Case True
            Case True
                valToAppend = "-"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84613, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "-")
        End Select
        ' The finish blocks follow the same pattern as the handle blocks, reading the finish
        ' answer instead.
        currentObj.SetMainProperties(84619, 0, 0, 259, 0, 0)
        Select Case True
            ' Each finish text maps to a short code. The listed texts are all distinct, so one
            ' answer appends at most one code.
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, windowInfo.QV3_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Polished Chrome"
                valToAppend = "PC"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84619, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "PC")
        End Select
        currentObj.SetMainProperties(84622, 0, 0, 259, 0, 0)
        Select Case True
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, windowInfo.QV3_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Satin Chrome"
                valToAppend = "SC"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84622, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "SC")
        End Select
        currentObj.SetMainProperties(84623, 0, 0, 259, 0, 0)
        Select Case True
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, windowInfo.QV3_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Satin Nickel"
                valToAppend = "SN"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84623, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "SN")
        End Select
        currentObj.SetMainProperties(84624, 0, 0, 259, 0, 0)
        Select Case True
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, windowInfo.QV3_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Polished Brass"
                valToAppend = "BR"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84624, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "BR")
        End Select
        currentObj.SetMainProperties(84625, 0, 0, 259, 0, 0)
        Select Case True
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, windowInfo.QV3_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Antique Brass"
                valToAppend = "AB"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84625, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "AB")
        End Select
        currentObj.SetMainProperties(84626, 0, 0, 259, 0, 0)
        Select Case True
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, windowInfo.QV3_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Pewter"
                valToAppend = "PW"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84626, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "PW")
        End Select
        currentObj.SetMainProperties(84627, 0, 0, 259, 0, 0)
        Select Case True
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, windowInfo.QV3_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Dark Bronze"
                valToAppend = "DB"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84627, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "DB")
        End Select
        currentObj.SetMainProperties(84628, 0, 0, 259, 0, 0)
        Select Case True
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, windowInfo.QV3_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Black"
                valToAppend = "BK"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84628, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "BK")
        End Select
        currentObj.SetMainProperties(84629, 0, 0, 259, 0, 0)
        Select Case True
            ' Last finish option. Its three-letter code is the only finish code longer than two
            ' characters.
            Case CSRuleVariableValue(currentObj, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.Answer, windowInfo.QV3_Hardware_MultiPointHandleFinishAnswer, RuleSections.Hardware, "Hardware", "Multi-Point Handle Finish")) = "Oil Rubbed Bronze"
                valToAppend = "ORB"
                strValue &= valToAppend
                AddHistoryLogEntryStandardValueRule(84629, strValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "ORB")
        End Select
        ' Always begins with "HW-HA-" and always contains the "-" separator, even when neither
        ' answer matched.
        Return strValue
    End Function

#End Region

#End Region

#End Region

#End Region

End Class
