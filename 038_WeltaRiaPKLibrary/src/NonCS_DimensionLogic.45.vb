' Derives bay, bow and corner-unit dimensions for a window configuration, and decides which
' dimension questions are visible, locked or answered by the system. Bay and bow add-ons come from
' summing offset objects built from the windowset. Bow distances come from trigonometry over the
' deflection angle and the windows or mulls on one side of the middle, doubled where the shape is
' symmetric. BayBowWindowsetDimensionFiltering reads the chosen dimensional entry type and the
' call-size mode, turns them into visibility and lock settings, and lets later steps override
' earlier ones. Corner-unit routines lock side and frame widths, lay out window X positions and
' recompute side widths, while overridable hooks with empty or trivial bodies let derived classes
' add offsets and test data.
Imports ZALDETIA.CommonLibrary
Imports System.Math
Imports WeltaRia
Imports System.Reflection


Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region " Bay-Bow Offsets / Adders "

    ''' <summary>
    ''' Returns True only for a non-null windowset configured as a bay. AndAlso checks for Nothing
    ''' first, so a missing windowset yields False without reading ProductConfiguration.
    ''' </summary>
    Private Function IsBay(ByVal windowset As AWindowset) As Boolean

        Return (Not windowset Is Nothing) AndAlso (windowset.ProductConfiguration = ProductConfigurations.Bay)

    End Function

    ' Finds the index that splits the windowset roughly into 2 halves
    Private Function GetBowMiddleIndex(ByVal windowset As AWindowset) As Integer

        ' Halves NumberWide and rounds up with no decimals, so 4 wide gives 2 and 5 wide gives 2.5
        ' rounded up to 3. Callers use the result as the first window index of the far half, or
        ' subtract one to get the first mull index of that half.
        Return GeneralMath.Round(windowset.NumberWide / 2, 0, GeneralMath.RoundDirection.Up)

    End Function

    ' DOESN'T WORK UNLESS NUMBER WIDE IS EVEN!!!!
    Private Function CalculateBowBasedDistance(ByRef windowset As AWindowset, ByRef sValue As Single, Optional ByRef bVertical As Boolean = True) As Single

        ' Sums the sine (vertical) or cosine (horizontal) component of sValue for each window from
        ' the middle index to the last, adding one deflection angle per window. With an even count
        ' the first window is tilted by half the angle: 4 wide gives windows 2 and 3 at angle/2
        ' and 3·angle/2. With 5 wide the loop starts at the full angle, so windows 3 and 4 sit at
        ' angle and 2·angle. A zero or negative sValue returns 0. Math.Sin and Math.Cos read the
        ' angle as radians.
        Dim vReturn As Single = 0

        If sValue > 0 Then

            Dim iMiddle As Integer = GetBowMiddleIndex(windowset)
            Dim iEnd As Integer = windowset.Windows.Count - 1
            Dim sAngle As Single = SharedLibrary.GetAngleofDeflection(windowset, True)
            Dim sDraftAngle As Single = sAngle
            If windowset.NumberWide Mod 2 = 0 Then
                sDraftAngle = sAngle / 2
            End If

            ' Starts at the Single default of 0 and gains one term per window in the far half.
            Dim sDistance As Single

            For iLoop As Integer = iMiddle To iEnd

                If bVertical Then
                    sDistance += sValue * Sin(sDraftAngle)
                Else
                    sDistance += sValue * Cos(sDraftAngle)
                End If

                sDraftAngle += sAngle

            Next

            vReturn = sDistance

        End If

        Return vReturn

    End Function

    ''' <summary>
    ''' The overall frame height add-on is the sum of the head, seat and custom offsets of a
    ''' BayBowHeightOffsets built for this windowset.
    ''' </summary>
    Private Function GetBayBowOverallFrameHeightAddons(ByVal windowset As AWindowset) As Single

        Dim vReturn As Single = 0

        Dim bayBowOffsets As BayBowHeightOffsets = New BayBowHeightOffsets(windowset)
        With bayBowOffsets
            vReturn += .HeadOffset
            vReturn += .SeatOffset
            vReturn += .CustomOffset
        End With

        Return vReturn

    End Function

#Region " Width "

    ''' <summary>
    ''' Sums six offsets of a BayBowWidthOffsets built for the windowset. Unlike the projection
    ''' add-on, jamb depth is not part of the width.
    ''' </summary>
    Private Function GetBayBowOverallFrameWidthAddons(ByRef windowset As AWindowset) As Single

        Dim vReturn As Single = 0

        ' Deal with joinery offsets
        Dim bayBowOffsets As BayBowWidthOffsets = New BayBowWidthOffsets(windowset)

        With bayBowOffsets
            vReturn += .BrickmouldDepth
            vReturn += .BrickmouldOffset
            vReturn += .BrickmouldOverhang
            vReturn += .FrameDepth
            vReturn += .JambOffset
            vReturn += .CustomOffset
        End With

        Return vReturn

    End Function

#End Region ' Width

#Region " Projection "

    ''' <summary>
    ''' Sums seven offsets of a BayBowProjectionOffsets, which is the same set as the width sum plus
    ''' JambDepth.
    ''' </summary>
    Private Function GetBayBowProjectionAddons(ByRef windowset As AWindowset) As Single

        Dim vReturn As Single = 0

        Dim bayBowOffsets As BayBowProjectionOffsets = New BayBowProjectionOffsets(windowset)

        With bayBowOffsets
            vReturn += .BrickmouldDepth
            vReturn += .BrickmouldOffset
            vReturn += .BrickmouldOverhang
            vReturn += .FrameDepth
            vReturn += .JambDepth
            vReturn += .JambOffset
            vReturn += .CustomOffset
        End With

        Return vReturn

    End Function

    ''' <summary>
    ''' This hook and the next two are overridable and do nothing here, so any extra height,
    ''' projection or width offset values for the given offsets object must come from a derived
    ''' class.
    ''' </summary>
    Public Overridable Sub BayBowHeightOffsetInitialization(ByVal windowset As AWindowset, ByVal offsets As BayBowHeightOffsets)

    End Sub

    Public Overridable Sub BayBowProjectionOffsetInitialization(ByVal windowset As AWindowset, ByVal offsets As BayBowProjectionOffsets)

    End Sub

    Public Overridable Sub BayBowWidthOffsetInitialization(ByVal windowset As AWindowset, ByVal offsets As BayBowWidthOffsets)

    End Sub

    ''' <summary>
    ''' Runs only for bays and bows and works in a fixed order. First it shows or hides the entry
    ''' type answers by configuration. Next it turns the current entry type into need-flags, then
    ''' makes each width, projection and angle dimension visible and locks it unless its flag is
    ''' set. Call-size mode runs last, so its locks and hides win over the Visible = True set just
    ''' before it.
    ''' </summary>
    Public Overridable Sub BayBowWindowsetDimensionFiltering(ByVal windowset As AWindowset)

        If Not IsBowOrBay(windowset) Then Exit Sub

        ' If this dimension is absent, the entry type string stays empty and Case Else runs. Every
        ' width, projection and angle dimension below then ends up locked.
        Dim mWindowsetDIEntryDimension As Dimension = windowset.Dimensions("Dimensional Entry Type")
        ' Set the conditions flags.
        ' Bay needs widths if...
        Dim bNeedsIndividualWidth As Boolean = False
        Dim bNeedsFlankerWidth As Boolean = False
        Dim bNeedsOverallWidth As Boolean = False
        Dim bNeedsCenterWidth As Boolean = False
        Dim bNeedsAngle As Boolean = False
        Dim bNeedsFlankerCenterOverallWidth As Boolean = False
        Dim bNeedsFlankerOverallProjectionWidth As Boolean = False
        Dim sDIEntryTypeAnswer As String = String.Empty

        ' Read before anything changes. It is True only when the tip-to-tip measurement type
        ' answer is Call Size, and it later overrides the entry-type locks.
        Dim bUsingCallWidth As Boolean = UsingCallWidth(windowset)

        ' Since we changed the Dimensional Entry Types for Bays only, we need to filter them separately to prevent additional Bay-Bow dimension logic in the DimensionFiltering method.
        If Not mWindowsetDIEntryDimension Is Nothing Then

            ' Invoking GrowSize() will update the Dimension availabilities and throw errors b/c mulls are not yet set.
            windowset.KeepGrowVisible = False

            ' Need to set visible = true and call this method twice due to a fix when the user has answered the Call Size question.
            ' If the CW dimension is locked and available, but the dimensional answer changes in this method, the value will not transfer.
            ' First pass is for the fix, second pass will turn off the relevant DIEntryType answers.
            mWindowsetDIEntryDimension.Visible = True

            ' Captured before the answer loop, so the entry type the user already chose drives the
            ' flags even if the loop then hides that answer.
            sDIEntryTypeAnswer = GetDimensionalEntryTypeAnswer(windowset)

            ' Toggle Dimensional Entry Type visibilities.
            Dim mDEAnswer As Answer

            ' Every answer is made visible first and then hidden by configuration, so an answer
            ' hidden for one configuration comes back when the configuration changes. For a bow
            ' only "Overall Width, Angle", "Individual Width, Angle" and any unlisted answers stay
            ' visible. For a bay those two are the ones hidden.
            For Each mDEAnswer In mWindowsetDIEntryDimension.Answers

                ' This should make it visible again, plus turn off any additional answers.
                mDEAnswer.Visible = True

                Select Case mDEAnswer.BackendName

                    Case "Flanker and Center Width, Angle", _
                        "Overall Width, Center Width, Angle", _
                        "Overall Width, Flanker Width, Angle", _
                        "Overall Width, Projection, Angle"


                        If windowset.ProductConfiguration = ProductConfigurations.Bow Then
                            mDEAnswer.Visible = False
                        End If

                    Case "Flanker, Center, Overall Width", _
                        "Overall, Flanker Width, Projection"

                        ' Check if custom angle answer is visible OR if it is not a value.  Hide the DI Type if neither are true, or if bow.
                        Dim mAngleDimension As Dimension = windowset.Dimensions("Angle Of Deflection")
                        ' If the angle dimension is missing, these two entry types stay visible
                        ' for a bay. If it exists, they stay visible only while it has a Custom-99
                        ' answer that is itself visible.
                        If Not IsNothing(mAngleDimension) Then
                            If Not mAngleDimension.Answers("Custom-99") Is Nothing Then
                                If Not mAngleDimension.Answers("Custom-99").Visible Then
                                    mDEAnswer.Visible = False
                                End If
                            Else
                                mDEAnswer.Visible = False
                            End If

                        End If

                        ' Bows never offer these two types, whatever the state of the custom
                        ' angle.
                        If mDEAnswer.Visible AndAlso windowset.ProductConfiguration = ProductConfigurations.Bow Then
                            mDEAnswer.Visible = False
                        End If


                    Case "Overall Width, Angle", _
                        "Individual Width, Angle"

                        If windowset.ProductConfiguration = ProductConfigurations.Bay Then
                            mDEAnswer.Visible = False
                        End If

                End Select

            Next

        End If

        If windowset.ProductConfiguration = ProductConfigurations.Bow Then

            Dim mCallWidthDimension As Dimension = windowset.Dimensions("Use Call Size for Flankers")

            If Not mCallWidthDimension Is Nothing Then
                ' Always set visible to false when Bow.
                mCallWidthDimension.Visible = False

            End If

        End If

        ' Now, we set the Locked properties based on the Dimensional Entry Types.
        Select Case sDIEntryTypeAnswer

            ' Each entry type names the values the user enters, and the flags unlock exactly
            ' those. "X" is handled like "Overall Width, Angle". The two types without an angle
            ' leave bNeedsAngle False. Both of them set bNeedsFlankerCenterOverallWidth, which
            ' forces Angle Of Deflection to Custom-99 further down.
            Case "Individual Width, Angle"
                bNeedsIndividualWidth = True
                bNeedsAngle = True

            Case "Overall Width, Angle", "X"
                bNeedsOverallWidth = True
                bNeedsAngle = True

            Case "Flanker and Center Width, Angle"
                bNeedsFlankerWidth = True
                bNeedsCenterWidth = True
                bNeedsAngle = True

            Case "Overall Width, Center Width, Angle"
                bNeedsOverallWidth = True
                bNeedsCenterWidth = True
                bNeedsAngle = True

            Case "Overall Width, Flanker Width, Angle"
                bNeedsOverallWidth = True
                bNeedsFlankerWidth = True
                bNeedsAngle = True

            Case "Flanker, Center, Overall Width"
                bNeedsOverallWidth = True
                bNeedsFlankerWidth = True
                bNeedsCenterWidth = True
                bNeedsFlankerCenterOverallWidth = True

            Case "Overall, Flanker Width, Projection"
                bNeedsOverallWidth = True
                bNeedsFlankerWidth = True
                bNeedsFlankerOverallProjectionWidth = True
                bNeedsFlankerCenterOverallWidth = True

            Case "Overall Width, Projection, Angle"
                bNeedsOverallWidth = True
                bNeedsFlankerOverallProjectionWidth = True
                bNeedsAngle = True

            ' An empty or unknown entry type leaves every flag False, so all the dimensions below
            ' are shown but locked.
            Case Else
                ' Do nothing


        End Select

        ' Set the locks based on the Dimensional Entry Type flags.
        Dim mDimension As Dimension

        ' Individual Widths
        mDimension = windowset.Dimensions("Individual Frame Width")
        ' Each dimension is shown and locked unless its flag is set. For example, "Overall Width,
        ' Center Width, Angle" leaves Overall Frame Width, Center Frame Width and Angle Of
        ' Deflection editable, and locks Individual Frame Width, Flanker Frame Width and
        ' Projection.
        If Not IsNothing(mDimension) Then
            mDimension.Visible = True
            mDimension.Locked = Not bNeedsIndividualWidth
        End If

        ' Flanker Widths
        mDimension = windowset.Dimensions("Flanker Frame Width")
        If Not IsNothing(mDimension) Then
            mDimension.Visible = True
            mDimension.Locked = Not bNeedsFlankerWidth
        End If

        ' Center Widths
        mDimension = windowset.Dimensions("Center Frame Width")
        If Not IsNothing(mDimension) Then
            mDimension.Visible = True
            mDimension.Locked = Not bNeedsCenterWidth
        End If

        ' Overall Width
        mDimension = windowset.Dimensions("Overall Frame Width")
        If Not IsNothing(mDimension) Then
            mDimension.Visible = True
            mDimension.Locked = Not bNeedsOverallWidth
        End If

        ' Projection
        mDimension = windowset.Dimensions("Projection")
        ' Projection becomes editable only for the two entry types whose names include Projection.
        If Not IsNothing(mDimension) Then
            mDimension.Visible = True
            mDimension.Locked = Not bNeedsFlankerOverallProjectionWidth
        End If

        ' Angle of Deflection
        mDimension = windowset.Dimensions("Angle Of Deflection")
        ' The Custom-99 answer is set by the system even though the angle is locked. Locking
        ' limits the user, not this call.
        If Not IsNothing(mDimension) Then
            mDimension.Visible = True
            mDimension.Locked = Not bNeedsAngle
            ' Set the angle of deflection to its "custom" answer is using 'flanker, center, overall'
            If bNeedsFlankerCenterOverallWidth AndAlso Not mDimension.Answers("Custom-99") Is Nothing Then mDimension.SetCurrentAnswerAndAnsweredBy(mDimension.Answers("Custom-99"), AnsweredBy.System)
        End If

        ' Custom Angle of deflection
        mDimension = windowset.Dimensions("Custom Angle Of Deflection")
        ' Visibility is left to ApplyCustomAngleVisibility. Only the lock is decided here, using
        ' the same angle flag as the standard angle.
        If Not IsNothing(mDimension) Then
            ApplyCustomAngleVisibility(windowset)
            mDimension.Locked = Not bNeedsAngle
        End If

        ' No overall window sizes for bow/bays.
        mDimension = windowset.Dimensions("Overall Opening Width")
        If Not mDimension Is Nothing Then
            mDimension.Visible = False
        End If

        mDimension = windowset.Dimensions("Overall Opening Height")
        If Not mDimension Is Nothing Then
            mDimension.Visible = False
        End If

        ' Deal with Call Size
        If bUsingCallWidth Then

            ' In call-size mode the overall frame width and height become read-only, and the entry
            ' type and per-section width questions are hidden. This replaces the Visible = True
            ' values set above.
            mDimension = windowset.Dimensions("Overall Frame Width")
            If Not mDimension Is Nothing Then mDimension.Locked = True

            mDimension = windowset.Dimensions("Overall Frame Height")
            If Not mDimension Is Nothing Then mDimension.Locked = True

            mDimension = windowset.Dimensions("Dimensional Entry Type")
            If Not mDimension Is Nothing Then mDimension.Visible = False

            mDimension = windowset.Dimensions("Center Frame Width")
            If Not mDimension Is Nothing Then mDimension.Visible = False

            mDimension = windowset.Dimensions("Flanker Frame Width")
            If Not mDimension Is Nothing Then mDimension.Visible = False

            mDimension = windowset.Dimensions("Individual Frame Width")
            If Not mDimension Is Nothing Then mDimension.Visible = False

        Else

            ' Without call size, the overall height becomes editable. Each sub-window's frame and
            ' call sizes are locked, and its call sizes are switched by the system to their Custom
            ' answer when the dimension has one.
            mDimension = windowset.Dimensions("Overall Frame Height")
            If Not mDimension Is Nothing Then mDimension.Locked = False

            ' Lock the sub-window Frame/Call Sizes
            Dim mWindow As AWindow

            For Each mWindow In windowset.Windows

                mDimension = mWindow.Dimensions("Frame Width")
                If Not mDimension Is Nothing Then mDimension.Locked = True

                mDimension = mWindow.Dimensions("Call Width")
                If Not mDimension Is Nothing Then

                    mDimension.Locked = True

                    ' When no Custom answer exists, the call width keeps its current answer and is
                    ' only locked.
                    Dim testAnswer As Answer = mDimension.Answers("Custom")
                    If Not IsNothing(testAnswer) Then

                        mDimension.SetCurrentAnswerAndAnsweredBy(testAnswer, AnsweredBy.System)
                    End If
                End If

                mDimension = mWindow.Dimensions("Frame Height")
                If Not mDimension Is Nothing Then mDimension.Locked = True

                mDimension = mWindow.Dimensions("Call Height")
                If Not mDimension Is Nothing Then

                    mDimension.Locked = True

                    Dim testAnswer As Answer = mDimension.Answers("Custom")
                    If Not IsNothing(testAnswer) Then

                        mDimension.SetCurrentAnswerAndAnsweredBy(testAnswer, AnsweredBy.System)
                    End If

                End If
            Next

        End If

    End Sub

#End Region ' Projection

#Region " Angle of Deflection "

    ' Use for Angle of Deflection and any joinery heights.
    Public Overridable Function CalculateBayBowMullOffsets(ByVal windowset As AWindowset) As Single

        ' For a bay, returns the sum of the horizontal mull values; vertical mulls are ignored.
        ' For a bow, adds the horizontal span of the mulls on one side of the middle and doubles
        ' it, treating the two halves as mirror images. Any other configuration returns 0.
        Dim vReturn As Single = 0

        ' Need to differentiate between Bay and Bows
        If IsBay(windowset) Then

            Dim mMull As Mull

            For Each mMull In windowset.mulls
                If mMull.MullOrientation = MullOrientations.Horizontal Then
                    vReturn += mMull.Value
                End If
            Next

        ElseIf IsBow(windowset) Then

            Dim vAngle As Single = SharedLibrary.GetAngleofDeflection(windowset, True)
            Dim vAngleDraft As Single = vAngle

            Dim bIsBowOrBayEven As Boolean = (windowset.NumberWide Mod 2 = 0)

            Dim sFrameWidth As Single = windowset.Dimensions.GetDimensionValue("Individual Frame Width")

            ' The middle window index minus one is the first mull of the far half: 3 wide gives
            ' mull 1, 4 wide gives mull 1, and 5 wide gives mull 2.
            Dim iLoopStart As Integer = GetBowMiddleIndex(windowset) - 1
            Dim iLoopEnd As Integer = windowset.mulls.Count - 1

            Dim sResult As Single

            ' With an odd count, the first far mull sits half an angle off the centre line. With
            ' an even count, the mull at the start index lies on the centre line. Half its value
            ' is taken with no cosine so that doubling restores its full width, and the next mull
            ' starts at the full angle.
            If Not bIsBowOrBayEven Then
                vAngleDraft = vAngle / 2
            Else
                sResult = (windowset.mulls(iLoopStart).Value / 2)
                iLoopStart += 1
            End If

            ' For example, 4 wide with mulls 0 to 2 of value m starts at mull 1: m/2 +
            ' m·cos(angle), doubled to m + 2m·cos(angle). 5 wide with mulls 0 to 3 starts at mull
            ' 2: m·cos(angle/2) + m·cos(1.5·angle), then doubled.
            For x As Integer = iLoopStart To iLoopEnd

                sResult = sResult + (windowset.mulls(x).Value * Cos(vAngleDraft))
                vAngleDraft = vAngleDraft + vAngle

            Next

            vReturn = (sResult * 2)

        End If

        Return vReturn

    End Function

#End Region ' Angle of Deflection

#Region " Action Method "

    ' Offset Dimension access methods - OVERRIDE IF NEED ARISES
    Public Overridable Function GetBayBowHeadBoardThickness(ByVal sourceWindowset As AWindowset) As Single

        ' Both thickness getters pass straight to GetBayBowHeightOffset with the matching offset
        ' type. A derived class can override either one to supply another value.
        Return GetBayBowHeightOffset(sourceWindowset, BayBowHeightOffsetTypes.HeadBoard)

    End Function

    Public Overridable Function GetBayBowSeatBoardThickness(ByVal sourceWindowset As AWindowset) As Single

        Return GetBayBowHeightOffset(sourceWindowset, BayBowHeightOffsetTypes.SeatBoard)

    End Function

#End Region ' Action Methods

#End Region ' Bay-Bow Offsets / Adders

#Region " RealWorld Dimensions "

    ''' <summary>
    ''' Treats a window as using call width when its Call Width dimension is visible or its common
    ''' logic value is Custom. A window without that dimension returns False.
    ''' </summary>
    Protected Overridable Function UsingCallWidth(ByVal window As AWindow) As Boolean

        Dim retVal As Boolean = False
        Dim callWidth As Dimension = window.Dimensions("Call Width")

        If Not callWidth Is Nothing Then
            If callWidth.Visible OrElse callWidth.CommonLogicValue = CommonLogicValues.Custom Then
                retVal = True
            End If
        End If

        Return retVal

    End Function

    ''' <summary>
    ''' The windowset overload looks only at the tip-to-tip measurement type. It returns True only
    ''' when the current answer's backend name is exactly "Call Size", and False when that dimension
    ''' is missing.
    ''' </summary>
    Protected Overridable Function UsingCallWidth(ByVal windowset As AWindowset) As Boolean

        Dim bReturn As Boolean = False
        Dim wsTipToTipDimension As Dimension = windowset.Dimensions("TipToTip Measurement Type")

        If Not IsNothing(wsTipToTipDimension) Then
            If wsTipToTipDimension.CurrentAnswerBackendName = "Call Size" Then
                bReturn = True
            End If
        End If

        Return bReturn

    End Function

    ''' <summary>
    ''' Empty overridable hooks for test data. The base class adds no custom dimensions and no
    ''' required answers.
    ''' </summary>
    Public Overridable Sub GetPKTestingCustomDimensions(ByVal args As CustomDimensionsParameters)

    End Sub

    Public Overridable Sub GetRequiredCustomDimensionAnswersForPKTesting(ByVal args As CustomDimensionRequiredAnswersParameters)


    End Sub

    ''' <summary>
    ''' Pushes one test frame size into the target windowset and the target window, with each change
    ''' tracked as answered by the system. Call-size and standard-size dimensions get their custom
    ''' answer, while frame and rough-opening dimensions get the width or height values directly.
    ''' </summary>
    Public Sub ApplyFrameSizeForPKTesting(ByVal parameters As ApplyFrameSizeForPKTestingParams)

        Dim windowset As AWindowset = parameters.TargetWindowset
        Dim frameWidthToApply As Single = parameters.FrameWidthToApply
        Dim frameHeightToApply As Single = parameters.FrameHeightToApply

        For Each dimension As Dimension In windowset.Dimensions

            Select Case dimension.BackendName

                Case "Overall Call Width", "Overall Call Height", "Standard Rough Opening Width", "Standard Overall Frame Width", _
                    "Standard Rough Opening Height", "Standard Overall Frame Height"
                    Dim callSizeAnswer As Answer = GetCustomCallSizeAnswer(dimension, Nothing, windowset)
                    ' When GetCustomCallSizeAnswer finds neither custom answer, the dimension is
                    ' left unchanged.
                    If Not callSizeAnswer Is Nothing Then windowset.TrackDimensionChange(dimension, callSizeAnswer, AnsweredBy.System)

                Case "Overall Frame Width", "RO Width"
                    windowset.TrackDimensionChange(dimension, frameWidthToApply, AnsweredBy.System)

                Case "Overall Frame Height", "RO Height"
                    windowset.TrackDimensionChange(dimension, frameHeightToApply, AnsweredBy.System)

                Case Else

            End Select
        Next

        Dim window As AWindow = parameters.TargetWindow

        ' Each window dimension passes through two independent Select blocks, so one dimension can
        ' be changed twice. A Call Width whose measurement kind is Width first gets the raw width
        ' and then its custom answer, so the custom answer is the final change.
        For Each dimension As Dimension In window.Dimensions

            Select Case dimension.MeasurementKind

                Case MeasurementTypes.Width
                    window.TrackDimensionChange(dimension, frameWidthToApply, AnsweredBy.System)

                Case MeasurementTypes.Height
                    window.TrackDimensionChange(dimension, frameHeightToApply, AnsweredBy.System)

                Case Else

            End Select

            Select Case dimension.BackendName

                Case "Call Width", "Call Height"
                    Dim callSizeAnswer As Answer = GetCustomCallSizeAnswer(dimension, window, Nothing)
                    If Not callSizeAnswer Is Nothing Then window.TrackDimensionChange(dimension, callSizeAnswer, AnsweredBy.System)

                Case "Frame Width", "Opening Width", "Slab Width"
                    window.TrackDimensionChange(dimension, frameWidthToApply, AnsweredBy.System)

                Case "Frame Height", "Opening Height", "Slab Height"
                    window.TrackDimensionChange(dimension, frameHeightToApply, AnsweredBy.System)

                Case Else

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Prefers the "Custom-99" answer and falls back to "Custom". It returns Nothing when the
    ''' dimension has neither, which callers check before applying the result.
    ''' </summary>
    Public Overridable Function GetCustomCallSizeAnswer(ByVal sourceDimension As Dimension, ByVal sourceWindow As AWindow, ByVal sourceWindowset As AWindowset) As Answer

        ' If the override of this module is not fired, or returns a NULL answer, use the Standard Custom Answer
        Dim vReturn As Answer

        vReturn = sourceDimension.Answers("Custom-99")
        If vReturn Is Nothing Then vReturn = sourceDimension.Answers("Custom")

        Return vReturn

    End Function

#Region " Corner Unit "

    ''' <summary>
    ''' Acts only on windows inside a corner unit. Their location is always shown and locked. When
    ''' the window is the only one on its side, its frame width is editable only if the windowset
    ''' grows or measures tip-to-tip by call.
    ''' </summary>
    Private Sub FilterCornerUnitWindowDimensions(ByVal SourceWindow As AWindow)

        If Not SourceWindow Is Nothing Then
            If SourceWindow.ProductConfiguration = ProductConfigurations.CornerUnit Then

                ' Properly set the readonly state of the Corner Unit Dimensions
                Dim sourceWindowset As AWindowset = SourceWindow.ParentWindowset
                Dim targetWindowDimension As Dimension
                Dim CurrentCountofUnitsWithSameSide As Integer
                Dim SourceWindowSide As Integer

                ' Set the Corner Unit Side to readonly
                targetWindowDimension = SourceWindow.Dimensions("Corner Unit Location")
                If Not targetWindowDimension Is Nothing Then
                    targetWindowDimension.Visible = True
                    targetWindowDimension.Locked = True
                End If

                ' Loop through the windows/windowsets and find the other sides & how many there are in total...
                CurrentCountofUnitsWithSameSide = 0
                SourceWindowSide = 0

                ' Get the current side of the source window
                targetWindowDimension = SourceWindow.Dimensions("Corner Unit Location")
                If Not targetWindowDimension Is Nothing Then
                    ' A window without a location dimension keeps side 0, which also matches other
                    ' windows that lack the dimension.
                    SourceWindowSide = Convert.ToInt32(targetWindowDimension.Value)
                End If

                ' Side counting runs only when the corner unit holds more than one window.
                If Not sourceWindowset Is Nothing AndAlso Not sourceWindowset.Windows Is Nothing AndAlso sourceWindowset.Windows.Count > 1 Then

                    ' The count includes the source window itself when it is in the list. For
                    ' example, with sides 1, 1 and 2, the side-2 window counts 1, while either
                    ' side-1 window reaches 2 and stops early.
                    For Each tempWindow As AWindow In sourceWindowset.Windows
                        targetWindowDimension = tempWindow.Dimensions("Corner Unit Location")
                        If SourceWindowSide = If(targetWindowDimension Is Nothing, 0, Convert.ToInt32(targetWindowDimension.Value)) Then
                            CurrentCountofUnitsWithSameSide += 1
                        End If

                        ' Get out as soon as we find another source window with the same side
                        If CurrentCountofUnitsWithSameSide > 1 Then
                            Exit For
                        End If

                    Next

                    'This should be the case for 1-Wide corners.
                    If CurrentCountofUnitsWithSameSide = 1 Then

                        targetWindowDimension = SourceWindow.Dimensions("Frame Width")
                        If Not targetWindowDimension Is Nothing Then

                            ' Frame Width is unlocked when GrowSize is set or the tip-to-tip type
                            ' is Call, and locked otherwise. With two or more windows on the same
                            ' side its lock is left unchanged.
                            targetWindowDimension.Locked = Not (sourceWindowset.GrowSize OrElse GetTipToTipType(sourceWindowset.Dimensions("TipToTip Measurement Type")) = TipToTipTypes.Call)

                        End If

                    End If

                End If ' (no windows in the corner unit - either the unit itself is a window or it doesn't have windows added to it yet)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Passes the windowset's GrowSize and the two side widths and the overall tip-to-tip width to
    ''' SetWindowsetDimensionAvailabilityStandard. The last argument is True for the side widths and
    ''' False for the overall width.
    ''' </summary>
    Private Sub FilterCornerUnitTipToTipDimensions(ByVal SourceWindowset As AWindowset)

        If Not SourceWindowset Is Nothing Then
            If SourceWindowset.ProductConfiguration = ProductConfigurations.CornerUnit Then

                Dim bIsMeasureByTTiP As Boolean = IsWindowsetMeasuringByTipToTip(SourceWindowset)

                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, False, SourceWindowset.Dimensions("TipToTip Side 1 Width"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, False, SourceWindowset.Dimensions("TipToTip Side 2 Width"), True)
                SetWindowsetDimensionAvailabilityStandard(SourceWindowset.GrowSize, False, SourceWindowset.Dimensions("TipToTip Width"), False)

            End If
        End If

    End Sub

    ''' <summary>
    ''' For corner units, hides the overall frame width and shows the custom corner angle only when
    ''' it is chosen. Both side widths are locked whenever the windowset grows or is measured
    ''' tip-to-tip.
    ''' </summary>
    Private Sub FilterCornerUnitWindowsetDimensions(ByVal SourceWindowset As AWindowset)

        If Not SourceWindowset Is Nothing AndAlso SourceWindowset.ProductConfiguration = ProductConfigurations.CornerUnit Then

            Dim targetDimension As Dimension
            Dim cornerAngleDimension As Dimension
            Dim customCornerAngleDimension As Dimension

            ' The OFW is impossible to set in Paradigm due to Corner Unit calculations.  If we have one(b/c of DQ), just hide it.
            targetDimension = SourceWindowset.Dimensions("Overall Frame Width")
            Dim bIsMeasureByTTiP As Boolean = IsWindowsetMeasuringByTipToTip(SourceWindowset)

            If Not targetDimension Is Nothing Then
                targetDimension.Visible = False
            End If

            cornerAngleDimension = SourceWindowset.Dimensions("Corner Angle")
            customCornerAngleDimension = SourceWindowset.Dimensions("Custom Corner Angle")

            If Not cornerAngleDimension Is Nothing Then
                If Not cornerAngleDimension.CurrentAnswer Is Nothing AndAlso Not customCornerAngleDimension Is Nothing Then

                    ' Either a "Custom" backend answer or a value of -99 counts as the custom
                    ' choice. This test runs only when Corner Angle has a current answer and the
                    ' custom dimension exists.
                    If cornerAngleDimension.CurrentAnswerBackendName = "Custom" OrElse cornerAngleDimension.Value = -99 Then
                        customCornerAngleDimension.Visible = True
                    Else
                        customCornerAngleDimension.Visible = False
                    End If

                End If
            End If

            targetDimension = SourceWindowset.Dimensions("Side 1 Width")
            If Not targetDimension Is Nothing Then targetDimension.Locked = (SourceWindowset.GrowSize OrElse bIsMeasureByTTiP)

            targetDimension = SourceWindowset.Dimensions("Side 2 Width")
            If Not targetDimension Is Nothing Then targetDimension.Locked = (SourceWindowset.GrowSize OrElse bIsMeasureByTTiP)

        End If

    End Sub

    ''' <summary>
    ''' Recomputes each corner-unit side width from the positions of the windows on that side, plus
    ''' the mitered corner offset. Nothing changes unless both side dimensions exist.
    ''' </summary>
    Protected Overridable Sub SyncFrameSizesToCornerUnitSideSizes(ByVal SourceWindowset As AWindowset)

        If Not SourceWindowset Is Nothing AndAlso SourceWindowset.ProductConfiguration = ProductConfigurations.CornerUnit Then

            ' Try to sync the CU Frame Sizes to the CU Side sizes
            Dim maxX1 As Single = Single.MaxValue
            Dim minX1 As Single = Single.MinValue
            Dim maxX2 As Single = Single.MaxValue
            Dim minX2 As Single = Single.MinValue
            Dim startX As Single = SourceWindowset.StartX
            Dim miteredOffset As Single = GetMiteredCornerOverallFrameOffset(SourceWindowset)

            Dim sideDimension1 As Dimension = SourceWindowset.Dimensions("Side 1 Width")
            Dim sideDimension2 As Dimension = SourceWindowset.Dimensions("Side 2 Width")

            If Not sideDimension1 Is Nothing AndAlso Not sideDimension2 Is Nothing Then

                ' Lays the windows out from the windowset's StartX and StartY. Each window's right
                ' mulls start at its EndX, and the running X moves to the farthest mull EndX. The
                ' next window's start therefore comes from the previous window's right mulls.
                For Each TestWindow As AWindow In SourceWindowset.Windows

                    TestWindow.StartX = startX
                    TestWindow.StartY = SourceWindowset.StartY

                    For Each TestMull As Mull In TestWindow.RightMulls
                        TestMull.StartX = TestWindow.EndX
                        If TestMull.EndX > startX Then startX = TestMull.EndX
                    Next
                Next

                ' maxX1 and maxX2 start at Single.MaxValue and keep the smallest StartX of the
                ' side, while minX1 and minX2 start at Single.MinValue and keep the largest EndX.
                ' Windows whose location answer is neither "Side 1" nor "Side 2" are skipped.
                For Each TestWindow As AWindow In SourceWindowset.Windows
                    Dim cornerUnitDim As Dimension = TestWindow.Dimensions("Corner Unit Location")
                    If Not cornerUnitDim Is Nothing Then
                        If Not cornerUnitDim.CurrentAnswer Is Nothing Then
                            Select Case cornerUnitDim.CurrentAnswerBackendName
                                Case "Side 1"
                                    If TestWindow.StartX < maxX1 Then
                                        maxX1 = TestWindow.StartX
                                    End If
                                    If TestWindow.EndX > minX1 Then
                                        minX1 = TestWindow.EndX
                                    End If
                                Case "Side 2"
                                    If TestWindow.StartX < maxX2 Then
                                        maxX2 = TestWindow.StartX
                                    End If
                                    If TestWindow.EndX > minX2 Then
                                        minX2 = TestWindow.EndX
                                    End If
                            End Select
                        End If
                    End If
                Next

                ' A side is updated only when at least one window lies on it. For example, side-1
                ' windows spanning 0 to 30 and 32 to 60 give 60 minus 0, plus the mitered offset,
                ' which is 0 in the base class.
                If maxX1 < Single.MaxValue AndAlso minX1 > Single.MinValue Then
                    sideDimension1.SetValueAndAnsweredBy((minX1 - maxX1) + miteredOffset, AnsweredBy.System)
                End If

                If maxX2 < Single.MaxValue AndAlso minX2 > Single.MinValue Then
                    sideDimension2.SetValueAndAnsweredBy((minX2 - maxX2) + miteredOffset, AnsweredBy.System)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns 0 in the base class. A derived class can override it to add a fixed amount to both
    ''' corner-unit side widths.
    ''' </summary>
    Public Overridable Function GetMiteredCornerOverallFrameOffset(ByVal CornerUnit As AWindowset) As Single
        Return 0

    End Function

#End Region ' Corner Unit

#End Region ' RealWorld Dimensions

End Class
