' Checks a configuration's windows and their sub-units for consistent answers, adding a
' Limitations entry to the configuration's LimitationErrors list when values differ or cannot be
' achieved. The two SameAcrossAllWindows validators walk each window and then its sub-units, take
' the first non-empty value as the reference, and stop at the first differing non-empty value.
' They then build an English or French message, using TranslateValuetoFrench_Question for question
' names, and point the limitation at the first window or sub-unit that has the checked item.
' Values are read through the question-reading helpers, lookups go through FillAttributeDataset,
' and several methods catch and discard exceptions, so a failure yields a default result or no
' limitation.
Imports System
Imports System.Math
Imports System.Data
Imports System.Configuration

Imports ADONETDBLib
Imports WeltaRia.Interface
Imports WeltaRia.Interface.Primitives
Imports WeltaRia.Common
Imports WeltaRia.PKLibrary.SharedFunctions
Imports CommonNonDBFncts

Partial Public Class CalcLimitations
    Inherits GeneratedScript_CalcLimitations

#Region "CONSTANTS"
#End Region

#Region "LIMITATION CALCULATIONS"

#Region "SHARED FUNCTIONS"
    ''' <summary>
    ''' Appends one code, or a pipe-separated list of codes, to a pipe-delimited accumulator,
    ''' upper-casing each one and skipping empty or already present codes; for example "AB" plus
    ''' "cd|ab||ef" becomes "AB|CD|EF". The presence test is a substring match on the whole
    ''' accumulator, so "A" counts as present once "AB" is there.
    ''' </summary>
    Private Sub BuildFullCodeString(ByRef Fullcodestring As String, ByVal AddthisCodeString As String)
        ' Empty pieces produced by doubled or trailing pipes are dropped by the length check
        ' below.
        If AddthisCodeString.Contains("|") Then
            Dim strsplit() As String = AddthisCodeString.Split("|"c)
            Dim i As Integer
            For i = 0 To strsplit.Length - 1
                If strsplit(i).Length > 0 Then
                    If Not Fullcodestring.Contains(strsplit(i).ToUpper) Then
                        ' A separator is added only when the accumulator already holds something,
                        ' so the result never starts with a pipe.
                        If Fullcodestring.Length > 0 Then
                            Fullcodestring = Fullcodestring & "|"
                        End If
                        Fullcodestring = Fullcodestring & strsplit(i).ToUpper
                    End If
                End If
            Next
        Else
            ' With no pipe, the input is treated as a single code under the same rules as the
            ' split path.
            If AddthisCodeString.Length > 0 Then
                If Not Fullcodestring.Contains(AddthisCodeString.ToUpper) Then
                    If Fullcodestring.Length > 0 Then
                        Fullcodestring = Fullcodestring & "|"
                    End If
                    Fullcodestring = Fullcodestring & AddthisCodeString.ToUpper
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads attr3 from attribute group 327 for the row whose attr1 is CAMING or HINGES and whose
    ''' attr2 is the given backend name. Returns "" when no row matches or the query throws.
    ''' </summary>
    Private Function GetCamingOrHingeCompatibilityCode(ByVal IsCaming As Boolean, ByVal BackEndName As String) As String
        Dim innerdt As DataTable
        Dim strSQL As String = ""
        Dim camingOrHinge, strCode As String
        camingOrHinge = ""
        strCode = ""
        If IsCaming Then
            camingOrHinge = "CAMING"
        Else
            camingOrHinge = "HINGES"
        End If
        ' Single quotes in the backend name are doubled so the name stays inside the SQL string
        ' literal.
        strSQL = "select attr3 from attributes where groupid = 327 and attr1 = '" & camingOrHinge & "' and attr2 = '" & BackEndName.Replace("'", "''") & "' order by attr2"
        Try
            innerdt = Nothing
            FillAttributeDataset(strSQL, innerdt)
            If Not innerdt Is Nothing Then
                ' Each row overwrites strCode, so when several rows match, the last one returned
                ' wins.
                For Each rRow As DataRow In innerdt.Rows
                    strCode = rRow(0).ToString
                Next
            End If
        Catch ex As Exception
        End Try
        Return strCode
    End Function
    ''' <summary>
    ''' Resolves the exterior colour backend name from the colour/finish answers. Same colour inside
    ''' and out reads "Paint Color". Exterior-only or different colours reads "Exterior Color", or
    ''' "Exterior &lt;orientation&gt; Paint Colors" (for example "Exterior Top Paint Colors" when
    ''' strOrientation is "Top"). oQ is set only in those two branches and returns "" when no branch
    ''' matches.
    ''' </summary>
    Private Function GetExteriorComponentColor(ByVal oW As Window, ByRef oQ As Question, ByVal strOrientation As String) As String
        Dim strExteriorPaintColor As String = ""
        If (GetQuestionCurrentBackendName(oW, qgCOLORFINISH, "Paint") = "Yes (Exterior and Interior Same)") Then
            Return GetQuestionCurrentBackendName(oW, qgCOLORFINISH, "Paint Color")
        ElseIf (GetQuestionCurrentBackendName(oW, qgCOLORFINISH, "Paint") = "Exterior" Or GetQuestionCurrentBackendName(oW, qgCOLORFINISH, "Paint") = "Yes (Exterior and Interior Different)") Then
            ' The ByRef argument captures the answer here, so the ElseIf below tests the same
            ' value without another lookup.
            If GetQuestionCurrentBackendName(oW, qgCOLORFINISH, "Exterior Paint Color", False, strExteriorPaintColor) = "Exterior painted all same color" Then
                oQ = oW.QuestionGroups(qgCOLORFINISH).Questions("Exterior Color")
                Return GetQuestionCurrentBackendName(oW, qgCOLORFINISH, "Exterior Color")
            ElseIf strExteriorPaintColor = "Exterior painted different colors" Then
                oQ = oW.QuestionGroups(qgCOLORFINISH).Questions("Exterior " & strOrientation & " Paint Colors")
                Return GetQuestionCurrentBackendName(oW, qgCOLORFINISH, "Exterior " & strOrientation & " Paint Colors")
            End If
        End If

        Return ""
    End Function
    ''' <summary>
    ''' Returns the named question's CurrentStringValue, or "" when the group or question is absent.
    ''' strStringValue receives the value whenever the question exists, even when the visibility
    ''' check then makes the function return "". With bCheckVisiblity, the value is returned only if
    ''' the question is visible or its common logic is ONLOGIC.
    ''' </summary>
    Public Function GetQuestionCurrentStringValue(ByVal oW As AWindow, ByVal strQG As String, ByVal strQ As String, Optional ByVal bCheckVisiblity As Boolean = False, Optional ByRef strStringValue As String = "") As String
        Dim oQG As QuestionGroup
        Dim oQ As Question
        oQG = oW.QuestionGroups(strQG)
        If Not oW Is Nothing Then
            If Not oQG Is Nothing Then
                oQ = oQG.Questions(strQ)
                If Not oQ Is Nothing Then
                    strStringValue = oQ.CurrentStringValue
                    If bCheckVisiblity Then
                        If oQ.Visible Or oQ.CommonLogicValue = CommonLogicValues.ONLOGIC Then
                            Return strStringValue
                        End If
                    Else
                        Return strStringValue
                    End If
                End If
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Same lookup as GetQuestionCurrentStringValue but reads CurrentAnswerBackendName, which is
    ''' the form the colour logic above compares against fixed answer names.
    ''' </summary>
    Public Function GetQuestionCurrentBackendName(ByVal oW As AWindow, ByVal strQG As String, ByVal strQ As String, Optional ByVal bCheckVisiblity As Boolean = False, Optional ByRef strStringValue As String = "") As String
        Dim oQG As QuestionGroup
        Dim oQ As Question
        oQG = oW.QuestionGroups(strQG)
        If Not oW Is Nothing Then
            If Not oQG Is Nothing Then
                oQ = oQG.Questions(strQ)
                If Not oQ Is Nothing Then
                    strStringValue = oQ.CurrentAnswerBackendName
                    If bCheckVisiblity Then
                        If oQ.Visible Or oQ.CommonLogicValue = CommonLogicValues.ONLOGIC Then
                            Return strStringValue
                        End If
                    Else
                        Return strStringValue
                    End If
                End If
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Fires at most one limitation when the named dimension differs between windows. The reference
    ''' starts at -1, meaning unset, and readings of zero or below are never counted as a mismatch.
    ''' Sub-units are compared only for windows whose own dimension exists and is visible, and their
    ''' own visibility is not checked.
    ''' </summary>
    Public Sub ValidateDimensionSameAcrossAllWindows(ByVal oC As VSACommon, ByVal dimensionName As String, ByVal LimitLevel As LimitationLevels, Optional ByVal bExcludeTransom As Boolean = False)
        Try

            Dim dDimension As Single = -1, bContinue As Boolean = True, odimension As Dimension = Nothing

            'start with no unit, and if anything doesn't match then fire limit.
            For Each oW As Window In oC.Windows
                odimension = oW.Dimensions(dimensionName)  'Width or Height
                If Not odimension Is Nothing Then
                    If odimension.Visible Then
                        ' Only values below zero mean unset, so a first reading of 0 stays as the
                        ' reference and any later positive reading then counts as a mismatch.
                        If dDimension < 0 Then 'assign the value
                            dDimension = CSSharedFunctions.GetDimensionAnswerFloatValue(oW, dimensionName)
                        Else
                            Dim dW As Single = CSSharedFunctions.GetDimensionAnswerFloatValue(oW, dimensionName)
                            ' dW is a Single, like the reference value. Readings
                            ' of zero or below count as unanswered and never as a mismatch.
                            If dW > 0 And dDimension <> dW Then
                                bContinue = False
                                Exit For
                            End If
                        End If

                        For Each s As Window In oW.SubUnits
                            If dDimension < 0 Then 'assign the value
                                dDimension = CSSharedFunctions.GetDimensionAnswerFloatValue(s, dimensionName)
                            Else
                                Dim dW As Single = CSSharedFunctions.GetDimensionAnswerFloatValue(s, dimensionName)
                                If dW > 0 And dDimension <> dW Then
                                    bContinue = False
                                    ' This leaves only the sub-unit loop; the bContinue test below
                                    ' then leaves the window loop.
                                    Exit For
                                End If
                            End If
                        Next
                        If Not bContinue Then Exit For
                    End If
                End If
            Next

            ' odimension still holds the dimension of the window where the scan stopped, so its
            ' DisplayName names the mismatched option in the message.
            If Not bContinue Then
                Dim newLimit As New Limitations
                newLimit.LimitationLevel = LimitLevel
                If Not odimension Is Nothing Then
                    ' Only the Recommendation level gets the "recommended" wording; every other
                    ' level gets the "required" wording.
                    If LimitLevel = LimitationLevels.Recommendation Then
                        newLimit.Message = "Within any given configuration the " & odimension.DisplayName & " option is recommended to be the same for all products.  Please adjust accordingly."
                        If Not oC Is Nothing Then
                            If CommonConstants.TranslateToFrench(oC) Then
                                newLimit.Message = "Pour toute configuration, l'option " & odimension.DisplayName & " devrait idéalement être la même pour tous les produits. Veuillez ajuster votre commande."
                            End If
                        End If
                    Else
                        newLimit.Message = "Within any given configuration the " & odimension.DisplayName & " option is required to be the same for all products.  Please adjust accordingly."
                        If Not oC Is Nothing Then
                            If CommonConstants.TranslateToFrench(oC) Then
                                newLimit.Message = "Pour toute configuration, l'option " & odimension.DisplayName & " doit obligatoirement être la même pour tous les produits. Veuillez ajuster votre commande."
                            End If
                        End If
                    End If
                End If
                ' The limitation points at the first window whose dimension exists, or failing
                ' that the first such sub-unit, not at the window that differed.
                For Each ow As Window In oC.Windows
                    If Not ow.Dimensions(dimensionName) Is Nothing Then
                        newLimit.ReferenceToSource = ow.Dimensions(dimensionName)
                    End If
                    If newLimit.ReferenceToSource Is Nothing Then
                        For Each s As Window In ow.SubUnits
                            If Not s.Dimensions(dimensionName) Is Nothing Then
                                newLimit.ReferenceToSource = s.Dimensions(dimensionName)
                                Exit For
                            End If
                        Next
                    End If
                    If Not newLimit.ReferenceToSource Is Nothing Then Exit For
                Next

                newLimit.LimitationType = LimitationTypes.LimitToValueEqualTo
                oC.LimitationErrors.Add(newLimit)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns the overall jamb depth, or 99 when no positive depth is found. It tries the frame
    ''' jamb depth answer first, then the other jamb depth answer, then the custom value. Each
    ''' fallback is tried only when the earlier question has an answer that is not positive.
    ''' Example: 0, then 0, then custom 5.5 returns 5.5. A window with no Frame group, or an
    ''' unanswered frame depth, returns 99.
    ''' </summary>
    Private Function GetSliderOverallJambDepth(ByVal oW As Window) As Single
        GetSliderOverallJambDepth = 99
        If Not oW.QuestionGroups("Frame") Is Nothing Then
            If Not oW.QuestionGroups("Frame").Questions(qFRAMEJAMBDEPTH) Is Nothing Then
                If Not oW.QuestionGroups("Frame").Questions(qFRAMEJAMBDEPTH).CurrentAnswer Is Nothing Then
                    If oW.QuestionGroups("Frame").Questions(qFRAMEJAMBDEPTH).CurrentAnswer.FloatValue > 0 Then
                        GetSliderOverallJambDepth = oW.QuestionGroups("Frame").Questions(qFRAMEJAMBDEPTH).CurrentAnswer.FloatValue
                    ElseIf Not oW.QuestionGroups("Frame").Questions(qOTHERJAMBDEPTH) Is Nothing Then
                        If Not oW.QuestionGroups("Frame").Questions(qOTHERJAMBDEPTH).CurrentAnswer Is Nothing Then
                            If oW.QuestionGroups("Frame").Questions(qOTHERJAMBDEPTH).CurrentAnswer.FloatValue > 0 Then
                                GetSliderOverallJambDepth = oW.QuestionGroups("Frame").Questions(qOTHERJAMBDEPTH).CurrentAnswer.FloatValue
                            ElseIf Not oW.QuestionGroups("Frame").Questions(qCUSTOMJAMBDEPTH) Is Nothing Then
                                If oW.QuestionGroups("Frame").Questions(qCUSTOMJAMBDEPTH).CurrentFloatValue > 0 Then
                                    GetSliderOverallJambDepth = oW.QuestionGroups("Frame").Questions(qCUSTOMJAMBDEPTH).CurrentFloatValue
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Checks that one question has the same answer across the configuration. Frame jamb depth or
    ''' width questions take a separate path that compares overall jamb depth and always fires a
    ''' HardLimit. Every other question is compared per window and per sub-unit, with
    ''' slider-specific relaxations.
    ''' </summary>
    Public Sub ValidateQuestionSameAcrossAllWindows(ByVal oC As VSACommon, ByVal strGroup As String, ByVal strQ As String, ByVal LimitLevel As LimitationLevels, Optional ByVal bExcludeTransom As Boolean = False)
        Dim sValue As String = Nothing, oQG As QuestionGroup = Nothing, oQ As Question = Nothing, bContinue As Boolean = True, vsaC As MIREVELCommon = Nothing
        ' The group name is matched ignoring case and spaces, so "Frame" and "FRAME" both take the
        ' jamb-depth path.
        If strGroup.ToUpper.Replace(" ", "") = "FRAME" Then
            If strQ.ToUpper.Contains("JAMB DEPTH") OrElse strQ.ToUpper.Contains("JAMB WIDTH") OrElse strQ.ToUpper.Contains("JAMB EXTENSION WIDTH") Then
                Dim iJambDepth As Single = -1
                For Each w As Window In oC.Windows
                    ' Only top-level windows are compared, and the loop does not stop early.
                    ' Because 99 is the fallback, depths 4.5 and an unanswered window (99) count
                    ' as different.
                    If iJambDepth > 0 Then
                        If iJambDepth <> GetSliderOverallJambDepth(w) Then
                            bContinue = False
                        End If
                    Else
                        iJambDepth = GetSliderOverallJambDepth(w)
                    End If
                Next
                ' This path sets no ReferenceToSource and ignores the caller's LimitLevel.
                If Not bContinue Then 'If here then lets fire the approp limit!
                    Dim newLimit As New Limitations
                    newLimit.LimitationLevel = LimitationLevels.HardLimit
                    If CommonConstants.TranslateToFrench(oC) Then
                        newLimit.Message = "Pour toute configuration, la profondeur du cadre devrait être la même pour tous les produits. Veuillez ajuster votre commande."
                    Else
                        newLimit.Message = "Within any given configuration the frame depth is required to be the same for all products.  Please adjust accordingly."
                    End If
                    newLimit.LimitationType = LimitationTypes.LimitToValueEqualTo
                    oC.LimitationErrors.Add(newLimit)
                End If
                Exit Sub
            End If
        End If


        For Each ow As Window In oC.Windows
            ' oQ ends up as the question of the window where the scan stopped and supplies the
            ' DisplayName for the message. It is cleared when that window lacks the group.
            oQG = ow.QuestionGroups(strGroup)
            If Not oQG Is Nothing Then
                If Not oQG.Questions Is Nothing Then
                    oQ = oQG.Questions(strQ)
                End If
            Else
                oQ = Nothing
            End If
            If Not oQG Is Nothing Then
                ' Len of Nothing is 0, and an invisible question reads as "", so the first window
                ' with a non-empty value becomes the reference.
                If Len(sValue) = 0 Then
                    sValue = ValidateQuestionSameAcrossAllWindows_GetQuestionValue(oQG, strQ)
                Else
                    Dim sValue2 As String = ValidateQuestionSameAcrossAllWindows_GetQuestionValue(oQG, strQ)
                    ' For slider windows, questions containing EXTENSION or BASE JAMB are not
                    ' compared, and any other mismatch is downgraded to a Recommendation.
                    If ow.ProductType = ProductTypes.Slider Then
                        If strQ.ToUpper.Contains("EXTENSION") = False AndAlso strQ.ToUpper.Contains("BASE JAMB") = False Then
                            If Len(Trim(sValue2)) > 0 And sValue <> sValue2 Then
                                bContinue = False
                                LimitLevel = LimitationLevels.Recommendation
                                Exit For
                            End If
                        End If
                    ElseIf CSSharedFunctions.IsThisASliderDoor(oC) AndAlso strQ.ToUpper.Contains("BASE JAMB") Then
                        LimitLevel = LimitationLevels.Recommendation
                    ElseIf Len(Trim(sValue2)) > 0 And sValue <> sValue2 Then
                        bContinue = False
                        Exit For
                    End If
                End If
                ' Sub-units are always compared strictly, whatever the product type of the parent.
                For Each s As Window In ow.SubUnits
                    oQG = s.QuestionGroups(strGroup)
                    If Not oQG Is Nothing Then
                        If Len(sValue) = 0 Then
                            sValue = ValidateQuestionSameAcrossAllWindows_GetQuestionValue(oQG, strQ)
                        Else
                            Dim sValue2 As String = ValidateQuestionSameAcrossAllWindows_GetQuestionValue(oQG, strQ)
                            If Len(Trim(sValue2)) > 0 And sValue <> sValue2 Then
                                bContinue = False
                                Exit For
                            End If
                        End If
                    End If
                Next
                If Not bContinue Then
                    Exit For
                End If
            End If
        Next

        If Not bContinue Then
            Dim newLimit As New Limitations
            newLimit.LimitationLevel = LimitLevel
            ' If the window where the scan stopped had no such question, the limitation is still
            ' added but Message is left unset.
            If Not oQ Is Nothing Then
                If LimitLevel = LimitationLevels.Recommendation Then
                    newLimit.Message = "Within any given configuration the " & oQ.DisplayName & " option is recommended to be the same for all products.  Please adjust accordingly."
                    If Not oC Is Nothing Then
                        If CommonConstants.TranslateToFrench(oC) Then
                            newLimit.Message = "Pour toute configuration, l'option " & TranslateValuetoFrench_Question(oQ.DisplayName) & " devrait idéalement être la même pour tous les produits. Veuillez ajuster votre commande."
                        End If
                    End If
                Else
                    newLimit.Message = "Within any given configuration the " & oQ.DisplayName & " option is required to be the same for all products.  Please adjust accordingly."
                    If Not oC Is Nothing Then
                        If CommonConstants.TranslateToFrench(oC) Then
                            newLimit.Message = "Pour toute configuration, l'option " & TranslateValuetoFrench_Question(oQ.DisplayName) & " doit obligatoirement être la même pour tous les produits. Veuillez ajuster votre commande."
                        End If
                    End If
                End If
            End If
            ' The limitation points at the first window, or failing that the first sub-unit, that
            ' has the question.
            For Each ow As Window In oC.Windows
                If Not ow.QuestionGroups(strGroup) Is Nothing AndAlso Not ow.QuestionGroups(strGroup).Questions(strQ) Is Nothing Then
                    newLimit.ReferenceToSource = ow.QuestionGroups(strGroup).Questions(strQ)
                End If
                If newLimit.ReferenceToSource Is Nothing Then
                    For Each s As Window In ow.SubUnits
                        If Not s.QuestionGroups(strGroup) Is Nothing AndAlso Not s.QuestionGroups(strGroup).Questions(strQ) Is Nothing Then
                            newLimit.ReferenceToSource = s.QuestionGroups(strGroup).Questions(strQ)
                            Exit For
                        End If
                    Next
                End If
                If Not newLimit.ReferenceToSource Is Nothing Then Exit For
            Next
            newLimit.LimitationType = LimitationTypes.LimitToValueEqualTo
            oC.LimitationErrors.Add(newLimit)
        End If
    End Sub
    ''' <summary>
    ''' Finds French text for an English question display name. It looks up the QuestionID in
    ''' Questions and falls back to WrappingQuestions when there are no rows. For each ID it then
    ''' checks QuestionsTranslations, then WrappingQuestionsTranslations, and returns the first
    ''' non-empty DisplayName. Each stage swallows its own exceptions, so any failure ends with the
    ''' input name returned unchanged.
    ''' </summary>
    Private Function TranslateValuetoFrench_Question(ByVal strString As String) As String
        Dim table As DataTable = Nothing, transtable As DataTable = Nothing, strSQL As String, strDisplayName As String
        Try
            ' Quotes are doubled so display names that contain apostrophes still form a valid
            ' literal.
            strSQL = "SELECT QuestionID FROM Questions WHERE DisplayName = '" & strString.Replace("'", "''") & "'"
            FillAttributeDataset(strSQL, table)
        Catch ex As Exception
        End Try
        Try
            If Not table Is Nothing Then
                If table.Rows.Count = 0 Then
                    strSQL = "SELECT QuestionID FROM WrappingQuestions WHERE DisplayName = '" & strString.Replace("'", "''") & "'"
                    FillAttributeDataset(strSQL, table)
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            If Not table Is Nothing Then
                strSQL = ""
                For Each r As DataRow In table.Rows
                    strSQL = "SELECT DisplayName FROM QuestionsTranslations WHERE QuestionID = {" & UCase(r("QuestionID").ToString) & "}"
                    FillAttributeDataset(strSQL, transtable)
                    If Not transtable Is Nothing Then
                        ' The wrapping translation table is queried only when the direct
                        ' translation lookup returns no rows.
                        If transtable.Rows.Count = 0 Then
                            strSQL = "SELECT DisplayName FROM WrappingQuestionsTranslations WHERE QuestionID = {" & UCase(r("QuestionID").ToString) & "}"
                            FillAttributeDataset(strSQL, transtable)
                        End If
                    End If
                    If Not transtable Is Nothing Then
                        For Each t As DataRow In transtable.Rows
                            If Len(t("DisplayName").ToString) > 0 Then
                                strDisplayName = t("DisplayName").ToString
                                Return strDisplayName
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Return strString
    End Function
    ''' <summary>
    ''' Reads one question as text for comparison. A missing or invisible question gives "", which
    ''' the caller treats as unanswered. Float and Dimension questions go through CStr, so two
    ''' values match only if their formatted text is identical. Single-select questions give the
    ''' backend name, and all others give the string value.
    ''' </summary>
    Private Function ValidateQuestionSameAcrossAllWindows_GetQuestionValue(ByVal oQG As QuestionGroup, ByVal strQ As String) As String
        Dim oQ As Question, sValue As String = ""
        If Not oQG Is Nothing Then
            oQ = oQG.Questions(strQ)
            If Not oQ Is Nothing Then
                If oQ.Visible Then
                    If oQ.QuestionType = QuestionTypes.FloatingPoint Or oQ.QuestionType = QuestionTypes.Dimension Then
                        Return CStr(oQ.CurrentFloatValue)
                    ElseIf oQ.QuestionType = QuestionTypes.SingleSelect Then
                        Return oQ.CurrentAnswerBackendName
                    Else
                        Return oQ.CurrentStringValue
                    End If
                End If
            End If
        End If
        Return sValue
    End Function
    ''' <summary>
    ''' Adds one HardLimit for the first window whose visible, answered Base Jamb Depth has the
    ''' backend name "N/A". The loop then exits, so at most one limitation is added.
    ''' </summary>
    Private Sub ValidateCustomJambDepth(ByVal oC As VSACommon)
        For Each oW As Window In oC.Windows
            Dim oQG As QuestionGroup = oW.QuestionGroups("Frame")
            Dim oQ As Question = Nothing

            If Not oQG Is Nothing Then
                oQ = oQG.Questions("Base Jamb Depth")
            End If

            ' The answer must be non-null before CurrentAnswerBackendName is compared.
            If Not oQ Is Nothing AndAlso oQ.Visible AndAlso Not oQ.CurrentAnswer Is Nothing Then
                If oQ.CurrentAnswerBackendName = "N/A" Then
                    Dim newLimit As New Limitations
                    newLimit.LimitationLevel = LimitationLevels.HardLimit
                    newLimit.LimitationType = LimitationTypes.LimitToValueEqualTo
                    newLimit.Message = "The Custom Overall Jamb Depth entered cannot currently be achieved.  Please adjust to at least 3/4"" larger than than the smallest available Jamb Depth."
                    If Not oC Is Nothing Then
                        If CommonConstants.TranslateToFrench(oC) Then
                            newLimit.Message = "La profondeur du cadre sur mesure ne peut être atteinte. Veuillez ajuster votre commande pour être au minimum 3/4"" plus grande que le plus petit jambage disponible."
                        End If
                    End If
                    newLimit.ReferenceToSource = oQ
                    oC.LimitationErrors.Add(newLimit)
                    Exit For
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Compares the toplite installation answer across slider windows only. The first visible,
    ''' answered one sets the upper-cased reference. Each later window that differs adds its own
    ''' HardLimit pointing at its question, so several limitations can result. If the reference is
    ''' UNANSWERED, nothing fires. A window without the unit-type group throws, and the exception
    ''' ends the check silently but keeps limitations already added.
    ''' </summary>
    Private Sub ValidateSliderTopliteInstallation(ByVal oC As VSACommon)
        Dim sBackEnd As String = "", sDisplay As String = "", FrenchTerm As Boolean = False
        Try
            If Not oC Is Nothing Then
                ' The language is decided once per call and reused for every message added in the
                ' loop.
                If CommonConstants.TranslateToFrench(oC) Then
                    FrenchTerm = True
                End If
                For Each ow As Window In oC.Windows
                    If ow.ProductType = ProductTypes.Slider Then
                        If Not ow.QuestionGroups(qgUNITTYPE).Questions("Toplite Installation") Is Nothing Then
                            If ow.QuestionGroups(qgUNITTYPE).Questions("Toplite Installation").Visible Then
                                If Not ow.QuestionGroups(qgUNITTYPE).Questions("Toplite Installation").CurrentAnswer Is Nothing Then
                                    ' Only the first qualifying window sets the reference, so that
                                    ' window always compares equal to itself.
                                    If sBackEnd = "" Then
                                        sBackEnd = ow.QuestionGroups(qgUNITTYPE).Questions("Toplite Installation").CurrentAnswerBackendName.ToUpper
                                        sDisplay = ow.QuestionGroups(qgUNITTYPE).Questions("Toplite Installation").CurrentAnswer.DisplayName
                                    End If
                                    If sBackEnd <> ow.QuestionGroups(qgUNITTYPE).Questions("Toplite Installation").CurrentAnswerBackendName.ToUpper AndAlso sBackEnd <> "UNANSWERED" Then
                                        Dim newLimit As New Limitations
                                        newLimit.LimitationLevel = LimitationLevels.HardLimit
                                        newLimit.LimitationType = LimitationTypes.LimitToValueEqualTo
                                        newLimit.ReferenceToSource = ow.QuestionGroups(qgUNITTYPE).Questions("Toplite Installation")
                                        If FrenchTerm Then
                                            newLimit.Message = "Le mode d'installation des impostes dois être identique sur toutes les impostes."
                                        Else
                                            newLimit.Message = "The toplite installation method has to be the same across all the toplites."
                                        End If
                                        oC.LimitationErrors.Add(newLimit)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#End Region
End Class
