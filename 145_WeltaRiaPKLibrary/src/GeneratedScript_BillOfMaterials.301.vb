' Builds bill-of-materials instruction values as strings for a window, with one method per
' instruction case. Each case method wraps the source window, its parent wrapping and its grille
' app in a BOMRule, and creates a BOMLookupRoutineAttributes for the assembly. It then tests
' conditions and either returns a value directly or passes the partly built string to an _R helper
' that appends to it. Every piece written to the result is followed by a history entry carrying a
' rule number and the string as it stands at that point. Option Strict Off permits implicit
' narrowing conversions and late binding in this file.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials



    ''' <summary>
    ''' Returns the window's frame height reduced by 6, but only when the window's series ID is 1.
    ''' For any other series it returns an empty string, and no history entry is written.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case762(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim oWrapping As MIREVELWrapping

        Dim rc As String = String.Empty
        oWin = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing

        ' SourceWindow must not be Nothing: reading ParentWrapping from it would throw a
        ' NullReferenceException before any condition is tested.
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim s As String = String.Empty
        Dim bTemp As Boolean

        ' The WindowInfo object is built from the window and supplies the series ID that decides
        ' whether a value is produced.
        Dim WinInfo762 As New WindowInfo_WNAIV762(oWin)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Only series 1 qualifies. Any other ID leaves rc as String.Empty, so the caller receives
        ' an empty value.
        bTemp = WinInfo762.iSeriesID = 1

        If bTemp Then
            ' The amount is passed as the string "6", and the reduced dimension comes back already
            ' formatted as a string.
            s = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "6")
            rc = s
            ' The entry is written after rc is set, so rule 67271 is logged with the final value
            ' together with the lookup name and the amount it used.
            AddHistoryLogEntryVirtualFunctionRule(67271, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.NumericOrString, "Decrease Dimension Value (Window)", "Frame Height", "6")
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Same rule shape as case 762, but the frame height is reduced by 5.125 and the result is
    ''' logged under rule 67272. Series other than 1 yield an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case764(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim oWrapping As MIREVELWrapping

        Dim rc As String = String.Empty
        oWin = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing

        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim s As String = String.Empty
        Dim bTemp As Boolean

        Dim WinInfo764 As New WindowInfo_WNAIV764(oWin)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        bTemp = WinInfo764.iSeriesID = 1

        If bTemp Then
            s = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "5.125")
            rc = s
            AddHistoryLogEntryVirtualFunctionRule(67272, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.NumericOrString, "Decrease Dimension Value (Window)", "Frame Height", "5.125")
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Produces a value only for assembly 126, which it delegates to the R85236 helper; every other
    ''' assembly gets an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1110(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oRule As BOMRule
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oWin As WeltaRia.AWindow = Nothing
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim rc As String = String.Empty

        oWin = SourceWindow
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' The attributes are tied to this AssemblyID. The helper uses them to read instructions of
        ' the same assembly.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        ' The assembly check is the only condition. The helper itself applies no further test.
        If AssemblyID = 126 Then
            Return GetWindowInstructionValue_Case1110_R85236(AssemblyID, InstructionID, rc, oRule, oAttributes)
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Builds a tag string holding the left and right hole values read from other instructions of
    ''' the current assembly. If the left lookup returns "3" and the right returns "4", the result
    ''' is "[TAA-LEFT:3][TAA-RIGHT:4]". If a lookup returns an empty string, its bracket is left
    ''' empty, as in "[TAA-LEFT:][TAA-RIGHT:4]".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1110_R85236(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim s As String = String.Empty

        ' bTemp is fixed at True, so the block always runs once the caller has selected this rule.
        Dim bTemp As Boolean = True
        If bTemp Then
            s = "[TAA-LEFT:"
            ' Assigning rather than appending discards whatever rc was passed in, so the output
            ' always starts with "[TAA-LEFT:".
            rc = s
AddHistoryLogEntryStandardValueRule(85231, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.NumericOrString, "[TAA-LEFT:")
            ' The value comes from the "Slider TAA Hole Left" instruction of the same assembly. It
            ' is inserted as returned, with no formatting.
            s = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider TAA Hole Left")
            rc &= s
AddHistoryLogEntryVirtualFunctionRule(85232, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "Get Other Assembly Instruction Value", "Current Assembly", "Slider TAA Hole Left")
            s = "][TAA-RIGHT:"
            rc &= s
' Each literal and each lookup gets its own history entry, logged after it is appended. Rules
' 85231 to 85235 therefore show the string growing one piece at a time.
AddHistoryLogEntryStandardValueRule(85233, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "][TAA-RIGHT:")
            s = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider TAA Hole Right")
            rc &= s
AddHistoryLogEntryVirtualFunctionRule(85234, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "Get Other Assembly Instruction Value", "Current Assembly", "Slider TAA Hole Right")
            s = "]"
            rc &= s
AddHistoryLogEntryStandardValueRule(85235, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "]")
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Chooses one of two fixed field-code lists. The NRCAN code list is returned when the NRCAN
    ''' model question is visible. Otherwise the US list is returned when the solar heat gain
    ''' question is visible, and an empty string is returned when neither is visible. Trace: NRCAN
    ''' visible gives "CA|ER|UVM|UVI|SHGC|VT|NRCAN". NRCAN hidden and SHGC visible gives the
    ''' "US|..." list. Both hidden gives "".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1133(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim oWrapping As MIREVELWrapping

        Dim rc As String = String.Empty
        oWin = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing

        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim s As String = String.Empty
        Dim bTemp As Boolean

        Dim WinInfo1133 As New WindowInfo_WNAIV1133(oWin)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        ' Custom conditions are evaluated lazily and cached on the WindowInfo object. The CFNotSet
        ' flag is cleared after the first evaluation, so later checks reuse the stored result
        ' instead of calling CustomCondition again.
        If WinInfo1133.CFNotSet_isQuestVisibleGlassSliderModelNRCAN Then
            WinInfo1133.CF_isQuestVisibleGlassSliderModelNRCAN = CustomCondition("isQuestVisibleGlass|SliderModelNRCAN", New CustomBOMValueConditionParam(oAttributes))
            WinInfo1133.CFNotSet_isQuestVisibleGlassSliderModelNRCAN = False
        End If

        bTemp = WinInfo1133.CF_isQuestVisibleGlassSliderModelNRCAN
        If bTemp Then
            s = "CA|ER|UVM|UVI|SHGC|VT|NRCAN"
            rc = s
AddHistoryLogEntryStandardValueRule(90328, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.NumericOrString, "CA|ER|UVM|UVI|SHGC|VT|NRCAN")
        End If
        ' By this point the flag has already been cleared above, so this block does not
        ' re-evaluate. It only ensures the cached value is filled before it is read.
        If WinInfo1133.CFNotSet_isQuestVisibleGlassSliderModelNRCAN Then
            WinInfo1133.CF_isQuestVisibleGlassSliderModelNRCAN = CustomCondition("isQuestVisibleGlass|SliderModelNRCAN", New CustomBOMValueConditionParam(oAttributes))
            WinInfo1133.CFNotSet_isQuestVisibleGlassSliderModelNRCAN = False
        End If

        ' Negating the NRCAN result makes the two branches mutually exclusive. When NRCAN applied,
        ' bTemp becomes False and the US list cannot overwrite rc.
        bTemp = Not WinInfo1133.CF_isQuestVisibleGlassSliderModelNRCAN
        If bTemp Then
            ' The solar heat gain condition is evaluated and cached only when the NRCAN condition
            ' is false. Otherwise its cached flag stays unset.
            If WinInfo1133.CFNotSet_isQuestVisibleGlassSliderSolarHeatGainCoefficient Then
                WinInfo1133.CF_isQuestVisibleGlassSliderSolarHeatGainCoefficient = CustomCondition("isQuestVisibleGlass|SliderSolarHeatGainCoefficient", New CustomBOMValueConditionParam(oAttributes))
                WinInfo1133.CFNotSet_isQuestVisibleGlassSliderSolarHeatGainCoefficient = False
            End If
            bTemp = WinInfo1133.CF_isQuestVisibleGlassSliderSolarHeatGainCoefficient
        End If
        If bTemp Then
            ' rc is assigned, not appended, but it can only be empty here because the NRCAN branch
            ' was skipped.
            s = "US|UFI|UFM|SGHC|VT|INF|EXF|ER|ESTARUS"
            rc = s
AddHistoryLogEntryStandardValueRule(90329, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.NumericOrString, "US|UFI|UFM|SGHC|VT|INF|EXF|ER|ESTARUS")
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Always starts the value with "ID|", then appends the NRCAN field values or the US field
    ''' values, using the same visibility conditions and caching as case 1133. When neither
    ''' condition holds, the result is just "ID|".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1132(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim oWrapping As MIREVELWrapping

        Dim rc As String = String.Empty
        oWin = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing

        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim s As String = String.Empty
        Dim bTemp As Boolean

        Dim WinInfo1132 As New WindowInfo_WNAIV1132(oWin)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The prefix has no condition. It is written and logged under rule 90330 in every call.
        bTemp = True

        If bTemp Then
            s = "ID|"
            rc = s
AddHistoryLogEntryStandardValueRule(90330, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.NumericOrString, "ID|")
        End If

        If WinInfo1132.CFNotSet_isQuestVisibleGlassSliderModelNRCAN Then
            WinInfo1132.CF_isQuestVisibleGlassSliderModelNRCAN = CustomCondition("isQuestVisibleGlass|SliderModelNRCAN", New CustomBOMValueConditionParam(oAttributes))
            WinInfo1132.CFNotSet_isQuestVisibleGlassSliderModelNRCAN = False
        End If

        bTemp = WinInfo1132.CF_isQuestVisibleGlassSliderModelNRCAN
        If bTemp Then
            ' The helper receives "ID|" in rc and returns it with the NRCAN fields appended, for
            ' example "ID|ER|Um|Ui|SHGC|VT|Model".
            rc = GetWindowInstructionValue_Case1132_R90342(AssemblyID, InstructionID, rc, oRule, WinInfo1132, oAttributes)
        End If
        If WinInfo1132.CFNotSet_isQuestVisibleGlassSliderModelNRCAN Then
            WinInfo1132.CF_isQuestVisibleGlassSliderModelNRCAN = CustomCondition("isQuestVisibleGlass|SliderModelNRCAN", New CustomBOMValueConditionParam(oAttributes))
            WinInfo1132.CFNotSet_isQuestVisibleGlassSliderModelNRCAN = False
        End If

        ' As in case 1133, this branch runs only when NRCAN did not apply. That keeps the two
        ' helpers from both appending to the same string.
        bTemp = Not WinInfo1132.CF_isQuestVisibleGlassSliderModelNRCAN
        If bTemp Then
            If WinInfo1132.CFNotSet_isQuestVisibleGlassSliderSolarHeatGainCoefficient Then
                WinInfo1132.CF_isQuestVisibleGlassSliderSolarHeatGainCoefficient = CustomCondition("isQuestVisibleGlass|SliderSolarHeatGainCoefficient", New CustomBOMValueConditionParam(oAttributes))
                WinInfo1132.CFNotSet_isQuestVisibleGlassSliderSolarHeatGainCoefficient = False
            End If
            bTemp = WinInfo1132.CF_isQuestVisibleGlassSliderSolarHeatGainCoefficient
        End If
        If bTemp Then
            rc = GetWindowInstructionValue_Case1132_R90344(AssemblyID, InstructionID, rc, oRule, WinInfo1132, oAttributes)
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Appends six glass answers separated by "|": ER, U value metric, U value imperial, solar heat
    ''' gain coefficient, visible transmittance, and the NRCAN model. The first five are float
    ''' answers and the last is a string answer. The output has five separators. The log rule
    ''' numbers are not in output order, so a log entry should be matched to its output position by
    ''' its arguments, not by its number.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1132_R90342(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1132, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim s As String = String.Empty

        Dim bTemp As Boolean = True
        If bTemp Then
            ' Float answers are returned already converted to strings and appended unchanged. An
            ' empty answer leaves an empty field between separators.
            s = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Slider ER")
            rc &= s
AddHistoryLogEntryVirtualFunctionRule(90331, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "Get Question Float Value (Window)", "Glass", "Slider ER")
            s = "|"
            rc &= s
AddHistoryLogEntryStandardValueRule(90332, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "|")
            s = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Slider U value metric")
            rc &= s
AddHistoryLogEntryVirtualFunctionRule(90333, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "Get Question Float Value (Window)", "Glass", "Slider U value metric")
            s = "|"
            rc &= s
AddHistoryLogEntryStandardValueRule(90339, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "|")
            s = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Slider U value imperial")
            rc &= s
AddHistoryLogEntryVirtualFunctionRule(90334, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "Get Question Float Value (Window)", "Glass", "Slider U value imperial")
            s = "|"
            rc &= s
AddHistoryLogEntryStandardValueRule(90338, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "|")
            s = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Slider Solar Heat Gain Coefficient")
            rc &= s
AddHistoryLogEntryVirtualFunctionRule(90335, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "Get Question Float Value (Window)", "Glass", "Slider Solar Heat Gain Coefficient")
            s = "|"
            rc &= s
AddHistoryLogEntryStandardValueRule(90340, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "|")
            s = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Slider Visible Transmittance")
            rc &= s
AddHistoryLogEntryVirtualFunctionRule(90336, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "Get Question Float Value (Window)", "Glass", "Slider Visible Transmittance")
            s = "|"
            rc &= s
AddHistoryLogEntryStandardValueRule(90341, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "|")
            ' The last field is read as a string answer, not a float.
            s = GetWindowQuestionCurrentStringValue(oAttributes, "Glass", "Slider Model NRCAN")
            rc &= s
AddHistoryLogEntryVirtualFunctionRule(90337, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "Get Question String Value (Window)", "Glass", "Slider Model NRCAN")
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Appends eight fields separated by "|", in a different order from the NRCAN helper: U value
    ''' imperial, U value metric, solar heat gain coefficient, visible transmittance, two literal
    ''' "???" fields, ER, and the energy efficiency verification reference. With the caller's prefix
    ''' the result looks like "ID|Ui|Um|SHGC|VT|???|???|ER|Ref". Consumers that split on "|" must
    ''' use these positions, not those of R90342.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1132_R90344(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1132, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim s As String = String.Empty

        Dim bTemp As Boolean = True
        If bTemp Then
            s = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Slider U value imperial")
            rc &= s
AddHistoryLogEntryVirtualFunctionRule(90343, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "Get Question Float Value (Window)", "Glass", "Slider U value imperial")
            s = "|"
            rc &= s
AddHistoryLogEntryStandardValueRule(90350, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "|")
            s = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Slider U value metric")
            rc &= s
AddHistoryLogEntryVirtualFunctionRule(90346, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "Get Question Float Value (Window)", "Glass", "Slider U value metric")
            s = "|"
            rc &= s
AddHistoryLogEntryStandardValueRule(90349, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "|")
            s = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Slider Solar Heat Gain Coefficient")
            rc &= s
AddHistoryLogEntryVirtualFunctionRule(90347, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "Get Question Float Value (Window)", "Glass", "Slider Solar Heat Gain Coefficient")
            s = "|"
            rc &= s
AddHistoryLogEntryStandardValueRule(90345, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "|")
            s = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Slider Visible Transmittance")
            rc &= s
AddHistoryLogEntryVirtualFunctionRule(90348, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "Get Question Float Value (Window)", "Glass", "Slider Visible Transmittance")
            s = "|"
            rc &= s
AddHistoryLogEntryStandardValueRule(90353, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "|")
            ' The fifth and sixth positions are always the fixed text "???". No question is read
            ' for them.
            s = "???"
            rc &= s
AddHistoryLogEntryStandardValueRule(90351, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "???")
            s = "|"
            rc &= s
AddHistoryLogEntryStandardValueRule(90357, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "|")
            s = "???"
            rc &= s
AddHistoryLogEntryStandardValueRule(90352, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "???")
            s = "|"
            rc &= s
AddHistoryLogEntryStandardValueRule(90356, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "|")
            s = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Slider ER")
            rc &= s
AddHistoryLogEntryVirtualFunctionRule(90354, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "Get Question Float Value (Window)", "Glass", "Slider ER")
            s = "|"
            rc &= s
AddHistoryLogEntryStandardValueRule(90358, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "|")
            ' The final field is a string answer. It is the only field here that does not come
            ' from a float question.
            s = GetWindowQuestionCurrentStringValue(oAttributes, "Glass", "Energy Efficiency Verification Reference")
            rc &= s
AddHistoryLogEntryVirtualFunctionRule(90355, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetWindowQuestionFloatValue, BomHistoryTargets.NumericOrString, "Get Question String Value (Window)", "Glass", "Energy Efficiency Verification Reference")
        End If
        Return rc
    End Function

End Class
