Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.ProductKnowledge

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "BOM Scripts for the OSPK products"
#Region "Window ""BillOfMaterials"" scripting"

#Region "Window Part Configuration #15"
    ''' <summary>
    ''' Builds the body part code for configuration 15. It starts with a "HH___" prefix, then
    ''' adds a sill finish code and a sill type and depth segment. The Granite, extended-sill
    ''' and Outswing Butt Sill rules then replace the whole code when they match.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case15(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strResult As String = String.Empty
        Dim aWin As WeltaRia.AWindow = SourceWindow
        Dim aWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim aGrl As WeltaRia.AGrilleApp = Nothing

        ' SourceWindow must not be Nothing, because it is dereferenced here before any rule
        ' runs.
        aWrap = aWin.ParentWrapping
        aGrl = aWin.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = aWin
        oRule.Wrapping = aWrap
        oRule.GrilleApp = aGrl
        Dim strOperator As String
        Dim strValue As String
        Dim strCondition As String = String.Empty
        Dim strLTValue As String = ""
        Dim strLTKey As String = ""
        Dim oWinProps As New WindowInfo_WNPC15(aWin)
        Dim blnMatch As Boolean = False

        '///////////////////////////////////
        blnMatch = True
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            ' This is assigned, not appended: it starts the code, and every step below appends
            ' to it until the replacement rules. It must stay the first step.
            strCondition = "HH___"
            strResult = strCondition

            ' ADD_PART is logged where the code is assigned from scratch, and UPDATE_PART
            ' where a segment is appended. The value logged is the full code so far, not just
            ' the new segment.
            AddHistoryLogEntryStandardValueRule(1568, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.ADD_PART, BomHistoryTargets.BODY_PART, "HH___")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(32744, 0, 0, 15, 0, 0)
        ' The five finish rules compare one answer against different exact literals, so at
        ' most one finish code is appended. An answer matching none of them leaves no finish
        ' segment, and the code goes straight from "HH___" to the sill type segment.
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.SILENT, oWinProps.QV2_Frame_SillFinishAnswer, RuleSections.CONDITION, "Frame", "Sill Finish")) = "Mill Finish"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "MF"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(32744, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "MF")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(32745, 0, 0, 15, 0, 0)
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.SILENT, oWinProps.QV2_Frame_SillFinishAnswer, RuleSections.CONDITION, "Frame", "Sill Finish")) = "Clear Annodized"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "AN"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(32745, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "AN")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(32746, 0, 0, 15, 0, 0)
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.SILENT, oWinProps.QV2_Frame_SillFinishAnswer, RuleSections.CONDITION, "Frame", "Sill Finish")) = "Champagne Anodized"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "CA"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(32746, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "CA")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(57485, 0, 0, 15, 0, 0)
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.SILENT, oWinProps.QV2_Frame_SillFinishAnswer, RuleSections.CONDITION, "Frame", "Sill Finish")) = "Bronze Annodized"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "BR"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(57485, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "BR")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(72026, 0, 0, 15, 0, 0)
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.SILENT, oWinProps.QV2_Frame_SillFinishAnswer, RuleSections.CONDITION, "Frame", "Sill Finish")) = "Black Anodized"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "BA"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(72026, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "BA")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(32747, 0, 0, 15, 0, 0)
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.SILENT, oWinProps.QV3_Frame_SillTypeAnswer, RuleSections.CONDITION, "Frame", "Sill Type")) <> "Low Profile Sill"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "SIL-"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(32747, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "SIL-")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(56281, 0, 0, 15, 0, 0)
        ' This tests the same answer as the "SIL-" rule, with = instead of <>, so exactly one
        ' of "SIL-" and "LPS-" is appended.
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.SILENT, oWinProps.QV3_Frame_SillTypeAnswer, RuleSections.CONDITION, "Frame", "Sill Type")) = "Low Profile Sill"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "LPS-"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(56281, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "LPS-")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(56284, 0, 0, 15, 0, 0)
        ' The trailing doubled quote is an escaped inch mark, so the text compared is 4 9/16"
        ' with the mark included.
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.SILENT, oWinProps.QV3_Frame_SillTypeAnswer, RuleSections.CONDITION, "Frame", "Sill Type")) = "Low Profile Sill" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillDepthAnswer", RuleVariableTypes.SILENT, oWinProps.QV5_Frame_SillDepthAnswer, RuleSections.CONDITION, "Frame", "Sill Depth")) = "4 9/16"""
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            ' This rule and the next one both read the sill depth (QV5) against different
            ' exact literals, so a Low Profile Sill gets "4", "6" or neither. Example: Black
            ' Anodized, Low Profile Sill and sill depth 4 9/16" give "HH___BALPS-4".
            strCondition = "4"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(56284, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "4")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(56285, 0, 0, 15, 0, 0)
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.SILENT, oWinProps.QV3_Frame_SillTypeAnswer, RuleSections.CONDITION, "Frame", "Sill Type")) = "Low Profile Sill" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillDepthAnswer", RuleVariableTypes.SILENT, oWinProps.QV5_Frame_SillDepthAnswer, RuleSections.CONDITION, "Frame", "Sill Depth")) = "6 9/16"""
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "6"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(56285, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "6")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(32748, 0, 0, 15, 0, 0)
        ' This has the same condition as "SIL-", so for any sill other than Low Profile the
        ' looked-up depth code follows "SIL-" directly. The sill type is passed as the
        ' operator and the sill depth as the value.
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.SILENT, oWinProps.QV3_Frame_SillTypeAnswer, RuleSections.CONDITION, "Frame", "Sill Type")) <> "Low Profile Sill"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            oRule.SetLookupProperties(347, 394, "Frame Base Sill Depth Code")
            strOperator = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.SILENT, oWinProps.QV3_Frame_SillTypeAnswer, RuleSections.VALUE, "Frame", "Sill Type"))
            strValue = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillDepthAnswer", RuleVariableTypes.SILENT, oWinProps.QV5_Frame_SillDepthAnswer, RuleSections.VALUE, "Frame", "Sill Depth"))
            ' "394" must match the table number given to SetLookupProperties above.
            strCondition = DataAccess.LookupAttribute(strOperator, strValue, String.Empty, "394")
            strResult &= strCondition

            AddHistoryLogEntryLookupTableRule(32748, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "Frame Base Sill Depth Code")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(50630, 0, 0, 15, 0, 0)
        ' The doubled quote inside the literal is an escaped inch mark in the answer text
        ' being compared.
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.SILENT, oWinProps.QV3_Frame_SillTypeAnswer, RuleSections.CONDITION, "Frame", "Sill Type")) = "Granite (7 1/4"" only)"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            ' This assigns rather than appends, so a Granite sill throws away everything built
            ' above, including the finish, the "SIL-" and the lookup segments. The result is
            ' exactly "HH___MFGSL-7". The earlier steps have still run and written their own
            ' history entries. Keep this rule after all the appending steps, or later segments
            ' would be added to the end of the fixed code.
            strCondition = "HH___MFGSL-7"
            strResult = strCondition

            AddHistoryLogEntryStandardValueRule(50630, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.ADD_PART, BomHistoryTargets.BODY_PART, "HH___MFGSL-7")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(51214, 0, 0, 15, 0, 0)
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillDepthAnswer", RuleVariableTypes.SILENT, oWinProps.QV5_Frame_SillDepthAnswer, RuleSections.CONDITION, "Frame", "Sill Depth")) = "7 1/2"" (w/ 2"" Extended Sill)" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.SILENT, oWinProps.QV7_DoorPanel_StandardGlazingTypeAnswer, RuleSections.CONDITION, "Door Panel", "Standard Glazing Type")) = "Esquire Glass"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            ' This is also a whole-code replacement, and it runs after the Granite rule, so if
            ' both conditions hold this code wins. Any appending step added below this point
            ' would extend "HH___MFSIL-7.5".
            strCondition = "HH___MFSIL-7.5"
            strResult = strCondition

            AddHistoryLogEntryStandardValueRule(51214, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.ADD_PART, BomHistoryTargets.BODY_PART, "HH___MFSIL-7.5")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(79947, 0, 0, 0, 0, 0)
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.SILENT, oWinProps.QV3_Frame_SillTypeAnswer, RuleSections.CONDITION, "Frame", "Sill Type")) = "Outswing Butt Sill"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            ' The helper overwrites the code built so far, including a Granite or
            ' extended-sill replacement. An Outswing Butt Sill therefore always ends with a
            ' code starting "HH109MFSIL". Because it runs last, it has the final word among
            ' the replacement rules.
            strResult = GetWindowPartIDValue_Case15_R79947(AssemblyID, PartID, strResult, oRule, oWinProps)
        End If
        '///////////////////////////////////

        Return strResult
    End Function
    ''' <summary>
    ''' Builds the complete code for an Outswing Butt Sill. The incoming rc is overwritten by
    ''' the first step and never read, so the result depends only on the sill depth answer. 6
    ''' 9/16" gives "HH109MFSIL6-OS", 4 9/16" gives "HH109MFSIL4-OS", and any other depth gives
    ''' "HH109MFSIL-OS".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case15_R79947(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC15) As String
        Dim strCondition As String = String.Empty
        Dim blnMatch As Boolean
        'We need to alter the Result of the Query while maintaining
        '   uniqueness between the different Parts with the same ConfigurationID


        '///////////////////////////////////
        blnMatch = True
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "HH109MFSIL"
            rc = strCondition

            ' Steps 79946 and 79950 are logged without calling SetMainProperties, and neither
            ' reads an answer, so oRule still holds the 79947 settings here. Set the rule
            ' properties first before adding an answer read to either step.
            AddHistoryLogEntryStandardValueRule(79946, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ADD_PART, BomHistoryTargets.BODY_PART, "HH109MFSIL")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(79948, 0, 0, 15, 0, 0)
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillDepthAnswer", RuleVariableTypes.SILENT, winProps.QV5_Frame_SillDepthAnswer, RuleSections.CONDITION, "Frame", "Sill Depth")) = "4 9/16"""
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "4"
            rc &= strCondition

            AddHistoryLogEntryStandardValueRule(79948, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "4")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(79949, 0, 0, 15, 0, 0)
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillDepthAnswer", RuleVariableTypes.SILENT, winProps.QV5_Frame_SillDepthAnswer, RuleSections.CONDITION, "Frame", "Sill Depth")) = "6 9/16"""
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "6"
            rc &= strCondition

            AddHistoryLogEntryStandardValueRule(79949, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "6")
        End If
        '///////////////////////////////////
        blnMatch = True
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            ' This step is unconditional and last, so every code from this helper ends in
            ' "-OS".
            strCondition = "-OS"
            rc &= strCondition

            AddHistoryLogEntryStandardValueRule(79950, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "-OS")
        End If
        '///////////////////////////////////
        Return rc
    End Function
#End Region

#Region "Window Part Configuration #614"
    ''' <summary>
    ''' Builds the configuration 614 code: "AH__", then either a base color code from lookup
    ''' table 450 or "W", then "PNFC". Example: series 19 gives "AH__WPNFC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case614(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strResult As String = String.Empty
        Dim aWin As WeltaRia.AWindow = SourceWindow
        Dim aWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim aGrl As WeltaRia.AGrilleApp = Nothing

        aWrap = aWin.ParentWrapping
        aGrl = aWin.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = aWin
        oRule.Wrapping = aWrap
        oRule.GrilleApp = aGrl
        Dim strOperator As String
        Dim strValue As String
        Dim strCondition As String = String.Empty
        Dim strLTValue As String = ""
        Dim strLTKey As String = ""
        Dim oWinProps As New WindowInfo_WNPC614(aWin)
        Dim blnMatch As Boolean = False

        '///////////////////////////////////
        blnMatch = True
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "AH__"
            strResult = strCondition

            AddHistoryLogEntryStandardValueRule(90264, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.ADD_PART, BomHistoryTargets.BODY_PART, "AH__")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(90282, 0, 0, 614, 0, 0)
        ' Series 19 and 24 take "W" below, and every other series takes the looked-up color.
        ' The two tests are exact complements, so exactly one color segment is appended.
        blnMatch = oWinProps.iSeriesID <> 19 AndAlso oWinProps.iSeriesID <> 24
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            strOperator = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.SILENT, oWinProps.QV2_BaseColor_BaseColorAnswer, RuleSections.VALUE, "Base Color", "Base Color"))
            ' Only the base color answer is used as the key; the value and third arguments are
            ' empty. "450" must match the table number given to SetLookupProperties above.
            strCondition = DataAccess.LookupAttribute(strOperator, String.Empty, String.Empty, "450")
            strResult &= strCondition

            AddHistoryLogEntryLookupTableRule(90282, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "Slider PVC Base Color Code")
        End If
        '///////////////////////////////////
        blnMatch = oWinProps.iSeriesID = 19 OrElse oWinProps.iSeriesID = 24
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            ' There is no SetMainProperties call here because this step reads only iSeriesID,
            ' so oRule still holds the 90282 settings. Set the properties first before adding
            ' an answer read.
            strCondition = "W"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(90283, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "W")
        End If
        '///////////////////////////////////
        blnMatch = True
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            ' This step is unconditional and runs after the color segment, so every
            ' configuration 614 code ends in "PNFC".
            strCondition = "PNFC"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(90284, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "PNFC")
        End If
        '///////////////////////////////////

        Return strResult
    End Function
#End Region

#Region "Window Part Configuration #610"
    ''' <summary>
    ''' Builds the configuration 610 code: "BA___", at most one exterior color segment, then
    ''' "HTSF1". Example: Paint "Exterior" with "A-23 gentek black" gives "BA___BKHTSF1", and
    ''' unpainted White #141 gives "BA___VWHTSF1".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case610(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strResult As String = String.Empty
        Dim aWin As WeltaRia.AWindow = SourceWindow
        Dim aWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim aGrl As WeltaRia.AGrilleApp = Nothing

        aWrap = aWin.ParentWrapping
        aGrl = aWin.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = aWin
        oRule.Wrapping = aWrap
        oRule.GrilleApp = aGrl
        Dim strOperator As String
        Dim strValue As String
        Dim strCondition As String = String.Empty
        Dim strLTValue As String = ""
        Dim strLTKey As String = ""
        Dim oWinProps As New WindowInfo_WNPC610(aWin)
        Dim blnMatch As Boolean = False

        '///////////////////////////////////
        blnMatch = True
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "BA___"
            strResult = strCondition

            AddHistoryLogEntryStandardValueRule(88111, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.ADD_PART, BomHistoryTargets.BODY_PART, "BA___")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(88112, 0, 0, 610, 0, 0)
        ' Paint "No" with any color other than White #141 takes the looked-up code. Together
        ' with the four rules below, this gives exactly one color segment when the paint
        ' answer is "No" or "Exterior". Any other paint answer gets no color segment, and the
        ' code is "BA___HTSF1".
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.SILENT, oWinProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.CONDITION, "Base Color", "Exterior Aluminum Base Color")) <> "White #141" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.SILENT, oWinProps.QV4_ColorFinish_PaintAnswer, RuleSections.CONDITION, "Color / Finish", "Paint")) = "No"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            strOperator = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.SILENT, oWinProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.VALUE, "Base Color", "Exterior Aluminum Base Color"))
            ' "451" must match the table number given to SetLookupProperties above.
            strCondition = DataAccess.LookupAttribute(strOperator, String.Empty, String.Empty, "451")
            strResult &= strCondition

            AddHistoryLogEntryLookupTableRule(88112, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "Slider Aluminum Exterior Color Code")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(88119, 0, 0, 610, 0, 0)
        ' "VW" covers unpainted White #141, and any exterior paint color except the three
        ' gentek colors handled below. Those three must stay excluded here, or the code would
        ' carry two color segments.
        blnMatch = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.SILENT, oWinProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.CONDITION, "Base Color", "Exterior Aluminum Base Color")) = "White #141" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.SILENT, oWinProps.QV4_ColorFinish_PaintAnswer, RuleSections.CONDITION, "Color / Finish", "Paint")) = "No") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.SILENT, oWinProps.QV4_ColorFinish_PaintAnswer, RuleSections.CONDITION, "Color / Finish", "Paint")) = "Exterior" _
        AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SILENT, oWinProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.CONDITION, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SILENT, oWinProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.CONDITION, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SILENT, oWinProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.CONDITION, "Color / Finish", "Exterior Color")) <> "A-33 gentek slate"))
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "VW"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(88119, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "VW")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(88132, 0, 0, 610, 0, 0)
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.SILENT, oWinProps.QV4_ColorFinish_PaintAnswer, RuleSections.CONDITION, "Color / Finish", "Paint")) = "Exterior" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SILENT, oWinProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.CONDITION, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "BR"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(88132, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "BR")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(88133, 0, 0, 610, 0, 0)
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.SILENT, oWinProps.QV4_ColorFinish_PaintAnswer, RuleSections.CONDITION, "Color / Finish", "Paint")) = "Exterior" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SILENT, oWinProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.CONDITION, "Color / Finish", "Exterior Color")) = "A-23 gentek black"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "BK"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(88133, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "BK")
        End If
        '///////////////////////////////////
        oRule.SetMainProperties(88134, 0, 0, 610, 0, 0)
        blnMatch = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.SILENT, oWinProps.QV4_ColorFinish_PaintAnswer, RuleSections.CONDITION, "Color / Finish", "Paint")) = "Exterior" _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.SILENT, oWinProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.CONDITION, "Color / Finish", "Exterior Color")) = "A-33 gentek slate"
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            strCondition = "SL"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(88134, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "SL")
        End If
        '///////////////////////////////////
        blnMatch = True
        'Rules that are true should return a value.
        'Rules that are false should not return a value, and just basically WIN the audit.
        If blnMatch = True Then
            ' This step is unconditional and last, so every configuration 610 code ends in
            ' "HTSF1", whatever the color rules did.
            strCondition = "HTSF1"
            strResult &= strCondition

            AddHistoryLogEntryStandardValueRule(88113, strResult, AssemblyID, -1, PartID, -1, BomHistoryActions.UPDATE_PART, BomHistoryTargets.BODY_PART, "HTSF1")
        End If
        '///////////////////////////////////

        Return strResult
    End Function
#End Region

#End Region
#End Region

End Class
