' Builds part-number strings for window components. Each step appends fixed text or a lookup-table
' code to a running string, chosen by the answers read from a per-window properties object, and
' writes a history entry for each piece. The Case244 functions form a chain. R80294 appends "ECJ"
' and a frame thickness code, then calls R80797 or R80799 depending on the thickness answer, and
' R80797 in turn calls R80310 or R80311 depending on the frame height and colour. Every function
' in the chain takes the partial string rc and the shared oRule and returns the extended string.
' Each sets oRule with SetMainProperties before testing its condition, so every condition and
' lookup gets oRule with that step's properties. The Case203, Case210 and Case214 functions start
' from a window instead. Each builds its own BOMRule and properties object and starts rc from
' scratch.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Part ID Value Functions"

#Region "WNPC244 Window Part ID Value"

    ''' <summary>
    ''' Appends "VCS1", then a jamb depth code when the jamb width answer is one of the four
    ''' standard widths, then "M", then "L" or "R" for assemblies 15 and 16 at frame height 82.625.
    ''' Example: rc "", assembly 15, height 82.625 and a non-standard jamb width give "VCS1ML".
    ''' AssemblyID cannot be both 15 and 16, so at most one side letter is added.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case244_R80295(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC244, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTemp As String = String.Empty
        Dim sFrameJambWidth As String = ""

        ' The If True blocks always run, so their pieces are appended unconditionally.
        If True Then
                sTemp = "VCS"
                rc = rc & sTemp
                ' Each history entry receives rc after the append, so the log holds the string as
                ' it grows, one piece at a time.
                AddHistoryLogEntryStandardValueRule(50773, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "VCS")
                sTemp = "1"
                rc = rc & sTemp
                AddHistoryLogEntryStandardValueRule(74253, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "1")
        End If

            ' oRule is set before the condition below, so the CSRuleVariableValue calls and the
            ' lookup receive it with these properties. The same number is passed to the history
            ' entry at the end of this block.
            oRule.SetMainProperties(80296, 0, 0, 244, 0, 0)
            ' OrElse stops at the first width that matches. Each test is an exact string
            ' comparison, including the doubled quote, which stands for an inch mark in the text.
            If (CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV10_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "4 5/8"" (Standard Jamb Width - No Extension)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV10_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "5 1/2"" (Standard Jamb Width - No Extension)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV10_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "6 5/8"" (Standard Jamb Width - No Extension)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV10_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)") Then
                oRule.SetLookupProperties(255, 289, "Frame Jamb Depth Code")
                ' The base jamb depth answer, stored in sFrameJambWidth despite its name, is the
                ' key into lookup table "289". Whatever text the lookup returns is appended as it
                ' is.
                sFrameJambWidth = CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BaseJambDepthAnswer", RuleVariableTypes.Question, winProps.QV11_Frame_BaseJambDepthAnswer, RuleSections.Value, "Frame", "Base Jamb Depth"))
                sTemp = DataAccess.LookupAttribute(sFrameJambWidth, String.Empty, String.Empty, "289")
                rc = rc & sTemp
                AddHistoryLogEntryLookupTableRule(80296, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "Frame Jamb Depth Code")
            End If


            If True Then
                sTemp = "M"
                rc = rc & sTemp
                AddHistoryLogEntryStandardValueRule(80291, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "M")
            End If

            ' iTemp87 is 1 only when both tests hold. 82.625 is exactly representable as a Single
            ' (82 + 5/8), so the equality matches only a stored value of exactly that height.
            Dim iTemp87 As Integer
            If ((AssemblyID = 15) AndAlso (winProps.DV7_FrameHeightValue = 82.625F)) Then
                iTemp87 = 1
            Else
                iTemp87 = 0
            End If
            If (iTemp87 = 1) Then
                sTemp = "L"
                rc = rc & sTemp
                AddHistoryLogEntryStandardValueRule(80292, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "L")
            End If

            ' This is the same test as above but for assembly 16, and it appends "R" instead of
            ' "L".
            Dim iTemp88 As Integer
            If ((AssemblyID = 16) AndAlso (winProps.DV7_FrameHeightValue = 82.625F)) Then
                iTemp88 = 1
            Else
                iTemp88 = 0
            End If
            If (iTemp88 = 1) Then
                sTemp = "R"
                rc = rc & sTemp
                AddHistoryLogEntryStandardValueRule(80293, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "R")
            End If

        ' rc is passed ByVal, so callers see the appended pieces only through this return value
        ' and must assign it.
        Return rc
    End Function

    ''' <summary>
    ''' Appends "ECJ" and the frame thickness code, then runs exactly one of R80797 or R80799,
    ''' because their conditions are complements. Example: a thickness answer of 1 1/4" leads to
    ''' R80797, and any other answer leads to R80799, which appends "9".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case244_R80294(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC244, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTemp As String = String.Empty
        Dim sFrameThickness As String = ""

            If True Then
                sTemp = "ECJ"
                rc = rc & sTemp
                AddHistoryLogEntryStandardValueRule(50758, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "ECJ")
                ' This rule and lookup setup sits inside the unconditional block, so the thickness
                ' code is always looked up in table "288".
                oRule.SetMainProperties(50774, 0, 0, 244, 0, 0)
                oRule.SetLookupProperties(254, 288, "Frame Thickness Code")
                sFrameThickness = CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_FrameThicknessAnswer", RuleVariableTypes.Question, winProps.QV9_Frame_FrameThicknessAnswer, RuleSections.Value, "Frame", "Frame Thickness"))
                sTemp = DataAccess.LookupAttribute(sFrameThickness, String.Empty, String.Empty, "288")
                rc = rc & sTemp
                AddHistoryLogEntryLookupTableRule(50774, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "Frame Thickness Code")
            End If

            oRule.SetMainProperties(80797, 0, 0, 0, 0, 0)
            ' The literal "1 1/4""" is the text 1 1/4" with its trailing inch mark.
            If (CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_FrameThicknessAnswer", RuleVariableTypes.Question, winProps.QV9_Frame_FrameThicknessAnswer, RuleSections.Condition, "Frame", "Frame Thickness")) = "1 1/4""") Then
                ' The nested call gets the same oRule and resets its properties with its own
                ' SetMainProperties calls. So when it returns, oRule holds the properties of the
                ' last step run inside.
                rc = GetWindowPartIDValue_Case244_R80797(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
            End If

            oRule.SetMainProperties(80799, 0, 0, 0, 0, 0)
            ' This is the negation of the same comparison, so exactly one of the two branches
            ' appends to rc.
            If Not (CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_FrameThicknessAnswer", RuleVariableTypes.Question, winProps.QV9_Frame_FrameThicknessAnswer, RuleSections.Condition, "Frame", "Frame Thickness")) = "1 1/4""") Then
                rc = GetWindowPartIDValue_Case244_R80799(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
            End If

        Return rc
    End Function

    ''' <summary>
    ''' Routes on height and colour. Height 82.625 together with "White (#141)" runs R80310. The
    ''' check below is the De Morgan complement, so every other combination runs R80311.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case244_R80797(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC244, ByVal oAttributes As BOMLookupRoutineAttributes) As String
            oRule.SetMainProperties(80310, 0, 0, 0, 0, 0)
            If (winProps.DV7_FrameHeightValue = 82.625F) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "White (#141)") Then
                rc = GetWindowPartIDValue_Case244_R80310(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
            End If

            oRule.SetMainProperties(80311, 0, 0, 0, 0, 0)
            If Not (winProps.DV7_FrameHeightValue = 82.625F) OrElse Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "White (#141)") Then
                rc = GetWindowPartIDValue_Case244_R80311(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
            End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends a jamb depth code for standard widths, or "9" when the width is "Other" with the 9
    ''' 1/4" exterior extension, then a side letter. Example: assembly 16, width "Other (Jamb
    ''' Extension Included)" and extension "9 1/4"" (Extended to Exterior)" append "9R". A width
    ''' answer cannot equal both a standard value and "Other", so at most one of the first two
    ''' pieces is added.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case244_R80310(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC244, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTemp As String = String.Empty
        Dim sFrameJambWidth As String = ""

            oRule.SetMainProperties(80297, 0, 0, 244, 0, 0)
            If (CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV10_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "4 5/8"" (Standard Jamb Width - No Extension)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV10_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "5 1/2"" (Standard Jamb Width - No Extension)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV10_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "6 5/8"" (Standard Jamb Width - No Extension)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV10_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)") Then
                oRule.SetLookupProperties(255, 289, "Frame Jamb Depth Code")
                sFrameJambWidth = CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BaseJambDepthAnswer", RuleVariableTypes.Question, winProps.QV11_Frame_BaseJambDepthAnswer, RuleSections.Value, "Frame", "Base Jamb Depth"))
                sTemp = DataAccess.LookupAttribute(sFrameJambWidth, String.Empty, String.Empty, "289")
                rc = rc & sTemp
                AddHistoryLogEntryLookupTableRule(80297, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "Frame Jamb Depth Code")
            End If

            oRule.SetMainProperties(80309, 0, 0, 244, 0, 0)
            ' Both answers must match exactly. An "Other" width with any other extension answer
            ' adds nothing here.
            If (CSRuleVariableValue(oRule, New RuleVariable("QV10_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV10_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV12_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV12_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Exterior)") Then
                sTemp = "9"
                rc = rc & sTemp
                AddHistoryLogEntryStandardValueRule(80309, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "9")
            End If

            ' The side letter here checks only the assembly, not the height. In the code shown,
            ' this function is reached only from R80797 after the height test has already passed.
            If (AssemblyID = 15) Then
                sTemp = "L"
                rc = rc & sTemp
                AddHistoryLogEntryStandardValueRule(80298, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "L")
            End If

            If (AssemblyID = 16) Then
                sTemp = "R"
                rc = rc & sTemp
                AddHistoryLogEntryStandardValueRule(80299, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "R")
            End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends "10" unconditionally. Through R80797 this covers any height other than 82.625 or any
    ''' colour other than "White (#141)".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case244_R80311(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC244, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTemp As String = String.Empty

            If True Then
                sTemp = "10"
                rc = rc & sTemp
                AddHistoryLogEntryStandardValueRule(80300, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "10")
            End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends "9" unconditionally. It is reached from R80294 whenever the thickness is not 1 1/4".
    ''' Example: rc "X" becomes "X" &amp; "ECJ" &amp; thickness code &amp; "9".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case244_R80799(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC244, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTemp As String = String.Empty

            If True Then
                sTemp = "9"
                rc = rc & sTemp
                AddHistoryLogEntryStandardValueRule(80798, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "9")
            End If

        Return rc
    End Function

#End Region
#Region "WN203 Window Part ID Value"

    ''' <summary>
    ''' Builds a part number from scratch: "A---", then "W" or "C" by base colour, then "VTSF".
    ''' Example: "White #141" gives "A---WVTSF", and a colour matching neither value gives
    ''' "A---VTSF".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case203(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String


        'Get sourceWindow property values
        Dim sourceVSAWindow As AWindow = SourceWindow
        Dim sourceVSAWrapping As MIREVELWrapping = Nothing
        Dim srcVSAGrillApp As AGrilleApp = Nothing
        ' The wrapping and grille app are read straight from the window, so SourceWindow must not
        ' be Nothing.
        sourceVSAWrapping = sourceVSAWindow.ParentWrapping
        srcVSAGrillApp = sourceVSAWindow.Grilleapp


        'Create a VSA rule object and populate with windowproperty information
        Dim oRule As New BOMRule

        ' The rule carries the window, wrapping and grille app, and the same rule is then passed
        ' to every CSRuleVariableValue call below.
        oRule.Window = sourceVSAWindow
        oRule.Wrapping = sourceVSAWrapping
        oRule.GrilleApp = srcVSAGrillApp

        Dim sValuePiece As String = String.Empty
        Dim rc As String = String.Empty

            Dim winProps As New WindowInfo_WNPC203(sourceVSAWindow)

            If True Then
                sValuePiece = "A---"
                ' rc is assigned rather than appended to, and the history action is Initialize.
                ' This marks the start of a new string.
                rc = sValuePiece
                AddHistoryLogEntryStandardValueRule(52970, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.PartNumber, "A---")
            End If

            oRule.SetMainProperties(82576, 0, 0, 203, 0, 0)
            ' The colour texts here are "White #141" and "Cream White #137", without parentheses,
            ' unlike the "White (#141)" compared in the Case244 chain. Each comparison matches its
            ' answer text exactly as written.
            If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Condition, "Base Color", "Base Color")) = "White #141") Then
                sValuePiece = "W"
                rc = rc & sValuePiece
                AddHistoryLogEntryStandardValueRule(82576, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "W")
            End If

            oRule.SetMainProperties(82577, 0, 0, 203, 0, 0)
            If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Condition, "Base Color", "Base Color")) = "Cream White #137") Then
                sValuePiece = "C"
                rc = rc & sValuePiece
                AddHistoryLogEntryStandardValueRule(82577, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "C")
            End If

            If True Then
                sValuePiece = "VTSF"
                rc = rc & sValuePiece
                AddHistoryLogEntryStandardValueRule(52977, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "VTSF")
            End If

        Return rc
    End Function

#End Region
#Region "WN210 Window Part ID Value"

    ''' <summary>
    ''' Follows the same pattern as Case203 but ends with "VGS" and a glazing digit. Double sealed
    ''' glazing or "No Glass" appends "1", and triple sealed glazing appends "2". Example: white
    ''' with double sealed glazing gives "A---WVGS1".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case210(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String


        'Get sourceWindow property values
        Dim sourceVSAWindow As AWindow = SourceWindow
        Dim sourceVSAWrapping As MIREVELWrapping = Nothing
        Dim srcVSAGrillApp As AGrilleApp = Nothing
        sourceVSAWrapping = sourceVSAWindow.ParentWrapping
        srcVSAGrillApp = sourceVSAWindow.Grilleapp


        'Create a VSA rule object and populate with windowproperty information
        Dim oRule As New BOMRule

        oRule.Window = sourceVSAWindow
        oRule.Wrapping = sourceVSAWrapping
        oRule.GrilleApp = srcVSAGrillApp

        Dim sValuePiece As String = String.Empty
        Dim rc As String = String.Empty

            Dim winProps As New WindowInfo_WNPC210(sourceVSAWindow)

            If True Then
                sValuePiece = "A---"
                rc = sValuePiece
                AddHistoryLogEntryStandardValueRule(52971, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.PartNumber, "A---")
            End If

            oRule.SetMainProperties(82574, 0, 0, 210, 0, 0)
            If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Condition, "Base Color", "Base Color")) = "White #141") Then
                sValuePiece = "W"
                rc = rc & sValuePiece
                AddHistoryLogEntryStandardValueRule(82574, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "W")
            End If

            oRule.SetMainProperties(82575, 0, 0, 210, 0, 0)
            If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Condition, "Base Color", "Base Color")) = "Cream White #137") Then
                sValuePiece = "C"
                rc = rc & sValuePiece
                AddHistoryLogEntryStandardValueRule(82575, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "C")
            End If

            If True Then
                sValuePiece = "VGS"
                rc = rc & sValuePiece
                AddHistoryLogEntryStandardValueRule(52975, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "VGS")
            End If

            oRule.SetMainProperties(52972, 0, 0, 210, 0, 0)
            ' Either the glazing answer or the glass family answer alone is enough to append "1".
            If (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV4_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Condition, "Door Panel", "Standard Glazing Method")) = "Double Sealed Unit") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV5_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Condition, "Door Panel", "Door Glass Family")) = "No Glass") Then
                sValuePiece = "1"
                rc = rc & sValuePiece
                AddHistoryLogEntryStandardValueRule(52972, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "1")
            End If

            oRule.SetMainProperties(52973, 0, 0, 210, 0, 0)
            If (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV4_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Condition, "Door Panel", "Standard Glazing Method")) = "Triple Sealed Unit") Then
                sValuePiece = "2"
                rc = rc & sValuePiece
                AddHistoryLogEntryStandardValueRule(52973, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.PartNumber, "2")
            End If

        Return rc
    End Function

#End Region
#Region "WN214 Window Part ID Value"

    ''' <summary>
    ''' Computes IsThermoInTrackPoint AND (AcI873Cmts OR AcI873Cpts) from custom conditions. When
    ''' that holds, rc becomes the GetThermoCode value. When the base type contains "Sliding", rc
    ''' becomes the GETCURRENTAINST754 value. Both branches assign rather than append, so if both
    ''' hold the second value replaces the first, and if neither holds the result is an empty
    ''' string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case214(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String


        'Get sourceWindow property values
        Dim sourceVSAWindow As AWindow = SourceWindow
        Dim sourceVSAWrapping As MIREVELWrapping = Nothing
        Dim srcVSAGrillApp As AGrilleApp = Nothing
        sourceVSAWrapping = sourceVSAWindow.ParentWrapping
        srcVSAGrillApp = sourceVSAWindow.Grilleapp


        'Create a VSA rule object and populate with windowproperty information
        Dim oRule As New BOMRule

        oRule.Window = sourceVSAWindow
        oRule.Wrapping = sourceVSAWrapping
        oRule.GrilleApp = srcVSAGrillApp

        Dim sValuePiece As String = String.Empty
        Dim rc As String = String.Empty
        Dim bCondition As Boolean

            Dim winProps As New WindowInfo_WNPC214(sourceVSAWindow)
            ' The same attributes object feeds every custom condition and custom value call in
            ' this function.
            Dim attributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
            ' The CFNotSet flags make each custom condition run at most once per winProps
            ' instance. After the first evaluation the flag is cleared and the cached CF value is
            ' reused.
            If (winProps.CFNotSet_IsThermoInTrackPoint) Then
                winProps.CF_IsThermoInTrackPoint = CustomCondition("IsThermoInTrackPoint", New CustomBOMValueConditionParam(attributes))
                winProps.CFNotSet_IsThermoInTrackPoint = False
            End If

            bCondition = winProps.CF_IsThermoInTrackPoint
            If bCondition Then
                If (winProps.CFNotSet_AcI873Cmts) Then
                winProps.CF_AcI873Cmts = CustomCondition("AcI873Cmts", New CustomBOMValueConditionParam(attributes))
                winProps.CFNotSet_AcI873Cmts = False
                End If
                ' When IsThermoInTrackPoint holds, AcI873Cmts decides the outcome for now. If it
                ' is False, the block below gets its chance.
                bCondition = winProps.CF_AcI873Cmts
            End If

            If Not bCondition Then
                ' IsThermoInTrackPoint was already cached above, so this check finds the flag
                ' cleared and does not call CustomCondition again.
                If (winProps.CFNotSet_IsThermoInTrackPoint) Then
                winProps.CF_IsThermoInTrackPoint = CustomCondition("IsThermoInTrackPoint", New CustomBOMValueConditionParam(attributes))
                winProps.CFNotSet_IsThermoInTrackPoint = False
                End If

            bCondition = winProps.CF_IsThermoInTrackPoint
            If bCondition Then
                If (winProps.CFNotSet_AcI873Cpts) Then
                winProps.CF_AcI873Cpts = CustomCondition("AcI873Cpts", New CustomBOMValueConditionParam(attributes))
                winProps.CFNotSet_AcI873Cpts = False
                End If
                ' Reached only if IsThermoInTrackPoint is True and AcI873Cmts was False, so
                ' AcI873Cpts alone decides the result.
                bCondition = winProps.CF_AcI873Cpts
            End If

            End If
            If bCondition Then
                sValuePiece = CustomBOMValue("GetThermoCode", New CustomBOMValueParam(attributes))

                rc = sValuePiece
                ' This entry is logged as a custom function rule, named by the function key, with
                ' the Initialize action.
                AddHistoryLogEntryCustomFunctionRule(48312, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.PartNumber, "GetThermoCode")
            End If

            ' The IsNullOrEmpty test keeps IndexOf from running on Nothing.
            ' InvariantCultureIgnoreCase matches "Sliding" in any letter case and at any position
            ' in sBasePType.
            If (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
                sValuePiece = CustomBOMValue("GETCURRENTAINST754", New CustomBOMValueParam(attributes))

                rc = sValuePiece
                AddHistoryLogEntryCustomFunctionRule(66969, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Initialize, BomHistoryTargets.PartNumber, "GETCURRENTAINST754")
            End If

        Return rc
    End Function

#End Region

#End Region 'Window Part ID Value Functions

End Class
