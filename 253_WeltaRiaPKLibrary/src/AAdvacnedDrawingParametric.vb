Imports System.ComponentModel
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes
Imports ZALDETIA.DataAccess
Imports ZALDETIA.DataAccessInterface
Imports WeltaRia
Imports ZALDETIA.Protocol
Imports DI = WeltaRia.DimensionIDs
Imports EI = WeltaRia.ErrorIDs
Imports PrP = WeltaRia.AadvancedDrawingParametricProperties
Imports WeltaRia.PKLibrary.SharedLibrary
Imports WeltaRia.PKLibrary.SharedLibrary.ProductConfigurationHelpers
Imports System.Windows.Forms
Imports ZALDETIA.Shapes.PrimeAdapter

<Serializable()>
Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric, INotifyPropertyChanged, IMessageLogger

#Region " Constants "

    Public Const SerializationAttributeValue As String = "Value"

#End Region

#Region " Private Variables "

    Private dStartX As Double

    Private dStartY As Double

    Private oFacing As FacingTypes

    Private dWidth As Double

    Private dHeight As Double

    Private dHeadLength As Double

    Private dShortSide As Double

    Private dTallSide As Double

    Private dRadius As Double

    Private dMajorRadius As Double

    Private dMinorRadius As Double

    Private dHeadRadius As Double

    Private dHeadMinorRadius As Double

    Private dHeadMajorRadius As Double

    Private dSillRadius As Double

    Private dSillMinorRadius As Double

    Private dSillMajorRadius As Double

    Private dSubMajorAxis As Double

    Private dSubMinorAxis As Double

    Private dHorizontalDistance As Double

    Private dVerticalFaceDimension As Double

    Private dHorizontalFaceDimension As Double

    Private dInsideFaceDimension As Double

    Private dXAxis As Double

    Private dYAxis As Double

    Private dPitchAngle As Double

    Private oShape As ExtendedShapes

    ''' <summary>
    ''' This is kept apart from oShape, so the shape type in use can differ from the one the ADP
    ''' started with.
    ''' </summary>
    Private oOriginalShape As ExtendedShapes

    Private oID As Guid

    Private oGeneralOrientation As GeneralOrientations

    Private bAutoCalculateShape As Boolean

    Private bHoldSize As Boolean

    Private bHoldLocation As Boolean

    Private bDrawParametric As Boolean

    ''' <summary>
    ''' Each assigned object is stored together with a separate Guid. This allows the object
    ''' reference and its ID to be held independently of each other.
    ''' </summary>
    Private oAssignedWindow As AWindow

    Private oAssignedWindowID As Guid

    Private oAssignedWindowset As AWindowset

    Private oAssignedWindowsetID As Guid

    Private oAssignedWindowGroup As AWindowGroup

    Private oAssignedMull As Mull

    Private oAssignedMullID As Guid

    Private oDimensionReportingSettings As StandardDimensionReportingLocations

    Private oFillStyle As PrimeFill

    Private bCloseShape As Boolean

    Private bAutoGenerateComponents As Boolean

    Private oAssignedOffsetSettings As OffsetSettings

    Private bInvalidOffsettedShape As Boolean

    Private oParentParametric As AContainerParametric

    ''' <summary>
    ''' This is the one field that is Protected rather than Private, so derived classes may read
    ''' and replace the component list directly.
    ''' </summary>
    Protected oComponents As List(Of IComponent)

    Private bAddReportingLayers As Boolean

    Private oShapeLookupList As TwoDimensionalShapeMetadataLists

    Private oCalculationSpecifications As ACalculationSpecification

    Private bDrawChildrenParametrics As Boolean

    Private oAdorners As Dictionary(Of String, AADPAdorner)

    Private oDrawingDetails As Dictionary(Of String, AADPDrawingDetail)

    Private oDrawingSettings As ADPDrawingSettings

    Private bSyncingEnabled As Boolean

    Private oRecalculationMethod As RecalculationMethods

    Private oSubUnitCreationAttributes As ADPSubUnitCreationAttributes

    ''' <summary>
    ''' These maps are keyed by a property name string. Dimensions, questions and other objects
    ''' each have their own map, and the drawing map only records names in a set.
    ''' </summary>
    Private oPropertyToDimension As Dictionary(Of String, Dimension)

    Private oPropertyToQuestion As Dictionary(Of String, Question)

    Private oPropertyToOther As Dictionary(Of String, Object)

    Private oMeasurementsInfo As Dictionary(Of ExtendedMeasurementTypes, IMeasurementInfo)

    Private iLastEqualSizingWidthCount As Integer

    Private iLastEqualSizingHeightCount As Integer

    Private oSyncSettings As ADPSyncSettings

    ''' <summary>
    ''' These lists gather child ADPs that were added or removed but not yet processed. The two
    ''' Boolean flags below control whether each list collects entries.
    ''' </summary>
    Private oUnhandledAddedChildADPs As List(Of AAdvacnedDrawingParametric)

    Private oUnhandledRemovedChildADPs As List(Of AAdvacnedDrawingParametric)

    Private bTrackUnhandledAddedChildADPs As Boolean

    Private bTrackUnhandledRemovedChildADPs As Boolean

    Private m_Limitations As LimitationList

    Private bHistoryEnabled As Boolean

    Private oPropertyToDrawing As HashSet(Of String)

#End Region

#Region " Shared Properties "

    ''' <summary>
    ''' Gets the array of shapes supported by this ADP
    ''' </summary>
    ''' <value>The array of supported shapes</value>
    ''' <remarks>Does not support borrowed shapes.</remarks>
    Public Shared ReadOnly Property SupportedShapes() As ExtendedShapes()
        Get
            ' A new array is built on every call. A caller may change the returned array
            ' without affecting other callers, but each call costs an allocation.
            Return New ExtendedShapes() {ExtendedShapes.Rectangle, ExtendedShapes.RightTriangle, ExtendedShapes.ExtendedRightTriangle, ExtendedShapes.IsoscelesTriangle, ExtendedShapes.ExtendedIsoscelesTriangle,
                                  ExtendedShapes.ClippedCorner, ExtendedShapes.DoubleClippedCorner, ExtendedShapes.Octagon, ExtendedShapes.Hexagon, ExtendedShapes.Diamond, ExtendedShapes.HalfRound,
                                  ExtendedShapes.ExtendedHalfRound, ExtendedShapes.Eyebrow, ExtendedShapes.ExtendedEyebrow, ExtendedShapes.ExtendedAsymmetricalEyebrow, ExtendedShapes.QuarterRound,
                                  ExtendedShapes.ExtendedQuarterRound, ExtendedShapes.QuarterEyebrow, ExtendedShapes.ExtendedQuarterEyebrow, ExtendedShapes.GothicEyebrow, ExtendedShapes.ExtendedGothicEyebrow,
                                  ExtendedShapes.FullCircle, ExtendedShapes.StandardHorizontalRect, ExtendedShapes.StandardVerticalRect, ExtendedShapes.ArchOutArchIn, ExtendedShapes.RectOutArchIn,
                                  ExtendedShapes.ArchOutRectIn, ExtendedShapes.AsymmetricalArchOutArchIn, ExtendedShapes.InvArchOutInvArchIn, ExtendedShapes.RectOutInvArchIn, ExtendedShapes.InvArchOutRectIn,
                                  ExtendedShapes.ArchOutInvArchIn, ExtendedShapes.OgeeOutOgeeIn, ExtendedShapes.RectOutOgeeIn, ExtendedShapes.OgeeOutRectIn, ExtendedShapes.InvOgeeOutInvOgeeIn,
                                  ExtendedShapes.RectOutInvOgeeIn, ExtendedShapes.InvOgeeOutRectIn, ExtendedShapes.FrenchOgeeOutFrenchOgeeIn, ExtendedShapes.RectOutFrenchOgeeIn, ExtendedShapes.FrenchOgeeOutRectIn,
                                  ExtendedShapes.BulletRail, ExtendedShapes.ArchDefRectOutArchDefRectIn, ExtendedShapes.PeakedOutInvPeakedIn, ExtendedShapes.TrueCircleRail, ExtendedShapes.RectOutPeakIn,
                                  ExtendedShapes.RectHalfCircleOutRectHalfCircleIn, ExtendedShapes.RectHalfOvalOutRectHalfOvalIn, ExtendedShapes.TruncatedHip, ExtendedShapes.FullOval, ExtendedShapes.AngleOutAngleIn,
                                  ExtendedShapes.AngleRectOutAngleRectIn, ExtendedShapes.AngleRectOutAngleIn, ExtendedShapes.RectOutAngleRectIn, ExtendedShapes.QuarterArchOutQuarterArchIn, ExtendedShapes.RectOutQuarterArchIn,
                                  ExtendedShapes.QuarterArchOutRectIn, ExtendedShapes.RectOutHalfOgeeIn, ExtendedShapes.HalfOgeeOutRectIn, ExtendedShapes.EllipticalEyebrowOutEllipseIn, ExtendedShapes.ArchOutEllipseIn,
                                  ExtendedShapes.ExtendedEllipse, ExtendedShapes.ExtendedQuarterEllipse, ExtendedShapes.QuarterArchOutQuarterEllipseIn, ExtendedShapes.QtrEllipticalEyebrowOutQtrEllipticalMajorEyebrowIn}
        End Get
    End Property

    ''' <summary>
    ''' Determines whether or not the passed in shape is supported
    ''' </summary>
    ''' <param name="SourceShape">The shape to check</param>
    ''' <returns>Boolean value designating whether the passed in shape is supported or not</returns>
    ''' <remarks>Does not support borrowed shapes</remarks>
    Public Shared Function IsShapeSupported(SourceShape As ExtendedShapes) As Boolean
        ' The list is rebuilt from a fresh array on each call, and the lookup is a linear
        ' search through every supported shape.
        Dim oSupportedShapes As List(Of ExtendedShapes) = New List(Of ExtendedShapes)(SupportedShapes)

        If oSupportedShapes.Contains(SourceShape) Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region " Public Functionality "

    ''' <summary>
    ''' Compares two ADPs based on their StartY, StartX properties
    ''' </summary>
    ''' <param name="x">First ADP</param>
    ''' <param name="y">Second ADP</param>
    ''' <returns>-1 if the first's StartY or StartX is less than the second, 0 if they are equal, 1 if the first's StartY or StartX is greater than the second</returns>
    Public Overloads Shared Function CompareStartYStartX(x As AAdvacnedDrawingParametric, y As AAdvacnedDrawingParametric) As Integer
        ' Nothing sorts before any instance, and two Nothings are equal. This lets the method
        ' serve as a Comparison delegate for List.Sort on lists that contain Nothing.
        If x Is Nothing Then
            If y Is Nothing Then
                Return 0
            End If

            Return -1
        Else
            If y Is Nothing Then
                Return 1
            End If

            ' Rows come first and columns second. A shape at (StartX 50, StartY 0) sorts
            ' before one at (StartX 0, StartY 10). Only equal StartY values fall back to
            ' StartX.
            Dim iComparisonResult = x.StartY.CompareTo(y.StartY)

            If iComparisonResult = 0 Then
                iComparisonResult = x.StartX.CompareTo(y.StartX)
            End If

            Return iComparisonResult
        End If
    End Function

    ''' <summary>
    ''' Compares two ADPs based on their StartX property
    ''' </summary>
    ''' <param name="x">First ADP</param>
    ''' <param name="y">Second ADP</param>
    ''' <returns>-1 if the first's StartX is less than the second, 0 if they have equal StartX's, 1 if the first's StartX is greater than the second</returns>
    Public Overloads Shared Function CompareStartX(x As AAdvacnedDrawingParametric, y As AAdvacnedDrawingParametric) As Integer
        If x Is Nothing Then
            If y Is Nothing Then
                Return 0
            End If

            Return -1
        Else
            If y Is Nothing Then
                Return 1
            End If

            ' Double.CompareTo orders NaN below every number and equal to NaN, so a NaN
            ' coordinate still gives a consistent sort order.
            Return x.StartX.CompareTo(y.StartX)
        End If
    End Function

    ''' <summary>
    ''' Compares two ADPs based on their StartY property
    ''' </summary>
    ''' <param name="x">First ADP</param>
    ''' <param name="y">Second ADP</param>
    ''' <returns>-1 if the first's StartY is less than the second, 0 if they have equal StartY's, 1 if the first's StartY is greater than the second</returns>
    Public Overloads Shared Function CompareStartY(x As AAdvacnedDrawingParametric, y As AAdvacnedDrawingParametric) As Integer
        If x Is Nothing Then
            If y Is Nothing Then
                Return 0
            End If

            Return -1
        Else
            If y Is Nothing Then
                Return 1
            End If

            ' Nothing handling is the same as in CompareStartX, so all three comparers place
            ' Nothing first.
            Return x.StartY.CompareTo(y.StartY)
        End If
    End Function

    ''' <summary>
    ''' A Nothing or empty window list returns a new empty list rather than Nothing. Otherwise
    ''' the components come from a temporary GeneralShapeParametric that is built only to read
    ''' its perimeter.
    ''' </summary>
    Public Shared Function GetWindowlistPerimeterComponents(SourceWindowlist As List(Of WeltaRia.AWindow)) As List(Of IComponent)
        Dim WindowlistPerimeterComponents As List(Of IComponent) = New List(Of IComponent)
        If SourceWindowlist IsNot Nothing AndAlso SourceWindowlist.Count > 0 Then
            ' This parametric is never stored or returned. Only its Components list leaves the
            ' method.
            Dim TestParametric As New PKLibrary.GeneralShapeParametric()
            TestParametric.GenerateFromWindowlist(SourceWindowlist)
            WindowlistPerimeterComponents = TestParametric.Components
        End If
        Return WindowlistPerimeterComponents
    End Function

#Region "Standard or custom options helper"

    ''' <summary>
    ''' Gets the value from either the standard option or the custom option.
    ''' </summary>
    ''' <param name="standard">The standard option which is a multi-choice numeric question. Null is allowed.</param>
    ''' <param name="custom">The custom option which is a free numeric question. It is required.</param>
    ''' <returns>The value from standard or custom option.</returns>
    ''' <remarks>If the standard option does not exist or if the standard option has custom value, the custom option value will be returned.</remarks>
    Protected Shared Function GetValueFromStandardOrCustom(ByVal standard As Question, ByVal custom As Question) As Single
        ' Argument checks run before any value is read, so a wrongly typed question throws
        ' rather than returning a misleading number.
        If custom Is Nothing Then
            Throw New ArgumentNullException("custom", "The custom option is required.")
        End If

        If custom.QuestionType <> QuestionTypes.FreeNumeric Then
            Throw New ArgumentException("FreeNumeric question type is expected.", "custom")
        End If

        If standard IsNot Nothing Then
            If standard.QuestionType <> QuestionTypes.MultiChoiceNumeric Then
                Throw New ArgumentException("MultiChoiceNumeric question type is expected.", "standard")
            End If

            ' The standard answer wins unless it is the custom answer. In that case, or when
            ' there is no standard question, the free numeric custom value is used.
            If Not QnAHelpers.IsCustomAnswer(standard.CurrentAnswer) Then
                Return standard.CurrentAnswer.FloatValue
            End If
        End If

        Return custom.CurrentFloatValue
    End Function

    ''' <summary>
    ''' Gets the and converts value from either the standard option or the custom option to an integer.
    ''' </summary>
    ''' <param name="standard">The standard option which is a multi-choice numeric question. Null is allowed.</param>
    ''' <param name="custom">The custom option which is a free numeric question. It is required.</param>
    ''' <returns>The value from standard or custom option.</returns>
    ''' <remarks>If the standard option does not exist or if the standard option has custom value, the custom option value will be returned.</remarks>
    Protected Shared Function GetValueFromStandardOrCustomInt(ByVal standard As Question, ByVal custom As Question) As Integer
        ' Convert.ToInt32 rounds to the nearest integer and sends halves to the even
        ' neighbour, so 2.5 gives 2 and 3.5 gives 4. It does not truncate. NaN, or a value
        ' outside the Int32 range, throws OverflowException.
        Return Convert.ToInt32(AAdvacnedDrawingParametric.GetValueFromStandardOrCustom(standard, custom))
    End Function

    ''' <summary>
    ''' Sets value for the standard or custom option.
    ''' </summary>
    Protected Shared Sub SetValueForStandardOrCustom(ByVal value As Single, ByVal standard As Question, ByVal custom As Question, Optional ByVal tolerance As Single = 0.001)
        If custom Is Nothing Then
            Throw New ArgumentNullException("custom", "The custom option is required.")
        End If

        If custom.QuestionType <> QuestionTypes.FreeNumeric Then
            Throw New ArgumentException("FreeNumeric question type is expected.", "custom")
        End If

        If standard IsNot Nothing Then
            If standard.QuestionType <> QuestionTypes.MultiChoiceNumeric Then
                Throw New ArgumentException("MultiChoiceNumeric question type is expected.", "standard")
            End If

            ' The lookup matches within the tolerance, not exactly. With the default 0.001, a
            ' value of 24.0005 selects an answer of 24.
            Dim oAnswer As Answer = standard.Answers.FindByFloatValue(value, tolerance)

            If oAnswer Is Nothing Then
                ' No standard answer lies within tolerance of the value, so the answer whose
                ' FloatValue is exactly -99 is picked instead, with zero tolerance. If that
                ' answer is absent too, oAnswer stays Nothing and is passed on as is.
                oAnswer = standard.Answers.FindByFloatValue(-99, 0)
            End If

            standard.SetCurrentAnswerAndAnsweredBy(oAnswer, AnsweredBy.ADP)
        End If

        ' The custom option is always written, even when a standard answer matched. This keeps
        ' both questions in step, so the getter returns the same value whichever one it reads.
        custom.SetCurrentFloatValueAndAnsweredBy(value, AnsweredBy.ADP)
    End Sub

#End Region

#Region "Determine if properties should sync to assigned objects."

    ''' <summary>
    ''' Determines whether or not an adp property should sync to a corresponding dimension
    ''' </summary>
    ''' <param name="adpValue">The value of the adp property</param>
    ''' <param name="dimension">The dimension counterpart</param>
    ''' <returns>Boolean value designating whether or not a sync should occur</returns>
    ''' <remarks>Will not sync if the dimension is null, or the adp property is equal to the dimension value, or the adp property is 0 and the dimension value is -1</remarks>
    Public Overloads Shared Function ShouldSyncAdpProperty(adpValue As Double, dimension As Dimension) As Boolean
        ' This is the common case, where hidden dimensions are never written to.
        Return ShouldSyncAdpProperty(adpValue, dimension, False)
    End Function

    ''' <summary>
    ''' Determines whether or not an adp property should sync to a corresponding dimension
    ''' </summary>
    ''' <param name="adpValue">The value of the adp property</param>
    ''' <param name="dimension">The dimension counterpart</param>
    ''' <param name="syncHidden">Determines whether or not hidden dimensions be synced to</param>
    ''' <returns>Boolean value designating whether or not a sync should occur</returns>
    ''' <remarks>Will not sync if the dimension is null, or the dimension is hidden and syncHidden is false, or the adp property is equal to the dimension value, or the adp property is 0 and the dimension value is -1</remarks>
    Public Overloads Shared Function ShouldSyncAdpProperty(adpValue As Double, dimension As Dimension, syncHidden As Boolean) As Boolean
        'Assure that the dimension is not null
        If dimension Is Nothing Then
            Return False
        End If

        'Assure that we don't change the value of a hidden dimension
        If Not syncHidden Then
            If Not dimension.Visible Then
                Return False
            End If
        End If

        'If the ADP value is the same as the dimension's value, no need to update the ADP
        If Convert.ToSingle(adpValue) = dimension.Value Then
            Return False
        End If

        'Catch the case of the dimension value being -1 and other conditions checking it as equal to 0
        If dimension.Value = -1 AndAlso adpValue = 0 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Determines whether or not an adp property should sync to a corresponding question
    ''' </summary>
    ''' <param name="adpValue">The value of the adp property</param>
    ''' <param name="question">The question counterpart</param>
    ''' <returns>Boolean value designating whether or not a sync should occur</returns>
    ''' <remarks>Will not sync if the question is null, or the adp property is equal to the question value, the question value is -1, or the adp property is 0 and the dimension value is -1</remarks>
    Public Overloads Shared Function ShouldSyncAdpProperty(adpValue As Double, question As Question) As Boolean
        'Assure that the question is not null
        If question Is Nothing Then
            Return False
        End If

        'Assure that we don't change the value of something flagged as "don't care"
        If question.CurrentFloatValue = -1 Then
            Return False
        End If

        'If the ADP value is the same as the question's value, no need to update the ADP
        If Convert.ToSingle(adpValue) = question.CurrentFloatValue Then
            Return False
        End If

        'Catch the case of the question value being -1 and other conditions checking it as equal to 0
        If question.CurrentFloatValue = -1 AndAlso adpValue = 0 Then
            Return False
        End If

        Return True
    End Function

#End Region

#End Region

#Region " Events "

#Region "Events for derived classes constacted from NotifyPropertyChanged"

    ''' <summary>
    ''' Visual Basic only allows RaiseEvent inside the declaring class. Derived classes cannot
    ''' raise this event, or the ADP events below, directly and must go through a member of this
    ''' class.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#End Region

#Region "ADP events"

    Public Event DimensionChanged As DimensionChangedEventHandler

    Public Event Recalculated As RecalculatedEventHandler

    Public Event SubParametricAdded As SubParametricAddedEventHandler

    Public Event SubParametricRemoved As SubParametricRemovedEventHandler

    Public Event DefaultPropertyRequested As DefaultPropertyRequestedEventHandler

    Public Event SyncToWindowRequested As SyncToWindowRequestedEventHandler

    Public Event AssignedWindowChanged As AssignedWindowChangedEventHandler

    Public Event AssignedWindowsetChanged As AssignedWindowsetChangedEventHandler

    Public Event AssignedWindowGroupChanged As AssignedWindowGroupChangedEventHandler

    Public Event AssignedMullChanged As AssignedMullChangedEventHandler

    Public Event ValidationErrorOccured As ValidationErrorOccuredEventHandler

    Public Event ResettingPropertyBindings As ResettingPropertyBindingsEventHandler

    Public Event SyncingFromAssignedDimension As SyncingFromAssignedDimensionEventHandler

    Public Event SyncingFromAssignedQuestion As SyncingFromAssignedQuestionEventHandler

    Public Event SyncingFromAssignedOther As SyncingFromAssignedOtherEventHandler

    Public Event SyncingToAssignedDimension As SyncingToAssignedDimensionEventHandler

    Public Event SyncingToAssignedQuestion As SyncingToAssignedQuestionEventHandler

    Public Event SyncingToAssignedOther As SyncingToAssignedOtherEventHandler

    Public Event DeterminingSyncingRequiredForDimension As DeterminingSyncingRequiredForDimensionEventHandler

    Public Event DeterminingSyncingRequiredForQuestion As DeterminingSyncingRequiredForQuestionEventHandler

    Public Event DeterminingSyncingRequiredForOther As DeterminingSyncingRequiredForOtherEventHandler

    Public Event RequestDrawingSettings As RequestDrawingSettingsEventHandler

    Public Event DeterminingSyncingRequiredForDrawing As DeterminingSyncingRequiredForDrawingEventHandler

    Public Event SyncingFromAssignedDrawing As SyncingFromAssignedDrawingEventHandler

    Public Event BeforeDrawAdpAdorners As BeforeDrawAdpAdornersEventHandler

#End Region

#End Region

End Class
