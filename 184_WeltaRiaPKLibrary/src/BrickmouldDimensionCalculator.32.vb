' Keeps the "Configuration Operation / Venting" answers of a window set's mulled units and
' sidelites consistent with each window's own operation/venting question, and derives each mulled
' window's operation from its position in the combined configuration answer. It also applies a few
' related rules: door knocker limits by glass size, a standard glass check, bow unit operation
' lists and direct set sidelite mull post height. All methods work on the questions and answers of
' the windows passed in, changing answer visibility, locks and current answers in place.
' SetUnitConfigurationOperationVenting first narrows answers by segment count and then runs the
' two FurtherFilter methods in that order. FilterSidelitesConfigurationOperationVenting copies a
' unit's visible answers onto its sidelites before narrowing them. Both rely on
' ValidateConfigurationOperationContainsConfiguration for substring matching of operations inside
' combined configuration names.
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports WeltaRia
Imports ZALDETIA.ThermaPlus.CommonLibrary
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.Interface.ShapeSet
Imports ZALDETIA.Interface.Part

Partial Public Class BrickmouldDimensionCalculator
    Inherits WeltaRia.PKLibrary.GeneratedScript_TransformLogic


    ''' <summary>
    ''' With a window set, the first direct set sidelite, horizontal seamless, bay or bow window
    ''' supplies the reference configuration question, and each fixed, semi-operational or sill
    ''' sidelite in the set is made to mirror it and then narrowed by its own operation/venting
    ''' values. With no set but a window, the lone sidelite case is handled by the NoWindowSet
    ''' variant.
    ''' </summary>
    Private Sub FilterSidelitesConfigurationOperationVenting(ByVal oWS As Windowset, Optional ByVal oWindow As Window = Nothing)
        Dim oQ_CONFLICT_Control As WeltaRia.Question = Nothing
        Dim oQ_Control As WeltaRia.Question = Nothing
        If oWS Is Nothing Then
            If Not oWindow Is Nothing Then
                FilterSidelitesConfigurationOperationVenting_NoWindowSet(oWindow)
            End If
        Else
            ' Only the first unit-type window is consulted because of the Exit For. If that window
            ' has no unit type group, the reference stays Nothing and no sidelite below is
            ' touched.
            For Each oWin As Window In oWS.Windows
                Select Case oWin.ProductType
                    Case ProductTypes.DirectSetSideliteUnit, _
                         ProductTypes.HorizontalSeamlessUnit, _
                         ProductTypes.BayUnit, _
                         ProductTypes.BowUnit
                        If Not (oWin.QuestionGroups.Item(qgUNITTYPE) Is Nothing) Then
                            oQ_CONFLICT_Control = oWin.QuestionGroups.Item(qgUNITTYPE).Questions.Item("Configuration Operation / Venting")
                        End If
                        Exit For
                End Select
            Next
            If oQ_CONFLICT_Control IsNot Nothing Then
                For Each oWin As Window In oWS.Windows
                    Select Case oWin.ProductType
                        Case ProductTypes.FixedSidelite, _
                          ProductTypes.SemiOperationalSidelite, _
                          ProductTypes.SillSidelite
                            oQ_Control = Nothing
                            If Not (oWin.QuestionGroups.Item(qgUNITTYPE) Is Nothing) Then
                                oQ_Control = oWin.QuestionGroups.Item(qgUNITTYPE).Questions.Item("Configuration Operation / Venting")
                            End If
                            If oQ_Control IsNot Nothing Then
                                ' Hiding everything first means the sidelite ends up showing only
                                ' answers that are visible on the reference. Reference answers
                                ' whose backend name the sidelite lacks are simply skipped.
                                oQ_Control.HideAllAnswers()
                                For Each oConflict_Control_Answer As Answer In oQ_CONFLICT_Control.Answers
                                    If oConflict_Control_Answer.Visible Then
                                        If Not oQ_Control.Answers.Item(oConflict_Control_Answer.BackendName) Is Nothing Then
                                            oQ_Control.Answers.Item(oConflict_Control_Answer.BackendName).Visible = oConflict_Control_Answer.Visible
                                        End If
                                    End If
                                Next
                                ' The group lookup here cannot return Nothing, because oQ_Control
                                ' was found inside that same group.
                                Dim oQ_Control_Values As WeltaRia.Question = oWin.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qUNITTYPE__OPERATION_VENTING)
                                If oQ_Control_Values IsNot Nothing Then
                                    ' Each visible copied answer except "Unanswered" is hidden and
                                    ' re-shown only when some visible operation/venting value
                                    ' matches it. A value matches by containment, by "Direct Set
                                    ' Sidelite" against names containing "SL-DS", or by "Fixed
                                    ' Sidelite" against names containing "Fixed SL" or "SL-FX".
                                    ' VB's And binds tighter than Or, so each product phrase pairs
                                    ' only with its own codes.
                                    For Each oConflict_Control_Answer As Answer In oQ_Control.GetVisibleAnswers()
                                        If oConflict_Control_Answer.BackendName <> "Unanswered" Then
                                            oConflict_Control_Answer.Visible = False
                                            For Each oQuestion_Values_Answer As Answer In oQ_Control_Values.GetVisibleAnswers()
                                                If oQuestion_Values_Answer.BackendName <> "Unanswered" Then
                                                    If (ValidateConfigurationOperationContainsConfiguration(oConflict_Control_Answer.BackendName, oQuestion_Values_Answer.BackendName) Or
                                                    (oQuestion_Values_Answer.BackendName = "Direct Set Sidelite" And oConflict_Control_Answer.BackendName.Contains("SL-DS") Or
                                                     (oQuestion_Values_Answer.BackendName = "Fixed Sidelite" And (oConflict_Control_Answer.BackendName.Contains("Fixed SL") Or oConflict_Control_Answer.BackendName.Contains("SL-FX"))))) Then
                                                        oConflict_Control_Answer.Visible = True
                                                        ' After a match, a modular, double-jamb or
                                                        ' mastergrain mulling method hides semi-operational
                                                        ' sidelite answers again. Exit For then stops
                                                        ' checking further values either way.
                                                        Dim strMullingConstructionMethod As String = CSSharedFunctions.GetAnswerBackendName(oWin, qgUNITTYPE, qUNITTYPE__MULLING_CONSTRUCTION_METHOD)
                                                        If strMullingConstructionMethod.Contains("MODULAR") Or strMullingConstructionMethod.Contains("DOUBLE-JAMB") Or strMullingConstructionMethod.Contains("MASTERGRAIN") Then
                                                            If oConflict_Control_Answer.BackendName.Contains("Semi Operational Sidelite") Or oConflict_Control_Answer.BackendName.Contains("Semi Oper SL") Then
                                                                oConflict_Control_Answer.Visible = False
                                                            End If
                                                        End If
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                            ' An answer rejected for this sidelite is hidden on
                                            ' the configuration question of every window in the
                                            ' set, the reference unit included, so later sidelites
                                            ' inherit the narrower list.
                                            If oConflict_Control_Answer.Visible = False Then
                                                For Each oWin1 As Window In oWS.Windows
                                                    Dim oQ_Other_Control As WeltaRia.Question = Nothing
                                                    Dim oQG_Other As WeltaRia.QuestionGroup = oWin1.QuestionGroups.Item(qgUNITTYPE)
                                                    oQ_Other_Control = Nothing
                                                    If Not oQG_Other Is Nothing Then
                                                        oQ_Other_Control = oQG_Other.Questions.Item("Configuration Operation / Venting")
                                                    End If
                                                    If Not oQ_Other_Control Is Nothing Then
                                                        If Not oQ_Other_Control.Answers.Item(oConflict_Control_Answer.BackendName) Is Nothing Then
                                                            oQ_Other_Control.Answers.Item(oConflict_Control_Answer.BackendName).Visible = False
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                                ' The reference's current answer is mirrored onto the sidelite by
                                ' backend name. This assignment does not check whether that answer
                                ' is still visible.
                                If Not oQ_CONFLICT_Control.CurrentAnswer Is Nothing Then
                                    If Not oQ_Control.Answers.Item(oQ_CONFLICT_Control.CurrentAnswer.BackendName) Is Nothing Then
                                        oQ_Control.CurrentAnswer = oQ_Control.Answers.Item(oQ_CONFLICT_Control.CurrentAnswer.BackendName)
                                    End If
                                End If
                            End If

                    End Select
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' For a sidelite outside any window set, every answer of its configuration question is shown,
    ''' undoing any earlier narrowing.
    ''' </summary>
    Private Sub FilterSidelitesConfigurationOperationVenting_NoWindowSet(ByVal oW As Window)
        Dim oQ_Control As WeltaRia.Question = Nothing
        Select Case oW.ProductType
            Case ProductTypes.FixedSidelite, _
                     ProductTypes.SemiOperationalSidelite, _
                      ProductTypes.SillSidelite
                If Not (oW.QuestionGroups.Item(qgUNITTYPE) Is Nothing) Then
                    oQ_Control = oW.QuestionGroups.Item(qgUNITTYPE).Questions.Item("Configuration Operation / Venting")
                End If
                If Not oQ_Control Is Nothing Then
                    oQ_Control.ShowAllAnswers()
                End If
        End Select
    End Sub
    ''' <summary>
    ''' For multi-to-one and multi-to-multi windows, the configuration question becomes a hidden,
    ''' locked secondary target. The operation/venting question becomes the visible, locked primary
    ''' target, whose answer is then derived from the combined configuration answer.
    ''' </summary>
    Private Sub SetUnitOperationFromConfigurationOperation(ByVal oW As Window)
        If (oW.ProductConfiguration = ProductConfigurations.MultiToOne Or oW.ProductConfiguration = ProductConfigurations.MultiToMulti) Then
            If Not (oW.QuestionGroups.Item(qgUNITTYPE) Is Nothing) Then
                Dim oQ_Control_Values As WeltaRia.Question = oW.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qUNITTYPE__OPERATION_VENTING)
                Dim oQ_CONFLICT_Control As WeltaRia.Question = oW.QuestionGroups.Item(qgUNITTYPE).Questions.Item("Configuration Operation / Venting")
                If oQ_CONFLICT_Control IsNot Nothing AndAlso oQ_Control_Values IsNot Nothing Then
                    oQ_CONFLICT_Control.CommonLogicValue = CommonLogicValues.Secondary_Target
                    oQ_CONFLICT_Control.Visible = False
                    oQ_CONFLICT_Control.Locked = True
                    oQ_CONFLICT_Control.CommonLocked = CommonLock.Commonly_Locked
                    oQ_Control_Values.CommonLogicValue = CommonLogicValues.Primary_Target
                    oQ_Control_Values.Visible = True
                    oQ_Control_Values.Locked = True
                    ' Any of the three unanswered forms resets operation/venting to its
                    ' "Unanswered" answer when one exists, instead of parsing the combined string.
                    If oQ_CONFLICT_Control.CurrentStringValue = "Unanswered" Or
        oQ_CONFLICT_Control.CurrentAnswerBackendName = "Unanswered" Or
        oQ_CONFLICT_Control.CurrentAnswer Is Nothing Then
                        If oQ_Control_Values.Answers.Item("Unanswered") IsNot Nothing Then
                            oQ_Control_Values.CurrentAnswer = oQ_Control_Values.Answers.Item("Unanswered")
                        End If
                    Else
                        Dim str_configuration_operation As String = ""
                        Dim str_configuration As String = ""
                        Dim str_operation As String = ""
                        Dim iIndex As Integer
                        Dim strValues() As String
                        Dim str_operation_venting As String
                        Dim strTemp As String
                        Dim strValue As String
                        Dim str_ProductType As String = ""
                        Dim str_sash_vents As String = ""
                        str_operation_venting = ""
                        ' The configuration answer is passed through an attribute lookup keyed on
                        ' "224" with "-" placeholders. A non-empty result replaces the raw
                        ' configuration name as the source of per-sash values.
                        str_ProductType = "224"
                        str_configuration_operation = oQ_CONFLICT_Control.CurrentAnswerBackendName
                        str_configuration = "-"
                        str_operation = "-"
                        str_sash_vents = oW.LookupAttribute(str_ProductType, str_configuration_operation, str_configuration, str_operation)
                        If Len(str_sash_vents) > 0 Then
                            str_operation_venting = str_sash_vents
                        Else
                            str_operation_venting = oQ_CONFLICT_Control.CurrentAnswerBackendName
                        End If
                        ' Splitting on " / " gives one entry per sash, and the mulls decide which
                        ' entry is this window's. With no left mull it takes the first entry, with
                        ' a left but no right mull the last, and with both mulls entry 1. For
                        ' example, "Left / Fixed / Right" yields "Fixed" between two mulls and
                        ' "Right" at the right end.
                        strValues = Split(str_operation_venting, " / ")
                        If oW.LeftMull Is Nothing Then
                            iIndex = 0
                        ElseIf oW.RightMull Is Nothing Then
                            iIndex = UBound(strValues)
                        Else
                            iIndex = 1
                        End If
                        ' strValue keeps the trimmed sash name, while strTemp is overwritten with
                        ' its lookup under key "43". This gives a second candidate answer name.
                        strTemp = Trim(strValues(iIndex))
                        strValue = strTemp
                        strTemp = oW.LookupAttribute("43", strTemp, "-", qUNITTYPE__OPERATION_VENTING)
                        If Len(strValue) > 0 AndAlso Not oQ_Control_Values.Answers(strValue) Is Nothing AndAlso oQ_Control_Values.Answers(strValue).Visible = True Then ''look for a single sash 
                            oQ_Control_Values.CurrentAnswer = oQ_Control_Values.Answers(strValue)
                        ElseIf Len(strTemp) > 0 AndAlso Not oQ_Control_Values.Answers(strTemp) Is Nothing Then ''look for a composite sash
                            oQ_Control_Values.CurrentAnswer = oQ_Control_Values.Answers(strTemp)
                        ElseIf Len(strValue) > 0 AndAlso InStr(strValue, "/") > 0 Then ''a match was not found, add spaces around the slash and check again - this is to resolve the difference between sash Vents and Config Op Vent
                            ' Example: a sash value "Active/Passive" becomes "Active / Passive"
                            ' before the retry.
                            strValue = Replace(strValue, "/", " / ")
                            If Not oQ_Control_Values.Answers(strValue) Is Nothing Then
                                oQ_Control_Values.CurrentAnswer = oQ_Control_Values.Answers(strValue)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' For unit-type windows, only configuration answers with the right number of " / " segments
    ''' are shown: two for multi-to-multi (UBound 1) and three for multi-to-one (UBound 2). For
    ''' example, "Left / Fixed / Right" has UBound 2. Other configurations leave intIndex at its
    ''' default 0, so every answer stays hidden.
    ''' </summary>
    Private Sub SetUnitConfigurationOperationVenting(ByVal oW As Window)
        If Not (oW.QuestionGroups.Item(qgUNITTYPE) Is Nothing) Then
            Dim oQ_Control As WeltaRia.Question = oW.QuestionGroups.Item(qgUNITTYPE).Questions.Item("Configuration Operation / Venting")
            If Not oQ_Control Is Nothing Then
                If oQ_Control.Answers.Count > 0 Then
                    Select Case oW.ProductType
                        Case ProductTypes.DirectSetSideliteUnit, _
                            ProductTypes.HorizontalSeamlessUnit, _
                            ProductTypes.BayUnit, _
                            ProductTypes.BowUnit
                            oQ_Control.HideAllAnswers()
                            Dim intIndex As Integer
                            If oW.ProductConfiguration = ProductConfigurations.MultiToMulti Then
                                intIndex = 1
                            ElseIf oW.ProductConfiguration = ProductConfigurations.MultiToOne Then
                                intIndex = 2
                            End If
                            If intIndex > 0 Then
                                For Each oAnswer As Answer In oQ_Control.Answers
                                    If UBound(Split(oAnswer.BackendName, " / ")) = intIndex Then
                                        oAnswer.Visible = True
                                    End If
                                Next
                                ' "Unanswered" is re-shown only when at least one segmented answer
                                ' matched. Otherwise the question keeps no visible answers.
                                If oQ_Control.VisibleAnswerCount > 0 Then
                                    If Not oQ_Control.Answers.Item("Unanswered") Is Nothing Then
                                        oQ_Control.Answers.Item("Unanswered").Visible = True
                                    End If
                                End If
                            End If
                    End Select
                    ' Both follow-up filters run for every product type whenever the question has
                    ' answers, not only for the unit types handled above.
                    FurtherFilterConfigurationOperation(oW)
                    FurtherFilterConfigurationOperationFromOperationVenting(oW)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' For all-in-one windows, the configuration answer whose backend name equals the current
    ''' operation/venting answer is made visible and selected. When no such answer exists, nothing
    ''' changes.
    ''' </summary>
    Private Sub SetUnitConfigurationOperationVenting_ForSingleUnits(ByVal oW As Window)
        If oW.ProductConfiguration = ProductConfigurations.AllInOne Then
            Dim oQG_UnitType As WeltaRia.QuestionGroup = oW.QuestionGroups.Item(qgUNITTYPE)
            If Not oQG_UnitType Is Nothing Then
                Dim oQ_Configuration_Operation_Vent As WeltaRia.Question = oQG_UnitType.Questions.Item("Configuration Operation / Venting")
                Dim oQ_Operation_Venting As WeltaRia.Question = oQG_UnitType.Questions.Item(qUNITTYPE__OPERATION_VENTING)
                If oQ_Configuration_Operation_Vent IsNot Nothing AndAlso oQ_Operation_Venting IsNot Nothing Then
                    If oQ_Operation_Venting.CurrentAnswer IsNot Nothing Then
                        Dim oA As Answer = oQ_Configuration_Operation_Vent.Answers(oQ_Operation_Venting.CurrentAnswer.BackendName)
                        If oA IsNot Nothing Then
                            oA.Visible = True
                            oQ_Configuration_Operation_Vent.CurrentAnswer = oA
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If


    End Sub
    ''' <summary>
    ''' For multi-to-multi windows with at least one mull, each visible segmented answer is kept or
    ''' hidden by whether its first segment names a sidelite ("SL" or "Sidelite").
    ''' </summary>
    Private Sub FurtherFilterConfigurationOperation(ByVal oW As Window)
        If Not oW Is Nothing Then
            If oW.ProductConfiguration = ProductConfigurations.MultiToMulti Then
                If Not (oW.QuestionGroups.Item(qgUNITTYPE) Is Nothing) And (Not (oW.LeftMull Is Nothing) Or Not (oW.RightMull Is Nothing)) Then
                    Dim oQ_CONFLICT_Control As WeltaRia.Question = oW.QuestionGroups.Item(qgUNITTYPE).Questions.Item("Configuration Operation / Venting")
                    If oQ_CONFLICT_Control IsNot Nothing Then
                        For Each oAnswer As Answer In oQ_CONFLICT_Control.Answers()
                            ' The slash test reads StringValue, but the segments are split from
                            ' BackendName.
                            If oAnswer.Visible And InStr(oAnswer.StringValue, " / ") > 0 Then
                                Dim strValues() As String
                                strValues = Split(oAnswer.BackendName, " / ")
                                ' With And binding tighter than Or, the first segment must be a
                                ' sidelite in two cases: a sill sidelite without a left mull, or a
                                ' non-sill window with a left mull. In every other case it must
                                ' not be a sidelite. For example, "SL-FX / Left" stays visible on
                                ' a non-sill window that has a left mull.
                                If oW.ProductType = ProductTypes.SillSidelite And oW.LeftMull Is Nothing Or oW.ProductType <> ProductTypes.SillSidelite And Not oW.LeftMull Is Nothing Then
                                    If Not (strValues(0).Contains("SL") Or strValues(0).Contains("Sidelite")) Then
                                        oAnswer.Visible = False
                                    End If
                                Else
                                    If strValues(0).Contains("SL") Or strValues(0).Contains("Sidelite") Then
                                        oAnswer.Visible = False
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' For multi-to-multi and multi-to-one windows other than sill sidelites, every visible
    ''' configuration answer except "Unanswered" is hidden. It is then re-shown only when it
    ''' contains a visible operation/venting value.
    ''' </summary>
    Private Sub FurtherFilterConfigurationOperationFromOperationVenting(ByVal oW As Window)
        If Not oW Is Nothing Then
            If (oW.ProductConfiguration = ProductConfigurations.MultiToMulti Or oW.ProductConfiguration = ProductConfigurations.MultiToOne) And
                Not (oW.ProductType = ProductTypes.SillSidelite) Then
                Dim oQG As WeltaRia.QuestionGroup = oW.QuestionGroups.Item(qgUNITTYPE)
                If Not oQG Is Nothing Then
                    Dim oQ_OV As WeltaRia.Question = oQG.Questions.Item(qUNITTYPE__OPERATION_VENTING)
                    Dim oQ_CO As WeltaRia.Question = oQG.Questions.Item("Configuration Operation / Venting")
                    If Not oQ_OV Is Nothing AndAlso Not oQ_CO Is Nothing Then
                        For Each oAnswer As Answer In oQ_CO.GetVisibleAnswers()
                            If oAnswer.BackendName <> "Unanswered" Then
                                oAnswer.Visible = False
                                ' An answer whose backend name is itself an operation/venting
                                ' answer stays hidden.
                                If Not oQ_OV.Answers(oAnswer.BackendName) Is Nothing Then
                                    oAnswer.Visible = False
                                Else
                                    For Each oControlValue As Answer In oQ_OV.GetVisibleAnswers
                                        If oControlValue.BackendName <> "Unanswered" Then
                                            ' The " S" probe rejects matches where the value is
                                            ' followed by an S-word. For example, "Left SL /
                                            ' Fixed" contains "Left" but also "Left S", so "Left"
                                            ' does not re-show it; another value may still do so.
                                            If ValidateConfigurationOperationContainsConfiguration(oAnswer.BackendName, oControlValue.BackendName) Then
                                                If Not ValidateConfigurationOperationContainsConfiguration(oAnswer.BackendName, oControlValue.BackendName & " S") Then
                                                    oAnswer.Visible = True
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the configuration name contains the operation either as written or with
    ''' every space removed from the operation only. For example, "Left / Fixed" matches a name
    ''' containing "Left/Fixed". Only "Active / Passive" and "Passive / Active" get extra
    ''' semi-active spellings; any other operation that fails the first test returns False.
    ''' </summary>
    Private Function ValidateConfigurationOperationContainsConfiguration(ByVal strConfigurationOperation As String, ByVal strOperation As String) As Boolean
        If strConfigurationOperation.Contains(strOperation) Or strConfigurationOperation.Contains(Replace(strOperation, " ", "")) Then
            Return True
        ElseIf strOperation.Contains("Active / Passive") Then
            ' Example: "Active / Passive" also matches names containing "Left / Semi-Active" or
            ' "Active / Semi-Active", with or without spaces.
            Dim strF As String = Replace(strOperation, "Active / Passive", "Left / Semi-Active")
            If strConfigurationOperation.Contains(strF) Or strConfigurationOperation.Contains(Replace(strF, " ", "")) Then
                Return True
            End If
            strF = Replace(strOperation, "Active / Passive", "Active / Semi-Active")
            If strConfigurationOperation.Contains(strF) Or strConfigurationOperation.Contains(Replace(strF, " ", "")) Then
                Return True
            End If
        ElseIf strOperation.Contains("Passive / Active") Then
            ' Example: "Passive / Active" also matches names containing "Semi-Active / Right" or
            ' "Semi-Active / Active", with or without spaces.
            Dim strF As String = Replace(strOperation, "Passive / Active", "Semi-Active / Right")
            If strConfigurationOperation.Contains(strF) Or strConfigurationOperation.Contains(Replace(strF, " ", "")) Then
                Return True
            End If
            strF = Replace(strOperation, "Passive / Active", "Semi-Active / Active")
            If strConfigurationOperation.Contains(strF) Or strConfigurationOperation.Contains(Replace(strF, " ", "")) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' When the knocker question is visible and a glass size of at least two characters is found,
    ''' the knocker is allowed only for a two-insert glass or a height of 18 or less. Otherwise it
    ''' is forced to "None" with every other answer hidden. The door panel glass size is tried first
    ''' and the sidelite panel's used only when that comes back empty.
    ''' </summary>
    Private Sub FilterDoorKnockerBasedOnGlassSize(ByVal oW As Window)
        Dim oQ_Knocker As WeltaRia.Question = Nothing
        Dim oQG_HW = oW.QuestionGroups.Item(qgHARDWARE)
        Dim strGlassSize As String = ""
        If Not oQG_HW Is Nothing Then
            oQ_Knocker = oQG_HW.Questions.Item("Door Knocker")
            strGlassSize = GetQuestionCurrentStringValue(oW, qgDOORPANEL, qDOORPANELGLASSSIZE, True)
            If strGlassSize.Length = 0 Then
                strGlassSize = GetQuestionCurrentStringValue(oW, qgSIDELITEPANEL, qSIDELITEGLASSSIZE, True)
            End If
            If Not oQ_Knocker Is Nothing AndAlso oQ_Knocker.Visible Then
                If strGlassSize.Length > 1 Then
                    Dim iGlassCount As Integer = GetGlassInsertCount(oW, strGlassSize)
                    Dim bDisplayKnocker As Boolean = False
                    If iGlassCount = 2 Then
                        bDisplayKnocker = True
                    ElseIf strGlassSize.Contains(" x ") = True Then
                        ' The height is taken as the third space-separated token. For example, "22
                        ' x 36" gives "36", which is above 18, so the knocker is forced to "None"
                        ' unless the insert count is 2.
                        Dim strSizeArray() As String = Split(strGlassSize, " ")
                        Dim strHeight As String = ""
                        If UBound(strSizeArray) >= 2 Then
                            strHeight = strSizeArray(2)
                        End If
                        If IsNumeric(strHeight) Then
                            If CSng(strHeight) <= 18 Then
                                bDisplayKnocker = True
                            End If
                        End If
                    End If
                    If Not bDisplayKnocker Then
                        Dim oA As Answer = oQ_Knocker.Answers.Item("None")
                        ' If the knocker has no "None" answer, its answers are left as they were
                        ' even when the knocker is not allowed.
                        If Not oA Is Nothing Then
                            oQ_Knocker.HideAllAnswers()
                            oA.Visible = True
                            oQ_Knocker.CurrentAnswer = oA
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks up attribute group 24 rows keyed by the door size (Attr1) and glass name (AttrValue),
    ''' with single quotes doubled in both. It returns the first numeric Attr3 as an Integer, and 0
    ''' when no row or no numeric value is found.
    ''' </summary>
    Private Function GetGlassInsertCount(ByVal oW As Window, ByVal strGlassName As String) As Integer
        Dim strDoorSize As String = ""
        Dim dtbResults As DataTable = Nothing
        strDoorSize = GetDoorSize(oW, False)
        FillAttributeDataset("SELECT Attr3 FROM Attributes WHERE Attr1 = '" & Replace(strDoorSize, "'", "''") & "' AND AttrValue = '" & Replace(strGlassName, "'", "''") & "' AND GroupID = 24", dtbResults)
        If Not dtbResults Is Nothing Then
            For Each oDR As DataRow In dtbResults.Rows
                If Not oDR Is Nothing Then
                    Dim strValue As String = oDR.Item("Attr3").ToString()
                    If IsNumeric(strValue) Then
                        Return CInt(strValue)
                    End If
                End If
            Next
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Returns True when a visible "Glass Family" question in the door panel group, or failing that
    ''' the sidelite panel group, has an answer containing "Standard". A group is chosen only if it
    ''' has visible questions. Non-door windows also need an answered glass size, while doors skip
    ''' that requirement, though the glass size question must exist in both cases.
    ''' </summary>
    Public Function CommodityGlassCheck(ByVal window As Window) As Boolean
        Dim oQG As WeltaRia.QuestionGroup = Nothing
        Dim oQ_GlassSize As WeltaRia.Question = Nothing
        If Not window.QuestionGroups.Item(qgDOORPANEL) Is Nothing AndAlso window.QuestionGroups.Item(qgDOORPANEL).HasVisibleQuestions Then
            oQG = window.QuestionGroups.Item(qgDOORPANEL)
            oQ_GlassSize = window.QuestionGroups.Item(qgDOORPANEL).Questions.Item(qDOORPANELGLASSSIZE)
        ElseIf Not window.QuestionGroups.Item(qgSIDELITEPANEL) Is Nothing AndAlso window.QuestionGroups.Item(qgSIDELITEPANEL).HasVisibleQuestions Then
            oQG = window.QuestionGroups.Item(qgSIDELITEPANEL)
            oQ_GlassSize = window.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item(qSIDELITEGLASSSIZE)
        End If
        If Not oQG Is Nothing AndAlso Not oQ_GlassSize Is Nothing Then
            For Each oQ As WeltaRia.Question In oQG.Questions
                If oQ.BackendName.Contains("Glass Family") AndAlso oQ.Visible AndAlso oQ.CurrentAnswerBackendName.Contains("Standard") AndAlso oQ_GlassSize.CurrentAnswerBackendName <> "Unanswered" Then
                    Return True
                ElseIf window.ProductType = ProductTypes.Door AndAlso oQ.BackendName.Contains("Glass Family") AndAlso oQ.Visible AndAlso oQ.CurrentAnswerBackendName.Contains("Standard") Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns the question's current string value, or "" when the group or question is missing.
    ''' With the visibility check, it also returns "" unless the question is visible or a secondary
    ''' target. Whenever the question exists, the ByRef strStringValue receives the value, even when
    ''' "" is returned.
    ''' </summary>
    Private Function GetQuestionCurrentStringValue(ByVal oW As AWindow, ByVal strQG As String, ByVal strQ As String, Optional ByVal bCheckVisiblity As Boolean = False, Optional ByRef strStringValue As String = "") As String
        Dim oQG As WeltaRia.QuestionGroup = oW.QuestionGroups.Item(strQG)
        If Not oW Is Nothing AndAlso Not oQG Is Nothing Then
            Dim oQ As WeltaRia.Question = oQG.Questions.Item(strQ)
            If Not oQ Is Nothing Then
                strStringValue = oQ.CurrentStringValue
                If bCheckVisiblity Then
                    If oQ.Visible Or oQ.CommonLogicValue = CommonLogicValues.Secondary_Target Then
                        Return strStringValue
                    End If
                Else
                    Return strStringValue
                End If
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Only bow units enter. Within that, BaseProductType picks the allowed list: the
    ''' Active/Passive pair for bay or bow bases, "Left / Fixed" and "Fixed / Right" for direct set
    ''' sidelite bases, and the mirrored pair for horizontal seamless bases.
    ''' </summary>
    Private Sub FilterDoubleDoorOperationAnswers(ByVal oW As Window)
        If oW.ProductType = ProductTypes.BowUnit Then
            Dim oQ_OV As WeltaRia.Question = Nothing
            If Not oW.QuestionGroups.Item(qgUNITTYPE) Is Nothing Then
                oQ_OV = oW.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qUNITTYPE__OPERATION_VENTING)
            End If
            If Not oQ_OV Is Nothing Then
                Dim strValues() As String = Nothing
                Dim strHeadValues_Default() As String = {"Left / Fixed", "Fixed / Right"}
                Dim strHeadValues_SinkHead() As String = {"Right / Fixed", "Fixed / Left"}
                Dim strFootValues() As String = {"Active / Passive", "Passive / Active"}
                Select Case oW.BaseProductType
                    Case ProductTypes.BayUnit, ProductTypes.BowUnit
                        strValues = strFootValues
                    Case ProductTypes.DirectSetSideliteUnit
                        strValues = strHeadValues_Default
                    Case ProductTypes.HorizontalSeamlessUnit
                        strValues = strHeadValues_SinkHead
                End Select
                If Not strValues Is Nothing Then
                    ' Visible answers other than "Unanswered" that are not in the list are hidden.
                    ' Answers already hidden are never shown, so this only narrows the visible
                    ' set.
                    For Each oAnswer As Answer In oQ_OV.Answers
                        If oAnswer.Visible And Not oAnswer.BackendName = "Unanswered" Then
                            oAnswer.Visible = False
                            For Each strV As String In strValues
                                If strV = oAnswer.BackendName Then
                                    oAnswer.Visible = True
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' When the direct set sidelite options question is visible and set to "Other", a positive mull
    ''' post height is kept between 11.75 and the window height minus 11.75. For example, a height
    ''' of 80 gives a range of 11.75 to 68.25, so 5 becomes 11.75 and 70 becomes 68.25. Zero or
    ''' negative heights are left alone.
    ''' </summary>
    Private Sub ValidateDirectSetsideliteMullPostHeight(ByVal oW As Window)
        Dim oQ_SIDELITE_HEIGHT As WeltaRia.Question
        Dim oQ_DIRECT_SET_SIDELITE As WeltaRia.Question
        Dim oQG As WeltaRia.QuestionGroup = oW.QuestionGroups.Item(qgUNITTYPE)
        If Not oQG Is Nothing Then
            oQ_SIDELITE_HEIGHT = oQG.Questions.Item(qUNITTYPE__HEIGHT_OF_MULL_POST)
            oQ_DIRECT_SET_SIDELITE = oQG.Questions.Item(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS)
            If Not oQ_SIDELITE_HEIGHT Is Nothing AndAlso Not oQ_DIRECT_SET_SIDELITE Is Nothing Then
                If oQ_DIRECT_SET_SIDELITE.Visible = True Then
                    Dim strShape As String = oQ_DIRECT_SET_SIDELITE.CurrentAnswerBackendName
                    If strShape = "Other" Then
                        Dim floatMinMullPostHeight As Single = 11.75
                        Dim floatMaxMullPostHeight As Single = oW.Height - floatMinMullPostHeight
                        If oQ_SIDELITE_HEIGHT.CurrentFloatValue > 0 Then
                            If oQ_SIDELITE_HEIGHT.CurrentFloatValue < floatMinMullPostHeight Then
                                oQ_SIDELITE_HEIGHT.CurrentFloatValue = floatMinMullPostHeight
                            ElseIf oQ_SIDELITE_HEIGHT.CurrentFloatValue > floatMaxMullPostHeight Then
                                oQ_SIDELITE_HEIGHT.CurrentFloatValue = floatMaxMullPostHeight
                            End If
                        End If
                    ElseIf Not oQ_DIRECT_SET_SIDELITE.CurrentAnswer Is Nothing Then
                        If oQ_DIRECT_SET_SIDELITE.CurrentAnswer.FloatValue > 0 Then
                            oQ_SIDELITE_HEIGHT.CurrentFloatValue = oQ_DIRECT_SET_SIDELITE.CurrentAnswer.FloatValue
                        End If
                    End If
                End If
            End If
        End If
    End Sub
End Class
