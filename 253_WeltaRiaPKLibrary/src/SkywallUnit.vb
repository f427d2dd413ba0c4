' Imports ZALDETIA.CommonLibrary.GeneralMath ... builds, filters and draws sky wall window sets,
' which have upright face windows topped by an angled canopy row. BaseProperties reads face
' height, projection, transom height and angle values from a window set's dimensions. When one of
' them changes, it solves for the values the chosen entry mode leaves unknown, then writes the
' rounded results back to the window set and its windows. The shared routines load the set's mulls
' in a fixed order and then link each window to its neighbouring mulls by computed index. They
' also merge the per-window top mulls into one main mull after regeneration, set which dimensions
' are shown or locked, and draw a side section with a mitered joint. Mull linking depends on the
' order in which ApplyMulls fills the mull list, and the joint drawing depends on the order in
' which windows are enumerated.
Imports ZALDETIA.CommonLibrary.GeneralMath
Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports DorroTo.RenderControl.Primes

''' <summary>
''' Groups the sky wall state holder with shared helpers that work on window sets, windows, mulls
''' and drawing layers.
''' </summary>
Public Class SkywallUnit
#Region "Classes"
    ''' <summary>
    ''' Holds one window set's sky wall geometry. Every public setter that affects geometry calls
    ''' RecalculateProperties, so the dependent values stay consistent with the chosen dimensional
    ''' entry mode.
    ''' </summary>
    Public Class BaseProperties
        Private bGrowSize As Boolean
        ''' <summary>
        ''' Set only by the AngleOfDeflection setter, which makes it True when it receives a
        ''' negative value.
        ''' </summary>
        Private bCustomAOD As Boolean
        ''' <summary>
        ''' Kept in radians. GetAngleOfDeflection converts the stored degrees on load, and the
        ''' Degree overload converts back.
        ''' </summary>
        Private dAngleOfDeflection As Double
        Private dProjection As Double
        Private eAngleType As SkyWallAngleEntryType
        Private dPitchRise As Double
        Private dPitchRun As Double
        Private dOverallFrameWidth As Double
        Private dOverallFrameHeight As Double
        Private dFaceHeight As Double
        Private dTransomHeight As Double
        Private dctHorizontalAddons As Dictionary(Of SkyWallStandardProperties, Double)
        Private dctVerticalAddons As Dictionary(Of SkyWallStandardProperties, Double)
        Private sDimensionEntryType As String
        Private oDimEntryTypeAnswer As Answer
        Private dFrameThickness As Double
        Private eJointDrawingType As SkyWallJointDrawingType
        ''' <summary>
        ''' Defaults to True, but the window-set constructor replaces it with the result of checking
        ''' the set's mulls.
        ''' </summary>
        Private bDrawElevationView As Boolean = True

        Public Sub New()
            ' Default frame depth, used as the rectangle width in the section drawing and in the
            ' miter offset.
            Me.FrameThickness = 2.75F
        End Sub

        ''' <summary>
        ''' Fills the fields directly instead of through the properties, so no recalculation runs
        ''' while the object is being built. Missing values therefore stay as the helpers return
        ''' them, for example -1 for an absent angle, rise or run.
        ''' </summary>
        Public Sub New(ByVal sourceWindowset As AWindowset)
            Me.New()

            Me.bGrowSize = sourceWindowset.GrowSize

            'Angle values
            Me.dAngleOfDeflection = GetAngleOfDeflection(sourceWindowset, True)
            ' The angle field above holds radians, or -1 when the set has no positive angle.
            Me.dProjection = sourceWindowset.Dimensions.GetDimensionValue("Projection")
            Me.eAngleType = BaseProperties.AngleEntryType(sourceWindowset)
            ' Rise and run come back as -1 when their dimension is missing or not positive, and
            ' ValidRiseRun later treats that as invalid.
            Me.dPitchRise = BaseProperties.TransomRise(sourceWindowset)
            Me.dPitchRun = BaseProperties.TransomRun(sourceWindowset)

            'Windowset required values
            Me.dOverallFrameWidth = sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width")
            Me.dOverallFrameHeight = sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height")
            Me.dFaceHeight = sourceWindowset.Dimensions.GetDimensionValue("Sky Wall Face Height")
            Me.dTransomHeight = sourceWindowset.Dimensions.GetDimensionValue("Sky Wall Transom Height")

            'Determine entry type of the each OAS dimension
            Me.sDimensionEntryType = BaseProperties.DimensionalEntryTypeString(sourceWindowset)


            'Determine if we need to draw the elevation view
            Me.bDrawElevationView = SkywallUnit.ElevationViewValid(sourceWindowset.mulls)
        End Sub

        ''' <summary>
        ''' Pushes the current geometry back into the window set's dimensions. Lengths are rounded
        ''' to 0.001, and the angle is written in degrees to the custom-angle dimension, rounded to
        ''' the nearest 1/16 degree.
        ''' </summary>
        Public Sub ApplyPropertiesToWindowset(ByVal SourceWindowset As AWindowset)
            SourceWindowset.Dimensions.SetDimensionValue("Overall Frame Width", SharedLibrary.MathHelpers.Round(Me.OverallFrameWidth, 0.001, RoundDirection.Nearest))
            SourceWindowset.Dimensions.SetDimensionValue("Overall Frame Height", SharedLibrary.MathHelpers.Round(Me.OverallFrameHeight, 0.001, RoundDirection.Nearest))
            ' Example: 0.5236 rad converts to 30.0002 degrees, which rounds to 30.0 in steps of
            ' 0.0625.
            SourceWindowset.Dimensions.SetDimensionValue("Custom Angle Of Deflection", SharedLibrary.MathHelpers.Round(Me.AngleOfDeflection(AngleUnitOfMeasure.Degree), 0.0625, RoundDirection.Nearest))
            SourceWindowset.Dimensions.SetDimensionValue("Projection", SharedLibrary.MathHelpers.Round(Me.Projection, 0.001, RoundDirection.Nearest))
            SourceWindowset.Dimensions.SetDimensionValue("Sky Wall Face Height", SharedLibrary.MathHelpers.Round(Me.FaceHeight, 0.001, RoundDirection.Nearest))
            SourceWindowset.Dimensions.SetDimensionValue("Sky Wall Transom Height", SharedLibrary.MathHelpers.Round(Me.TransomHeight, 0.001, RoundDirection.Nearest))
            SourceWindowset.Dimensions.SetDimensionValue("Roof Pitch Rise", SharedLibrary.MathHelpers.Round(Me.TransomRise, 0.001, RoundDirection.Nearest))
            SourceWindowset.Dimensions.SetDimensionValue("Roof Pitch Run", SharedLibrary.MathHelpers.Round(Me.TransomRun, 0.001, RoundDirection.Nearest))

            Dim currentWindow As Window
            ' Canopy windows take the transom height as their frame height, and every other
            ' location takes the face height. FilterWindowDimensions locks this dimension in both
            ' solving modes.
            For Each currentWindow In SourceWindowset.Windows
                Select Case currentWindow.WindowLocation
                    Case StandardWindowLocations.Canopy
                        currentWindow.Dimensions.SetDimensionValue("Frame Height", SharedLibrary.MathHelpers.Round(Me.dTransomHeight, 0.001, RoundDirection.Nearest))
                    Case Else
                        currentWindow.Dimensions.SetDimensionValue("Frame Height", SharedLibrary.MathHelpers.Round(Me.dFaceHeight, 0.001, RoundDirection.Nearest))
                End Select
            Next

            ' Runs after the custom angle has been written so that the ordinal angle question can
            ' be matched to that new value.
            FilterAngleOfDeflection(SourceWindowset)
        End Sub

        ''' <summary>
        ''' Re-solves the dependent geometry after one property changes. It first syncs the angle
        ''' with the pitch, then computes the values the current entry mode does not supply.
        ''' </summary>
        Private Sub RecalculateProperties(ByVal modifiedProperty As SkyWallStandardProperties)
            Dim originalDeflection As Double = Double.MinValue

            ' A change to rise or run in pitch mode drives the angle, and a direct angle change
            ' drives the pitch.
            Select Case modifiedProperty
                Case SkyWallStandardProperties.TransomRise, SkyWallStandardProperties.TransomRun
                    Me.CalculateAngleFromPitch()
                Case SkyWallStandardProperties.AngleOfDeflection
                    Me.CalculatePitchFromAngle()
            End Select

            ' Outside pitch entry mode, or when rise or run is not positive, the pitch is always
            ' regenerated from the angle. This keeps the written rise and run consistent with the
            ' angle.
            If eAngleType <> SkyWallAngleEntryType.PitchRiseRun OrElse Not Me.ValidRiseRun Then
                Me.CalculatePitchFromAngle()
            End If

            ' Nothing is solved until the width and the three inputs of the current mode are all
            ' valid. An unrecognised mode string checks only the width and solves nothing.
            If Me.ValidRequiredDimensions Then
                Dim unknownPropertiesList As List(Of SkyWallStandardProperties) = New List(Of SkyWallStandardProperties)()

                ' In angle mode the transom height is solved before the overall height, because
                ' the height formula reads the transom height. In transom mode the angle is solved
                ' first for the same reason.
                Select Case Me.DimensionalEntryTypeString
                    Case "Face Height, Projection, Angle"
                        unknownPropertiesList.Add(SkyWallStandardProperties.TransomHeight)
                        unknownPropertiesList.Add(SkyWallStandardProperties.OverallFrameHeight)
                    Case "Face Height, Projection, Transom Height"
                        unknownPropertiesList.Add(SkyWallStandardProperties.AngleOfDeflection)
                        unknownPropertiesList.Add(SkyWallStandardProperties.OverallFrameHeight)
                End Select

                For Each modifiedProp As SkyWallStandardProperties In unknownPropertiesList
                    Select Case modifiedProp
                        Case SkyWallStandardProperties.TransomHeight
                            ' Transom height is the slope length over the projection. Example:
                            ' projection 40 and angle 0.5236 rad give 40 / 0.866 = 46.19.
                            dTransomHeight = Me.Projection / CSng(Math.Cos(Me.AngleOfDeflection))
                        Case SkyWallStandardProperties.OverallFrameHeight
                            ' Adds the canopy's vertical rise to the face height. Example: face
                            ' 80, transom 46.19 and projection 40 give 80 + sqrt(2133.5 - 1600) =
                            ' 103.09.
                            dOverallFrameHeight = Me.FaceHeight + Math.Sqrt((Me.TransomHeight ^ 2) - (Me.Projection ^ 2))
                        Case SkyWallStandardProperties.AngleOfDeflection
                            ' Goes through the property setter, which re-enters
                            ' RecalculateProperties. The inner pass computes the same acos value,
                            ' so the setter's inequality check stops any further recursion.
                            ' Example: 40 / 46.19 gives 0.5236 rad.
                            Me.AngleOfDeflection = Math.Acos(Me.Projection / Me.TransomHeight)
                    End Select
                Next
            End If
        End Sub
        ''' <summary>
        ''' Reads the angle in degrees from a window set. The ordinal or free-numeric angle question
        ''' is tried first, then the custom-angle dimension when that result is negative. Any result
        ''' that is not positive comes back as -1.
        ''' </summary>
        Private Shared Function GetAngleOfDeflection(ByVal sourceWindowset As AWindowset, Optional ByVal convertToRadian As Boolean = True) As Single
            Dim retVal As Single = -1
            Dim AngleOfDeflectionDim As Dimension
            Dim iResult As Single

            If sourceWindowset IsNot Nothing Then
                AngleOfDeflectionDim = sourceWindowset.Dimensions("Angle Of Deflection")
                If AngleOfDeflectionDim IsNot Nothing Then
                    ' Ordinal questions give the value of the current answer; free-numeric
                    ' questions give the typed value. Other question types leave the result at 0.
                    Select Case AngleOfDeflectionDim.QuestionType
                        Case QuestionTypes.Ordinal
                            If AngleOfDeflectionDim.CurrentAnswer IsNot Nothing Then iResult = CType(AngleOfDeflectionDim.CurrentAnswer.FloatValue, Single)
                        Case QuestionTypes.FreeNumeric
                            iResult = AngleOfDeflectionDim.Value
                    End Select
                End If

                ' A negative answer on the main angle question sends the lookup to the custom
                ' dimension. A result of 0 does not, so it falls through to -1.
                If iResult < 0 Then
                    AngleOfDeflectionDim = sourceWindowset.Dimensions("Custom Angle Of Deflection")
                    If AngleOfDeflectionDim IsNot Nothing Then
                        iResult = AngleOfDeflectionDim.Value
                    End If
                End If

                ' With conversion on, 45 degrees becomes 0.7854 rad. With conversion off, the
                ' degree value is returned unchanged.
                If iResult > 0 Then
                    retVal = iResult
                    If convertToRadian Then
                        retVal = CType(SharedLibrary.MathHelpers.ConvertDegreesToRadians(iResult), Single)
                    End If
                End If
            End If

            Return retVal
        End Function
        ''' <summary>
        ''' Keeps the ordinal angle question in step with the custom angle. It switches to the
        ''' smallest (negative) answer, and if a visible answer lies within tolerance of the custom
        ''' value, it picks that answer instead.
        ''' </summary>
        Private Sub FilterAngleOfDeflection(ByVal sourceWindowset As AWindowset)
            Dim AODDimension As Dimension = sourceWindowset.Dimensions("Angle Of Deflection")
            Dim AODCustomDimension = sourceWindowset.Dimensions("Custom Angle Of Deflection")

            If AODDimension IsNot Nothing AndAlso AODDimension.CurrentAnswer IsNot Nothing AndAlso AODCustomDimension IsNot Nothing Then
                If AODCustomDimension.Value > 0 Then
                    ' The negative answer is found as the smallest answer value. It is applied
                    ' only if it is really negative and not already the current answer.
                    Dim NegativeAnswer As Answer = SharedLibrary.QnAHelpers.GetDimensionAnswer(AODDimension, AODDimension.GetSmallestAnswerValue(True))

                    If NegativeAnswer IsNot Nothing AndAlso NegativeAnswer.FloatValue < 0 AndAlso NegativeAnswer.BackendName <> AODDimension.CurrentAnswerBackendName Then
                        SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(AODDimension, NegativeAnswer)

                        ' Example: a custom value of 30 with a visible answer of 30 selects that
                        ' answer. A value of 27.5 with no close answer leaves the negative answer
                        ' selected.
                        For Each currentAnswer As Answer In AODDimension.Answers.GetVisibleAnswers
                            If System.Math.Abs(currentAnswer.FloatValue - AODCustomDimension.Value) < AODDimension.CompareValueTolerance Then
                                SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(AODDimension, currentAnswer)
                                Exit For
                            End If
                        Next
                    End If

                    ' The custom field is shown only while the selected answer is the negative
                    ' one.
                    AODCustomDimension.Visible = (AODDimension.CurrentAnswer.FloatValue < 0)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Lists the dimensions that must be valid before solving: the width always, plus
        ''' projection, face height and either the angle or the transom height, depending on the
        ''' mode. The loop fails on the first invalid one.
        ''' </summary>
        Private Function ValidRequiredDimensions() As Boolean
            Dim RequiredDimensions As Dictionary(Of SkyWallStandardProperties, Boolean) = New Dictionary(Of SkyWallStandardProperties, Boolean)
            RequiredDimensions.Add(SkyWallStandardProperties.OverallFrameWidth, False)

            Select Case Me.DimensionalEntryTypeString
                Case "Face Height, Projection, Angle"
                    RequiredDimensions.Add(SkyWallStandardProperties.Projection, False)
                    RequiredDimensions.Add(SkyWallStandardProperties.FaceHeight, False)
                    RequiredDimensions.Add(SkyWallStandardProperties.AngleOfDeflection, False)
                Case "Face Height, Projection, Transom Height"
                    RequiredDimensions.Add(SkyWallStandardProperties.Projection, False)
                    RequiredDimensions.Add(SkyWallStandardProperties.FaceHeight, False)
                    RequiredDimensions.Add(SkyWallStandardProperties.TransomHeight, False)
            End Select

            For Each propertyType As SkyWallStandardProperties In RequiredDimensions.Keys
                If Not ValidDimension(propertyType) Then Return False
            Next

            Return True
        End Function
        ''' <summary>
        ''' A dimension is valid when its value is positive. The angle must also be below 90 degrees
        ''' in radians, because larger angles would make the cosine zero or negative in the
        ''' transom-height formula.
        ''' </summary>
        Private Function ValidDimension(ByVal propertyType As SkyWallStandardProperties) As Boolean
            Dim result As Boolean = True
            Dim propValue As Double = GetPropertyValueByType(propertyType)

            Select Case propertyType
                Case SkyWallStandardProperties.AngleOfDeflection
                    result = (propValue < SharedLibrary.MathHelpers.ConvertDegreesToRadians(90))
            End Select

            Return (result AndAlso (propValue > 0))
        End Function
        ''' <summary>
        ''' Returns -1 for property types without a case here, so ValidDimension rejects them.
        ''' </summary>
        Private Function GetPropertyValueByType(ByVal propertyType As SkyWallStandardProperties) As Double
            Select Case propertyType
                Case SkyWallStandardProperties.OverallFrameWidth
                    Return Me.OverallFrameWidth
                Case SkyWallStandardProperties.OverallFrameHeight
                    Return Me.OverallFrameHeight
                Case SkyWallStandardProperties.FaceHeight
                    Return Me.FaceHeight
                Case SkyWallStandardProperties.TransomHeight
                    Return Me.TransomHeight
                Case SkyWallStandardProperties.Projection
                    Return Me.Projection
                Case SkyWallStandardProperties.AngleOfDeflection
                    Return Me.AngleOfDeflection(AngleUnitOfMeasure.Radian)
            End Select

            Return -1
        End Function
        ''' <summary>
        ''' Fixes the run at 12 and derives the rise as 12 × tan(angle). Example: 0.5236 rad gives a
        ''' rise of 6.93.
        ''' </summary>
        Private Sub CalculatePitchFromAngle()
            dPitchRun = 12
            dPitchRise = (dPitchRun * Math.Tan(Me.AngleOfDeflection))
        End Sub
        ''' <summary>
        ''' Writes the field directly, bypassing the setter and its recalculation. Example: rise 6
        ''' over run 12 gives atan(0.5) = 0.4636 rad.
        ''' </summary>
        Private Sub CalculateAngleFromPitch()
            dAngleOfDeflection = Math.Atan(dPitchRise / dPitchRun)
        End Sub
        ''' <summary>
        ''' Both parts must be positive, which rules out the -1 values loaded for missing
        ''' dimensions.
        ''' </summary>
        Private Function ValidRiseRun() As Boolean
            If (Me.TransomRise <= 0) OrElse (Me.TransomRun <= 0) Then Return False
            Return True
        End Function
        Public Property GrowSize() As Boolean
            Get
                Return bGrowSize
            End Get
            Set(ByVal value As Boolean)
                bGrowSize = value
            End Set
        End Property
        ''' <summary>
        ''' Takes radians. Negative values only set the custom flag and are otherwise ignored. An
        ''' unchanged value skips recalculation, which is also what ends the recursion started from
        ''' RecalculateProperties.
        ''' </summary>
        Public Property AngleOfDeflection() As Double
            Get
                Return dAngleOfDeflection
            End Get
            Set(ByVal value As Double)
                Me.bCustomAOD = (value < 0)
                If Not Me.bCustomAOD AndAlso (Me.dAngleOfDeflection <> value) Then
                    dAngleOfDeflection = value
                    RecalculateProperties(SkyWallStandardProperties.AngleOfDeflection)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Returns 0 for any unit other than radian or degree.
        ''' </summary>
        Public ReadOnly Property AngleOfDeflection(ByVal unitOfMeasure As AngleUnitOfMeasure) As Double
            Get
                Select Case unitOfMeasure
                    Case AngleUnitOfMeasure.Radian
                        Return dAngleOfDeflection
                    Case AngleUnitOfMeasure.Degree
                        Return SharedLibrary.MathHelpers.ConvertRadiansToDegrees(dAngleOfDeflection)
                End Select

                Return 0
            End Get
        End Property
        ''' <summary>
        ''' Reads straight from the window set, with no BaseProperties instance needed. Both units
        ''' return -1 when the set has no positive angle.
        ''' </summary>
        Public Shared ReadOnly Property AngleOfDeflection(ByVal sourceWindowset As AWindowset, ByVal unitOfMeasure As AngleUnitOfMeasure) As Double
            Get
                Select Case unitOfMeasure
                    Case AngleUnitOfMeasure.Degree
                        Return GetAngleOfDeflection(sourceWindowset, False)
                    Case Else
                        Return GetAngleOfDeflection(sourceWindowset, True)
                End Select
            End Get
        End Property
        ''' <summary>
        ''' Changing the mode triggers a recalculation with no angle or pitch branch, so only the
        ''' mode-dependent checks and solving run.
        ''' </summary>
        Public Property AngleEntryType() As SkyWallAngleEntryType
            Get
                Return eAngleType
            End Get
            Set(ByVal value As SkyWallAngleEntryType)
                eAngleType = value
                RecalculateProperties(SkyWallStandardProperties.AngleEntryType)
            End Set
        End Property
        ''' <summary>
        ''' Pitch entry mode applies only when the "Roof Pitch Entry" answer's display name is
        ''' exactly "Yes"; anything else, including a missing answer, means angle entry.
        ''' </summary>
        Public Shared ReadOnly Property AngleEntryType(ByVal sourceWindowset As AWindowset) As SkyWallAngleEntryType
            Get
                Dim AODEntryType As Dimension = sourceWindowset.Dimensions("Roof Pitch Entry")

                If (AODEntryType IsNot Nothing) AndAlso (AODEntryType.CurrentAnswer IsNot Nothing) AndAlso AODEntryType.CurrentAnswer.DisplayName.Equals("Yes") Then
                    Return SkyWallAngleEntryType.PitchRiseRun
                End If

                Return SkyWallAngleEntryType.AOD
            End Get
        End Property
        ''' <summary>
        ''' Each geometry setter stores the value and then re-solves. Setting several values in a
        ''' row therefore solves several times, each time with the values set so far.
        ''' </summary>
        Public Property Projection() As Double
            Get
                Return dProjection
            End Get
            Set(ByVal value As Double)
                dProjection = value
                RecalculateProperties(SkyWallStandardProperties.Projection)
            End Set
        End Property
        Public Property TransomRise() As Double
            Get
                Return Me.dPitchRise
            End Get
            Set(ByVal value As Double)
                Me.dPitchRise = value
                RecalculateProperties(SkyWallStandardProperties.TransomRise)
            End Set
        End Property
        Public Property TransomRun() As Double
            Get
                Return Me.dPitchRun
            End Get
            Set(ByVal value As Double)
                Me.dPitchRun = value
                RecalculateProperties(SkyWallStandardProperties.TransomRun)
            End Set
        End Property
        ''' <summary>
        ''' The rise and run lookups return the dimension value only when it is positive, and -1
        ''' otherwise.
        ''' </summary>
        Public Shared ReadOnly Property TransomRise(ByVal sourceWindowset As AWindowset) As Double
            Get
                Dim transomDimension As Dimension = sourceWindowset.Dimensions("Roof Pitch Rise")

                If transomDimension IsNot Nothing AndAlso transomDimension.Value > 0 Then
                    Return transomDimension.Value
                Else
                    Return -1
                End If
            End Get
        End Property
        Public Shared ReadOnly Property TransomRun(ByVal sourceWindowset As AWindowset) As Double
            Get
                Dim transomDimension As Dimension = sourceWindowset.Dimensions("Roof Pitch Run")

                If transomDimension IsNot Nothing AndAlso transomDimension.Value > 0 Then
                    Return transomDimension.Value
                Else
                    Return -1
                End If
            End Get
        End Property
        Public Property OverallFrameWidth() As Double
            Get
                Return Me.dOverallFrameWidth
            End Get
            Set(ByVal value As Double)
                Me.dOverallFrameWidth = value
                RecalculateProperties(SkyWallStandardProperties.OverallFrameWidth)
            End Set
        End Property
        Public Property OverallFrameHeight() As Double
            Get
                Return Me.dOverallFrameHeight
            End Get
            Set(ByVal value As Double)
                Me.dOverallFrameHeight = value
                RecalculateProperties(SkyWallStandardProperties.OverallFrameHeight)
            End Set
        End Property
        Public Property FaceHeight() As Double
            Get
                Return Me.dFaceHeight
            End Get
            Set(ByVal value As Double)
                Me.dFaceHeight = value
                RecalculateProperties(SkyWallStandardProperties.FaceHeight)
            End Set
        End Property
        Public Property TransomHeight() As Double
            Get
                Return Me.dTransomHeight
            End Get
            Set(ByVal value As Double)
                Me.dTransomHeight = value
                RecalculateProperties(SkyWallStandardProperties.TransomHeight)
            End Set
        End Property
        ''' <summary>
        ''' Returns the window set's "Dimensional Entry Type" dimension as is, so the result can be
        ''' Nothing.
        ''' </summary>
        Public Shared ReadOnly Property DimensionalEntryType(ByVal sourceWindowset As AWindowset) As Dimension
            Get
                Return sourceWindowset.Dimensions("Dimensional Entry Type")
            End Get
        End Property
        ''' <summary>
        ''' Returns the backend name of the current answer. Without a window set, dimension or
        ''' answer, it returns an empty string that matches neither solving mode.
        ''' </summary>
        Public Shared ReadOnly Property DimensionalEntryTypeString(ByVal sourceWindowset As AWindowset) As String
            Get
                Dim retVal As String = String.Empty
                Dim dimEntryTypeDim As Dimension

                If sourceWindowset IsNot Nothing Then
                    dimEntryTypeDim = SkywallUnit.BaseProperties.DimensionalEntryType(sourceWindowset)
                    If (dimEntryTypeDim IsNot Nothing) AndAlso (dimEntryTypeDim.CurrentAnswer IsNot Nothing) Then
                        retVal = dimEntryTypeDim.CurrentAnswerBackendName
                    End If
                End If

                Return retVal
            End Get
        End Property
        Public ReadOnly Property DimensionalEntryTypeString() As String
            Get
                Return Me.sDimensionEntryType
            End Get
        End Property
        ''' <summary>
        ''' Created on first read, so callers never receive Nothing.
        ''' </summary>
        Public Property DimensionalEntryType() As Answer
            Get
                If oDimEntryTypeAnswer Is Nothing Then
                    oDimEntryTypeAnswer = New Answer
                End If

                Return oDimEntryTypeAnswer
            End Get
            Set(ByVal value As Answer)
                oDimEntryTypeAnswer = value
                ' Assigning an answer re-runs the solver without changing sDimensionEntryType, so
                ' the mode used for solving stays the one read at construction.
                RecalculateProperties(SkyWallStandardProperties.OverallFrameWidth)
            End Set
        End Property
        ''' <summary>
        ''' Stored as a Double but exposed as a Single.
        ''' </summary>
        Public Property FrameThickness() As Single
            Get
                Return CType(dFrameThickness, Single)
            End Get
            Set(ByVal value As Single)
                dFrameThickness = value
            End Set
        End Property
        Public Property DrawingJointType() As SkyWallJointDrawingType
            Get
                Return eJointDrawingType
            End Get
            Set(ByVal value As SkyWallJointDrawingType)
                eJointDrawingType = value
            End Set
        End Property
        Public Property DrawElevationView() As Boolean
            Get
                Return bDrawElevationView
            End Get
            Set(ByVal value As Boolean)
                bDrawElevationView = value
            End Set
        End Property
    End Class
#End Region


    'This method will loaded assigned skywall mulls
    Public Shared Sub ApplyMulls(ByVal sourceWindowset As AWindowset)
        Dim iVerticalMulls As MullList
        Dim iHorizontalSkywallMull As Mull = Nothing

        iVerticalMulls = Nothing
        ' Rebuilds the mull list from scratch in a fixed order: sector verticals, transom
        ' verticals, then the single horizontal mull. SetWindowMulls turns positions into indexes
        ' that assume this order.
        sourceWindowset.mulls.Clear()

        'Get sector mulls
        iVerticalMulls = sourceWindowset.DataAccess.GetWindowSetVMulls(sourceWindowset.WSID, sourceWindowset.NumberWide, 1)
        ' The second argument differs between the two vertical lookups: the set's column count
        ' here, and the transom count below.
        If iVerticalMulls.Count > 0 Then
            sourceWindowset.mulls.AddRange(iVerticalMulls)
        End If

        'Get transom mulls
        iVerticalMulls = sourceWindowset.DataAccess.GetWindowSetVMulls(sourceWindowset.WSID, SkywallUnit.TransomCount(sourceWindowset), 1)
        If iVerticalMulls.Count > 0 Then
            sourceWindowset.mulls.AddRange(iVerticalMulls)
        End If

        'get top main skywall mull
        iHorizontalSkywallMull = sourceWindowset.DataAccess.GetWindowSetHMull(sourceWindowset.WSID)
        ' At most one horizontal mull is added, and only when the data layer returns one.
        If iHorizontalSkywallMull IsNot Nothing Then
            sourceWindowset.mulls.Add(iHorizontalSkywallMull)
        End If
    End Sub

    'Set mulls on individual windows
    Public Shared Sub SetWindowMulls(ByVal sourceWindowset As AWindowset)
        Dim skyWallWindow As AWindow

        For Each skyWallWindow In sourceWindowset.Windows
            For Each currentPosition As GridPosition In skyWallWindow.GridPositions
                SkywallUnit.SetWindowMulls(skyWallWindow, sourceWindowset, currentPosition.Column, currentPosition.Row)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Links one grid cell's window to the horizontal and vertical mulls around it. Each side is
    ''' linked both ways: the window's side property and the mull's window list on the opposite
    ''' side.
    ''' </summary>
    Public Shared Sub SetWindowMulls(ByRef sourceWindow As AWindow, ByRef sourceWindowset As AWindowset, ByRef columnIndex As Integer, ByRef rowIndex As Integer)
        Dim horizontalMulls As MullList = New MullList
        Dim verticalMulls As MullList = New MullList
        Dim leftMull As Integer
        Dim rightMull As Integer
        Dim tmpMull As Mull
        Dim topMull As Integer
        Dim bottomMull As Integer
        Dim iTransomCount As Integer

        ' Splitting by orientation keeps the load order, so the vertical list starts with the
        ' sector mulls followed by the transom mulls.
        For Each tmpMull In sourceWindowset.mulls
            Select Case tmpMull.MullOrientation
                Case MullOrientations.Horizontal
                    horizontalMulls.Add(tmpMull)
                Case MullOrientations.Vertical
                    verticalMulls.Add(tmpMull)
            End Select
        Next

        ' bottomMull is (NumberHigh − 1) × row. Example: with NumberHigh 2, row 0 gets horizontal
        ' mull 0 as its top mull, and row 1 gets index 1 − 1 = 0 as its bottom mull, so both rows
        ' share mull 0.
        If horizontalMulls.Count > 0 Then
            'flag a transom
            bottomMull = ((sourceWindowset.NumberHigh - 1) * rowIndex)
            topMull = bottomMull - 1

            If rowIndex = 0 Then
                sourceWindow.TopMull = horizontalMulls(bottomMull)
                horizontalMulls(bottomMull).BottomWindows.Add(sourceWindow)
            ElseIf rowIndex = (sourceWindowset.NumberHigh - 1) Then
                sourceWindow.BottomMull = horizontalMulls(topMull)
                horizontalMulls(topMull).TopWindows.Add(sourceWindow)
            Else
                sourceWindow.BottomMull = horizontalMulls(topMull)
                horizontalMulls(topMull).TopWindows.Add(sourceWindow)
                sourceWindow.TopMull = horizontalMulls(bottomMull)
                horizontalMulls(bottomMull).BottomWindows.Add(sourceWindow)
            End If
        End If

        If verticalMulls.Count > 0 Then
            iTransomCount = SkywallUnit.TransomCount(sourceWindowset)
            'Dont flag dividers if it is across the board
            If (rowIndex < sourceWindowset.NumberHigh - 1) OrElse (iTransomCount = sourceWindowset.NumberWide) Then
                ' The index skips (NumberWide − 1) mulls per row and then adds the column.
                ' Example: with NumberWide 3, row 0 column 1 gives right 1 and left 0, while row 1
                ' column 0 gives right 2, the first mull after the row-0 dividers.
                rightMull = ((sourceWindowset.NumberWide - 1) * rowIndex) + columnIndex
                leftMull = rightMull - 1
                If columnIndex = 0 Then
                    sourceWindow.RightMull = verticalMulls(rightMull)
                    verticalMulls(rightMull).LeftWindows.Add(sourceWindow)
                ElseIf columnIndex = (sourceWindowset.NumberWide - 1) Then
                    sourceWindow.LeftMull = verticalMulls(leftMull)
                    verticalMulls(leftMull).RightWindows.Add(sourceWindow)
                Else
                    sourceWindow.LeftMull = verticalMulls(leftMull)
                    verticalMulls(leftMull).RightWindows.Add(sourceWindow)
                    sourceWindow.RightMull = verticalMulls(rightMull)
                    verticalMulls(rightMull).LeftWindows.Add(sourceWindow)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Filters the window-set dimensions before the per-window dimensions. The window pass reads
    ''' the entry mode from the same window set.
    ''' </summary>
    Public Shared Sub FilterAllDimensions(ByVal sourceWindowset As AWindowset)
        Dim currentWindow As AWindow

        FilterWindowsetDimensions(sourceWindowset)

        For Each currentWindow In sourceWindowset.Windows
            FilterWindowDimensions(currentWindow, sourceWindowset)
        Next
    End Sub
    ''' <summary>
    ''' Sets which sky wall dimensions are visible and locked from the entry mode and the
    ''' pitch-entry answer. It returns at once for window sets that are not sky walls.
    ''' </summary>
    Public Shared Sub FilterWindowsetDimensions(ByVal sourceWindowset As AWindowset)
        If sourceWindowset Is Nothing OrElse sourceWindowset.ProductConfiguration <> ProductConfigurations.SkyWall Then Return

        Dim showProjection As Boolean
        Dim showFaceHeight As Boolean
        Dim showTransomHeight As Boolean
        Dim showOverallHeight As Boolean
        Dim showAOD As Boolean
        Dim showCustomAOD As Boolean
        Dim currentAnswer As Answer
        Dim currentDimension As Dimension = Nothing
        Dim varDimEntryType As Dimension = SkywallUnit.BaseProperties.DimensionalEntryType(sourceWindowset)
        Dim DimEntryTypeString As String = SkywallUnit.BaseProperties.DimensionalEntryTypeString(sourceWindowset)

        'initialize variables
        showFaceHeight = False
        showTransomHeight = False
        showOverallHeight = False
        showAOD = False
        showProjection = False
        showCustomAOD = False

        'reveal angle annotaitions for non-growing windowsets
        If varDimEntryType IsNot Nothing Then
            ' The two solving-mode answers are offered only when the set is not growing in size.
            ' This is checked before GrowSize is cleared at the end of the method, so a set that
            ' was growing on entry has them hidden on this pass.
            varDimEntryType.Visible = True

            For Each currentAnswer In varDimEntryType.Answers
                Select Case currentAnswer.BackendName
                    Case "Face Height, Projection, Angle", "Face Height, Projection, Transom Height"
                        currentAnswer.Visible = Not sourceWindowset.GrowSize
                End Select
            Next
        End If

        'Process based on dimension entry type
        Select Case DimEntryTypeString
            ' Both modes show face height and projection; they differ only in showing the angle or
            ' the transom height.
            Case "Face Height, Projection, Angle"
                showFaceHeight = True
                showProjection = True
                showAOD = True
            Case "Face Height, Projection, Transom Height"
                showFaceHeight = True
                showProjection = True
                showTransomHeight = True
        End Select

        'Pich/AOD shared using standard pitch dimensions
        For x As Integer = 0 To 2
            ' Walks the three pitch dimensions in turn. All three are renamed, but only the entry
            ' question is made visible and read.
            Select Case x
                Case 0
                    currentDimension = sourceWindowset.Dimensions("Roof Pitch Entry")
                Case 1
                    currentDimension = sourceWindowset.Dimensions("Roof Pitch Rise")
                Case 2
                    currentDimension = sourceWindowset.Dimensions("Roof Pitch Run")
            End Select
            If currentDimension IsNot Nothing Then
                ' Replacing "Roof" with "Transom" leaves the name unchanged on later calls, so
                ' repeated filtering is harmless.
                currentDimension.DisplayName = currentDimension.DisplayName.Replace("Roof", "Transom")
                Select Case x
                    Case 0
                        currentDimension.Visible = True
                        ' Despite its name, showCustomAOD is True whenever the pitch-entry answer
                        ' is anything other than "No", meaning pitch input is chosen.
                        If currentDimension.CurrentAnswer IsNot Nothing Then showCustomAOD = (Not currentDimension.CurrentAnswer.DisplayName.Equals("No"))
                End Select
            End If
        Next

        ' Each call's final argument is the negation of its show flag. The overall-height flag is
        ' never set, so that dimension always gets True there.
        SharedLibrary.QnAHelpers.Filter(sourceWindowset, "Sky Wall Face Height", True, Not showFaceHeight)
        SharedLibrary.QnAHelpers.Filter(sourceWindowset, "Sky Wall Transom Height", True, Not showTransomHeight)
        SharedLibrary.QnAHelpers.Filter(sourceWindowset, "Overall Frame Height", True, Not showOverallHeight)
        ' The angle question and the custom-angle lock both depend on angle mode without pitch
        ' input. Rise and run depend on angle mode with pitch input.
        SharedLibrary.QnAHelpers.Filter(sourceWindowset, "Angle Of Deflection", True, (Not (showAOD AndAlso Not showCustomAOD)))
        currentDimension = sourceWindowset.Dimensions("Custom Angle Of Deflection")
        If currentDimension IsNot Nothing Then currentDimension.Locked = (Not (showAOD AndAlso Not showCustomAOD))
        SharedLibrary.QnAHelpers.Filter(sourceWindowset, "Roof Pitch Rise", showCustomAOD, (Not (showAOD AndAlso showCustomAOD)))
        SharedLibrary.QnAHelpers.Filter(sourceWindowset, "Roof Pitch Run", showCustomAOD, (Not (showAOD AndAlso showCustomAOD)))
        SharedLibrary.QnAHelpers.Filter(sourceWindowset, "Projection", True, Not showProjection)

        'Override defaults
        sourceWindowset.KeepGrowVisible = False
        ' GrowSize is always False when this method returns, and the grow toggle is no longer kept
        ' visible.
        If sourceWindowset.GrowSize Then
            sourceWindowset.GrowSize = False
        End If
    End Sub
    ''' <summary>
    ''' Locks the heights that are written from the solved geometry while a solving mode is active.
    ''' The opening width and height are hidden in every case.
    ''' </summary>
    Public Shared Sub FilterWindowDimensions(ByVal sourceWindow As AWindow, ByVal sourceWindowset As AWindowset)
        Dim dim1 As Dimension = Nothing
        Dim typeDimension As Dimension = SkywallUnit.BaseProperties.DimensionalEntryType(sourceWindowset)
        Dim typeString As String = SkywallUnit.BaseProperties.DimensionalEntryTypeString(sourceWindowset)

        For Each dim1 In sourceWindow.Dimensions
            Select Case typeString
                Case "Face Height, Projection, Angle", "Face Height, Projection, Transom Height"
                    Select Case dim1.BackendName
                        'lock some dimensions
                        Case "Frame Height", "Call Height"
                            dim1.Locked = True
                    End Select
            End Select

            'Always hide opening dimensions
            Select Case dim1.BackendName
                Case "Opening Width", "Opening Height"
                    dim1.Visible = False
            End Select
        Next
    End Sub

    ''' <summary>
    ''' After mulls are regenerated, merges each sky wall set's per-window top mulls into the first
    ''' window's top mull. The merged mull gains all their window links, grows to reach the farthest
    ''' end, and replaces them in the group and on each window.
    ''' </summary>
    Public Shared Sub AfterRegenerateMulls(ByVal Params As WeltaRia.AfterRegenerateMullsParameters)
        Dim currentWindowset As AWindowset
        Dim lastMainMull As Mull
        Dim currentWindow As AWindow

        For Each currentWindowset In Params.WindowGroup.WindowSets
            If currentWindowset.ProductConfiguration = ProductConfigurations.SkyWall Then
                lastMainMull = Nothing
                For Each currentWindow In currentWindowset.Windows
                    ' The first window in the set's order supplies the main mull that later
                    ' windows are folded into.
                    If lastMainMull Is Nothing Then
                        lastMainMull = currentWindow.TopMull
                    ElseIf currentWindow.TopMulls.Count > 0 Then
                        lastMainMull.BottomWindows.AddRangeUnique(currentWindow.TopMull.BottomWindows)
                        lastMainMull.TopWindows.AddRangeUnique(currentWindow.TopMull.TopWindows)
                        lastMainMull.BottomWindowSets.AddRangeUnique(currentWindow.TopMull.BottomWindowSets)
                        lastMainMull.TopWindowSets.AddRangeUnique(currentWindow.TopMull.TopWindowSets)
                        ' The width is measured from the window set's start. Example: StartX 0, a
                        ' later mull ending at X 96, and a main width of 48 give a new width of
                        ' 96.
                        If currentWindow.TopMull.EndX - currentWindowset.StartX > lastMainMull.Width Then lastMainMull.Width = currentWindow.TopMull.EndX - currentWindowset.StartX
                        Params.WindowGroup.mulls.Remove(currentWindow.TopMull)
                        currentWindow.TopMulls.Clear()
                        currentWindow.TopMulls.Add(lastMainMull)
                    ElseIf currentWindow.BottomMulls.Count > 0 Then
                        currentWindow.BottomMulls.Clear()
                        currentWindow.BottomMulls.Add(lastMainMull)
                    End If
                Next
            End If
        Next
    End Sub


    ''' <summary>
    ''' Draws the section view first, then adds the joint only for the merged mitered joint type.
    ''' The joint step works on layers with the same "Sky Wall Section" name that the section view
    ''' uses.
    ''' </summary>
    Public Shared Sub CommonDrawMePrivate(ByVal sourceCommon As MIREVELCommon, ByVal skyWallProps As SkywallUnit.BaseProperties)
        SkywallUnit.DrawElevationView(sourceCommon, skyWallProps)

        Select Case skyWallProps.DrawingJointType
            Case SkyWallJointDrawingType.MergedMiteredJoint
                SkywallUnit.DrawMergedMiteredJoint(sourceCommon, skyWallProps)
        End Select
    End Sub
    ''' <summary>
    ''' A missing mull counts as valid; a mull is invalid only when its type is Undefined.
    ''' </summary>
    Public Shared Function ElevationViewValid(ByVal sourceMull As Mull) As Boolean
        If sourceMull Is Nothing Then Return True

        Return (sourceMull.MullType <> MullTypes.Undefined)
    End Function
    ''' <summary>
    ''' A Nothing list is valid, and checking stops at the first invalid mull.
    ''' </summary>
    Public Shared Function ElevationViewValid(ByVal sourceMulls As MullList) As Boolean
        Dim retVal As Boolean = True

        If sourceMulls Is Nothing Then Return retVal

        For Each currentMull As Mull In sourceMulls
            retVal = ElevationViewValid(currentMull)
            If Not retVal Then Exit For
        Next

        Return retVal
    End Function
    ''' <summary>
    ''' Checks all four sides of the window and stops at the first side that fails.
    ''' </summary>
    Public Shared Function ElevationViewValid(ByVal sourceWindow As AWindow) As Boolean
        Dim retVal As Boolean = True

        If sourceWindow Is Nothing Then Return retVal

        retVal = ElevationViewValid(sourceWindow.LeftMulls)
        If retVal Then retVal = ElevationViewValid(sourceWindow.RightMulls)
        If retVal Then retVal = ElevationViewValid(sourceWindow.TopMulls)
        If retVal Then retVal = ElevationViewValid(sourceWindow.BottomMulls)

        Return retVal
    End Function
    ''' <summary>
    ''' Valid when every window passes, and an empty list is valid.
    ''' </summary>
    Public Shared Function ElevationViewValid(ByVal sourceWindows As WindowList) As Boolean
        Dim retVal As Boolean = True

        For Each currentWindow As AWindow In sourceWindows
            retVal = ElevationViewValid(currentWindow)
            If Not retVal Then Exit For
        Next

        Return retVal
    End Function

    ''' <summary>
    ''' Draws a side section to the right of the unit: one frame-thick rectangle per column-zero
    ''' window, stacked by height, with canopy rectangles rotated to the roof angle. It draws
    ''' nothing when no sky wall set has a positive angle.
    ''' </summary>
    Private Shared Sub DrawElevationView(ByVal sourceCommon As MIREVELCommon, ByVal skyWallProps As BaseProperties)
        Const SKYWALL_SECTION_LAYER_NAME As String = "Sky Wall Section"

        Dim oaStats As OverallSizeProperties = SharedLibrary.GetOAValues(sourceCommon)
        ' The section starts 10 units past the overall end X, level with the overall start Y.
        Dim ptDrawOrigin As Point = New Point((oaStats.EndPoint.X + 10), (oaStats.StartPoint.Y + 0))
        Dim segmentsDictionary As New Dictionary(Of Single, SegmentList)
        Dim currentSegment As SegmentList = Nothing
        Dim tlWindows As SortedDictionary(Of Single, AWindow) = New SortedDictionary(Of Single, AWindow)
        Dim currentWindow As AWindow = Nothing
        Dim ptRotation As PointD
        Dim rAngle As Double = 0

        Dim masterElevationLayer As LayerContainer
        Dim currentLineSegment As LineSegment

        ' Uses the first sky wall set that has a positive angle, in radians.
        For Each currentWindowset As AWindowset In sourceCommon.WindowSets
            If currentWindowset.ProductConfiguration = ProductConfigurations.SkyWall Then
                rAngle = BaseProperties.AngleOfDeflection(currentWindowset, AngleUnitOfMeasure.Radian)
                If rAngle > 0 Then Exit For
            End If
        Next

        'if we dont have a skywall, or it is a square window - quit
        If rAngle <= 0 Then Return

        ' The sorted dictionary orders the rows by StartY. Only the first window found at each
        ' StartY is kept.
        For Each currentWindow In sourceCommon.Windows
            If currentWindow.GridPositions.InColumnZero AndAlso Not tlWindows.ContainsKey(currentWindow.StartY) Then
                tlWindows.Add(currentWindow.StartY, currentWindow)
            End If
        Next

        For Each currentWindow In tlWindows.Values
            ' Each rectangle is FrameThickness wide and as tall as its window.
            currentSegment = SharedLibrary.DrawingHelpers.DrawRectangleSegments(ptDrawOrigin.X, ptDrawOrigin.Y,
                                                                skyWallProps.FrameThickness, currentWindow.Height)

            'shift the point
            ptDrawOrigin.Y += currentWindow.Height
            ' The origin moves past the window and its top mull, so the next rectangle starts
            ' above them.
            If currentWindow.TopMull IsNot Nothing Then ptDrawOrigin.Y += currentWindow.TopMull.Height

            'rotate top window if necessary
            If (currentWindow.ProductConfiguration = ProductConfigurations.SkyWall) AndAlso (currentWindow.WindowLocation = StandardWindowLocations.Canopy) Then
                ptRotation = New PointD(currentSegment.GetMaxX, currentSegment.GetMinY)
                ' Rotates about the rectangle's max X and min Y corner by 270 degrees plus the
                ' angle. Example: 30 degrees gives 4.712 + 0.524 = 5.236 rad, which is 300
                ' degrees.
                currentSegment = SharedLibrary.DrawingHelpers.RotateSegementList(ptRotation, 270 * (Math.PI / 180) + rAngle, currentSegment)
            End If

            ' Only the first segment list at each StartY is kept.
            If Not segmentsDictionary.ContainsKey(currentWindow.StartY) Then segmentsDictionary.Add(currentWindow.StartY, currentSegment)
        Next

        ' Each rectangle gets its own layer. Only line segments are turned into white lines.
        For Each currentSegment In segmentsDictionary.Values
            masterElevationLayer = New LayerContainer(SKYWALL_SECTION_LAYER_NAME)
            For Each currentSegmentLine As ISegment In currentSegment
                If currentSegmentLine.SegmentType = SegmentTypes.Line Then
                    currentLineSegment = CType(currentSegmentLine, LineSegment)
                    masterElevationLayer.AddPrime(New DrawLine(currentLineSegment.StartX, currentLineSegment.StartY,
                                                         currentLineSegment.EndX, currentLineSegment.EndY,
                                                         0, System.Drawing.Color.White, 0))
                End If
            Next

            sourceCommon.oPC.AddLayer(masterElevationLayer)
        Next
    End Sub
    ''' <summary>
    ''' For each sky wall window, reads the points of the lines in its "Sky Wall Section" layers and
    ''' draws miter lines to a shared corner point. It then makes one edge line transparent so the
    ''' two pieces look joined.
    ''' </summary>
    Private Shared Sub DrawMergedMiteredJoint(ByVal sourceCommon As MIREVELCommon, ByVal skyWallProps As BaseProperties)
        Dim pdOuterCorner As PointD
        Dim cdLines As Dictionary(Of Integer, DrawLine)
        Dim iLine As Integer
        Dim tmpPoint As PointD
        Dim ptFirstPoint As PointD
        Dim ptLastPoint As PointD
        Dim ptStartPoint As PointD
        Dim ptCornerPoint As PointD
        Dim ClosurePrime As PrimeContainer
        Dim CurrentLayer As LayerContainer = Nothing
        ClosurePrime = New PrimeContainer

        For Each currentWindow As AWindow In sourceCommon.Windows
            If currentWindow.ProductConfiguration = ProductConfigurations.SkyWall Then
                ' A window can have several section layers, and each one is handled on its own.
                For Each CurrentLayer In SharedLibrary.DrawingHelpers.GetAllLayersByName(currentWindow.oPC.oLayers, "Sky Wall Section")
                    Dim alLinePoints As New List(Of PointD)
                    iLine = 0
                    cdLines = New Dictionary(Of Integer, DrawLine)
                    Dim currentLine As DrawLine = Nothing
                    ' Compares the full type name as text, so only exact DrawLine instances are
                    ' collected. iLine counts only those lines, giving each one its key.
                    For Each TmpPrime As Object In CurrentLayer.oPrimes
                        Select Case TmpPrime.GetType.ToString
                            Case "DorroTo.RenderControl.Primes.DrawLine"
                                currentLine = CType(TmpPrime, DrawLine)
                                If currentLine IsNot Nothing Then
                                    tmpPoint = SharedLibrary.DrawingHelpers.GetPointByType(currentLine, LinePointLocation.StartPoint)
                                    If Not cdLines.ContainsKey(iLine) Then cdLines.Add(iLine, currentLine)
                                    alLinePoints.Add(tmpPoint)
                                    alLinePoints.Add(SharedLibrary.DrawingHelpers.GetPointByType(currentLine, LinePointLocation.EndPoint))
                                End If
                                iLine += 1
                        End Select
                    Next
                    Dim LineColor = System.Drawing.Color.White
                    Select Case currentWindow.WindowLocation
                        Case StandardWindowLocations.Canopy
                            ' Canopy pieces join from their bottom-left point to the corner that
                            ' an earlier non-canopy window stored. The window enumeration order
                            ' must therefore reach a face window first.
                            ptFirstPoint = SharedLibrary.DrawingHelpers.GetBottomRightPoint(alLinePoints.ToArray())
                            ptLastPoint = SharedLibrary.DrawingHelpers.GetLeftBottomPoint(alLinePoints.ToArray())
                            ptStartPoint = ptLastPoint
                            ptCornerPoint = pdOuterCorner
                        Case Else
                            ' Face pieces use their top edge. The corner is raised from the
                            ' top-left point by the miter offset and saved for the canopy that
                            ' follows.
                            ptFirstPoint = SharedLibrary.DrawingHelpers.GetTopLeftPoint(alLinePoints.ToArray())
                            ptLastPoint = SharedLibrary.DrawingHelpers.GetTopRightPoint(alLinePoints.ToArray())
                            ptStartPoint = ptFirstPoint
                            ptCornerPoint = ptStartPoint
                            ' The offset is tan(angle / 2) × thickness. Example: 30 degrees and a
                            ' thickness of 2.75 give tan(15°) × 2.75 = 0.737.
                            ptCornerPoint.Y += Math.Tan(BaseProperties.AngleOfDeflection(currentWindow.ParentWindowset, AngleUnitOfMeasure.Radian) / 2) * skyWallProps.FrameThickness
                            pdOuterCorner = ptCornerPoint
                            CurrentLayer.AddPrime(New DrawLine(CSng(ptLastPoint.X), CSng(ptLastPoint.Y), _
                                CSng(ptCornerPoint.X), CSng(ptCornerPoint.Y), 0, LineColor, 0))

                    End Select
                    ' Both branches draw from their start point to the corner; face windows also
                    ' get the line from the top-right point drawn above.
                    CurrentLayer.AddPrime(New DrawLine(CSng(ptStartPoint.X), CSng(ptStartPoint.Y), _
                                            CSng(ptCornerPoint.X), CSng(ptCornerPoint.Y), 0, LineColor, 0))

                    ' Hides the first collected line that ends at ptLastPoint by making it
                    ' transparent.
                    For Each iLine In cdLines.Keys
                        currentLine = cdLines(iLine)
                        If SharedLibrary.DrawingHelpers.GetPointByType(currentLine, LinePointLocation.EndPoint) = ptLastPoint Then
                            currentLine.LineColor = System.Drawing.Color.Transparent
                            Exit For
                        End If
                    Next


                Next

            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the transom count from the "Sky Wall Transom Count" layout question. It returns 0 for
    ''' sets that are not sky walls, or when the question is missing or has no positive value.
    ''' </summary>
    Public Shared ReadOnly Property TransomCount(ByVal sourceWindowset As AWindowset) As Integer
        Get
            Dim iTransomCount As Integer = 0

            If sourceWindowset.ProductConfiguration = ProductConfigurations.SkyWall Then
                Dim transomQuestion As Question = sourceWindowset.LayoutQuestions("Sky Wall Transom Count")

                If (transomQuestion IsNot Nothing) AndAlso (transomQuestion.CurrentFloatValue > 0) Then
                    ' The conversion to Integer uses VB rounding, so 2.0 gives 2.
                    iTransomCount = CType(transomQuestion.CurrentFloatValue, Integer)
                End If
            End If

            Return iTransomCount
        End Get
    End Property
    ''' <summary>
    ''' Predicts Canopy only when rowIndex equals NumberHigh; every other position keeps the
    ''' location passed in.
    ''' </summary>
    Public Shared ReadOnly Property ForcastedWindowLocation(ByVal sourceWindowset As AWindowset, ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal defaultLocation As StandardWindowLocations) As StandardWindowLocations
        Get
            If rowIndex = sourceWindowset.NumberHigh Then Return StandardWindowLocations.Canopy

            Return defaultLocation
        End Get
    End Property
    Public Shared ReadOnly Property HasSkyWall(ByVal sourceCommon As MIREVELCommon) As Boolean
        Get
            Return HasSkyWall(sourceCommon.WindowSets)
        End Get
    End Property
    ''' <summary>
    ''' Returns on the first sky wall window set found; an empty list gives False.
    ''' </summary>
    Public Shared ReadOnly Property HasSkyWall(ByVal windowsets As WindowSetList) As Boolean
        Get
            For Each currentWindowset As AWindowset In windowsets
                If currentWindowset.ProductConfiguration = ProductConfigurations.SkyWall Then
                    Return True
                End If
            Next

            Return False
        End Get
    End Property
End Class
