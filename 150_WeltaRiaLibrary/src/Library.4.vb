' Most overrides here are thin forwarders: each packs its arguments into an Object array and
' passes it to RunPKLibraryClassFunction, together with a library ID, a class name and a method
' name, then casts the returned Object to the declared type. Separate ID and class-name constant
' pairs pick the question-filtering, description, pricing, dimension-logic or initial-setup
' library. The one method with real logic, CSgetBayBowOverallWidth, checks a windowset's
' dimensions and then computes a bay or bow width, or a tip-to-tip value, from the first two
' windows' frame widths using formulas chosen per WSID. ClassifyNomenclatureQuestions and
' GetBuildMoreInfo run the base implementation before forwarding, so the external library receives
' the parameter object after the base has acted on it.
Imports System.Drawing.Printing
Imports System.Math

Partial Public Class Library
    Inherits VSALibrary

#Region " Local Constants "

#End Region

    ''' <summary>
    ''' The target method name is a string literal, so the compiler does not check it against the
    ''' target class, and renaming either side does not update the other. If the call returns
    ''' Nothing, CType gives Nothing for this array type and does not throw.
    ''' </summary>
    Public Overrides Function GetWindowDimensionAdditionalAttributes(ByVal SourceWindow As AWindow, ByVal SourceDimension As Dimension) As AdditionalAttribute()
        Return CType(RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetWindowDimensionAdditionalAttributes", New Object() {SourceWindow, SourceDimension}), AdditionalAttribute())
    End Function

    Public Overrides Function GetWindowQuestionAdditionalAttributes(ByVal SourceWindow As AWindow, ByVal SourceQuestion As Question) As AdditionalAttribute()
        Return CType(RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetWindowQuestionAdditionalAttributes", New Object() {SourceWindow, SourceQuestion}), AdditionalAttribute())
    End Function

    Public Overrides Function GetWindowsetDimensionAdditionalAttributes(ByVal SourceWindowset As AWindowset, ByVal SourceDimension As Dimension) As AdditionalAttribute()
        Return CType(RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetWindowsetDimensionAdditionalAttributes", New Object() {SourceWindowset, SourceDimension}), AdditionalAttribute())
    End Function

    Public Overrides Function GetWindowCommonDimensionAdditionalAttributes(ByVal SourceWindows As WindowList, ByVal SourceDimension As Dimension) As AdditionalAttribute()
        Return CType(RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetWindowCommonDimensionAdditionalAttributes", New Object() {SourceWindows, SourceDimension}), AdditionalAttribute())
    End Function

    Public Overrides Function GetWindowCommonQuestionAdditionalAttributes(ByVal SourceWindows As WindowList, ByVal SourceQuestion As Question) As AdditionalAttribute()
        Return CType(RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetWindowCommonQuestionAdditionalAttributes", New Object() {SourceWindows, SourceQuestion}), AdditionalAttribute())
    End Function

    Public Overrides Function GetWrappingQuestionAdditionalAttributes(ByVal MulledGroupIndex As Integer, ByVal SourceQuestion As Question) As AdditionalAttribute()
        Return CType(RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetWrappingQuestionAdditionalAttributes", New Object() {MulledGroupIndex, SourceQuestion}), AdditionalAttribute())
    End Function

    ''' <summary>
    ''' These parameters have no ByVal, but VB treats them as ByVal by default, so the behaviour is
    ''' the same as in the neighbouring overrides.
    ''' </summary>
    Public Overrides Function GetMullQuestionAdditionalAttributes(SourceMull As Mull, SourceQuestion As ExtensibleMullQuestion) As AdditionalAttribute()
        Return CType(RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetMullQuestionAdditionalAttributes", New Object() {SourceMull, SourceQuestion}), AdditionalAttribute())
    End Function

    Public Overrides Function GetWindowGroupDimensionAdditionalAttributes(ByVal SourceWindowGroup As AWindowGroup, ByVal SourceDimension As Dimension) As AdditionalAttribute()
        Return CType(RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetWindowGroupDimensionAdditionalAttributes", New Object() {SourceWindowGroup, SourceDimension}), AdditionalAttribute())
    End Function

    ''' <summary>
    ''' Only the mull is passed here, as a one-element argument array, unlike the paired
    ''' window/dimension or window/question calls above.
    ''' </summary>
    Public Overrides Function GetMullValueAdditionalAttributes(ByVal SourceMull As Mull) As AdditionalAttribute()
        Return CType(RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetMullValueAdditionalAttributes", New Object() {SourceMull}), AdditionalAttribute())
    End Function

    ''' <summary>
    ''' This call goes to the description library, not the question-filtering library used by the
    ''' other attribute lookups above.
    ''' </summary>
    Public Overrides Function GetPerformanceRatingDefinitions(ByVal WindowGroup As AWindowGroup) As PerformanceRatingDefinitionList
        Return CType(RunPKLibraryClassFunction(PKLib_DescriptionLibraryID, PKLib_DescriptionLibraryClassName, "GetPerformanceRatingDefinitions", New Object() {WindowGroup}), PerformanceRatingDefinitionList)
    End Function

    ''' <summary>
    ''' ToString is called directly on the returned Object, so a Nothing result raises a
    ''' NullReferenceException rather than giving an empty header.
    ''' </summary>
    Public Overrides Function GetNFRCHistoryHeader(parameters As GetNFRCHistoryHeaderParams) As String
        Return RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetNFRCHistoryHeader", New Object() {parameters}).ToString()
    End Function

#Region " Nomenclature-Specific Dimension Validation "

#End Region

#Region " Calculations: Pricing and Descriptions "

    ''' <summary>
    ''' The target name carries a "WithSpecifiedCommon" suffix that the override's name lacks. The
    ''' eight arguments are passed by position in this exact order, so the target's parameter list
    ''' must match it. A Nothing result converts to 0 through CType to Single.
    ''' </summary>
    Public Overrides Function CalculateArea(ByVal common As MIREVELCommon, unit As AWindow, glass As Glass, dimset As PricingVariableDimensions, ByVal PreRoundDir As RoundingDirectionsApplication, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirectionsApplication, ByVal PostRoundPrecision As Single) As Single
        Return CType(RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "CalculateAreaWithSpecifiedCommon", New Object() {common, unit, glass, dimset, _
                                                                             PreRoundDir, PreRoundPrecision, _
                                                                             PostRoundDir, PostRoundPrecision}), Single)
    End Function
    ''' <summary>
    ''' Same call shape as CalculateArea: only the target method name differs, and the rounding
    ''' settings are passed through in the same order.
    ''' </summary>
    Public Overrides Function CalculateUnitedInch(ByVal common As MIREVELCommon, unit As AWindow, glass As Glass, dimset As PricingVariableDimensions, ByVal PreRoundDir As RoundingDirectionsApplication, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirectionsApplication, ByVal PostRoundPrecision As Single) As Single
        Return CType(RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "CalculateUnitedInchWithSpecifiedCommon", New Object() {common, unit, glass, dimset, _
                                                                             PreRoundDir, PreRoundPrecision, _
                                                                             PostRoundDir, PostRoundPrecision}), Single)
    End Function
    Public Overrides Function CalculateDiagonal(ByVal common As MIREVELCommon, unit As AWindow, glass As Glass, dimset As PricingVariableDimensions, ByVal PreRoundDir As RoundingDirectionsApplication, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirectionsApplication, ByVal PostRoundPrecision As Single) As Single
        Return CType(RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "CalculateDiagonalWithSpecifiedCommon", New Object() {common, unit, glass, dimset, _
                                                                             PreRoundDir, PreRoundPrecision, _
                                                                             PostRoundDir, PostRoundPrecision}), Single)
    End Function
    Public Overrides Function CalculateRadiusUnitedInch(ByVal common As MIREVELCommon, unit As AWindow, glass As Glass, dimset As PricingVariableDimensions, ByVal PreRoundDir As RoundingDirectionsApplication, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirectionsApplication, ByVal PostRoundPrecision As Single) As Single
        Return CType(RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "CalculateRadiusUnitedInchWithSpecifiedCommon", New Object() {common, unit, glass, dimset, _
                                                                             PreRoundDir, PreRoundPrecision, _
                                                                             PostRoundDir, PostRoundPrecision}), Single)
    End Function
    ''' <summary>
    ''' BackendName is appended as a ninth argument after the rounding settings, so the target takes
    ''' one parameter more than the other Calculate targets.
    ''' </summary>
    Public Overrides Function CalculateOtherPricingVariable(ByVal common As MIREVELCommon, unit As AWindow, glass As Glass, dimset As PricingVariableDimensions, ByVal PreRoundDir As RoundingDirectionsApplication, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirectionsApplication, ByVal PostRoundPrecision As Single, ByVal BackendName As String) As Single
        Return CType(RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "CalculateOtherPricingVariableWithSpecifiedCommon", New Object() {common, unit, glass, dimset, _
                                                                             PreRoundDir, PreRoundPrecision, _
                                                                             PostRoundDir, PostRoundPrecision, BackendName}), Single)
    End Function
    Function CSCalcHeight(windowset As AWindowset) As Single
    End Function

    Function CSCalcMinRaius() As Single
    End Function

    Function CSCalcRadius(windowset As AWindowset) As Single
    End Function

    Function CSCalcSide(windowset As AWindowset) As Single
    End Function

    Function CSEyebrowCalcRadius(windowset As AWindowset) As Single
    End Function

    Function CSEyebrowCalcHeight(windowset As AWindowset) As Single
    End Function
    Function CSGetRadiusfromWidth(windowset As AWindowset) As Single
    End Function
    Function CSGetShortSidefromWidth(windowset As AWindowset) As Single
    End Function
    ''' <summary>
    ''' Returns either a width or a tip-to-tip value, chosen by tiptotipType, for a bay or bow
    ''' windowset. The formula comes from windowset.WSID, the Angle Of Deflection (30 or 45 for
    ''' bays) and NumberWide. When a check fails or no formula matches, the function ends without a
    ''' Return statement, so VB returns the Single default of 0.
    ''' </summary>
    Function CSgetBayBowOverallWidth(windowset As AWindowset, tiptotipType As TipToTipTypes) As Single
        ' The flag starts True and is set to False by any failed check below. The calculation runs
        ' only while it stays True, so True here means the inputs passed.
        Dim overallwidthverificationFailed = True

        Try
            ' A Nothing windowset only clears the flag. The next line then dereferences it, and
            ' the Catch below handles the resulting exception, so the outcome is still False.
            If IsNothing(windowset) Then overallwidthverificationFailed = False
            If IsNothing(windowset.Dimensions("Overall Frame Width").Value) Then overallwidthverificationFailed = False
            If IsNothing(windowset.Dimensions("Angle Of Deflection").Value) Then overallwidthverificationFailed = False
            ' GrowSize must be True, otherwise no width is computed.
            If Not windowset.GrowSize Then overallwidthverificationFailed = False
            ' At least two windows are required because Windows(0) and Windows(1) are read below.
            If windowset.Windows.Count < 2 Then overallwidthverificationFailed = False
            For Each win As Window In windowset.Windows
                If IsNothing(win) Then
                    overallwidthverificationFailed = False

                    Exit For
                End If
                ' Every window, not only the first two, must have a Frame Width and Frame Height
                ' greater than 0. The loop stops at the first window that fails.
                If Not win.Dimensions("Frame Width").Value > 0 Then overallwidthverificationFailed = False
                If Not win.Dimensions("Frame Height").Value > 0 Then overallwidthverificationFailed = False

                If overallwidthverificationFailed = False Then Exit For
            Next
        Catch
            ' Any exception raised while reading the dimensions, such as a missing name or a
            ' Nothing object, counts as a failed check, so the caller gets 0 instead of an
            ' exception.
            overallwidthverificationFailed = False
        End Try


        If overallwidthverificationFailed = True Then

            Dim width1 As Double = 0
            Dim tiptotip As Double = 0
            Dim angle As Double = 0.017453292522222223       ' degree to radian conversion

            Dim leftSideWidthValue As Double
            Dim rightSideWidthValue As Double

            Dim OverallFrameWidthValue As Double

            ' Windows(0) supplies the width used for the angled sides and Windows(1) the other
            ' width. Only these two frame widths go into the formulas, whatever NumberWide is.
            leftSideWidthValue = windowset.Windows(0).Dimensions("Frame Width").Value
            rightSideWidthValue = windowset.Windows(1).Dimensions("Frame Width").Value
            OverallFrameWidthValue = windowset.Dimensions("Overall Frame Width").Value

            ' Bay branch. If this branch returns nothing, control continues to the IsBow test
            ' below rather than leaving the function.
            If IsBay(windowset) Then
                Select Case windowset.WSID
                    Case 1030, _
                         4030
                        If windowset.Dimensions("Angle Of Deflection").Value = 30 Then
                            ' Example: left 36, right 48, angle 30. Then 2 × 36 × Cos(30°) =
                            ' 62.3538, plus 48 plus 3.8228 gives width1 = 114.1766, and tiptotip =
                            ' 115.1766.
                            width1 = rightSideWidthValue + 3.8228 + (2 * (leftSideWidthValue * System.Math.Cos(30 * angle)))

                        ElseIf windowset.Dimensions("Angle Of Deflection").Value = 45 Then
                            width1 = rightSideWidthValue + 4.6404 + (2 * (leftSideWidthValue * System.Math.Cos(45 * angle)))
                        End If
                        ' This runs even when the angle is neither 30 nor 45. In that case width1
                        ' stays 0 and tiptotip becomes 1, so DimensionAngleSide falls through
                        ' while DimensionAngleSideDefault returns 1.
                        tiptotip = width1 + 1

                    Case 1240
                        If windowset.Dimensions("Angle Of Deflection").Value = 30 Then
                            ' This formula uses fixed multipliers with offsets added to each
                            ' width, instead of calling Cos like the 1030/4030 case.
                            width1 = (1.7320508 * (leftSideWidthValue + 0.99046738)) + (rightSideWidthValue + 1.98093477)

                        ElseIf windowset.Dimensions("Angle Of Deflection").Value = 45 Then
                            width1 = (1.4142136 * (leftSideWidthValue + 1.26852903)) + (rightSideWidthValue + 2.5370587)
                        End If
                        tiptotip = width1 + 1


                    Case 2030, 3030

                        If windowset.Dimensions("Angle Of Deflection").Value = 30 Then
                            width1 = rightSideWidthValue + 4.2786 + (2 * (leftSideWidthValue * System.Math.Cos(30 * angle)))
                        ElseIf windowset.Dimensions("Angle Of Deflection").Value = 45 Then
                            ' At 45 degrees, WSIDs 2030 and 3030 use the same expression as the
                            ' 1240 case at 45, while their 30-degree expression follows the Cos
                            ' pattern.
                            width1 = (1.4142136 * (leftSideWidthValue + 1.26852903)) + (rightSideWidthValue + 2.5370587)
                        End If
                        tiptotip = width1 + 1
                    Case 2240, 3240
                        If windowset.Dimensions("Angle Of Deflection").Value = 30 Then

                            width1 = 1.732050807 * (leftSideWidthValue + 1.17890344) + (rightSideWidthValue + 2.25780688)


                        ElseIf windowset.Dimensions("Angle Of Deflection").Value = 45 Then
                            width1 = 1.414213562 * (leftSideWidthValue + 1.795133520) + (rightSideWidthValue + 3.49026704)

                        End If
                        tiptotip = width1 + 1

                    Case 5240
                        If windowset.Dimensions("Angle Of Deflection").Value = 30 Then
                            ' Each width is reduced by 1.25 before scaling, and the angled term is
                            ' doubled. Tip-to-tip adds 0.5 here, not the 1 used by the earlier
                            ' WSIDs.
                            width1 = ((leftSideWidthValue - 1.25) * 0.866025404 + 2.72620509) * 2 + (rightSideWidthValue - 1.25)
                        ElseIf windowset.Dimensions("Angle Of Deflection").Value = 45 Then
                            width1 = ((leftSideWidthValue - 1.25) * 0.707106781 + 3.25437855) * 2 + (rightSideWidthValue - 1.25)
                        End If
                        tiptotip = width1 + 0.5

                    Case 5030
                        If windowset.Dimensions("Angle Of Deflection").Value = 30 Then
                            ' Without the parentheses used in the 5240 case the arithmetic is the
                            ' same, because the final subtraction applies only to
                            ' rightSideWidthValue anyway.
                            width1 = ((leftSideWidthValue - 1.25) * 0.866025404 + 2.72620509) * 2 + rightSideWidthValue - 1.25
                        ElseIf windowset.Dimensions("Angle Of Deflection").Value = 45 Then
                            width1 = ((leftSideWidthValue - 1.25) * 0.707106781 + 3.25437855) * 2 + rightSideWidthValue - 1.25
                        End If
                        tiptotip = width1 + 0.5

                    Case 11030

                        ' The angle is matched through Select Case, so values other than 30 or 45,
                        ' or a NumberWide outside 3–5, leave width1 at 0 and tiptotip at 0.5.
                        Select Case windowset.Dimensions("Angle Of Deflection").Value
                            Case 30
                                Select Case windowset.NumberWide
                                    Case 3, 4, 5
                                        width1 = rightSideWidthValue + 3.726186 + (2 * (leftSideWidthValue * Math.Cos(30 * angle)))
                                End Select

                            Case 45

                                Select Case windowset.NumberWide
                                    Case 3, 4, 5
                                        width1 = rightSideWidthValue + 5.062417 + (2 * (leftSideWidthValue * Math.Cos(45 * angle)))
                                End Select
                        End Select

                        tiptotip = width1 + 0.5

                    ' No formula is defined for 11080. Both values stay 0, nothing is returned in
                    ' the selection below, and control moves on to the bow test.
                    Case 11080

                    Case 11240
                        If windowset.Dimensions("Angle Of Deflection").Value = 30 Then
                            Select Case windowset.NumberWide
                                Case 3
                                    width1 = rightSideWidthValue + 3.726186 + 2 * (leftSideWidthValue * Math.Cos(30 * angle))
                                Case 4
                                    ' With four units the right width counts twice, plus 0.5; with
                                    ' five units it counts three times, plus 1. Example at 30
                                    ' degrees, right 30 and left 30: 60 + 0.5 + 3.726186 + 2 × 30
                                    ' × 0.8660254 gives 116.1875.
                                    width1 = rightSideWidthValue * 2 + 0.5 + 3.726186 + 2 * (leftSideWidthValue * Math.Cos(30 * angle))
                                Case 5
                                    width1 = rightSideWidthValue * 3 + 1 + 3.726186 + 2 * (leftSideWidthValue * Math.Cos(30 * angle))
                            End Select

                            ' tiptotip is set only inside a matched angle branch, so for 11240 any
                            ' other angle leaves both values at 0.
                            tiptotip = width1 + 0.5

                        ElseIf windowset.Dimensions("Angle Of Deflection").Value = 45 Then

                            Select Case windowset.NumberWide
                                Case 3
                                    width1 = rightSideWidthValue + 5.062417 + 2 * (leftSideWidthValue * Math.Cos(45 * angle))
                                Case 4
                                    width1 = rightSideWidthValue * 2 + 0.5 + 5.062417 + 2 * (leftSideWidthValue * Math.Cos(45 * angle))
                                Case 5
                                    width1 = rightSideWidthValue * 3 + 1 + 5.062417 + 2 * (leftSideWidthValue * Math.Cos(45 * angle))
                            End Select

                            tiptotip = width1 + 0.5
                        End If

                    Case 11430

                        Select Case windowset.Dimensions("Angle Of Deflection").Value
                            Case 30
                                Select Case windowset.NumberWide
                                    Case 3, 4, 5
                                        width1 = rightSideWidthValue + 3.726186 + (2 * (leftSideWidthValue * Math.Cos(30 * angle)))
                                End Select

                            Case 45

                                Select Case windowset.NumberWide
                                    Case 3, 4, 5
                                        width1 = rightSideWidthValue + 5.062417 + (2 * (leftSideWidthValue * Math.Cos(45 * angle)))
                                End Select
                        End Select

                        tiptotip = width1 + 0.5

                End Select

                ' The requested value is returned only when it is positive. A non-positive value,
                ' or any other tiptotipType, falls through to the bow test and then to the default
                ' 0.
                Select Case tiptotipType
                    Case TipToTipTypes.DimensionAngleSide
                        If (width1 > 0) Then
                            Return CType(width1, Single)
                        End If
                    Case TipToTipTypes.DimensionAngleSideDefault
                        If tiptotip > 0 Then Return CType(tiptotip, Single)
                End Select
            End If
            ' Bow branch. It is also reached after the bay branch whenever that branch returned
            ' nothing.
            If IsBow(windowset) Then
                Select Case windowset.WSID
                    Case 1245

                        Select Case windowset.NumberWide
                            Case 4
                                ' The bow formulas use only the Windows(0) width, multiplied by a
                                ' factor for the unit count and shifted by a constant.
                                ' rightSideWidthValue plays no part here.
                                tiptotip = leftSideWidthValue * 3.924241 + 3.152378629 + 0.01863189

                            Case 5
                                tiptotip = leftSideWidthValue * 4.849001 + 4.2913710499999995

                            Case 6
                                tiptotip = leftSideWidthValue * 5.736857 + 4.2651850499999995

                        End Select

                        ' width1 is derived by taking 1 from tiptotip. If NumberWide is not 4, 5
                        ' or 6, tiptotip stays 0 and width1 becomes -1, and both are then rejected
                        ' by the positive checks below.
                        width1 = tiptotip - 1
                    Case 2245, 3245
                        Select Case windowset.NumberWide
                            Case 4
                                ' Example: left 30 at four wide gives 30 × 3.924241 + 3.324788 =
                                ' 121.052018 for tiptotip, and width1 = 120.052018.
                                tiptotip = leftSideWidthValue * 3.924241 + 3.324788
                            Case 5
                                tiptotip = leftSideWidthValue * 4.849001 + 4.031829
                            Case 6
                                tiptotip = leftSideWidthValue * 5.736857 + 4.725323
                        End Select
                        width1 = tiptotip - 1
                    Case 5245
                        Select Case windowset.NumberWide
                            Case 4
                                ' Here the two widths get different offsets (0.125 and 0.063)
                                ' before scaling, and the sum is doubled.
                                tiptotip = ((leftSideWidthValue + 0.125) * 0.99691 + (leftSideWidthValue + 0.063) * 0.972 + 0.7628) * 2

                            Case 5
                                tiptotip = (((leftSideWidthValue / 2) + 0.125) + ((leftSideWidthValue + 0.125) * 0.987688) + ((leftSideWidthValue + 0.063) * 0.95105) + 1.009) * 2


                            Case 6
                                tiptotip = ((leftSideWidthValue + 0.125) * 0.996 + (leftSideWidthValue + 0.125) * 0.972 + (leftSideWidthValue + 0.063) * 0.923 + 1.25) * 2
                        End Select
                        ' In 5245 the width is 0.5 larger than tip-to-tip, the reverse of the
                        ' other bow WSIDs.
                        width1 = tiptotip + 0.5

                    Case 11245
                        Select Case windowset.NumberWide
                            Case 3
                                ' 11245 computes width1 first with Cos terms, and tiptotip is then
                                ' 0.5 smaller. A NumberWide outside 3–5 gives width1 = 0 and
                                ' tiptotip = -0.5, and both are rejected.
                                width1 = leftSideWidthValue + 1.524 + (2 * (leftSideWidthValue * Math.Cos(9 * angle)))


                            Case 4

                                width1 = (2.188) + (2 * (leftSideWidthValue * Math.Cos(4.5 * angle))) + (2 * (leftSideWidthValue * Math.Cos(13.5 * angle)))
                            Case 5
                                width1 = leftSideWidthValue + 2.837 + (2 * (leftSideWidthValue * Math.Cos(9 * angle))) + (2 * (leftSideWidthValue * Math.Cos(18 * angle)))

                        End Select
                        tiptotip = width1 - 0.5

                End Select

                ' This uses the same positive-value selection as the bay branch. If nothing is
                ' returned, the function ends and yields 0.
                Select Case tiptotipType
                    Case TipToTipTypes.DimensionAngleSide
                        If (width1 > 0) Then
                            Return CType(width1, Single)
                        End If
                    Case TipToTipTypes.DimensionAngleSideDefault
                        If tiptotip > 0 Then Return CType(tiptotip, Single)
                End Select

            End If
        End If

    End Function
    ''' <summary>
    ''' The target names for the lite counts carry a "ForApp" suffix, so they differ from these
    ''' override names.
    ''' </summary>
    Public Overrides Function GetNumberOfLites(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Return CType(RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "GetNumberOfLitesForApp", New Object() {unit, glass}), Single)
    End Function

    Public Overrides Function GetNumberOfLitesRectangle(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Return CType(RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "GetNumberOfLitesRectangleForApp", New Object() {unit, glass}), Single)
    End Function

    Public Overrides Function GetNumberOfLitesRadius(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Return CType(RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "GetNumberOfLitesRadiusForApp", New Object() {unit, glass}), Single)
    End Function

    Public Overrides Function GetNumberOfLitesSpoke(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Return CType(RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "GetNumberOfLitesSpokeForApp", New Object() {unit, glass}), Single)
    End Function

    Public Overrides Function GetNumberOfLitesSpider(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Return CType(RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "GetNumberOfLitesSpiderForApp", New Object() {unit, glass}), Single)
    End Function

    Public Overrides Function GetNumberOfLitesGothic(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Return CType(RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "GetNumberOfLitesGothicForApp", New Object() {unit, glass}), Single)
    End Function

    ''' <summary>
    ''' Ten arguments are passed in this positional order, including the data-access object and the
    ''' price identifiers, and the target must accept them in the same order.
    ''' </summary>
    Public Overrides Function DimensionalLookup(ByVal common As MIREVELCommon, ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As PricingVariableDimensions, ByVal BestFit As Boolean, ByVal RoundFirst As WeltaRia.Data.RoundFirst, ByVal PriceCode As String, ByVal PriceGroupID As Integer, ByVal PriceBookID As Integer, ByVal DataAccess As WeltaRia.Data.IDataAccess) As Single
        Return CType(RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "DimensionalLookupWithSpecifiedCommon", New Object() {common, unit, glass, dimset, _
                                                                             BestFit, RoundFirst, _
                                                                             PriceCode, PriceGroupID, _
                                                                             PriceBookID, DataAccess}), Single)
    End Function

    Public Overrides Function GetGlassName(ByVal Unit As AWindow, ByVal glass As Glass) As String
        Return CType(RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "GetGlassName", New Object() {Unit, glass}), String)
    End Function
    Public Overrides Function GetMullsToPrice(common As MIREVELCommon) As MullList
        Return CType(RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "GetMullsToPrice", New Object() {common}), MullList)
    End Function
    ''' <summary>
    ''' Any return value of the call is discarded, so the only effect is whatever the target does
    ''' with oParam.
    ''' </summary>
    Public Overrides Sub GetProductMatchDisplayProperties(oParam As GetProductMatchDisplayPropertiesParams)
        RunPKLibraryClassFunction(PKLib_PricingLibraryID, PKLib_PricingLibraryClassName, "GetProductMatchDisplayProperties", New Object() {oParam})
    End Sub
#End Region

#Region " Other P1 Functions "
    ''' <summary>
    ''' ApplyNomenclatureDimensions and UpdateNomenclatureDimensions go to the dimension-logic
    ''' library, not the question-filtering library.
    ''' </summary>
    Public Overrides Sub ApplyNomenclatureDimensions(ByVal args As ApplyNomenclatureDimensionsParameters)
        RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, "ApplyNomenclatureDimensions", New Object() {args})
    End Sub
    Public Overrides Sub UpdateNomenclatureDimensions(ByVal args As UpdateNomenclatureDimensionsParameters)
        RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, "UpdateNomenclatureDimensions", New Object() {args})
    End Sub
    Public Overrides Sub AllowEditToApplyGlobally(ByVal param As AllowEditToApplyGloballyParam)
        ' GetCurrentMethod().Name evaluates to "AllowEditToApplyGlobally", so renaming this
        ' override also changes which target method is called.
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, System.Reflection.MethodBase.GetCurrentMethod().Name, New Object() {param})
    End Sub

#End Region

#Region " IntelliSizing Library Functions "

#End Region

#Region " Price Code and Other Dimension Lookup "
    ''' <summary>
    ''' The PK-testing dimension calls below all pass a single parameter object and ignore any
    ''' return value.
    ''' </summary>
    Public Overrides Sub GetPKTestingCustomDimensions(ByVal args As CustomDimensionsParameters)
        RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, "GetPKTestingCustomDimensions", New Object() {args})
    End Sub

    Public Overrides Sub GetRequiredCustomDimensionAnswersForPKTesting(ByVal args As CustomDimensionRequiredAnswersParameters)
        RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, "GetRequiredCustomDimensionAnswersForPKTesting", New Object() {args})
    End Sub

    Public Overrides Sub ApplyFrameSizeForPKTesting(ByVal parameters As ApplyFrameSizeForPKTestingParams)
        RunPKLibraryClassFunction(PKLib_DimensionLogicLibraryID, PKLib_DimensionLogicLibraryClassName, "ApplyFrameSizeForPKTesting", New Object() {parameters})
    End Sub

    ''' <summary>
    ''' The result is cast back to the same parameter type that was passed in.
    ''' </summary>
    Public Overrides Function DefineOrderOfProductTreeNodes(args As OrderProductTreeNodesParams) As OrderProductTreeNodesParams
        Return CType(RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, _
                                      PKLib_InitialSetupLibraryClassName, _
                                      "DefineOrderOfProductTreeNodes", New Object() {args}), _
                                      OrderProductTreeNodesParams)
    End Function
#End Region

#Region "Question Filtering"

    Public Overrides Sub ClassifyNomenclatureQuestions(param As ClassifyNomenclatureQuestionsParams)
        ' The base implementation runs first, so the question-filtering library sees param after
        ' the base has processed it. Reversing the order would change what the library receives.
        MyBase.ClassifyNomenclatureQuestions(param)
        RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, System.Reflection.MethodBase.GetCurrentMethod().Name, New Object() {param})
    End Sub

    Public Overrides Function GetStepsForConfiguration(ByVal Params As GetStepsForConfigurationParams) As GetStepsForConfigurationResults
        ' The target name adds a "Rules" suffix, so it does not match this override's name.
        Return CType(RunPKLibraryClassFunction(PKLib_QuestionFilteringLibraryID, PKLib_QuestionFilteringLibraryClassName, "GetStepsForConfigurationRules", New Object() {Params}), GetStepsForConfigurationResults)
    End Function

#End Region
    Public Overrides Sub GetBuildMoreInfo(Params As BuildMoreParameters)
        ' As with ClassifyNomenclatureQuestions, the base runs before the initial-setup library,
        ' which receives Params after the base has handled it.
        MyBase.GetBuildMoreInfo(Params)
        RunPKLibraryClassFunction(PKLib_InitialSetupLibraryID, PKLib_InitialSetupLibraryClassName, "GetBuildMoreInfo", New Object() {Params})
    End Sub
End Class
