' Fits a window group's windowsets to a desired overall width and height taken from nomenclature
' answers during product search. DetermineNomenclatureDesiredSize turns those answers into sizes
' in backend units, or into stored or fixed defaults. The search routines then set call-size
' answers, custom call answers or overall frame dimensions on a windowset. After each change they
' call FillWindowsWrap so the windows recompute, then ask TestDesiredSize whether both sizes fall
' within the workflow tolerance. When sizes are within tolerance but hard limitations block the
' match, SetAndTestCustomSizes rounds custom sizes down by the manufacturer step and restores them
' if no match results. The code compiles only when VBC_VER is undefined or false.
#If Not VBC_VER Then
Imports WeltaRia.DataAccessInterface
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.ClassLibrary
Imports ZALDETIA.Windows.Shared

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region "Helper Functions For Subclasses"
    ''' <summary>
    ''' Outputs use -1 for "no value found" and -2 for "answered but unusable". The function returns
    ''' True only when both outputs end up positive. Everything depends on the first windowset
    ''' having a TipToTip Measurement Type dimension. Without it, both outputs stay -1 and False is
    ''' returned, even when ApplyDefaults is set.
    ''' </summary>
    Protected Function DetermineNomenclatureDesiredSize(ByVal args As ApplyNomenclatureDimensionsParameters, ByRef DesiredWidth As Single, ByRef DesiredHeight As Single) As Boolean
        DetermineNomenclatureDesiredSize = False
        DesiredWidth = -1
        DesiredHeight = -1
        Dim ttTypeDim As Dimension
        'Temporary Solution: Gets TT from first windowset
        Dim swBase As AWindowset = args.WindowGroup.WindowSets(0)
        ' Only WindowSets(0) is consulted, so the tip-to-tip type, backend unit, offsets and
        ' defaults below all come from the first windowset of the group.
        ttTypeDim = swBase.Dimensions("TipToTip Measurement Type")
        If ttTypeDim IsNot Nothing Then
            'Get the closest size from Table
            Dim WidthDim As Dimension = args.NomenclatureDimensions("Desired Width")
            Dim HeightDim As Dimension = args.NomenclatureDimensions("Desired Height")
            ' Both flags stay False when the backend already measures in the nomenclature's unit,
            ' so no conversion is applied. Otherwise exactly one flag is set, naming the unit the
            ' nomenclature values arrive in. A millimetre nomenclature is converted to inches, and
            ' any other nomenclature unit is converted from inches to millimetres.
            Dim nomDimIsInches As Boolean = False
            Dim nomDimIsMM As Boolean = False
            If swBase.DataAccess.BackendMeasurementType <> args.NomenclatureUnitOfMeasure Then
                nomDimIsMM = args.NomenclatureUnitOfMeasure = ManufacturerMeasurementTypes.mtMillimeters
                nomDimIsInches = Not nomDimIsMM
            End If

            ' Stays True unless SetWSMeasType fails while reporting a call-size type. When it is
            ' True, the size and default steps below run.
            Dim SucceededInDeterminingSize As Boolean = True

            'Call sizes
            Dim OverallSizeName As String = String.Empty
            ' With ApplyDefaults, "Frame Size" is passed to SetWSMeasType as the overall size
            ' name; otherwise an empty name is passed.
            If args.ApplyDefaults Then
                OverallSizeName = "Frame Size"
            End If
            Dim usesCallSizes As String = String.Empty
            Dim tipToTipTypeChanged As Boolean = False
            ' SetWSMeasType receives the first windowset and the nomenclature dimensions.
            ' Afterwards, usesCallSizes is read both as a failure signal and as the tip-to-tip
            ' type name used to look up offsets.
            Dim setMeasTypeSuccessful As Boolean = SetWSMeasType(swBase, args.NomenclatureDimensions, OverallSizeName, usesCallSizes, tipToTipTypeChanged)
            ' A failed SetWSMeasType only stops the size calculation when usesCallSizes came back
            ' non-empty. With it empty, the code carries on, so defaults can still be applied when
            ' no frame size is available.
            If Not setMeasTypeSuccessful Then
                If usesCallSizes <> String.Empty Then
                    'Failed on Setting an answer
                    SucceededInDeterminingSize = False
                End If
                'Frame size not available
            Else
                ' After a successful tip-to-tip change, that nomenclature dimension is taken off
                ' FailedDimensions so it is no longer reported as failed.
                If tipToTipTypeChanged Then
                    args.FailedDimensions.Remove(args.NomenclatureDimensions("TipToTip Measurement Type"))
                End If
            End If
            'Skip this if we cannot determine unit of measure from Nomenclature
            If SucceededInDeterminingSize Then
                Dim widthOffset As OffsetSettings
                ' assignedAttributes is only passed through to LoadNomenclatureDimensionDefault
                ' when width or height defaults are loaded.
                Dim assignedAttributes As System.Collections.Generic.List(Of System.Tuple(Of FullAttributeRecord, Integer)) = Nothing
                widthOffset = New OffsetSettings()
                ' The default-constructed OffsetSettings is kept only for "Frame Size". Any other
                ' value, including an empty usesCallSizes, goes through GetTipToTipOffsets.
                If usesCallSizes <> "Frame Size" Then
                    'Upsize for offset
                    widthOffset = GetTipToTipOffsets(swBase, SharedLibrary.GetTipToTipType(usesCallSizes))
                End If
                If WidthDim IsNot Nothing Then
                    'Get the actual Width
                    If Not WidthDim.IsNotAnswered(True) Then
                        ' Offsets are subtracted from the raw nomenclature value before any unit
                        ' conversion. Example: an answered width of 36 with left and right offsets
                        ' of 0.5 gives 35, which is then converted if one of the unit flags is
                        ' set.
                        DesiredWidth = WidthDim.Value - CSng(widthOffset.LeftSideOffset) - CSng(widthOffset.RightSideOffset)
                        If nomDimIsInches Then
                            DesiredWidth = GeneralMath.ConvertInchesToMillimeters(DesiredWidth)
                        ElseIf nomDimIsMM Then
                            DesiredWidth = GeneralMath.ConvertMillimetersToInches(DesiredWidth)
                        End If
                        ' A result of zero or less (offsets larger than the answer) or a value
                        ' rejected by ValidFreeNumericDimensionInput becomes -2. The default step
                        ' below only replaces -1, so it never overwrites a -2.
                        If DesiredWidth <= 0 OrElse Not ValidFreeNumericDimensionInput(DesiredWidth) Then
                            DesiredWidth = -2
                        End If
                    End If
                End If
                If HeightDim IsNot Nothing Then
                    'Get the actual Height
                    If Not HeightDim.IsNotAnswered(True) Then
                        ' Height reuses the same offset record as width, taking its bottom and top
                        ' sides instead of left and right.
                        DesiredHeight = HeightDim.Value - CSng(widthOffset.BottomOffset) - CSng(widthOffset.TopOffset)
                        If nomDimIsInches Then
                            DesiredHeight = GeneralMath.ConvertInchesToMillimeters(DesiredHeight)
                        ElseIf nomDimIsMM Then
                            DesiredHeight = GeneralMath.ConvertMillimetersToInches(DesiredHeight)
                        End If
                        If DesiredHeight <= 0 OrElse Not ValidFreeNumericDimensionInput(DesiredHeight) Then
                            DesiredHeight = -2
                        End If
                    End If
                End If
                ' Defaults apply only to a size still at -1, meaning the nomenclature dimension
                ' was missing or unanswered. The stored default is parsed with the invariant
                ' culture, so "40.5" reads the same under any locale. The parsed value is used as
                ' is, with no offset or unit conversion.
                If DesiredWidth = -1 AndAlso args.ApplyDefaults Then
                    Dim stringWidth As String = LoadNomenclatureDimensionDefault(swBase, "Desired Width", assignedAttributes)
                    Dim singleWidth As Single
                    If Not String.IsNullOrEmpty(stringWidth) AndAlso System.Single.TryParse(stringWidth, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, singleWidth) Then
                        DesiredWidth = singleWidth
                    Else
                        ' Used when no default is stored or it does not parse. Backends using
                        ' mtMillimeters get their own fallback values.
                        DesiredWidth = 40
                        If swBase.DataAccess.BackendMeasurementType = ManufacturerMeasurementTypes.mtMillimeters Then
                            DesiredWidth = 2000
                        End If
                    End If
                End If
                ' Height follows the same default rules as width, with fixed fallbacks of 60, or
                ' 3000 for a millimetre backend.
                If DesiredHeight = -1 AndAlso args.ApplyDefaults Then
                    Dim stringHeight As String = LoadNomenclatureDimensionDefault(swBase, "Desired Height", assignedAttributes)
                    Dim singleHeight As Single
                    If Not String.IsNullOrEmpty(stringHeight) AndAlso System.Single.TryParse(stringHeight, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, singleHeight) Then
                        DesiredHeight = singleHeight
                    Else
                        DesiredHeight = 60
                        If swBase.DataAccess.BackendMeasurementType = ManufacturerMeasurementTypes.mtMillimeters Then
                            DesiredHeight = 3000
                        End If
                    End If
                End If
            End If
        End If
        ' Both sizes must be positive for True. A -1, a -2, or a parsed default of zero or less
        ' gives False, while the ByRef outputs keep whatever was assigned.
        If DesiredWidth > 0 AndAlso DesiredHeight > 0 Then
            DetermineNomenclatureDesiredSize = True
        End If
    End Function
    ''' <summary>
    ''' Tests the Windowset to see if the Desired Size (or better) has been achieved
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <param name="DesiredWidth"></param>
    ''' <param name="DesiredHeight"></param>
    ''' <param name="wfSettings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function TestDesiredSize(ByVal SourceWindowset As AWindowset, ByVal DesiredWidth As Single, _
            ByVal DesiredHeight As Single, ByVal wfSettings As DimensionWorkflowSettingsTS, _
            Optional ByRef HitLimitations As Boolean = False) As Boolean
        'Determine percentage error
        Dim DimTolerance As Single = wfSettings.DesiredSizeTolerance
        ' These differences are computed but take no part in the decision below.
        Dim WidthError As Single = DesiredWidth - SourceWindowset.Width
        Dim HeightError As Single = DesiredHeight - SourceWindowset.Height
        ' Both axes must pass SharedLibrary's tolerance check against the workflow's
        ' DesiredSizeTolerance. A miss on either axis leaves the result False and HitLimitations
        ' untouched.
        If SharedLibrary.DesiredSizeToleranceValidation(DesiredWidth, SourceWindowset.Width, DimTolerance) = eDesiredSizeValidationResults.WithinTolerance _
            AndAlso SharedLibrary.DesiredSizeToleranceValidation(DesiredHeight, SourceWindowset.Height, DimTolerance) = eDesiredSizeValidationResults.WithinTolerance Then
            'Only if there are no Hard Limitations on the sizes we will determine a successful match
            If Not HasHardLimitationsDuringProductSearch(SourceWindowset.ParentWindowGroup) Then
                TestDesiredSize = True
            Else
                ' Within tolerance but blocked by hard limitations: the result stays False and
                ' HitLimitations is raised. Callers use that flag to decide whether to try custom
                ' sizes. The flag is never reset here, so callers start it at False.
                HitLimitations = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Searches door and sidelite call-width combinations until the windowset matches the desired
    ''' size, returning True on the first match. Phase one walks each standard door call and sizes
    ''' the sidelite or sidelites from the remaining width. It falls back to a custom sidelite call
    ''' and then to the Custom Opening Option. Phase two keeps a custom door call and walks the
    ''' sidelite calls instead. Answers set during the search, other than the Custom Opening Option,
    ''' stay on the windowset when False is returned.
    ''' </summary>
    Private Function SelectCallSizesForDoorSideliteProductSearch(ByVal args As ApplyNomenclatureDimensionsParameters, ByVal Door As AWindow, ByVal Sidelite As AWindow, ByVal RightSidelite As AWindow, ByVal DesiredWidth As Single, _
                        ByVal DesiredHeight As Single, ByVal ToleranceSearch As Boolean, ByVal wfSettings As DimensionWorkflowSettingsTS) As Boolean
        Dim MyWindowset As AWindowset = Door.ParentWindowset
        SelectCallSizesForDoorSideliteProductSearch = False
        ' Door and Sidelite are both required. RightSidelite is optional and, when given, is kept
        ' on the answer whose backend name matches the left sidelite's call.
        If Door IsNot Nothing AndAlso Sidelite IsNot Nothing Then
            'Get the Call Sizes + TT Type
            Dim dimDoorCallWidth As Dimension = Door.Dimensions("Call Width")
            Dim dimSideliteCallWidth As Dimension = Sidelite.Dimensions("Call Width")
            ' tt is the current tip-to-tip identifier of the door's windowset. It is used later
            ' for SetOverallDimension and SetWSMeasType.
            Dim tt As String = SharedLibrary.QnAHelpers.GetTipToTipIdentifierString(SharedLibrary.GetTipToTipType(Door.ParentWindowset))
            If dimDoorCallWidth IsNot Nothing AndAlso dimSideliteCallWidth IsNot Nothing Then
                Dim dimRightSideliteCallWidth As Dimension = Nothing
                If RightSidelite IsNot Nothing Then
                    dimRightSideliteCallWidth = RightSidelite.Dimensions("Call Width")
                End If
                ' The search runs when the door call width is visible and there is no right
                ' sidelite, or when the right sidelite has a visible call width. Otherwise it
                ' returns False without changing anything.
                Dim validCall As Boolean = dimDoorCallWidth.Visible AndAlso RightSidelite Is Nothing
                validCall = validCall OrElse (dimRightSideliteCallWidth IsNot Nothing AndAlso dimRightSideliteCallWidth.Visible)
                If Not validCall Then
                    Exit Function
                End If
                ' firstExactDoorAnswer ends up holding the last visible custom door call met in
                ' the loop. secondExactSideliteAnswer holds the last visible custom sidelite call.
                ' Both feed the fallback passes after the loop.
                Dim firstExactDoorAnswer As Answer = Nothing
                Dim secondExactSideliteAnswer As Answer = Nothing
                'Loop through all door call sizes
                'First cycle, look for exact matches
                For Each doorCall As Answer In dimDoorCallWidth.Answers
                    'If this door call is an exact match
                    If doorCall.Visible AndAlso Not doorCall.IsBlankAnswer Then
                        'Skip custom answers on Call Sizes
                        If Not SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(doorCall) Then
                            'Calculate the Width needed for the Sidelite given this call answer for the Door
                            'Set window to this call so we can approximate

                            'Answer should already be set
                            If dimDoorCallWidth.CurrentAnswer IsNot doorCall Then
                                ' FillWindowsWrap recomputes the units so Door.Width reflects the
                                ' new call before the remaining width is measured.
                                Door.TrackDimensionChange(dimDoorCallWidth, doorCall, AnsweredBy.System)
                                MyWindowset.FillWindowsWrap()
                            End If
                            ' The remaining width is the desired width minus the door's width and
                            ' every vertical mull, halved when there are two sidelites. Example:
                            ' desired 72, door 36 and one vertical mull of 1 give 35, or 17.5 for
                            ' each sidelite.
                            Dim DesiredRemainingWidth As Single = Me.GetRemainingUnitSize(MyWindowset, DesiredWidth, New AWindow() {Door}, False)
                            'If Right Sidelights are being calculated right now
                            ' Then split the size between the lights
                            If RightSidelite IsNot Nothing Then
                                DesiredRemainingWidth /= 2
                            End If
                            'Was a size found for the Sidelite for this given door call?
                            Dim sideCallAnswer As Answer = GetBestDimAnswer(dimSideliteCallWidth, DesiredRemainingWidth, wfSettings, True)
                            ' GetBestDimAnswer picks a sidelite call for that remaining width.
                            ' Nothing sends the code to the custom-sidelite branch for this door
                            ' call.
                            If sideCallAnswer IsNot Nothing Then
                                'Set the Sidelite to this
                                Sidelite.TrackDimensionChange(dimSideliteCallWidth, sideCallAnswer, AnsweredBy.System)
                                MyWindowset.FillWindowsWrap()
                                ' The right sidelite is only re-answered when its width differs
                                ' after the refill. It takes the answer with the left sidelite's
                                ' backend name; if there is none, it keeps its current call.
                                If RightSidelite IsNot Nothing AndAlso RightSidelite.Width <> Sidelite.Width Then
                                    'Try to set the Right one if it doesn't match by call
                                    Dim rightCallAnswer As Answer = dimRightSideliteCallWidth.Answers.Item(sideCallAnswer.BackendName)
                                    If rightCallAnswer IsNot Nothing Then
                                        RightSidelite.TrackDimensionChange(dimRightSideliteCallWidth, rightCallAnswer, AnsweredBy.System)
                                        MyWindowset.FillWindowsWrap()
                                    End If
                                End If
                                'Right Limited by DT?
                                If wfSettings.DesiredSizeTolerance >= (DesiredWidth - MyWindowset.Width) Then
                                    ' Height is only tried when the windowset is not narrower than
                                    ' desired by more than DesiredSizeTolerance. A windowset wider
                                    ' than desired makes the difference negative, so it passes
                                    ' whenever the tolerance is not negative.
                                    Dim CustomHeight As Boolean = False
                                    ' If the height cannot be set, or the test fails, the loop
                                    ' moves on to the next door call with these answers still
                                    ' applied.
                                    If SetHeightForProductSearch(MyWindowset, DesiredHeight, CustomHeight) Then
                                        If TestDesiredSize(MyWindowset, DesiredWidth, DesiredHeight, wfSettings) Then
                                            Return True
                                        End If
                                    End If
                                End If
                            Else
                                'No exact match for Sidelite call size
                                'Check for Custom sidelite answers we can later insert in place of the Exact Door Call
                                For Each sidelightesCall As Answer In dimSideliteCallWidth.Answers
                                    ' There is no Exit For here, so the last visible custom
                                    ' sidelite answer wins.
                                    If sidelightesCall.Visible AndAlso SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(sidelightesCall) Then
                                        secondExactSideliteAnswer = sidelightesCall
                                    End If
                                Next
                                If secondExactSideliteAnswer IsNot Nothing Then
                                    ' The custom sidelite call is set and mirrored on the right
                                    ' sidelite by backend name. The overall width is then forced
                                    ' to DesiredWidth through SetOverallDimension under the door
                                    ' windowset's tip-to-tip type.
                                    Sidelite.TrackDimensionChange(dimSideliteCallWidth, secondExactSideliteAnswer, AnsweredBy.System)
                                    'FIRST CUSTOM CHANGE
                                    MyWindowset.FillWindowsWrap()
                                    If RightSidelite IsNot Nothing Then
                                        Dim rightCallAnswer As Answer = dimRightSideliteCallWidth.Answers.Item(secondExactSideliteAnswer.BackendName)
                                        If rightCallAnswer IsNot Nothing Then
                                            RightSidelite.TrackDimensionChange(dimRightSideliteCallWidth, rightCallAnswer, AnsweredBy.System)
                                        End If
                                    End If
                                    'FIRST CUSTOM CHANGE
                                    Dim successfulFO As Boolean = SetOverallDimension(MyWindowset, DesiredWidth, tt, "Width")
                                    ' When the overall width cannot be set, the Custom Opening
                                    ' Option attempt below is skipped as well.
                                    If successfulFO Then
                                        Dim CustomHeight As Boolean = False
                                        Dim LimitedByDT As Boolean = False
                                        If SetHeightForProductSearch(MyWindowset, DesiredHeight, CustomHeight) AndAlso TestDesiredSize(MyWindowset, DesiredWidth, DesiredHeight, wfSettings, LimitedByDT) Then
                                            Return True
                                        End If
                                        ' LimitedByDT is only raised when the sizes were within
                                        ' tolerance but hard limits applied. Custom-size
                                        ' adjustment is then tried only if the caller passed
                                        ' ToleranceSearch.
                                        If LimitedByDT Then
                                            'Developer can specify to try more settings if the largest appropriate size would fail
                                            If ToleranceSearch Then
                                                If SetAndTestCustomSizes(MyWindowset, DesiredWidth, DesiredHeight, CustomHeight, wfSettings) Then
                                                    Return True
                                                End If
                                            End If
                                        End If
                                        ' Custom Opening Option: the first visible answer with
                                        ' FloatValue 1 is selected, and each visible sidelite call
                                        ' with a positive FloatValue is tried against it.
                                        ' Afterwards the first visible answer with FloatValue -1
                                        ' is selected again. If no such answer exists, the option
                                        ' stays on the FloatValue 1 answer.
                                        Dim customSelectDim As Dimension = MyWindowset.Dimensions("Custom Opening Option")
                                        If customSelectDim IsNot Nothing Then
                                            'Look for the custom sidelite
                                            Dim SelectAnswer As Answer = Nothing
                                            For Each customAnswer As Answer In customSelectDim.Answers
                                                If customAnswer.Visible AndAlso customAnswer.FloatValue = 1 Then
                                                    SelectAnswer = customAnswer
                                                    Exit For
                                                End If
                                            Next
                                            If SelectAnswer IsNot Nothing Then
                                                MyWindowset.TrackDimensionChange(customSelectDim, SelectAnswer, AnsweredBy.System)
                                                MyWindowset.FillWindowsWrap()
                                                'Loop through sidelite answers to find a Door Call Size to pair with the custom size
                                                For Each sideliteCallSize As Answer In dimSideliteCallWidth.Answers
                                                    If sideliteCallSize.Visible AndAlso sideliteCallSize.FloatValue > 0 Then
                                                        Sidelite.TrackDimensionChange(dimSideliteCallWidth, sideliteCallSize, AnsweredBy.System)
                                                        MyWindowset.FillWindowsWrap()
                                                        'Need to change right sidelite's call size too
                                                        If RightSidelite IsNot Nothing Then
                                                            'FIRST CUSTOM CHANGE
                                                            Dim sideRightCallWidth As Answer = dimRightSideliteCallWidth.Answers(sideliteCallSize.BackendName)
                                                            ' Unlike the earlier mirroring, the matching right
                                                            ' sidelite answer must also be visible before it is
                                                            ' applied.
                                                            If sideRightCallWidth IsNot Nothing AndAlso sideRightCallWidth.Visible Then
                                                                RightSidelite.TrackDimensionChange(dimRightSideliteCallWidth, sideRightCallWidth, AnsweredBy.System)
                                                                MyWindowset.FillWindowsWrap()
                                                            End If
                                                            'FIRST CUSTOM CHANGE
                                                        End If
                                                        'Test the sizes
                                                        If TestDesiredSize(MyWindowset, DesiredWidth, DesiredHeight, wfSettings) Then
                                                            Return True
                                                        End If
                                                    End If
                                                Next
                                                'NOW CHANGED BACK
                                                For Each customAnswer As Answer In customSelectDim.Answers
                                                    ' A match returns before this point, so the option
                                                    ' is only switched back after every sidelite call
                                                    ' has failed.
                                                    If customAnswer.Visible AndAlso customAnswer.FloatValue = -1 Then
                                                        MyWindowset.TrackDimensionChange(customSelectDim, customAnswer, AnsweredBy.System)
                                                        MyWindowset.FillWindowsWrap()
                                                        Exit For
                                                    End If
                                                Next
                                                'FIRST CUSTOM CHANGE REMOVED
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Custom door calls are not tried in this loop; they are only
                            ' remembered for the second phase.
                            firstExactDoorAnswer = doorCall
                        End If
                    End If
                Next
                'This code could not find the exact door call for making a match in one direct search
                'Allow a different workflow
                'This code could not find the size by searching for the exact door call sizes
                'Sacrifice Door call for a search with sidelite call 
                If firstExactDoorAnswer IsNot Nothing Then
                    ' Second phase: the door is pinned to the kept custom call. Each standard
                    ' sidelite call is then set on both sidelites. The height is set, the
                    ' measurement type is reapplied with tt, and the overall width is forced to
                    ' DesiredWidth before each test.
                    Door.TrackDimensionChange(dimDoorCallWidth, firstExactDoorAnswer, AnsweredBy.System)
                    Door.ParentWindowset.FillWindowsWrap()
                    For Each sideliteCall As Answer In dimSideliteCallWidth.Answers
                        If sideliteCall.Visible AndAlso Not sideliteCall.IsBlankAnswer Then
                            If Not SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(sideliteCall) Then
                                Sidelite.TrackDimensionChange(dimSideliteCallWidth, sideliteCall, AnsweredBy.System)
                                MyWindowset.FillWindowsWrap()
                                If RightSidelite IsNot Nothing Then
                                    Dim tryRightLiteCall As Answer = dimRightSideliteCallWidth.Answers.Item(sideliteCall.BackendName)
                                    ' The right sidelite is only changed when the matching answer
                                    ' is not already current, which avoids an extra refill.
                                    If tryRightLiteCall IsNot Nothing AndAlso dimRightSideliteCallWidth.CurrentAnswer IsNot tryRightLiteCall Then
                                        RightSidelite.TrackDimensionChange(dimRightSideliteCallWidth, tryRightLiteCall, AnsweredBy.System)
                                        MyWindowset.FillWindowsWrap()
                                    End If
                                End If
                                Dim CustomHeight As Boolean = False
                                If SetHeightForProductSearch(MyWindowset, DesiredHeight, CustomHeight) Then
                                    If Me.SetWSMeasType(MyWindowset, args.NomenclatureDimensions, tt, tt, False) Then
                                        Dim WidthSuccess As Boolean = SetOverallDimension(MyWindowset, DesiredWidth, tt, "Width")
                                        If WidthSuccess Then
                                            Dim LimitedByDT As Boolean = False
                                            If TestDesiredSize(MyWindowset, DesiredWidth, DesiredHeight, wfSettings, LimitedByDT) Then
                                                Return True
                                            ElseIf LimitedByDT Then
                                                ' Here custom-size adjustment runs on LimitedByDT
                                                ' without checking ToleranceSearch, unlike the first
                                                ' phase.
                                                If SetAndTestCustomSizes(MyWindowset, DesiredWidth, DesiredHeight, CustomHeight, wfSettings) Then
                                                    Return True
                                                End If
                                            End If

                                        End If
                                    End If
                                End If
                            Else
                                'Keep the custom sidelite call for the next search
                                secondExactSideliteAnswer = sideliteCall
                            End If
                        End If
                    Next
                    ' Last fallback: the kept custom sidelite call, from either phase, is applied
                    ' to both sidelites. Height, measurement type and overall width are then set
                    ' as in the loop above.
                    If secondExactSideliteAnswer IsNot Nothing Then
                        'We have no custom size for the Frame Size
                        'If we have custom call sizes, set W-O-H
                        Sidelite.TrackDimensionChange(dimSideliteCallWidth, secondExactSideliteAnswer, AnsweredBy.System)
                        MyWindowset.FillWindowsWrap()
                        If RightSidelite IsNot Nothing Then
                            Dim rightCallAnswer As Answer = dimRightSideliteCallWidth.Answers.Item(secondExactSideliteAnswer.BackendName)
                            If rightCallAnswer IsNot Nothing AndAlso dimRightSideliteCallWidth.CurrentAnswer IsNot rightCallAnswer Then
                                RightSidelite.TrackDimensionChange(dimRightSideliteCallWidth, rightCallAnswer, AnsweredBy.System)
                                MyWindowset.FillWindowsWrap()
                            End If
                        End If
                        Dim CustomHeight As Boolean = False
                        If SetHeightForProductSearch(MyWindowset, DesiredHeight, CustomHeight) Then
                            If Me.SetWSMeasType(MyWindowset, args.NomenclatureDimensions, tt, tt, False) AndAlso SetOverallDimension(MyWindowset, DesiredWidth, tt, "Width") Then
                                Dim defaultFrameWidth As Single = 0
                                Dim assignedAttributes As System.Collections.Generic.List(Of System.Tuple(Of FullAttributeRecord, Integer)) = Nothing
                                ' The door's Frame Width is set from the stored nomenclature
                                ' default, and StickyWidth is set on the door before the refill.
                                ' If that default is missing or does not parse, no test is made
                                ' and False is returned. A door without a Frame Width dimension is
                                ' still tested.
                                If System.Single.TryParse(Me.LoadNomenclatureDimensionDefault(MyWindowset, "Frame Width", assignedAttributes), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, defaultFrameWidth) Then
                                    Dim doorFrameWidthDim As Dimension = Door.Dimensions("Frame Width")
                                    If doorFrameWidthDim IsNot Nothing Then
                                        Door.TrackDimensionChange(doorFrameWidthDim, defaultFrameWidth, AnsweredBy.System)
                                        Door.StickyWidth = True
                                        MyWindowset.FillWindowsWrap()
                                    End If
                                    Dim LimitedByDT As Boolean = False
                                    If TestDesiredSize(MyWindowset, DesiredWidth, DesiredHeight, wfSettings, LimitedByDT) Then
                                        Return True
                                    ElseIf LimitedByDT Then
                                        ' No further fallback remains, so the custom-size result
                                        ' is returned directly.
                                        Return SetAndTestCustomSizes(MyWindowset, DesiredWidth, DesiredHeight, CustomHeight, wfSettings)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Gets the Remaining Unit Size by accounting for any mulls or already-determined unit sizes
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <param name="TotalSize"></param>
    ''' <param name="SetUnits"></param>
    ''' <param name="IsForHeight"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRemainingUnitSize(ByVal SourceWindowset As AWindowset, ByVal TotalSize As Single, ByVal SetUnits() As AWindow, ByVal IsForHeight As Boolean) As Single
        ' Starts from TotalSize and subtracts the height or width of each non-null unit. It then
        ' subtracts every mull running across that axis. The result can go to zero or below when
        ' the units already fill TotalSize.
        GetRemainingUnitSize = TotalSize
        For Each SetUnit As AWindow In SetUnits
            If SetUnit IsNot Nothing Then
                If IsForHeight Then
                    GetRemainingUnitSize -= SetUnit.Height
                Else
                    GetRemainingUnitSize -= SetUnit.Width
                End If
            End If
        Next
        For Each SetMull As Mull In SourceWindowset.mulls
            ' AndAlso binds tighter than OrElse, so this reads as (height and horizontal mull) or
            ' (width and vertical mull).
            If (IsForHeight AndAlso SetMull.MullOrientation = MullOrientations.Horizontal OrElse (Not IsForHeight AndAlso SetMull.MullOrientation = MullOrientations.Vertical)) Then
                'Subtract the relevant mulls
                GetRemainingUnitSize -= SetMull.Value
            End If
        Next
    End Function

    ''' <summary>
    ''' Tries to put each window's call-size dimension on a custom answer. If that works, it sets
    ''' the windowset's overall Width or Height to OverallSize and returns SetOverallDimension's
    ''' result. It returns False for a size of zero or less, an empty Windows collection, or a
    ''' window with a visible call dimension that cannot be made custom.
    ''' </summary>
    Public Overridable Function SetWindowToCustom(ByVal SourceWindowset As AWindowset, ByVal CallSizeDimName As String, ByVal OverallSize As Single) As Boolean
        SetWindowToCustom = False
        Dim IsCustom As Boolean = False
        If OverallSize > 0 Then
            For Each SetWindow As AWindow In SourceWindowset.Windows
                Dim WindowCallDim As Dimension = SetWindow.Dimensions(CallSizeDimName)
                If WindowCallDim IsNot Nothing AndAlso WindowCallDim.Visible Then
                    ' A window already on a custom answer counts as custom. Otherwise the first
                    ' visible answer that has a negative FloatValue and is custom is selected, and
                    ' the units are refilled.
                    If Not SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(WindowCallDim) Then
                        'Check for custom
                        For Each custCall As Answer In WindowCallDim.Answers
                            If custCall.Visible AndAlso custCall.FloatValue < 0 AndAlso SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(custCall) Then
                                'Set No Selection to apply custom
                                SetWindow.TrackDimensionChange(WindowCallDim, custCall, AnsweredBy.System)
                                SourceWindowset.FillWindowsWrap()
                                IsCustom = True
                                Exit For
                            End If
                        Next
                        ' If the window still is not custom, the whole attempt fails and later
                        ' windows are not visited. Earlier windows keep any custom answer already
                        ' set on them.
                        If Not SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(WindowCallDim) Then
                            IsCustom = False
                            Exit For
                        End If
                    Else
                        IsCustom = True
                    End If
                Else
                    ' A window without a visible call dimension ends the loop with IsCustom True,
                    ' so windows after it are never checked.
                    IsCustom = True
                    Exit For
                End If
            Next
            If IsCustom Then
                ' The overall size is set under the windowset's current tip-to-tip answer, or
                ' under "Frame Size" when that dimension is missing or its answer is blank.
                Dim tt As String = "Frame Size"
                Dim dimtt As Dimension = SourceWindowset.Dimensions("TipToTip Measurement Type")
                If dimtt IsNot Nothing AndAlso Not dimtt.CurrentAnswer.IsBlankAnswer Then
                    tt = dimtt.CurrentAnswerBackendName
                End If
                Dim FrameSizeDim As String = "Width"
                ' Only the exact name "Call Height" maps to the Height frame dimension; any other
                ' call-size name sets Width.
                If CallSizeDimName = "Call Height" Then
                    FrameSizeDim = "Height"
                End If
                SetWindowToCustom = SetOverallDimension(SourceWindowset, OverallSize, tt, FrameSizeDim)
            End If
        End If
    End Function

    ''' <summary>
    ''' Picks an overall width call within tolerance of the target width, then lets
    ''' SetWindowsetCallSizeDimension choose the height. UsesCallSizes is set to True only when the
    ''' width call dimension is visible; otherwise it is left as passed in. With no visible width
    ''' call dimension, no call answer is set and False is returned.
    ''' </summary>
    Protected Overridable Function SetWindowsetCallSizes(ByVal SourceWindowset As AWindowset, ByVal DesiredWidth As Single, _
                ByVal DesiredHeight As Single, ByRef UsesCallSizes As Boolean, ByVal wfSettings As DimensionWorkflowSettingsTS) As Boolean
        Dim SuccessfullySetWindowset As Boolean = False
        Dim CustomWidth As Single
        Dim CustomHeight As Single
        Dim CustomOpeningDim As Dimension = Nothing
        Dim WidthSizeDim As Dimension = Nothing
        Dim valid As Boolean = True
        Dim bestSortedAnswer As Answer = Nothing
        ' CustomWidth and CustomHeight are the targets that call answers are compared with.
        ' TestDesiredSize below still checks against the unadjusted desired sizes.
        CustomWidth = DesiredWidth
        CustomHeight = DesiredHeight
        'Determine if the Window uses call sizes
        GetOverallCallSizes(SourceWindowset, WidthSizeDim, CustomOpeningDim, valid)
        ' When GetOverallCallSizes reports the sizes as not valid, the windowset offsets are added
        ' to the targets. Example: a desired width of 36 with left and right offsets of 1 is
        ' matched against calls as 38.
        If Not valid Then
            'Subtract Offsets (just in case) if Customer had used Size
            Dim windowOffset As OffsetSettings = GetWindowsetOffsets(SourceWindowset, String.Empty)
            CustomWidth += CSng(windowOffset.LeftSideOffset) + CSng(windowOffset.RightSideOffset)
            CustomHeight += CSng(windowOffset.BottomOffset) + CSng(windowOffset.TopOffset)
        End If
        If WidthSizeDim IsNot Nothing AndAlso WidthSizeDim.Visible Then
            UsesCallSizes = True
            Dim LargestHeight As Boolean = False
            'Loop through answers and select the largest that can be set
            For Each sortedAnswer As Answer In WidthSizeDim.Answers
                'If the Sorted Call Answer Matches the Desired Width
                If sortedAnswer.Visible AndAlso sortedAnswer.FloatValue > 0 AndAlso SharedLibrary.DesiredSizeToleranceValidation(CustomWidth, sortedAnswer.FloatValue, wfSettings.DesiredSizeTolerance) = eDesiredSizeValidationResults.WithinTolerance Then
                    ' Each call within tolerance is applied in turn. The first one whose height
                    ' selection succeeds and whose windowset tests within tolerance ends the loop.
                    SourceWindowset.TrackDimensionChange(WidthSizeDim, sortedAnswer, AnsweredBy.System)
                    'The Tolerance will be included in the search for the Height
                    Dim successfulCallSelect As Boolean = SetWindowsetCallSizeDimension(SourceWindowset, CustomOpeningDim, CustomHeight, wfSettings.DesiredSizeTolerance, LargestHeight)
                    If TestDesiredSize(SourceWindowset, DesiredWidth, DesiredHeight, wfSettings) Then
                        'Window is Exact Match
                        If successfulCallSelect Then
                            SuccessfullySetWindowset = True
                            Exit For
                        ElseIf LargestHeight AndAlso (bestSortedAnswer Is Nothing OrElse sortedAnswer.FloatValue > bestSortedAnswer.FloatValue) Then
                            ' Among calls that test within tolerance with LargestHeight set but no
                            ' successful height selection, the one with the greatest FloatValue is
                            ' remembered.
                            bestSortedAnswer = sortedAnswer
                        End If
                    End If
                End If
            Next
            If Not SuccessfullySetWindowset Then
                If bestSortedAnswer IsNot Nothing Then
                    ' The remembered call is reapplied and counted as success without another
                    ' TestDesiredSize call.
                    SourceWindowset.TrackDimensionChange(WidthSizeDim, bestSortedAnswer, AnsweredBy.System)
                    SetWindowsetCallSizeDimension(SourceWindowset, CustomOpeningDim, CustomHeight, wfSettings.DesiredSizeTolerance, LargestHeight)
                    SuccessfullySetWindowset = True
                Else
                    'In this case, no Calls matched exactly
                    'Try setting a Custom Call then change the height
                    Dim customCalled As Boolean = False
                    ' No width call fitted: the first visible custom width answer is selected, and
                    ' the units are refilled before the height is chosen.
                    For Each CallSizeAnswer As Answer In WidthSizeDim.Answers
                        If CallSizeAnswer.Visible AndAlso SharedLibrary.QnAHelpers.DimensionAnswerIsCustom(CallSizeAnswer) Then
                            SourceWindowset.TrackDimensionChange(WidthSizeDim, CallSizeAnswer, AnsweredBy.System)
                            SourceWindowset.FillWindowsWrap()
                            customCalled = True
                            Exit For
                        End If
                    Next
                    If customCalled Then
                        'Try to Set the custom Height
                        'The Tolerance will be included in the search for the Height
                        Dim successfulCallSelect As Boolean = SetWindowsetCallSizeDimension(SourceWindowset, CustomOpeningDim, CustomHeight, wfSettings.DesiredSizeTolerance, LargestHeight)
                        'If there is an exact match or partial match for Custom Call
                        ' and Partial Height
                        If successfulCallSelect OrElse LargestHeight Then
                            Dim DimensionLimited As Boolean = False
                            ' A custom call that tests within tolerance but hits hard limits goes
                            ' to SetAndTestCustomSizes. LargestHeight decides whether the height
                            ' may also be adjusted there.
                            If TestDesiredSize(SourceWindowset, DesiredWidth, DesiredHeight, wfSettings, DimensionLimited) Then
                                SuccessfullySetWindowset = True
                            ElseIf DimensionLimited Then
                                'Developer can specify to try more settings if the largest appropriate size would fail
                                SuccessfullySetWindowset = SetAndTestCustomSizes(SourceWindowset, DesiredWidth, DesiredHeight, LargestHeight, wfSettings)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return SuccessfullySetWindowset
    End Function

    ''' <summary>
    ''' Sets Custom Call Sizes, tests for desired size, and removes custom settings if the settings cannot achieve a match
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <param name="DesiredWidth"></param>
    ''' <param name="DesiredHeight"></param>
    ''' <param name="CustomHeight"></param>
    ''' <param name="wfSettings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function SetAndTestCustomSizes(ByVal SourceWindowset As AWindowset, ByVal DesiredWidth As Single, _
                                ByVal DesiredHeight As Single, ByVal CustomHeight As Boolean, ByVal wfSettings As DimensionWorkflowSettingsTS) As Boolean
        ' Three tries in order: the current sizes, then width rounded down to fit, then height
        ' rounded down too (only with CustomHeight). Each later try runs only when the previous
        ' test hit hard limitations. If the first test simply misses tolerance, nothing is changed
        ' and False is returned.
        SetAndTestCustomSizes = False
        Dim HitCustomWidthSizeLimit As Boolean = False
        'Try to fit the Desired Width and Test the Size
        'Set Custom Width
        If TestDesiredSize(SourceWindowset, DesiredWidth, DesiredHeight, wfSettings, HitCustomWidthSizeLimit) Then
            SetAndTestCustomSizes = True
        ElseIf HitCustomWidthSizeLimit Then
            Me.AdjustCustomSizeToFit(SourceWindowset, DesiredWidth, "Width")
            If TestDesiredSize(SourceWindowset, DesiredWidth, DesiredHeight, wfSettings, HitCustomWidthSizeLimit) Then
                SetAndTestCustomSizes = True
            ElseIf HitCustomWidthSizeLimit Then
                If CustomHeight Then
                    'Set Custom Height
                    Me.AdjustCustomSizeToFit(SourceWindowset, DesiredHeight, "Height")
                    SetAndTestCustomSizes = TestDesiredSize(SourceWindowset, DesiredWidth, DesiredHeight, wfSettings)
                End If
            End If
            ' When an adjustment ran without a match, width is set back to DesiredWidth, and
            ' height too when CustomHeight is set. This keeps the windowset off the reduced sizes.
            If Not SetAndTestCustomSizes Then
                Me.ResetCustomSize(SourceWindowset, DesiredWidth, "Width")
                If CustomHeight Then
                    Me.ResetCustomSize(SourceWindowset, DesiredHeight, "Height")
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Sets the Custom Sizes on the Source Windowset
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <param name="DesiredSize">Desired Width/Height of the Window.</param>
    ''' <param name="DimType">The Frame Width or Frame Height Dimension type</param>
    ''' <returns>Boolean value denoting success or failure</returns>
    ''' <remarks>The Manufacturer Settings (Rounding and Maximum Size) will be factored into the Custom Size set</remarks>
    Private Function AdjustCustomSizeToFit(ByVal SourceWindowset As AWindowset, ByVal DesiredSize As Single, ByVal DimType As String) As Boolean
        AdjustCustomSizeToFit = False
        ' The windowset must have a TipToTip Measurement Type dimension, since its current answer
        ' is read without a Nothing check.
        Dim ttType As String = SourceWindowset.Dimensions("TipToTip Measurement Type").CurrentAnswerBackendName
        Dim Rounding As Single = 0
        Me.GetProductSearchDesiredSizeAdjustmentSettings(Rounding, 0.0F)
        ' Rounds DesiredSize downward to the manufacturer step read above. If rounding leaves the
        ' value unchanged, one more step is removed, so the set size drops below DesiredSize.
        ' Example: DesiredSize 36 with Rounding 0.5 stays 36 after rounding, so 35.5 is set. With
        ' Rounding 0, an unchanged value is set as is.
        Dim AdjustedSize As Single = CSng(SharedLibrary.MathHelpers.Round(DesiredSize, Rounding, GeneralMath.RoundDirection.Down))
        If AdjustedSize = DesiredSize Then
            AdjustedSize -= Rounding
        End If
        AdjustCustomSizeToFit = SetOverallDimension(SourceWindowset, AdjustedSize, ttType, DimType)
    End Function

    ''' <summary>
    ''' Sets the overall dimension straight back to DesiredSize under the current tip-to-tip type,
    ''' undoing AdjustCustomSizeToFit. The success result of SetOverallDimension is discarded.
    ''' </summary>
    Private Sub ResetCustomSize(ByVal SourceWindowset As AWindowset, ByVal DesiredSize As Single, ByVal DimType As String)
        Dim ttType As String = SourceWindowset.Dimensions("TipToTip Measurement Type").CurrentAnswerBackendName
        SetOverallDimension(SourceWindowset, DesiredSize, ttType, DimType)
    End Sub
#End Region


End Class
#End If
