' Builds bill-of-materials part ID strings for two window configurations by appending text pieces
' to a running string or replacing it. Each rule function takes the current string rc, tests
' assembly IDs, series IDs, question answers or a cached custom condition, and changes rc. It logs
' each change as a history entry and returns the new string for the caller to pass on. The Case
' 286 functions dispatch by assembly ID into per-assembly builders that share one
' WindowInfo_WNPC286 object, which caches the AcI631Cmo custom-condition result after it is first
' computed. Case 312 starts from an empty string and picks one of two builders by the Door Model
' answer.
Option Strict Off
Option Explicit On

Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' For the Case 286 properties, runs rule 89873 only when the Lock Type hardware answer is one
    ''' of the two mortise options. Any other answer returns rc exactly as it was passed in.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89872(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Stores rule 89873 on oRule before the answer is read, because CSRuleVariableValue
        ' receives oRule together with the variable.
        oRule.SetMainProperties(89873, 0, 0, 0, 0, 0)

        Select Case True
            ' With Select Case True, the comma-separated expressions are alternatives, so the case
            ' matches if either mortise comparison is true.
            Case CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.QuestionVariable, "Hardware", "Lock Type")) = "Mortise One Point", CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.QuestionVariable, "Hardware", "Lock Type")) = "Mortise Two Point"
                rc = GetWindowPartIDValue_Case286_R89873(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End Select

        Return rc
    End Function
    ''' <summary>
    ''' Appends "-H3" for assembly 132 when the custom condition AcI631Cmo holds. Every other
    ''' assembly, or a false condition, returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89873(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim NewPiece As String = String.Empty

        Select Case True
            Case AssemblyID = 132
                ' The condition result is cached on winProps. CustomCondition is called only while
                ' CFNotSet_AcI631Cmo is True, and clearing the flag makes later checks on the same
                ' winProps reuse CF_AcI631Cmo.
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If

                Select Case winProps.CF_AcI631Cmo
                    Case True '-H3
                        NewPiece = "-H3"
                        rc += NewPiece
                        ' History is logged after the append, so the entry carries the whole
                        ' string with "-H3" already on it. It is recorded under rule 89871 as an
                        ' appender against the Quantity target.
                        AddHistoryLogEntryStandardValueRule(89871, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "-H3")

                End Select
        End Select

        Return rc
    End Function
    ''' <summary>
    ''' Builds the part string for assemblies 130, 131 and 132 by appending pieces in a fixed order.
    ''' Each Select below is independent, so several can add to rc. Example: with rc empty, assembly
    ''' 132, series 5, the condition true and a lock type other than lift-and-slide, the result is
    ''' "#WM" + "S" + "M" + the GETCURRENTAINST804 value + "R".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R86409(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim NewPiece As String = String.Empty

        Select Case True
            Case AssemblyID = 132
                ' Assembly 132 gets "#WM" here, and 130 and 131 get "PWP" in the next block, so
                ' each of the three assemblies gets exactly one leading piece.
                NewPiece = "#WM"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(86408, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "#WM")
        End Select

        Select Case True
            Case AssemblyID = 130, AssemblyID = 131
                NewPiece = "PWP"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(86423, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "PWP")
        End Select

        Select Case True
            ' This test and the next one are complements, so exactly one of "S" or "H" is appended
            ' for any series.
            Case winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 'not H7450, H7460
                NewPiece = "S"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(86411, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "S")
        End Select

        ' Compare the Garden Series
        '     If Garden Series is H7450 or H7460 
        '         Quantity <appends(H)>
        Select Case True
            Case winProps.iSeriesID = 19, winProps.iSeriesID = 24 'H7450, H7460
                NewPiece = "H"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(86413, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "H")
        End Select

        ' Loads AcI631Cmo only if no earlier rule has already cached it for this winProps.
        If winProps.CFNotSet_AcI631Cmo Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        Select Case winProps.CF_AcI631Cmo 'AcI631Cmo
            Case True '-moving
                NewPiece = "M"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(86424, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "M")

        End Select

        ' The block above has already cleared the flag, so this check does not call
        ' CustomCondition again. The "F" test therefore uses the same cached value as the "M"
        ' test.
        If winProps.CFNotSet_AcI631Cmo Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        ' This tests the opposite of the "M" case on the same cached value, so exactly one of "M"
        ' or "F" is appended.
        Select Case winProps.CF_AcI631Cmo <> True
            Case True '-not moving

                NewPiece = "F"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(86425, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "F")

        End Select

        '    Quantity <appends(VBFunction(GETCURRENTAINST804))>
        Select Case True
            Case True '-current color system mapping
                ' Appended for every assembly. The piece comes from the custom BOM value
                ' GETCURRENTAINST804 for these attributes and is logged as a custom-function entry
                ' rather than a standard-value entry.
                NewPiece = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
                rc += NewPiece
                AddHistoryLogEntryCustomFunctionRule(86426, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "GETCURRENTAINST804")
        End Select

        '    Quantity <appends(R)>
        Select Case True
            Case AssemblyID = 132 '-right hand
                NewPiece = "R"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(87060, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "R")
        End Select

        '    Quantity <appends(L)>
        Select Case True
            ' Only assemblies 130 and 131 in series 19 or 24 receive "L". Assembly 132 received
            ' "R" above, so no assembly in this function gets both letters.
            Case AssemblyID = 131 AndAlso winProps.iSeriesID = 19, AssemblyID = 130 AndAlso winProps.iSeriesID = 19, _
                 AssemblyID = 131 AndAlso winProps.iSeriesID = 24, AssemblyID = 130 AndAlso winProps.iSeriesID = 24 '-left hand

                NewPiece = "L"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(87061, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "L")
        End Select

        '    Quantity <appends(-L/S)>
        oRule.SetMainProperties(86428, 0, 0, 286, 0, 0)
        ' Rule 86428 is stored on oRule just above, with 286 as the fourth argument, so the Lock
        ' Type answer in this case is read under that rule.
        Select Case True
            ' AndAlso short-circuits, so the Lock Type answer is read only for assembly 132.
            Case AssemblyID = 132 AndAlso _
                               CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.QuestionVariable, "Hardware", "Lock Type")) = "Lift & Slide Handle"  '-L/S


                NewPiece = "-L/S"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(86428, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "-L/S")
        End Select

        Return rc
    End Function
    ''' <summary>
    ''' Dispatches to one builder per assembly: 172 and 173 share R68536, 130 goes to R68524, and
    ''' 131 goes to R68525. The tests do not overlap, so at most one builder runs. Any other
    ''' assembly ID returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R68523(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Select Case True
            Case AssemblyID = 172, AssemblyID = 173
                rc = GetWindowPartIDValue_Case286_R68536(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End Select

        Select Case True
            Case AssemblyID = 130
                rc = GetWindowPartIDValue_Case286_R68524(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End Select

        Select Case True
            Case AssemblyID = 131
                rc = GetWindowPartIDValue_Case286_R68525(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End Select

        Return rc
    End Function
    ''' <summary>
    ''' Builds the part string for assemblies 172 and 173. It can end by replacing the whole string.
    ''' Example: assembly 173, series 24 and a lock type other than lift-and-slide give "PWP" + "H"
    ''' + "M" + color + "L" + "-SO" + "-H3". Assembly 172 in series 5 gives "#WM" + "S" + "M" +
    ''' color + "R".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R68536(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim NewPiece As String = String.Empty

        ' Compare the Garden Type
        '     If Garden Type is PWP 
        '         Quantity <appends(PWP)>
        Select Case True
            ' Assembly 173 takes "PWP" here and 172 takes "#WM" in the next block, so each
            ' assembly gets one leading piece.
            Case AssemblyID = 173
                NewPiece = "PWP"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68535, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "PWP")
        End Select

        '     If Garden Type is Bi-Fold 
        '         Quantity <appends(#WM)>
        Select Case True
            Case AssemblyID = 172
                NewPiece = "#WM"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68540, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "#WM")
        End Select

        '   Compare the Garden Series
        '       If garden series is not H7450 or H7460
        '           Quantity <appends(S)>
        Select Case True
            ' This test and the following series test are complements, so exactly one of "S" or
            ' "H" is appended.
            Case winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 'not H7450, H7460
                NewPiece = "S"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68538, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "S")
        End Select

        ' Compare the Garden Series
        '     If Garden Series is H7450 or H7460 
        '         Quantity <appends(H)>
        Select Case True
            Case winProps.iSeriesID = 19, winProps.iSeriesID = 24 'H7450, H7460
                NewPiece = "H"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68537, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "H")
        End Select

        ' If Garden Type is Bi-Fold or PWP 
        '         Quantity <appends(M)>
        Select Case True
            ' Both assemblies that reach this function get "M". Unlike R86409, no custom condition
            ' is consulted, and "F" is never appended here.
            Case AssemblyID = 172, AssemblyID = 173
                NewPiece = "M"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(86551, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "M")
        End Select

        '   Quantity <appends(VBFunction(GETCURRENTAINST804))>
        Select Case True
            Case True
                ' The current GETCURRENTAINST804 value is appended for both assemblies and logged
                ' as a custom-function entry under rule 68542.
                NewPiece = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
                rc += NewPiece
                AddHistoryLogEntryCustomFunctionRule(68542, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "GETCURRENTAINST804")
        End Select

        ' If Garden Type is Bi-Fold 
        '         Quantity <appends(R)>
        Select Case True
            Case AssemblyID = 172
                NewPiece = "R"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68543, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "R")
        End Select

        '   Quantity <appends(L)>
        Select Case True
            ' "L" needs assembly 173 and series 19 or 24. Assembly 172 gets "R" instead, in the
            ' block above.
            Case AssemblyID = 173 AndAlso winProps.iSeriesID = 19, AssemblyID = 173 AndAlso winProps.iSeriesID = 24
                NewPiece = "L"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68555, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "L")
        End Select

        ' Compare the Garden Type
        '     If Garden Type is PWP 
        '         Quantity <appends(-SO)>
        Select Case True
            Case AssemblyID = 173
                NewPiece = "-SO"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(86540, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "-SO")
        End Select

        '   Compare the Garden Series
        '         Quantity <appends(-H3)>

        Select Case True
            ' Series 23 and 24 hand off to R89875, which appends "-H3" only for assembly 173.
            ' Assembly 172 passes through that call unchanged.
            Case winProps.iSeriesID = 23, winProps.iSeriesID = 24
                rc = GetWindowPartIDValue_Case286_R89875(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End Select

        ' 6. If QV6_Hardware_LockTypeAnswer is Lift & Slide Handle 
        '      Quantity <replaces(BV__)>
        oRule.SetMainProperties(80427, 0, 0, 286, 0, 0)
        ' Rule 80427 is stored on oRule just above so the Lock Type answer below is read under it.
        Select Case True
            Case AssemblyID = 173 AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.QuestionVariable, _
                                                            "Hardware", "Lock Type")) = "Lift & Slide Handle"

                NewPiece = "BV__"
                ' This is a replacement, not an append. Everything built so far is discarded,
                ' including the value the caller passed in, leaving exactly "BV__", which is
                ' logged as a replacer entry.
                rc = NewPiece
                AddHistoryLogEntryStandardValueRule(80427, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.replacer, BomHistoryTargets.Quantity, "BV__")

        End Select

        Return rc
    End Function
    ''' <summary>
    ''' Appends "-H3" for assembly 173 only. R68536 calls it for series 23 and 24.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89875(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim NewPiece As String = String.Empty
        Select Case True
            Case AssemblyID = 173
                NewPiece = "-H3"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(89874, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "-H3")
        End Select

        Return rc
    End Function
    ''' <summary>
    ''' Builder for assembly 130. It always appends "PWP", then "S" or "H" by series, then "F" and
    ''' the GETCURRENTAINST804 value, then "L" for series 19 or 24. Example: series 19 gives "PWP" +
    ''' "H" + "F" + color + "L", and series 5 gives "PWP" + "S" + "F" + color.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R68524(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim NewPiece As String = String.Empty

        ' Garden Type equals any of AssemblyName = PWP 

        Select Case True
            Case True
                NewPiece = "PWP"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68521, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "PWP")
        End Select

        '       Compare the Garden Series
        '       If garden series is not H7450 or H7460
        '           Quantity <appends(S)>
        Select Case True
            ' This test and the next one are complements, so exactly one of "S" or "H" is
            ' appended.
            Case winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24
                NewPiece = "S"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68526, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "S")

        End Select
        '   Compare the Garden Series
        '         If Garden Series is H7450 or H7460
        '         Quantity <appends(H)>
        Select Case True
            Case winProps.iSeriesID = 19, winProps.iSeriesID = 24
                NewPiece = "H"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68527, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "H")
        End Select

        ' Garden Type equals any of AssemblyName = PWP 
        Select Case True
            ' The Case True block always runs. Its two history entries are logged in append order,
            ' and each carries rc as it stood after its own piece.
            Case True
                NewPiece = "F"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68528, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "F")
                NewPiece = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
                rc += NewPiece
                AddHistoryLogEntryCustomFunctionRule(68529, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "GETCURRENTAINST804")

        End Select
        ' Compare the Garden Series 
        '     If Garden Series equals any of Series = H7450, H7460 
        '         Quantity <appends(L)>

        Select Case True
            ' Only series 19 and 24 end with "L" for this assembly.
            Case winProps.iSeriesID = 19, winProps.iSeriesID = 24
                NewPiece = "L"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68556, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "L")
        End Select
        Return rc

    End Function
    ''' <summary>
    ''' Builder for assembly 131. It appends "#WM" or "PWP" by series, then "S" or "H", and then
    ''' always appends "F", the GETCURRENTAINST804 value and "L". Example: series 19 gives "PWP" +
    ''' "H" + "F" + color + "L", series 24 gives "#WM" + "H" + "F" + color + "L", and series 5 gives
    ''' "#WM" + "S" + "F" + color + "L".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R68525(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim NewPiece As String = String.Empty

        '       Compare the Garden Series
        '       If garden series is not H7450
        '           Quantity <appends(#WM)>
        Select Case True
            ' Series 24 already differs from 19, so this case matches exactly when the series is
            ' not 19. The next block's series-19 test is its complement, so one of "#WM" or "PWP"
            ' is always appended.
            Case winProps.iSeriesID <> 19, winProps.iSeriesID = 24
                NewPiece = "#WM"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(90138, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "#WM")
        End Select

        ' Compare the Garden Series 
        '     If Garden Series equals any of Series = H7450 
        '         Quantity <appends(PWP)>
        Select Case True
            Case winProps.iSeriesID = 19
                NewPiece = "PWP"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(90139, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "PWP")
        End Select

        '   Compare the Garden Series
        '       If garden series is not H7450 or H7460
        '           Quantity <appends(S)>
        Select Case True
            ' This test and the next one are complements, so exactly one of "S" or "H" is
            ' appended.
            Case winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24
                NewPiece = "S"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(90137, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "S")
        End Select

        '   Compare the Garden Series
        '         If Garden Series is H7450 or H7460
        '         Quantity <appends(H)>
        Select Case True
            Case winProps.iSeriesID = 19, winProps.iSeriesID = 24
                NewPiece = "H"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(90136, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "H")
        End Select

        '   Quantity <appends(F)>
        Select Case True
            Case True
                NewPiece = "F"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68533, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "F")
                NewPiece = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
                rc += NewPiece
                AddHistoryLogEntryCustomFunctionRule(68532, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "GETCURRENTAINST804")
                ' "L" is appended for every series here, whereas R68524 appends it only for series
                ' 19 and 24.
                NewPiece = "L"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68534, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "L")

        End Select

        Return rc

    End Function
    ''' <summary>
    ''' Appends "-23" when DV20_CallHeightValue equals 81. Any other value returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89744(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim NewPiece As String = String.Empty

        Select Case True
            Case winProps.DV20_CallHeightValue = 81
                NewPiece = "-23"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(89810, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "-23")
        End Select

        Return rc
    End Function
    ''' <summary>
    ''' Entry point for Case 312. It starts from an empty string and points oRule at the window, its
    ''' parent wrapping and its grille. It then wraps the window in WindowInfo_WNPC312 and runs a
    ''' builder chosen by the Door Model answer. If the answer is none of Embossed, Cambered Top,
    ''' Round Top or Flat, the empty string is returned.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case312(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty

        Dim win As AWindow
        Dim wrap As MIREVELWrapping
        Dim grille As AGrilleApp
        win = SourceWindow
        wrap = Nothing
        grille = Nothing

        wrap = win.ParentWrapping
        grille = win.Grilleapp
        ' oRule carries the window context and is passed into both builders, which reset its rule
        ' properties before each lookup.
        Dim oRule As New BOMRule
        oRule.Window = win
        oRule.Wrapping = wrap
        oRule.GrilleApp = grille

        Dim winProps As New WindowInfo_WNPC312(win)

        ' Each dispatch stores its own rule ID on oRule before the Door Model answer is read for
        ' it.
        oRule.SetMainProperties(68685, 0, 0, 0, 0, 0)
        Select Case True
            ' The three comparisons are alternatives. Any match sends rc, which is still empty at
            ' this point, into R68685.
            Case CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Garden_DoorModelAnswer, RuleSections.QuestionVariable, "Garden", "Door Model")) = "Embossed", CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Garden_DoorModelAnswer, RuleSections.QuestionVariable, "Garden", "Door Model")) = "Cambered Top", CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Garden_DoorModelAnswer, RuleSections.QuestionVariable, "Garden", "Door Model")) = "Round Top"
                rc = GetWindowPartIDValue_Case312_R68685(AssemblyID, PartID, rc, oRule, winProps)
        End Select
        oRule.SetMainProperties(68687, 0, 0, 0, 0, 0)
        Select Case True
            ' Flat differs from the three values tested above, so a single Door Model answer
            ' selects at most one of the two builders.
            Case CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Garden_DoorModelAnswer, RuleSections.QuestionVariable, "Garden", "Door Model")) = "Flat"
                rc = GetWindowPartIDValue_Case312_R68687(AssemblyID, PartID, rc, oRule, winProps)
        End Select
        Return rc
    End Function
    ''' <summary>
    ''' Chooses a leading letter by successive replacements, then appends "H__", the base color code
    ''' and "GVFP". Example: series 4 with branding Nuance sets "R", which the Nuance test
    ''' overwrites with "N", giving "N" + "H__" + code + "GVFP". If no test matches, rc keeps its
    ''' incoming value, which is empty when called from Case 312.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case312_R68685(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC312) As String
        Dim NewPiece As String = String.Empty
        Dim Lookup As String = ""
        ' The replacements run in the order R, S, N, so a later match overwrites an earlier one:
        ' "N" beats "S" and "S" beats "R".
        oRule.SetMainProperties(68679, 0, 0, 312, 0, 0)
        Select Case True
            ' Series 4 and 22 match directly. The other two alternatives repeat door models that
            ' already led into this function.
            Case winProps.iSeriesID = 4, winProps.iSeriesID = 22, CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Garden_DoorModelAnswer, RuleSections.QuestionVariable, "Garden", "Door Model")) = "Cambered Top", CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Garden_DoorModelAnswer, RuleSections.QuestionVariable, "Garden", "Door Model")) = "Round Top"

                NewPiece = "R"
                rc = NewPiece
                AddHistoryLogEntryStandardValueRule(68679, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.replacer, BomHistoryTargets.Quantity, "R")
        End Select
        oRule.SetMainProperties(68680, 0, 0, 312, 0, 0)

        Select Case True
            ' The series tests and the Product Branding tests are alternatives. Matching any of
            ' them replaces rc with "S".
            Case winProps.iSeriesID = 5, winProps.iSeriesID = 21, CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.QuestionVariable, "Unit Type", "Product Branding")) = "Omega", CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.QuestionVariable, "Unit Type", "Product Branding")) = "Classic", CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.QuestionVariable, "Unit Type", "Product Branding")) = "Oreana"
                NewPiece = "S"
                rc = NewPiece
                AddHistoryLogEntryStandardValueRule(68680, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.replacer, BomHistoryTargets.Quantity, "S")
        End Select
        oRule.SetMainProperties(68681, 0, 0, 312, 0, 0)
        Select Case True
            ' A Nuance branding answer replaces rc with "N", whatever letter was set before.
            Case CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.QuestionVariable, "Unit Type", "Product Branding")) = "Nuance" 'Nuance
                NewPiece = "N"
                rc = NewPiece
                AddHistoryLogEntryStandardValueRule(68681, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.replacer, BomHistoryTargets.Quantity, "N")
        End Select

        Select Case True
            Case True
                ' This block always runs and appends three pieces in a fixed order after the
                ' letter.
                NewPiece = "H__"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68682, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "H__")
                oRule.SetMainProperties(68683, 0, 0, 312, 0, 0)
                ' Configures oRule for the lookup named "Slider PVC Base Color Code" before the
                ' Base Color answer is read. This answer is requested under the BasicVariable
                ' section, unlike the Door Model and Branding answers.
                oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
                Lookup = CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.BasicVariable, "Base Color", "Base Color"))
                ' The Base Color answer is the key passed to DataAccess.LookupAttribute with
                ' attribute "450". The returned code is appended between "H__" and "GVFP" and
                ' logged as a lookup-table entry.
                NewPiece = DataAccess.LookupAttribute(Lookup, String.Empty, String.Empty, "450")
                rc += NewPiece 'Slider PVC Base Color Code
                AddHistoryLogEntryLookupTableRule(68683, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "Slider PVC Base Color Code")
                NewPiece = "GVFP"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68684, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "GVFP")
        End Select
        Return rc
    End Function

    ''' <summary>
    ''' Builder for the Flat door model. It always replaces rc with "RH__", then appends the
    ''' looked-up base color code and "FVFP". Example: "RH__" + code + "FVFP". Because the first
    ''' step is a replacement, whatever rc held on entry is discarded.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case312_R68687(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC312) As String
        Dim NewPiece As String = String.Empty
        Dim Lookup As String = ""
        Select Case True
            Case True
                NewPiece = "RH__"
                rc = NewPiece
                AddHistoryLogEntryStandardValueRule(68686, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.replacer, BomHistoryTargets.Quantity, "RH__")
                oRule.SetMainProperties(68688, 0, 0, 312, 0, 0)
                ' Uses the same lookup setup and attribute "450" as R68685, but under rules 68688
                ' and 68689, so the history entries stay distinct.
                oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
                Lookup = CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.QuestionVariable, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.BasicVariable, "Base Color", "Base Color"))
                NewPiece = DataAccess.LookupAttribute(Lookup, String.Empty, String.Empty, "450")
                rc += NewPiece 'Slider PVC Base Color Code
                AddHistoryLogEntryLookupTableRule(68688, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "Slider PVC Base Color Code")
                NewPiece = "FVFP"
                rc += NewPiece
                AddHistoryLogEntryStandardValueRule(68689, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.appender, BomHistoryTargets.Quantity, "FVFP")
        End Select
        Return rc
    End Function
End Class
