' Builds bill-of-materials part ID strings for windows by running fixed chains of rules, one entry
' function per window case, and logs each value it sets to the BOM history. Each entry function
' takes the source window, copies the window's parent wrapping and grille app into a new BOMRule,
' wraps the window in a case-specific WindowInfo object that holds its answers, and then evaluates
' its rules in order, so the last matching rule decides the string. Cases 372 and 373 use the
' frame brickmould answer to pick one of two helper functions. Each helper rebuilds the string
' from a fixed prefix and appends fixed codes and table lookups. The helpers receive the caller's
' BOMRule and change its main and lookup properties before each CSRuleVariableValue call, so each
' evaluation depends on the setup just before it.
Imports System
Imports Microsoft.VisualBasic
Imports WeltaRia
Imports System.Runtime.InteropServices
Imports WeltaRia.FullProperty

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
#Region "Window 60864"
    ''' <summary>
    ''' Returns the fixed part ID AH___WDSHMTTH for case 360 whatever the window's answers are. Its
    ''' single rule has no criteria, so blnGo stays True, rc is set, and the value is logged under
    ''' rule 60864 with the SavePartIDValue action.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case360(ByVal SourceWindow As AWindow, _
                                                    ByVal AssemblyID As Integer, _
                                                    ByVal PartID As Integer) As String
        Dim oWinApp As AGrilleApp = Nothing
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim oWrap As MIREVELWrapping
        Dim rc As String = String.Empty

#Region "Get Main Objects"
        'Set local refrence to Main objects
        oWin = SourceWindow
        ' These locals are cleared and then read straight from the window, so their values always
        ' come from SourceWindow and never from an earlier call.
        oWrap = Nothing
        oWinApp = Nothing

        ' SourceWindow is dereferenced here without a check, so callers must pass a window that is
        ' not Nothing or a NullReferenceException is raised before any rule runs.
        oWrap = oWin.ParentWrapping
        oWinApp = oWin.Grilleapp

#End Region
        'Get BOM Rule Instance and set the main objects
        oRule = New BOMRule
        ' The rule object carries the window, wrapping and grille app together as the context for
        ' rule-variable evaluation. It is created fresh on each call, so each window gets its own
        ' BOMRule.
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oWinApp
        'Variable Declaration
        Dim rcToModify As String = String.Empty
        ' Rule 1 below has no criteria, so this initial True is what lets it fire.
        Dim blnGo As Boolean = True

#Region "Rule 1"
        'Get the Rule Result 
        If blnGo Then
            'Set the rule Result
            rcToModify = "AH___WDSHMTTH"
            ' The result replaces rc outright, and the history entry that follows records this
            ' final value against rule 60864.
            rc = rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryStandardValueRule(60864, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SavePartIDValue, BomHistoryTargets.PartID, "AH___WDSHMTTH")

        End If '(Rule 1) 
#End Region
        ' The only path through the method sets rc, so this never returns the initial empty
        ' string.
        Return rc
    End Function
#End Region
#Region "Window 60903-60905"
    ''' <summary>
    ''' Picks the case 371 part ID from the window's series and interior aluminum base color. Rules
    ''' 60903 and 60904 need series 18 together with White (K-1285) or Commercial Brown (K-7390)
    ''' respectively, and rule 60905 needs series 1 alone. Each match overwrites rc and is logged
    ''' with SavePartIDValue. When nothing matches, the method returns an empty string and logs
    ''' nothing.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case371(ByVal SourceWindow As AWindow, _
                                                    ByVal AssemblyID As Integer, _
                                                    ByVal PartID As Integer) As String
        Dim oWinApp As AGrilleApp = Nothing
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim oWrap As MIREVELWrapping
        Dim rc As String = String.Empty

#Region "Get Main Objects"
        'Set local refrence to Main objects
        oWin = SourceWindow
        oWrap = Nothing
        oWinApp = Nothing

        oWrap = oWin.ParentWrapping
        oWinApp = oWin.Grilleapp

#End Region
        'Get BOM Rule Instance and set the main objects
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oWinApp
        'Variable Declaration
        Dim rcToModify As String = String.Empty
        Dim blnGo As Boolean = True
        ' The case-specific wrapper exposes the series ID and the answer fields that the criteria
        ' read. It is built once and shared by all three rules.
        Dim winProps As WindowInfo_WNPC371 = New WindowInfo_WNPC371(oWin)

#Region "Rule 1"
        'Rule Setup
        oRule.SetMainProperties(60903, 0, 0, 371, 0, 0)

        'Main Criteria
        If winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_BaseColor_InteriorAluminumBaseColorAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, _
                                        RuleSections.Criteria, _
                                        "Base Color", _
                                        "Interior Aluminum Base Color")) = "White (K-1285)" Then


            ' Because of AndAlso, the color variable is evaluated through CSRuleVariableValue only
            ' when the series is 18. For any other series the rule fails without making that call.
            blnGo = True
        Else
            ' Every rule reuses blnGo, so each criteria block must assign it in both branches;
            ' otherwise one rule's outcome would carry into the next.
            blnGo = False
        End If


        'Get the Rule Result 
        If blnGo Then
            'Set the rule Result
            rcToModify = "LH__WVIC2"
            ' This is an assignment, not a concatenation, so a later matching rule would replace
            ' this value rather than extend it.
            rc = rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryStandardValueRule(60903, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SavePartIDValue, BomHistoryTargets.PartID, "LH__WVIC2")

        End If '(Rule 1) 
#End Region
#Region "Rule 2"
        'Rule Setup
        oRule.SetMainProperties(60904, 0, 0, 371, 0, 0)

        'Main Criteria
        If winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_BaseColor_InteriorAluminumBaseColorAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, _
                                        RuleSections.Criteria, _
                                        "Base Color", _
                                        "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then


            ' This uses the same series test as rule 60903 with a different color. One answer
            ' cannot equal both strings, so at most one of these two rules fires for a window.
            blnGo = True
        Else
            blnGo = False
        End If


        'Get the Rule Result 
        If blnGo Then
            'Set the rule Result
            rcToModify = "LH__BVIC2"
            ' A Commercial Brown interior gives LH__BVIC2, which the history records under rule
            ' 60904.
            rc = rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryStandardValueRule(60904, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SavePartIDValue, BomHistoryTargets.PartID, "LH__BVIC2")

        End If '(Rule 2) 
#End Region
#Region "Rule 3"
        'Main Criteria
        If winProps.iSeriesID = 1 Then
            ' Rule 3 tests only the series ID and makes no CSRuleVariableValue call, so it needs
            ' no SetMainProperties setup. Series 1 can never satisfy the series-18 rules above, so
            ' it never competes with them.
            blnGo = True
        Else
            blnGo = False
        End If


        'Get the Rule Result 
        If blnGo Then
            'Set the rule Result
            rcToModify = "LH__FILLMEIN"
            ' The rule ID 60905 is passed straight to the history call, so the entry does not
            ' depend on oRule's main properties.
            rc = rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryStandardValueRule(60905, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SavePartIDValue, BomHistoryTargets.PartID, "LH__FILLMEIN")

        End If '(Rule 3) 
#End Region
        ' Worked cases: series 18 with White gives LH__WVIC2, series 18 with Commercial Brown
        ' gives LH__BVIC2, and series 1 gives LH__FILLMEIN. Series 18 with any other color, or any
        ' other series, returns String.Empty.
        Return rc
    End Function
#End Region
#Region "Window 85389,85396"
    ''' <summary>
    ''' Builds the case 372 part ID. It first sets and logs UNDEFINED as a default, then routes on
    ''' the frame brickmould answer: the three PVC brickmould answers go to the 85388 helper, and
    ''' the eight wood and PVC capped wood answers go to the 85396 helper. Both helpers overwrite
    ''' the default, so UNDEFINED is returned only when the answer is in neither list.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case372(ByVal SourceWindow As AWindow, _
                                                    ByVal AssemblyID As Integer, _
                                                    ByVal PartID As Integer) As String
        Dim oWinApp As AGrilleApp = Nothing
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim oWrap As MIREVELWrapping
        ' rc starts empty, but the default block overwrites it before any rule can read it.
        Dim rc As String = String.Empty

#Region "Get Main Objects"
        'Set local refrence to Main objects
        oWin = SourceWindow
        oWrap = Nothing
        oWinApp = Nothing

        ' The window is dereferenced here, so SourceWindow must not be Nothing.
        oWrap = oWin.ParentWrapping
        oWinApp = oWin.Grilleapp

#End Region
        'Get BOM Rule Instance and set the main objects
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oWinApp
        'Variable Declaration
        Dim rcToModify As String = String.Empty
        Dim blnGo As Boolean = True
        ' The wrapper is constructed once and passed to whichever helper runs, so the helpers read
        ' the same answers that the criteria here tested.
        Dim winProps As WindowInfo_WNPC372 = New WindowInfo_WNPC372(oWin)

#Region "Default"
        'Rule Setup
        blnGo = True

        ' The default has no criteria, and blnGo was just forced True, so it always runs and logs
        ' UNDEFINED under 85389.
        If blnGo Then
            'Set the rule Result
            rcToModify = "UNDEFINED"
            ' This guarantees a non-empty return when neither brickmould list matches.
            rc = rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryStandardValueRule(85389, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SavePartIDValue, BomHistoryTargets.PartID, "UNDEFINED")

        End If
#End Region
#Region "Rule 1"
        'Rule Setup
        oRule.SetMainProperties(85388, 0, 0, 0, 0, 0)

        'Main Criteria
        If CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "PVC Brickmould, Ext Sill 1 1/4""" Then


            ' Each branch evaluates the same rule variable again through CSRuleVariableValue, so
            ' up to three evaluations can happen before the chain falls through to False. The
            ' doubled quote at the end of each literal is VB's escape for one inch-mark character,
            ' so the answer text must end in a quote to match.
            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" Then

            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" Then

            blnGo = True
        Else
            ' Any answer outside the three PVC brickmould strings, including an empty one, leaves
            ' blnGo False and skips the helper.
            blnGo = False
        End If

        'Get the Rule Result 
        If blnGo Then
            ' rc is passed by value and returned, so the helper's replacement of UNDEFINED takes
            ' effect only through this assignment. oRule is handed over too, and the helper
            ' changes its main and lookup properties before its own calls.
            rc = GetWindowPartIDValue_Case372_R85388(AssemblyID, PartID, rc, oRule, winProps)
        End If

#End Region
#Region "Rule 2"
        'Rule Setup
        oRule.SetMainProperties(85396, 0, 0, 0, 0, 0)

        'Main Criteria
        If CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "Wood Brickmould, 1 1/2""" Then


            ' The second list covers the wood and PVC capped wood brickmould answers. None of
            ' these strings appears in rule 1's list, so rules 1 and 2 never both fire for one
            ' answer.
            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "Wood Brickmould, Ext Sill 1 1/4""" Then

            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "2"" Wood Brickmould" Then

            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "Contour Wood Brickmould 2""" Then

            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, 1 1/2""" Then

            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" Then

            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2""" Then

            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2""" Then

            blnGo = True
        Else
            ' If the answer matches neither list, rc keeps UNDEFINED from the default block.
            blnGo = False
        End If

        'Get the Rule Result 
        If blnGo Then
            ' Replaces rc with the wood-frame code built by the 85396 helper.
            rc = GetWindowPartIDValue_Case372_R85396(AssemblyID, PartID, rc, oRule, winProps)
        End If

#End Region
        ' Worked cases: a PVC brickmould answer returns the 85388 helper's string starting with
        ' AA___, a wood or capped answer returns a string starting with AA___WD, and anything else
        ' returns UNDEFINED.
        Return rc
    End Function
    ''' <summary>
    ''' Builds the PVC brickmould part ID for case 372. It starts from the prefix AA___ and appends
    ''' one color segment, chosen by whether the base product type mentions sliding. It then appends
    ''' V and a brickmould code from lookup table 384. Rule 3 discards the incoming rc, so callers
    ''' must use the returned value rather than expect their default to be extended.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case372_R85388(ByVal AssemblyID As Integer, _
                                                            ByVal PartID As Integer, _
                                                            ByVal rc As String, _
                                                            ByVal oRule As BOMRule, _
                                                            ByVal winProps As WindowInfo_WNPC372) As String

        ' rcToModify holds each rule's fragment before it is written into rc.
        Dim rcToModify As String = String.Empty
        ' blnGo is shared by rules 3 to 7, and each rule reassigns it before using it.
        Dim blnGo As Boolean = True
        ' Holds the answer that is passed as the key to each table lookup.
        Dim sLookupResult As String = ""

#Region "Rule 3"
        'Rule Setup
        blnGo = True

        ' Rule 3 has no criteria and always starts the string over.
        If blnGo Then
            'Set the rule Result
            rcToModify = "AA___"
            ' This overwrites rather than appends, so whatever the caller passed in, normally
            ' UNDEFINED, is dropped here.
            rc = rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryStandardValueRule(85387, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SavePartIDValue, BomHistoryTargets.PartID, "AA___")

        End If
#End Region


#Region "Rule 4"
        'Rule Setup
        oRule.SetMainProperties(85390, 0, 0, 372, 0, 0)

        'Main Criteria
        If Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then


            ' A base product type that contains sliding, in any letter case, skips the frame color
            ' lookup. The IsNullOrEmpty guard keeps IndexOf from being called on Nothing and
            ' treats a missing type as not sliding.
            blnGo = False
        Else
            ' Products that are not sliding get the frame color segment: the frame options color
            ' answer is fetched in the Lookup section and used as the key into table 382, the same
            ' number given as the second SetLookupProperties argument. Whatever the lookup returns
            ' is appended as is. Sliding products are covered by rules 5 and 6, so for a given
            ' product only rule 4, or one of rules 5 and 6, adds a color segment.
            blnGo = True
        End If
        'Get the Rule Result 
        If blnGo Then
            'Set the Lookup paramaters
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")

            'Set the Source Variable 
            sLookupResult = CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV4_ColorFinish_FrameOptionsColorAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV4_ColorFinish_FrameOptionsColorAnswer, _
                                        RuleSections.Lookup, _
                                        "Color / Finish", _
                                        "Frame Options Color"))


            'Perform the Lookup
            rcToModify = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute( _
                sLookupResult, _
                String.Empty, _
                String.Empty, _
                "382")

            'Set the rule Result
            rc += rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryLookupTableRule(85390, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToString, BomHistoryTargets.PartID, "Frame PVC Color Code (EntranceDoor)")

        End If '(Rule 4) 
#End Region


#Region "Rule 5"
        'Rule Setup
        oRule.SetMainProperties(85391, 0, 0, 372, 0, 0)

        'Main Criteria
        If Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then


            ' Only sliding products reach the nested color test below.
            blnGo = True
        Else
            ' Products that are not sliding skip rule 5 and its history entry entirely.
            blnGo = False
        End If
        'Get the Rule Result 
        If blnGo Then
            ' The nested test reuses blnGo, so its result overwrites the sliding check.
            ' CSRuleVariableValue runs with oRule set to rule 85391.
            If CSRuleVariableValue(oRule, New RuleVariable( _
                                            "QV6_BaseColor_BaseColorAnswer", _
                                            RuleVariableTypes.Attribute, _
                                            winProps.QV6_BaseColor_BaseColorAnswer, _
                                            RuleSections.Criteria, _
                                            "Base Color", _
                                            "Base Color")) = "Cream White #137" Then


                ' A sliding product with Cream White #137 takes the C code.
                blnGo = True
            Else
                blnGo = False
            End If
            'Get the Rule Result 
            If blnGo Then
                'Set the rule Result
                rcToModify = "C"
                ' At this point a sliding Cream White product has AA___C.
                rc += rcToModify

                'Add the Action to the History
                Me.AddHistoryLogEntryStandardValueRule(85391, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToString, BomHistoryTargets.PartID, "C")

            End If

        End If '(Rule 5) 
#End Region


#Region "Rule 6"
        'Rule Setup
        oRule.SetMainProperties(85392, 0, 0, 372, 0, 0)

        'Main Criteria
        If Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then


            ' Rule 6 repeats the sliding test because rule 5's nested check may have left blnGo
            ' False.
            blnGo = True
        Else
            blnGo = False
        End If
        'Get the Rule Result 
        If blnGo Then
            ' This is the inverse of rule 5's color test: W is used for each sliding product whose
            ' base color is not Cream White #137, so rules 5 and 6 split sliding products between
            ' C and W.
            If CSRuleVariableValue(oRule, New RuleVariable( _
                                            "QV6_BaseColor_BaseColorAnswer", _
                                            RuleVariableTypes.Attribute, _
                                            winProps.QV6_BaseColor_BaseColorAnswer, _
                                            RuleSections.Criteria, _
                                            "Base Color", _
                                            "Base Color")) = "Cream White #137" Then


                blnGo = False
            Else
                blnGo = True
            End If
            'Get the Rule Result 
            If blnGo Then
                'Set the rule Result
                rcToModify = "W"
                ' At this point a sliding product with any other base color has AA___W.
                rc += rcToModify

                'Add the Action to the History
                Me.AddHistoryLogEntryStandardValueRule(85392, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToString, BomHistoryTargets.PartID, "W")

            End If

        End If '(Rule 6) 
#End Region


#Region "Rule 7"
        'Rule Setup
        blnGo = True

        ' Rule 7 has no criteria. blnGo is forced True here because earlier rules may have left it
        ' False.
        If blnGo Then
            'Set the rule Result
            rcToModify = "V"
            ' V follows whichever color segment was added, and the brickmould code follows V.
            rc += rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryStandardValueRule(85393, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToString, BomHistoryTargets.PartID, "V")

            'Set the Lookup paramaters
            oRule.SetMainProperties(85394, 0, 0, 372, 0, 0)
            ' The main properties are switched to 85394 before the lookup, so the source variable
            ' is evaluated under the lookup rule rather than 85393, whose entry was just logged.
            ' Table 384 matches the string passed to LookupAttribute below.
            oRule.SetLookupProperties(337, 384, "Frame Brickmould Code")

            'Set the Source Variable 
            sLookupResult = CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Lookup, _
                                        "Frame", _
                                        "Brickmould or Nail Fin"))


            'Perform the Lookup
            rcToModify = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute( _
                sLookupResult, _
                String.Empty, _
                String.Empty, _
                "384")

            'Set the rule Result
            rc += rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryLookupTableRule(85394, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToString, BomHistoryTargets.PartID, "Frame Brickmould Code")

        End If '(Rule 7) 
#End Region
        ' Worked example: a sliding Cream White #137 product whose brickmould lookup yields B
        ' returns AA___CVB. A product that is not sliding, with frame color lookup F, returns
        ' AA___FVB.
        Return rc
    End Function
    ''' <summary>
    ''' Builds the wood and PVC capped wood brickmould part ID for case 372. Rule 8 always replaces
    ''' rc with AA___WD, and its nested rule 9 appends the code that table 384 returns for the
    ''' brickmould answer. Unlike the 85388 helper, this one adds no color segment.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case372_R85396(ByVal AssemblyID As Integer, _
                                                            ByVal PartID As Integer, _
                                                            ByVal rc As String, _
                                                            ByVal oRule As BOMRule, _
                                                            ByVal winProps As WindowInfo_WNPC372) As String

        Dim rcToModify As String = String.Empty
        Dim blnGo As Boolean = True
        ' Receives the brickmould answer that is used as the lookup key.
        Dim sLookupResult As String = ""

#Region "Rule 8"
        'Rule Setup
        blnGo = True

        ' The condition is always true, so the nested lookup in rule 9 always runs as well.
        If blnGo Then
            'Set the rule Result
            rcToModify = "AA___WD"
            ' Replaces the caller's UNDEFINED with the fixed wood prefix.
            rc = rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryStandardValueRule(85395, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SavePartIDValue, BomHistoryTargets.PartID, "AA___WD")


#Region "Rule 9"
            'Rule Setup
            oRule.SetMainProperties(85397, 0, 0, 372, 0, 0)

            'Set the Lookup paramaters
            oRule.SetLookupProperties(337, 384, "Frame Brickmould Code")

            'Set the Source Variable 
            sLookupResult = CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Lookup, _
                                        "Frame", _
                                        "Brickmould or Nail Fin"))


            'Perform the Lookup
            rcToModify = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute( _
                sLookupResult, _
                String.Empty, _
                String.Empty, _
                "384")

            'Set the rule Result
            rc += rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryLookupTableRule(85397, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToString, BomHistoryTargets.PartID, "Frame Brickmould Code")
#End Region

        End If '(Rule 8) 
#End Region
        ' Worked example: a brickmould lookup result of B gives AA___WDB, and an empty lookup
        ' result gives just AA___WD.
        Return rc
    End Function
#End Region
#Region "Window 85401,85411"
    ''' <summary>
    ''' Uses the same routing as case 372 for case 373 windows, with its own rule IDs (default
    ''' 85401, PVC list 85404, wood list 85411) and a WindowInfo_WNPC373 wrapper. The two helpers
    ''' below follow the case 372 helpers step for step.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case373(ByVal SourceWindow As AWindow, _
                                                    ByVal AssemblyID As Integer, _
                                                    ByVal PartID As Integer) As String
        Dim oWinApp As AGrilleApp = Nothing
        Dim oRule As BOMRule
        Dim oWin As AWindow
        Dim oWrap As MIREVELWrapping
        Dim rc As String = String.Empty

#Region "Get Main Objects"
        'Set local refrence to Main objects
        oWin = SourceWindow
        oWrap = Nothing
        oWinApp = Nothing

        ' SourceWindow must not be Nothing, since its wrapping and grille app are read here
        ' without a check.
        oWrap = oWin.ParentWrapping
        oWinApp = oWin.Grilleapp

#End Region
        'Get BOM Rule Instance and set the main objects
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oWinApp
        'Variable Declaration
        Dim rcToModify As String = String.Empty
        Dim blnGo As Boolean = True
        ' The criteria here and the chosen helper both read this wrapper.
        Dim winProps As WindowInfo_WNPC373 = New WindowInfo_WNPC373(oWin)

#Region "Default"
        'Rule Setup
        blnGo = True

        ' Default rule 85401 always runs first, so the method has a value even if no brickmould
        ' list matches.
        If blnGo Then
            'Set the rule Result
            rcToModify = "UNDEFINED"
            rc = rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryStandardValueRule(85401, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SavePartIDValue, BomHistoryTargets.PartID, "UNDEFINED")

        End If
#End Region
#Region "Rule 1"
        'Rule Setup
        oRule.SetMainProperties(85404, 0, 0, 0, 0, 0)

        'Main Criteria
        If CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "PVC Brickmould, Ext Sill 1 1/4""" Then


            ' The three PVC brickmould answers select the 85404 helper. Each ElseIf evaluates the
            ' variable again, so CSRuleVariableValue may run up to three times here.
            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" Then

            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" Then

            blnGo = True
        Else
            ' Any other answer skips the PVC helper and leaves UNDEFINED in place for rule 2 to
            ' test.
            blnGo = False
        End If

        'Get the Rule Result 
        If blnGo Then
            ' The helper returns a new string built from AA___, which replaces UNDEFINED.
            rc = GetWindowPartIDValue_Case373_R85404(AssemblyID, PartID, rc, oRule, winProps)
        End If

#End Region
#Region "Rule 2"
        'Rule Setup
        oRule.SetMainProperties(85411, 0, 0, 0, 0, 0)

        'Main Criteria
        If CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "Wood Brickmould, 1 1/2""" Then


            ' The eight wood and capped wood answers do not overlap the PVC list, so at most one
            ' helper runs per window.
            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "Wood Brickmould, Ext Sill 1 1/4""" Then

            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "2"" Wood Brickmould" Then

            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "Contour Wood Brickmould 2""" Then

            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, 1 1/2""" Then

            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" Then

            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2""" Then

            blnGo = True
        ElseIf CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Criteria, _
                                        "Frame", _
                                        "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2""" Then

            blnGo = True
        Else
            ' If there is no match, rc keeps UNDEFINED.
            blnGo = False
        End If

        'Get the Rule Result 
        If blnGo Then
            ' Replaces rc with the AA___WD-based string from the 85411 helper.
            rc = GetWindowPartIDValue_Case373_R85411(AssemblyID, PartID, rc, oRule, winProps)
        End If

#End Region
        ' Returns UNDEFINED, an AA___ PVC code, or an AA___WD wood code, depending on the
        ' brickmould answer.
        Return rc
    End Function
    ''' <summary>
    ''' This is the case 373 counterpart of the 85388 helper. It resets rc to AA___ under rule
    ''' 85403. It then appends the table 382 frame color code for products that are not sliding, or
    ''' C or W for sliding ones, under rules 85405 to 85407. Finally it appends V (85408) and the
    ''' table 384 brickmould code (85409).
    ''' </summary>
    Private Function GetWindowPartIDValue_Case373_R85404(ByVal AssemblyID As Integer, _
                                                            ByVal PartID As Integer, _
                                                            ByVal rc As String, _
                                                            ByVal oRule As BOMRule, _
                                                            ByVal winProps As WindowInfo_WNPC373) As String

        Dim rcToModify As String = String.Empty
        Dim blnGo As Boolean = True
        Dim sLookupResult As String = ""

#Region "Rule 3"
        'Rule Setup
        blnGo = True

        If blnGo Then
            'Set the rule Result
            rcToModify = "AA___"
            ' Drops the caller's value, so only the returned string carries the result.
            rc = rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryStandardValueRule(85403, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SavePartIDValue, BomHistoryTargets.PartID, "AA___")

        End If
#End Region


#Region "Rule 4"
        'Rule Setup
        oRule.SetMainProperties(85405, 0, 0, 373, 0, 0)

        'Main Criteria
        If Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then


            ' Sliding products skip the color lookup, and a null or empty base product type counts
            ' as not sliding.
            blnGo = False
        Else
            ' Rule 85405 looks up the frame options color in table 382 and appends the result.
            blnGo = True
        End If
        'Get the Rule Result 
        If blnGo Then
            'Set the Lookup paramaters
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")

            'Set the Source Variable 
            sLookupResult = CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV4_ColorFinish_FrameOptionsColorAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV4_ColorFinish_FrameOptionsColorAnswer, _
                                        RuleSections.Lookup, _
                                        "Color / Finish", _
                                        "Frame Options Color"))


            'Perform the Lookup
            rcToModify = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute( _
                sLookupResult, _
                String.Empty, _
                String.Empty, _
                "382")

            'Set the rule Result
            rc += rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryLookupTableRule(85405, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToString, BomHistoryTargets.PartID, "Frame PVC Color Code (EntranceDoor)")

        End If '(Rule 4) 
#End Region


#Region "Rule 5"
        'Rule Setup
        oRule.SetMainProperties(85406, 0, 0, 373, 0, 0)

        'Main Criteria
        If Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then


            ' Sliding products go on to the Cream White test.
            blnGo = True
        Else
            blnGo = False
        End If
        'Get the Rule Result 
        If blnGo Then
            If CSRuleVariableValue(oRule, New RuleVariable( _
                                            "QV6_BaseColor_BaseColorAnswer", _
                                            RuleVariableTypes.Attribute, _
                                            winProps.QV6_BaseColor_BaseColorAnswer, _
                                            RuleSections.Criteria, _
                                            "Base Color", _
                                            "Base Color")) = "Cream White #137" Then


                ' Cream White #137 gives C.
                blnGo = True
            Else
                blnGo = False
            End If
            'Get the Rule Result 
            If blnGo Then
                'Set the rule Result
                rcToModify = "C"
                rc += rcToModify

                'Add the Action to the History
                Me.AddHistoryLogEntryStandardValueRule(85406, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToString, BomHistoryTargets.PartID, "C")

            End If

        End If '(Rule 5) 
#End Region


#Region "Rule 6"
        'Rule Setup
        oRule.SetMainProperties(85407, 0, 0, 373, 0, 0)

        'Main Criteria
        If Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then


            blnGo = True
        Else
            blnGo = False
        End If
        'Get the Rule Result 
        If blnGo Then
            If CSRuleVariableValue(oRule, New RuleVariable( _
                                            "QV6_BaseColor_BaseColorAnswer", _
                                            RuleVariableTypes.Attribute, _
                                            winProps.QV6_BaseColor_BaseColorAnswer, _
                                            RuleSections.Criteria, _
                                            "Base Color", _
                                            "Base Color")) = "Cream White #137" Then


                ' Cream White was already handled by rule 85406, so it is excluded here.
                blnGo = False
            Else
                ' Any other base color on a sliding product gives W.
                blnGo = True
            End If
            'Get the Rule Result 
            If blnGo Then
                'Set the rule Result
                rcToModify = "W"
                rc += rcToModify

                'Add the Action to the History
                Me.AddHistoryLogEntryStandardValueRule(85407, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToString, BomHistoryTargets.PartID, "W")

            End If

        End If '(Rule 6) 
#End Region


#Region "Rule 7"
        'Rule Setup
        blnGo = True

        ' Forced true, so this runs for every product whatever the earlier outcomes were.
        If blnGo Then
            'Set the rule Result
            rcToModify = "V"
            rc += rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryStandardValueRule(85408, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToString, BomHistoryTargets.PartID, "V")

            'Set the Lookup paramaters
            oRule.SetMainProperties(85409, 0, 0, 373, 0, 0)
            ' The brickmould lookup runs under rule 85409, set just above, while the V segment was
            ' logged under 85408.
            oRule.SetLookupProperties(337, 384, "Frame Brickmould Code")

            'Set the Source Variable 
            sLookupResult = CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Lookup, _
                                        "Frame", _
                                        "Brickmould or Nail Fin"))


            'Perform the Lookup
            rcToModify = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute( _
                sLookupResult, _
                String.Empty, _
                String.Empty, _
                "384")

            'Set the rule Result
            rc += rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryLookupTableRule(85409, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToString, BomHistoryTargets.PartID, "Frame Brickmould Code")

        End If '(Rule 7) 
#End Region
        ' The result has the same shape as the 85388 helper's. For example, a sliding product that
        ' is not Cream White and whose brickmould lookup yields B gives AA___WVB.
        Return rc
    End Function
    ''' <summary>
    ''' This is the case 373 counterpart of the 85396 helper: rc becomes AA___WD under rule 85410,
    ''' and the table 384 brickmould code is appended under 85412.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case373_R85411(ByVal AssemblyID As Integer, _
                                                            ByVal PartID As Integer, _
                                                            ByVal rc As String, _
                                                            ByVal oRule As BOMRule, _
                                                            ByVal winProps As WindowInfo_WNPC373) As String

        Dim rcToModify As String = String.Empty
        Dim blnGo As Boolean = True
        Dim sLookupResult As String = ""

#Region "Rule 8"
        'Rule Setup
        blnGo = True

        ' There are no criteria, so the prefix and the nested lookup always apply.
        If blnGo Then
            'Set the rule Result
            rcToModify = "AA___WD"
            ' Overwrites the UNDEFINED passed from the caller.
            rc = rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryStandardValueRule(85410, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SavePartIDValue, BomHistoryTargets.PartID, "AA___WD")


#Region "Rule 9"
            'Rule Setup
            oRule.SetMainProperties(85412, 0, 0, 373, 0, 0)

            'Set the Lookup paramaters
            oRule.SetLookupProperties(337, 384, "Frame Brickmould Code")

            'Set the Source Variable 
            sLookupResult = CSRuleVariableValue(oRule, New RuleVariable( _
                                        "QV2_Frame_BrickmouldorNailFinAnswer", _
                                        RuleVariableTypes.Attribute, _
                                        winProps.QV2_Frame_BrickmouldorNailFinAnswer, _
                                        RuleSections.Lookup, _
                                        "Frame", _
                                        "Brickmould or Nail Fin"))


            'Perform the Lookup
            rcToModify = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute( _
                sLookupResult, _
                String.Empty, _
                String.Empty, _
                "384")

            'Set the rule Result
            rc += rcToModify

            'Add the Action to the History
            Me.AddHistoryLogEntryLookupTableRule(85412, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToString, BomHistoryTargets.PartID, "Frame Brickmould Code")
#End Region

        End If '(Rule 8) 
#End Region
        ' Returns AA___WD followed by the lookup result, or just AA___WD when the lookup result is
        ' empty.
        Return rc
    End Function
#End Region
End Class
