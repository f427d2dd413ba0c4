Option Strict Off
Option Explicit On

Partial Public Class CalcLimitations : Inherits GeneratedScript_CalcLimitations

    ' Here we implement a copy of our global constants for ease of use.


    ''' <summary>
    ''' Returns False when, within one window set, two windows have visible, answered mulling
    ''' questions with different backend names. Window sets are compared independently, not
    ''' against each other.
    ''' </summary>
    Private Function ValidateBoxToBoxOptions(ByVal oCommon As VSACommon) As Boolean

        ' This function makes sure that all windows with a factory mulling question visible are set to the same value, if that value is NOT of type "Unanswered."
        ' Otherwise it fires a limitation error.  This function was added to support catalogs that use factory mullings.
        Dim bResults As Boolean = False

        ' Starts True, so a configuration without any visible mulling question passes.
        Dim bReturnCode As Boolean = True

        Dim sStartingAnswerBackendName As String
        Dim oWS As Windowset
        Dim oW As Window

        If Not oCommon Is Nothing Then
            ' We loop through the window sets and windows to make sure that the conditions defined above are met.
            For Each oWS In oCommon.WindowSets
                ' Set it to the default value, which will cause us to set the first valid answer we find.
                sStartingAnswerBackendName = ""
                ' The reference answer is the first non-empty backend name found in this set.
                ' Windows whose mulling question is missing, hidden or unanswered are ignored.
                For Each oW In oWS.Windows
                    ' Then we can check for the properties detailed above.
                    If Not oW.QuestionGroups(qgUNITTYPE) Is Nothing Then
                        If Not oW.QuestionGroups(qgUNITTYPE).Questions(qFACTORYMULLING) Is Nothing Then
                            If oW.QuestionGroups(qgUNITTYPE).Questions(qFACTORYMULLING).Visible Then
                                If Not oW.QuestionGroups(qgUNITTYPE).Questions(qFACTORYMULLING).CurrentAnswer Is Nothing Then
                                    ' We have a visible factory mulling question in this window, so record this fact.
                                    bResults = True
                                    ' If the current answer for this Factory mulling question is different than the starting answer (which means the new answer is not unanswered), then fire the limitation error.
                                    If sStartingAnswerBackendName <> "" Then
                                        ' Make sure we're not changing the unanswered answer here.
                                        If oW.QuestionGroups(qgUNITTYPE).Questions(qFACTORYMULLING).CurrentAnswer.BackendName <> sStartingAnswerBackendName Then
                                            ' But if the value is actually unanswered, loop and test again.
                                            If oW.QuestionGroups(qgUNITTYPE).Questions(qFACTORYMULLING).CurrentAnswer.BackendName.ToUpper <> "UNANSWERED" Then
                                                ' We didn't have consistent factory mulling value, so this is an error.
                                                bReturnCode = False
                                            Else
                                                ' This allows us to set the mulling values to unanswered and re-add them.
                                                GoTo TEST_AGAIN
                                            End If
                                        End If
                                    Else
                                        ' This is our standard value.
                                        If oW.QuestionGroups(qgUNITTYPE).Questions(qFACTORYMULLING).CurrentAnswer.BackendName.ToUpper <> "UNANSWERED" Then
                                            sStartingAnswerBackendName = oW.QuestionGroups(qgUNITTYPE).Questions(qFACTORYMULLING).CurrentAnswer.BackendName
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    End If
' Reaching this label skips the rest of the current window only. The reference answer stays as it
' was, and an UNANSWERED answer never becomes the reference answer of a set.
TEST_AGAIN:
                Next oW
            Next oWS
        End If

        ' We do not display the error if there is not any visible mulling questions.
        Return bReturnCode


    End Function


    ''' <summary>
    ''' The result comes from the first window whose jamb and sill questions are both visible
    ''' and whose sill is answered. Windows after that one are never examined. If no window
    ''' qualifies, the result is True.
    ''' </summary>
    Private Function ValidateCommercialSillVSJamb(ByVal oCommon As VSACommon) As Boolean

        ' This function was added to make sure that the sill depth > the jamb overall depth by more than an inch.  
        ' This is important because the manufacturer requires on sloped sill co-elevation units, that the sill be more than an inch deeper
        ' than the jamb depth in order for them to take the two elevations of glass together.
        ' If this function returns false, then we know that we are in error.

        Dim oWS As Windowset
        Dim oW As Window
        Dim oJambDepth As Question
        Dim oSillDepth As Question

        Dim dJambDepth As Single
        Dim dSillDepth As Single


        If Not oCommon Is Nothing Then
            For Each oWS In oCommon.WindowSets
                For Each oW In oWS.Windows
                    ' The group name is given directly here rather than as a constant.
                    If Not oW.QuestionGroups("Frame") Is Nothing Then
                        oJambDepth = oW.QuestionGroups("Frame").Questions(qCUSTOMJAMBDEPTH)
                        oSillDepth = oW.QuestionGroups("Frame").Questions(qCOMMERCIALSILLDEPTH)
                        If Not oJambDepth Is Nothing Then
                            If oJambDepth.Visible Then
                                If Not oSillDepth Is Nothing Then
                                    If oSillDepth.Visible Then
                                        If Not oSillDepth.CurrentAnswer Is Nothing Then
                                            ' The jamb value is read from CurrentFloatValue, but
                                            ' the sill value is read from its answer. Only the
                                            ' sill answer is checked for Nothing before reading.
                                            dJambDepth = oJambDepth.CurrentFloatValue
                                            dSillDepth = oSillDepth.CurrentAnswer.FloatValue
                                            ' Only in the case where both the sill and jamb depth have been answered to valid values, and the sill depth is NOT deeper by more than an inch or so
                                            ' than the jamb depth do we fire the error.
                                            If dJambDepth > 0 AndAlso dSillDepth > 0 AndAlso dJambDepth > (dSillDepth - 1.5) Then
                                                ' Worked example: with a sill depth of 6 a jamb of
                                                ' 4.75 returns False. A jamb of at most 4.5, or a
                                                ' zero or negative depth on either question,
                                                ' returns True.
                                                Return False
                                            Else
                                                Return True
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next oW
            Next oWS
        End If

        ' Default to true in case of errors.
        Return True

    End Function


    Private Sub VerifyCustomFrameWidthCorrespondance(ByVal oCommon As VSACommon)

        ' This function was created to verify that the map frame width does not correspond with a mapped call width.
        ' If it does, then we need to fire a limitation recommendation to define that the map call width is appropriate in that case.
        Dim dFWidth As Single

        ' Only the first window of the configuration is checked. Any exception inside ends the
        ' check without adding a limitation.
        Try
            Dim oW As Window = DirectCast(oCommon.Windows(0), Window)
            dFWidth = oW.Dimensions("Frame Width").Value
            ' We know that the call width (map) hasnt' been answered if it has no value.
            ' Therefore, see if we can match the frame width to a call width in the map.
            ' ONLY if the call width is unanswered (-99) do we wish to fire this error.
            If oW.Dimensions("Call Width").Value = -99 And dFWidth > 0 Then
                ' Well, actually in the case of one of our commercial storefront products in which we are dealing with operating panels,
                ' We need to determine whether we want to add a specific offset based on the configuration of the operating panel.
                If oW.ProductType = ProductTypes.Storefront Then

                    ' We have a storefront unit type, so determine whether there is a operating panel.
                    Dim bCenterPanelIsOp As Boolean = False
                    ' If reading the operating panel fails, the flag stays False. No offset is
                    ' then applied, and the raw frame width is matched.
                    Try
                        If Not oW.QuestionGroups(qgUNITTYPE) Is Nothing Then
                            If Not oW.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)") Is Nothing Then
                                If Not oW.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswer Is Nothing Then
                                    Select Case oW.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswer.BackendName
                                        Case "Center Panel Operating Left", "Center Panel Operating Right"
                                            bCenterPanelIsOp = True
                                    End Select
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                    ' We will only be adding to the frame width if we are a proper product type.
                    If bCenterPanelIsOp Then
                        ' Worked examples: for series 4 or 5, a frame width of 37.4375 is
                        ' matched as 36. For series 2, 6 or 19, 40.1875 is matched as 36.
                        Select Case oW.SeriesID
                            Case 5, 4
                                ' We have a standard operating panel, so correct for the 1" CFB + .4375 CFB of the extrusion.
                                dFWidth = dFWidth - 1.0! - 0.4375
                            Case 2, 6, 19
                                ' We have a thermal series, so correct for the 4" centerline of the elevator units, plus the 3/16 of the extrusion that gets cut.
                                dFWidth = dFWidth - 4! - 0.1875
                            ' Other series keep the frame width unchanged.
                            Case Else
                                ' We do NOT have a thermal or interior storefront elevator unit, so go ahead and exit.
                                GoTo PERFORM_ANALYSIS
                        End Select
                    End If
                End If

PERFORM_ANALYSIS:
                ' Just in case the above didn't return properly, loop through the available answers for Call Width and determine whether
                ' we're able to match this width.
                Dim sCorrespondingAnswer As String = ""
                ' Single values are compared with exact equality. The first visible answer
                ' that matches is used.
                For Each oAns As Answer In oW.Dimensions("Call Width").Answers
                    ' We've found a match so "bale" and record the backend name.
                    ' At this point, we don't run the risk of raising errors.
                    If oAns.Visible AndAlso oAns.FloatValue = dFWidth Then
                        ' Carriage returns become spaces and line feeds are dropped, so a
                        ' multi-line display name reads on one line in the message.
                        sCorrespondingAnswer = oAns.DisplayName.Replace(Chr(13), " ").Replace(Chr(10), "")
                        Exit For
                    End If
                Next
                ' If we have found an acceptable match, then go ahead and fire the recommended limitation.
                If sCorrespondingAnswer <> "" Then
                    Dim oL As New Limitations
                    oL.LimitationLevel = LimitationLevels.Recommended
                    oL.LimitationType = LimitationTypes.Information
                    oL.Message = "You entered a custom frame width which corresponds to the standard call width of " & sCorrespondingAnswer & ". It is recommended to select the proper standard call width when applicable."
                    ' The French text replaces the English one when translation is requested.
                    If Not oCommon Is Nothing AndAlso CommonConstants.TranslateToFrench(oCommon) Then
                        oL.Message = "Vous avez entré une largeur de cadre sur mesure qui correspond à la largeur nominale de " + sCorrespondingAnswer + ". Il est recommandé de sélectionner une largeur nominale standard lorsque c'est applicable."
                    End If
                    oCommon.LimitationErrors.Add(oL)
                    oL.ReferenceToSource = oW.Dimensions("Call Width")
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub VerifyCustomFrameHeightCorrespondance(ByVal oCommon As VSACommon)

        ' This function was created to verify that the map frame height does not correspond with a mapped call height.
        ' If it does, then we need to fire a limitation recommendation to define that the map call height is appropriate in that case.
        Dim dFHeight As Single

        ' Only the first window is checked, and any exception ends the check without adding a
        ' limitation.
        Try
            Dim oW As Window = DirectCast(oCommon.Windows(0), Window)
            dFHeight = oW.Dimensions("Frame Height").Value
            Dim dSillTypeAdjust As Single = 0
            ' Uppercased so that the sill type comparison below does not depend on the case of
            ' the backend name.
            Dim sSillType As String = CSSharedFunctions.GetAnswerBackendName(oW, "Frame", "Sill Type").ToUpper
            Select Case oW.SeriesID
                ' With a slimline sill, the call height is "floating."
                Case 21, 22, 23, 24
                    dSillTypeAdjust = 0
                Case Else
                    Select Case sSillType
                        Case "ALL PVC SILL"
                            dSillTypeAdjust = 0.3125
                    End Select
            End Select

            ' We know that the call height (map) hasnt' been answered if it has no value.
            ' Therefore, see if we can match the frame height to a call height in the map.
            ' ONLY if the call height is default (-98) or unanswered (-99) do we wish to fire this error.
            If (oW.Dimensions("Call Height").Value = -98 Or oW.Dimensions("Call Height").Value = -99) And dFHeight > 0 Then
                ' Just in case the above didn't return properly, loop through the available answers for Call Height and determine whether
                ' we're able to match this height.
                Dim sCorrespondingAnswer As String = ""
                For Each oAns As Answer In oW.Dimensions("Call Height").Answers
                    ' We've found a match so "bale" and record the backend name.
                    ' At this point, we don't run the risk of raising errors.
                    If oAns.Visible AndAlso oAns.FloatValue + dSillTypeAdjust = dFHeight Then
                        sCorrespondingAnswer = oAns.DisplayName.Replace(Chr(13), " ").Replace(Chr(10), "")
                        Exit For
                    End If
                Next
                ' Null out the height error for PVC slimline sills.
                Select Case oW.SeriesID
                    Case 21, 22, 23, 24
                        If dFHeight = 81.5 Then
                            sCorrespondingAnswer = ""
                        End If
                End Select
                ' If we have found an acceptable match, then go ahead and fire the recommended limitation.
                If sCorrespondingAnswer <> "" Then
                    Dim oL As New Limitations
                    oL.LimitationLevel = LimitationLevels.Recommended
                    oL.LimitationType = LimitationTypes.Information
                    oL.Message = "You entered a custom frame height which corresponds to the standard call height of " & sCorrespondingAnswer & ". It is recommended to select the proper standard call height when applicable."
                    If Not oCommon Is Nothing AndAlso CommonConstants.TranslateToFrench(oCommon) Then
                        oL.Message = "Vous avez entré une hauteur de cadre sur mesure qui correspond à la hauteur nominale de " + sCorrespondingAnswer + ". Il est recommandé de sélectionner une hauteur nominale standard lorsque c'est applicable."
                    End If
                    oCommon.LimitationErrors.Add(oL)
                    oL.ReferenceToSource = oW.Dimensions("Call Height")
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub


    Private Function AnyPaintSetToColorMatch(ByVal oW As Window) As Boolean
        AnyPaintSetToColorMatch = False

        ' The window and the Color / Finish group are used without a Nothing check here,
        ' unlike the other checks in this class.
        With oW.QuestionGroups(qgCOLORFINISH)
            Dim oQ As Question

            For Each oQ In .Questions
                ' We need to be visible OR in delayed entry context to test this.
                If oQ.Visible Or oQ.CommonLogicValue = CommonLogicValues.Initial_Default_Answer Then
                    ' The loop does not stop at the first match. Any one question answered
                    ' "Color match" makes the result True, and the comparison is on that exact
                    ' text.
                    If oQ.CurrentAnswerBackendName = "Color match" Then
                        AnyPaintSetToColorMatch = True
                    End If
                End If
            Next oQ
        End With
    End Function


End Class
