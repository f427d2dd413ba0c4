' Turns a chosen window shape and a source object into a dimensioning template.
' UpdateDimensioningTemplate clears the template and builds a temporary GeneralShapeParametric
' from whichever source property is set. It copies the generated components into the template,
' each with an alignment option, then dispatches on Shape to a per-shape routine. Each per-shape
' routine creates measurement objects, names and types them through LoadTemplateMeasurement,
' registers them on the template, and attaches components or sub-measurements. It then locks or
' unlocks some of them through LockMeasurement and UnlockMeasurement. The Shape, source properties
' and AssignedDimensions set on the instance beforehand decide which measurements appear and which
' stay locked.
Imports System.ComponentModel

Public MustInherit Class ADimensioningTemplateGenerator
    Implements IDimensioningTemplateGenerator

#Region "Class Methods"
    ''' <summary>
    ''' Every ExtendedShapes value except NotSpecified counts as known, so a newly added enum member
    ''' is reported as known even if UpdateDimensioningTemplate has no Case for it. Being Shared, it
    ''' can be called without a generator instance.
    ''' </summary>
    Public Shared Function IsKnownTCDShape(ByVal SourceShape As ExtendedShapes) As Boolean
        Select Case SourceShape
            Case ExtendedShapes.NotSpecified
                Return False
            Case Else
                Return True
        End Select
    End Function
#End Region

#Region "Interface Events"
    ''' <summary>
    ''' Raised through OnPropertyChanged by each property setter below, with the property name
    ''' passed as a literal string. A listener bound to a property by name depends on that string,
    ''' so renaming a property means updating its setter's string too.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
#End Region

#Region "Interface Constructors"
    ''' <summary>
    ''' Nothing runs here. The field initializers already give Shape the value NotSpecified, set all
    ''' four sources to Nothing and create an empty DimensionList before any other member is used.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region


#Region "Interface Properties"
    ''' <summary>
    ''' Backing store for Shape. It starts at NotSpecified, which IsKnownTCDShape reports as unknown
    ''' and which matches no Case in the shape dispatch of UpdateDimensioningTemplate.
    ''' </summary>
    Private oShape As ExtendedShapes = ExtendedShapes.NotSpecified
    Public Property Shape() As ExtendedShapes Implements IDimensioningTemplateGenerator.Shape
        Get
            Return oShape
        End Get
        Set(ByVal value As ExtendedShapes)
            ' Enum comparison means assigning the current value again raises no PropertyChanged;
            ' only a real change of shape notifies listeners.
            If (oShape <> value) Then
                oShape = value
                OnPropertyChanged("Shape")
            End If
        End Set
    End Property

    ''' <summary>
    ''' One of four alternative sources. UpdateDimensioningTemplate checks them in the order window,
    ''' windowset, window group, ADP and uses the first that is not Nothing, so this one wins
    ''' whenever it is set, whatever the others hold.
    ''' </summary>
    Private oAssignedWindow As AWindow = Nothing
    ''' <summary>
    ''' Gets or sets the Window Source to generate the template from
    ''' </summary>
    ''' <returns>AWindow object or Nothing</returns>
    ''' <remarks></remarks>
    Public Property AssignedWindow() As AWindow Implements IDimensioningTemplateGenerator.AssignedWindow
        Get
            Return oAssignedWindow
        End Get
        Set(ByVal value As AWindow)
            ' IsNot compares references, so assigning the same object again is silent. Assigning a
            ' different object, even one with equal contents, or assigning Nothing over an object,
            ' raises PropertyChanged.
            If (oAssignedWindow IsNot value) Then
                oAssignedWindow = value
                OnPropertyChanged("AssignedWindow")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Second in source priority. The ElseIf chain in UpdateDimensioningTemplate uses it only when
    ''' AssignedWindow is Nothing.
    ''' </summary>
    Private oAssignedWindowset As AWindowset = Nothing
    ''' <summary>
    ''' Gets or sets the Windowset Source to generate the template from
    ''' </summary>
    ''' <returns>AWindowset object or Nothing</returns>
    ''' <remarks></remarks>
    Public Property AssignedWindowset() As AWindowset Implements IDimensioningTemplateGenerator.AssignedWindowset
        Get
            Return oAssignedWindowset
        End Get
        Set(ByVal value As AWindowset)
            ' Same reference-change rule as AssignedWindow: the notification named
            ' AssignedWindowset fires only when a different instance, or Nothing, replaces the
            ' current value.
            If (oAssignedWindowset IsNot value) Then
                oAssignedWindowset = value
                OnPropertyChanged("AssignedWindowset")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Third in source priority. It is consulted only when both AssignedWindow and
    ''' AssignedWindowset are Nothing.
    ''' </summary>
    Private oAssignedWindowGroup As AWindowGroup = Nothing
    ''' <summary>
    ''' Gets or sets the WindowGroup Source to generate the template from
    ''' </summary>
    ''' <returns>AWindowGroup object or Nothing</returns>
    ''' <remarks></remarks>
    Public Property AssignedWindowGroup() As AWindowGroup Implements IDimensioningTemplateGenerator.AssignedWindowGroup
        Get
            Return oAssignedWindowGroup
        End Get
        Set(ByVal value As AWindowGroup)
            ' A change raises PropertyChanged with the literal name AssignedWindowGroup; setting
            ' the same group again does nothing.
            If (oAssignedWindowGroup IsNot value) Then
                oAssignedWindowGroup = value
                OnPropertyChanged("AssignedWindowGroup")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Last in source priority. Unlike the other three sources, it is not handed to the temporary
    ''' parametric by assignment; its settings are pulled in through SimpleCopyFromExisting.
    ''' </summary>
    Private oAssignedADP As AAdvacnedDrawingParametric = Nothing
    ''' <summary>
    ''' Gets or sets the ADP Source to generate the template from
    ''' </summary>
    ''' <returns>AAdvacnedDrawingParametric object or Nothing</returns>
    ''' <remarks></remarks>
    Public Property AssignedADP() As AAdvacnedDrawingParametric Implements IDimensioningTemplateGenerator.AssignedADP
        Get
            Return oAssignedADP
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            If (oAssignedADP IsNot value) Then
                oAssignedADP = value
                OnPropertyChanged("AssignedADP")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets the Dimensions used in generating the template (there is only 1 allowed)
    ''' </summary>
    ''' <returns>DimensionList object</returns>
    ''' <remarks></remarks>
    Private oAssignedDimensions As DimensionList = New DimensionList
    ''' <summary>
    ''' The list is created once per generator and has no setter, so callers fill or clear it in
    ''' place. The triangle and clipped-corner routines search it for an EndCategory4 dimension;
    ''' that dimension's answer decides whether the rise or the height measurements end up locked.
    ''' </summary>
    Public ReadOnly Property AssignedDimensions() As DimensionList Implements IDimensioningTemplateGenerator.AssignedDimensions
        Get
            Return oAssignedDimensions
        End Get
    End Property
#End Region

#Region "Interface Methods"
    Public Function UpdateDimensioningTemplate(ByVal SourceTemplate As IDimensioningTemplate) As Boolean Implements IDimensioningTemplateGenerator.UpdateDimensioningTemplate
        ' Starts as True. It becomes False when component generation fails or yields no
        ' components; otherwise it takes the value returned by the per-shape routine.
        Dim blnResult As Boolean = True

        'Clear the current components and template measurements
        'The allows us to start over from scratch
        SourceTemplate.TemplateComponents.Clear()
        ' The collections are emptied first, so a second call does not stack a new set of
        ' measurements on top of the old one.
        SourceTemplate.TemplateMeasurements.Clear()
        ' Constraints are cleared as well, because the half-round, quarter-round and extended
        ' right triangle routines add constraints that would otherwise pile up across repeated
        ' calls on the same template.
        SourceTemplate.TemplateContraints.Clear()

        'Build the General Shape ADP
        'This is needed so we have a standardized start point
        'for the template
        ''Remember that when we call the it needs to dispose
        ''the parametric object without destroying the components
        ''We can just use the Components inside of the template
        ''when we are done.
        Dim oADP As GeneralShapeParametric = New GeneralShapeParametric
        ' Attached before the source is assigned and synced, so any DefaultPropertyRequested
        ' raised during those steps or during component generation reaches
        ' oADP_DefaultPropertiesRequested. The matching RemoveHandler runs just before Dispose at
        ' the end of this method.
        AddHandler oADP.DefaultPropertyRequested, AddressOf oADP_DefaultPropertiesRequested

        'Load the Source
        If (Me.AssignedWindow IsNot Nothing) Then
            ' The ElseIf chain makes the sources mutually exclusive for this call. With a window
            ' assigned, any windowset, window group or ADP also assigned is ignored; with none
            ' assigned, no branch runs and the parametric keeps its own settings.
            oADP.AssignedWindow = Me.AssignedWindow
        ElseIf (Me.AssignedWindowset IsNot Nothing) Then
            oADP.AssignedWindowset = Me.AssignedWindowset
        ElseIf (Me.AssignedWindowGroup IsNot Nothing) Then
            oADP.AssignedWindowGroup = Me.AssignedWindowGroup
        ElseIf (Me.AssignedADP IsNot Nothing) Then
            ' An ADP source is copied into the temporary parametric rather than assigned by
            ' reference, which is why this branch calls a copy method instead of setting a
            ' property.
            oADP.SimpleCopyFromExisting(Me.AssignedADP)
        End If

        ' SyncFromAssigned is skipped when AssignedType is NotSpecified, so a parametric without a
        ' recognized assigned item goes straight to shape generation.
        If (oADP.AssignedType <> ADPAssignedItemTypes.NotSpecified) Then oADP.SyncFromAssigned()

        'Set the shape
        oADP.Shape = Me.Shape
        ' Facing is fixed to InFacing whatever the source held, so every template built here is
        ' generated from the in-facing orientation. Shape is assigned just before this, after the
        ' sync, so the generator's Shape overrides any shape the synced source carried.
        oADP.Facing = FacingTypes.InFacing

        ' The shape is passed explicitly together with the literal False. A False result skips all
        ' component copying and makes the method return False, leaving the template empty because
        ' it was cleared above.
        If (oADP.GenerateComponentsFromShape(oADP.Shape, False)) Then
            ' A generation that reports success but yields zero components is still treated as
            ' failure. The method returns False with an empty template and no per-shape routine
            ' runs.
            If (oADP.Components.Count > 0) Then

                'Copy the components from the ADP to the template
                '(Make sure to align them)
                Dim oComponent As IComponent
                For Each oComponent In oADP.Components
                    ' A component whose end points share X within 0.001 is treated as vertical,
                    ' and one sharing Y is treated as horizontal; both get ModifyStartEndVector,
                    ' while anything else gets ModifyStartEnd. For example, (10, 0) to (10.0004,
                    ' 50) differs by 0.0004 in X and counts as vertical. A segment from (0, 0) to
                    ' (30, 40) differs by 30 and 40 and takes the ModifyStartEnd branch.
                    If (Math.Abs(oComponent.StartPoint.X - oComponent.EndPoint.X) < 0.001) Then
                        SourceTemplate.TemplateComponents.Add(New DimensioningTemplateComponent(oComponent, ComponentAlignmentOptions.ModifyStartEndVector))
                    ElseIf (Math.Abs(oComponent.StartPoint.Y - oComponent.EndPoint.Y) < 0.001) Then
                        SourceTemplate.TemplateComponents.Add(New DimensioningTemplateComponent(oComponent, ComponentAlignmentOptions.ModifyStartEndVector))
                    Else
                        ' Slanted and curved components land here, since neither coordinate
                        ' difference falls below 0.001.
                        SourceTemplate.TemplateComponents.Add(New DimensioningTemplateComponent(oComponent, ComponentAlignmentOptions.ModifyStartEnd))
                    End If
                Next

                'Now we will update the template based on its shape
                Select Case Me.Shape
                    ' A Shape with no Case below, NotSpecified for instance, leaves blnResult at
                    ' True. The template then keeps its copied components but receives no
                    ' measurements or constraints.
                    Case ExtendedShapes.Rectangle
                        blnResult = UpdateDimensioningTemplate_Rectangle(SourceTemplate)
                    Case ExtendedShapes.RightTriangle
                        blnResult = UpdateDimensioningTemplate_RightTriangle(SourceTemplate)
                    Case ExtendedShapes.ExtendedRightTriangle
                        blnResult = UpdateDimensioningTemplate_ExtendedRightTriangle(SourceTemplate)
                    Case ExtendedShapes.IsoscelesTriangle
                        blnResult = UpdateDimensioningTemplate_IsoscelesTriangle(SourceTemplate)
                    Case ExtendedShapes.ExtendedIsoscelesTriangle
                        blnResult = UpdateDimensioningTemplate_ExtendedIsoscelesTriangle(SourceTemplate)
                    Case ExtendedShapes.ClippedCorner
                        blnResult = UpdateDimensioningTemplate_ClippedCorner(SourceTemplate)
                    Case ExtendedShapes.DoubleClippedCorner
                        blnResult = UpdateDimensioningTemplate_DoubleClippedCorner(SourceTemplate)
                    Case ExtendedShapes.Octagon
                        blnResult = UpdateDimensioningTemplate_Octagon(SourceTemplate)
                    Case ExtendedShapes.Hexagon
                        blnResult = UpdateDimensioningTemplate_Hexagon(SourceTemplate)
                    Case ExtendedShapes.HalfRound
                        blnResult = UpdateDimensioningTemplate_HalfRound(SourceTemplate)
                    Case ExtendedShapes.ExtendedHalfRound
                        blnResult = UpdateDimensioningTemplate_ExtendedHalfRound(SourceTemplate)
                    Case ExtendedShapes.Eyebrow
                        blnResult = UpdateDimensioningTemplate_Eyebrow(SourceTemplate)
                    Case ExtendedShapes.ExtendedEyebrow
                        blnResult = UpdateDimensioningTemplate_ExtendedEyebrow(SourceTemplate)
                    Case ExtendedShapes.ExtendedAsymmetricalEyebrow
                        blnResult = UpdateDimensioningTemplate_ExtendedAsymmetricalEyebrow(SourceTemplate)
                    Case ExtendedShapes.QuarterRound
                        blnResult = UpdateDimensioningTemplate_QuarterRound(SourceTemplate)
                    Case ExtendedShapes.ExtendedQuarterRound
                        blnResult = UpdateDimensioningTemplate_ExtendedQuarterRound(SourceTemplate)
                    Case ExtendedShapes.QuarterEyebrow
                        blnResult = UpdateDimensioningTemplate_QuarterEyebrow(SourceTemplate)
                    Case ExtendedShapes.ExtendedQuarterEyebrow
                        blnResult = UpdateDimensioningTemplate_ExtendedQuarterEyebrow(SourceTemplate)
                    Case ExtendedShapes.GothicEyebrow
                        blnResult = UpdateDimensioningTemplate_GothicEyebrow(SourceTemplate)
                    Case ExtendedShapes.ExtendedGothicEyebrow
                        blnResult = UpdateDimensioningTemplate_ExtendedGothicEyebrow(SourceTemplate)
                    Case ExtendedShapes.Ellipse
                        blnResult = UpdateDimensioningTemplate_Ellipse(SourceTemplate)
                    Case ExtendedShapes.ExtendedEllipse
                        blnResult = UpdateDimensioningTemplate_ExtendedEllipse(SourceTemplate)
                    Case ExtendedShapes.FullCircle
                        blnResult = UpdateDimensioningTemplate_FullCircle(SourceTemplate)
                    Case ExtendedShapes.TruncatedHip
                        blnResult = UpdateDimensioningTemplate_TruncatedHip(SourceTemplate)
                    Case ExtendedShapes.FullOval
                        blnResult = UpdateDimensioningTemplate_FullOval(SourceTemplate)
                End Select
            Else
                'No components generated
                blnResult = False
            End If
        Else
            blnResult = False
        End If

        ' No Return comes before this point, so both the success and failure branches detach the
        ' handler and dispose the parametric. An exception thrown above would skip both steps.
        RemoveHandler oADP.DefaultPropertyRequested, AddressOf oADP_DefaultPropertiesRequested
        oADP.Dispose()

        Return blnResult
    End Function

    ''' <summary>
    ''' Update dimensioating template for Rectangle shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_Rectangle(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Rectangle template: an overall width and an overall height, both spanning every template
        ' component, with no anchors, locks or constraints.
        Dim oTemplateMeasurement As OverallTemplateMeasurement

        oTemplateMeasurement = New OverallTemplateMeasurement
        ' The measurement is added to the template only when LoadTemplateMeasurement accepts it.
        ' On rejection, the object stays out of TemplateMeasurements yet still receives the
        ' components below.
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oTemplateMeasurement)
        End If

        Dim oTemplateMeasurement2 As OverallTemplateMeasurement
        oTemplateMeasurement2 = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oTemplateMeasurement2)) Then
            SourceTemplate.TemplateMeasurements.Add(oTemplateMeasurement2)
        End If

        ' Components are attached after registration. The template holds these same measurement
        ' objects, so filling them here is what fills the registered measurements.
        oTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oTemplateMeasurement2.Components.AddRange(SourceTemplate.Components)

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for RightTriangle shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_RightTriangle(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Right-triangle template. It has overall width and height over all components, and a
        ' pitch angle between each Head component and the component before it. Rise and run are
        ' anchored on the Head start point, and run also takes the Sill end point.
        Dim oOverallWidthTemplateMeasurement As New OverallTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement
        Dim oPitchAngleTemplateMeasurement As ComponentPairAngleTemplateMeasurement
        Dim oPreviousComponent As IComponent
        Dim oRoofPitchRiseTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oRoofPitchRunTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oDimension As Dimension

        ' Each load below follows the same pattern: the measurement is registered only if
        ' LoadTemplateMeasurement returns True, but it is configured further down either way.
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        oPitchAngleTemplateMeasurement = New ComponentPairAngleTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.PitchAngle, oPitchAngleTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oPitchAngleTemplateMeasurement)
        End If

        oRoofPitchRiseTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RoofPitchRise, oRoofPitchRiseTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRoofPitchRiseTemplateMeasurement)
        End If

        ' RoofPitchRun comes back read-only from LoadTemplateMeasurement, so the run cannot be
        ' edited directly in any shape that uses it.
        oRoofPitchRunTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RoofPitchRun, oRoofPitchRunTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRoofPitchRunTemplateMeasurement)
        End If

        ' Width and height take the whole component list through AddRange, whereas angle, rise and
        ' run receive individually anchored components in the loop below.
        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        'Configure
        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)

        ' oPreviousComponent is seeded with the last component, so a Head at index 0 pairs with
        ' the final component, wrapping around the closed outline. In the order Head, LeftSide,
        ' Sill, the Head pairs with Sill; in the order Sill, Head, LeftSide, it pairs with Sill at
        ' index 0. Reading Item(Count - 1) requires at least one component.
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.Head
                    oPitchAngleTemplateMeasurement.ComponentPairs.Add(New ComponentAnglePair(oPreviousComponent, oComponent, ComponentAnglePairAnchors.Primary))
                    ' Rise and run both take the Head start point. The run gets a second anchor,
                    ' the Sill end point, in the next Case, while the rise keeps the Head anchor
                    ' alone.
                    oRoofPitchRiseTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oRoofPitchRunTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                Case ComponentLocations.Sill
                    oRoofPitchRunTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
            End Select
            ' Updated after every component, matched or not, so each angle pair uses the component
            ' directly before the Head in list order.
            oPreviousComponent = oComponent
        Next

        ' When an EndCategory4 dimension exists and its current answer's BackendName is Yes, the
        ' rise is locked at its present value and overall height is unlocked. A missing dimension,
        ' a missing answer or any other answer leaves both untouched.
        oDimension = Me.AssignedDimensions.FindByType(MeasurementTypes.EndCategory4)
        If (oDimension IsNot Nothing AndAlso _
            oDimension.CurrentAnswer IsNot Nothing AndAlso _
            oDimension.CurrentAnswer.BackendName = "Yes") Then
            ' LockMeasurement reads GetValue at call time, so this must follow the loop that
            ' attached the Head anchor; locking earlier would capture the value before any anchor
            ' was in place.
            LockMeasurement(oRoofPitchRiseTemplateMeasurement)
            UnlockMeasurement(oOverallHeightTemplateMeasurement)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for ExtendedRightTriangle shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_ExtendedRightTriangle(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Extended right triangle. Instead of an overall height, it builds a compound height from
        ' the short side and a component height taken from the Head start point. A constraint
        ' keeps the short side less than that compound height.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oComponentHeightTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oCompoundHeightTemplateMeasurement As CompoundTemplateMeasurement
        Dim oPitchAngleTemplateMeasurement As ComponentPairAngleTemplateMeasurement
        Dim oPreviousComponent As IComponent
        Dim oRoofPitchRiseTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oRoofPitchRunTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oDimension As Dimension
        Dim oShortSideTemplateMeasurement As ComponentMeasurementTemplateMeasurement

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oShortSideTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ShortSide, oShortSideTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oShortSideTemplateMeasurement)
        End If

        oPitchAngleTemplateMeasurement = New ComponentPairAngleTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.PitchAngle, oPitchAngleTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oPitchAngleTemplateMeasurement)
        End If

        oRoofPitchRiseTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RoofPitchRise, oRoofPitchRiseTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRoofPitchRiseTemplateMeasurement)
        End If

        oRoofPitchRunTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RoofPitchRun, oRoofPitchRunTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRoofPitchRunTemplateMeasurement)
        End If

        oComponentHeightTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ComponentHeight, oComponentHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oComponentHeightTemplateMeasurement)
        End If

        oCompoundHeightTemplateMeasurement = New CompoundTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.CompoundHeight, oCompoundHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oCompoundHeightTemplateMeasurement)
        End If
        ' The compound's parts are added whether or not LoadTemplateMeasurement accepted them. The
        ' compound holds these same objects, so anchors attached to them in the loop below are on
        ' the very instances it contains.
        oCompoundHeightTemplateMeasurement.Measurements.Add(oShortSideTemplateMeasurement)
        oCompoundHeightTemplateMeasurement.Measurements.Add(oComponentHeightTemplateMeasurement)

        ' LessThan, with the short side as the limited measurement and the compound height as the
        ' limiting one, expresses that the short side must stay below the height it is part of.
        ' This is the only routine here that adds a limitation constraint.
        Dim oMeasurementLimitationConstraint As New MeasurementLimitationConstraint
        oMeasurementLimitationConstraint.LimitationOption = MeasurementLimitationOptions.LessThan
        oMeasurementLimitationConstraint.LimitedMeasurement = oShortSideTemplateMeasurement
        oMeasurementLimitationConstraint.LimitingMeasurement = oCompoundHeightTemplateMeasurement
        SourceTemplate.TemplateContraints.Add(oMeasurementLimitationConstraint)

        ' Only width spans all components. Height is expressed through the compound, so no overall
        ' height measurement exists for this shape.
        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        'Configure
        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)

        ' The loop needs at least one component because of the Item(Count - 1) seed above.
        ' LeftSide feeds the short side through its start point, and Head feeds the angle, rise,
        ' run and component height.
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.LeftSide
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                Case ComponentLocations.Head
                    oPitchAngleTemplateMeasurement.ComponentPairs.Add(New ComponentAnglePair(oPreviousComponent, oComponent, ComponentAnglePairAnchors.Primary))
                    oRoofPitchRiseTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oRoofPitchRunTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oComponentHeightTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
            End Select
            oPreviousComponent = oComponent
        Next

        ' The compound and its component-height part are frozen at their current values once the
        ' loop has attached their anchors. A Yes answer below reverses both locks and locks the
        ' rise instead.
        LockMeasurement(oCompoundHeightTemplateMeasurement)
        LockMeasurement(oComponentHeightTemplateMeasurement)

        ' Same EndCategory4 test as the right triangle. Here a Yes answer unlocks two
        ' measurements, the component height and the compound, because both were locked just
        ' above.
        oDimension = Me.AssignedDimensions.FindByType(MeasurementTypes.EndCategory4)
        If (oDimension IsNot Nothing AndAlso _
            oDimension.CurrentAnswer IsNot Nothing AndAlso _
            oDimension.CurrentAnswer.BackendName = "Yes") Then
            LockMeasurement(oRoofPitchRiseTemplateMeasurement)
            UnlockMeasurement(oComponentHeightTemplateMeasurement)
            UnlockMeasurement(oCompoundHeightTemplateMeasurement)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for IsoscelesTriangle shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_IsoscelesTriangle(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Isosceles triangle. It follows the right triangle, but angle, rise and run come from the
        ' LeftHead and RightHead components, each paired with its predecessor, and run has no Sill
        ' anchor.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement
        Dim oPitchAngleTemplateMeasurement As ComponentPairAngleTemplateMeasurement
        Dim oPreviousComponent As IComponent
        Dim oRoofPitchRiseTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oRoofPitchRunTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oDimension As Dimension

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        oPitchAngleTemplateMeasurement = New ComponentPairAngleTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.PitchAngle, oPitchAngleTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oPitchAngleTemplateMeasurement)
        End If

        oRoofPitchRiseTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RoofPitchRise, oRoofPitchRiseTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRoofPitchRiseTemplateMeasurement)
        End If

        oRoofPitchRunTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RoofPitchRun, oRoofPitchRunTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRoofPitchRunTemplateMeasurement)
        End If

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        'Configure
        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)

        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                ' Both head halves add to the same rise and run lists, so each list ends up with
                ' one start-point anchor per head component, and the pitch angle gets one pair per
                ' head.
                Case ComponentLocations.LeftHead, ComponentLocations.RightHead
                    oPitchAngleTemplateMeasurement.ComponentPairs.Add(New ComponentAnglePair(oPreviousComponent, oComponent, ComponentAnglePairAnchors.Primary))
                    oRoofPitchRiseTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oRoofPitchRunTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
            End Select
            oPreviousComponent = oComponent
        Next

        ' A Yes answer locks the rise and clears any lock on overall height, matching the
        ' right-triangle rule.
        oDimension = Me.AssignedDimensions.FindByType(MeasurementTypes.EndCategory4)
        If (oDimension IsNot Nothing AndAlso _
            oDimension.CurrentAnswer IsNot Nothing AndAlso _
            oDimension.CurrentAnswer.BackendName = "Yes") Then
            LockMeasurement(oRoofPitchRiseTemplateMeasurement)
            UnlockMeasurement(oOverallHeightTemplateMeasurement)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for ExtendedIsoscelesTriangle shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_ExtendedIsoscelesTriangle(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Extended isosceles triangle. The short side runs from the LeftSide start to the
        ' RightSide end. The compound height combines the short side and the component height.
        ' Left-head anchors use start points while right-head anchors use end points. Unlike the
        ' extended right triangle, no limitation constraint is added.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oComponentHeightTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oCompoundHeightTemplateMeasurement As CompoundTemplateMeasurement
        Dim oPitchAngleTemplateMeasurement As ComponentPairAngleTemplateMeasurement
        Dim oPreviousComponent As IComponent
        Dim oRoofPitchRiseTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oRoofPitchRunTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oShortSideTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oDimension As Dimension

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oShortSideTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ShortSide, oShortSideTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oShortSideTemplateMeasurement)
        End If

        oPitchAngleTemplateMeasurement = New ComponentPairAngleTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.PitchAngle, oPitchAngleTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oPitchAngleTemplateMeasurement)
        End If

        oRoofPitchRiseTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RoofPitchRise, oRoofPitchRiseTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRoofPitchRiseTemplateMeasurement)
        End If

        oRoofPitchRunTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RoofPitchRun, oRoofPitchRunTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRoofPitchRunTemplateMeasurement)
        End If

        oComponentHeightTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ComponentHeight, oComponentHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oComponentHeightTemplateMeasurement)
        End If

        oCompoundHeightTemplateMeasurement = New CompoundTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.CompoundHeight, oCompoundHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oCompoundHeightTemplateMeasurement)
        End If
        oCompoundHeightTemplateMeasurement.Measurements.Add(oShortSideTemplateMeasurement)
        oCompoundHeightTemplateMeasurement.Measurements.Add(oComponentHeightTemplateMeasurement)

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        'Configure
        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)

        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.LeftSide
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                ' RightSide both closes the short side with its end point and forms a pitch pair
                ' with its predecessor. The angle list therefore holds pairs for a RightSide as
                ' well as for a LeftHead.
                Case ComponentLocations.RightSide
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
                    oPitchAngleTemplateMeasurement.ComponentPairs.Add(New ComponentAnglePair(oPreviousComponent, oComponent, ComponentAnglePairAnchors.Primary))
                Case ComponentLocations.LeftHead
                    oPitchAngleTemplateMeasurement.ComponentPairs.Add(New ComponentAnglePair(oPreviousComponent, oComponent, ComponentAnglePairAnchors.Primary))
                    oRoofPitchRiseTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oRoofPitchRunTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oComponentHeightTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                ' RightHead adds end-point anchors and no angle pair, so the rise, run and
                ' component-height lists each hold LeftHead start points and RightHead end points.
                Case ComponentLocations.RightHead
                    oRoofPitchRiseTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
                    oRoofPitchRunTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
                    oComponentHeightTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
            End Select
            oPreviousComponent = oComponent
        Next

        ' Locked after the loop for the same reason as in the extended right triangle. An
        ' EndCategory4 Yes answer then moves the lock from both heights to the rise.
        LockMeasurement(oCompoundHeightTemplateMeasurement)
        LockMeasurement(oComponentHeightTemplateMeasurement)

        oDimension = Me.AssignedDimensions.FindByType(MeasurementTypes.EndCategory4)
        If (oDimension IsNot Nothing AndAlso _
            oDimension.CurrentAnswer IsNot Nothing AndAlso _
            oDimension.CurrentAnswer.BackendName = "Yes") Then
            LockMeasurement(oRoofPitchRiseTemplateMeasurement)
            UnlockMeasurement(oComponentHeightTemplateMeasurement)
            UnlockMeasurement(oCompoundHeightTemplateMeasurement)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for ClippedCorner shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_ClippedCorner(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Clipped corner. It adds a head length for the Head component, and takes angle, rise, run
        ' and component height from LeftHead. Run uses the LeftHead end point, while rise and
        ' component height use its start point.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oHeadLengthTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oComponentHeightTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oCompoundHeightTemplateMeasurement As CompoundTemplateMeasurement
        Dim oPitchAngleTemplateMeasurement As ComponentPairAngleTemplateMeasurement
        Dim oPreviousComponent As IComponent
        Dim oRoofPitchRiseTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oRoofPitchRunTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oDimension As Dimension
        Dim oShortSideTemplateMeasurement As ComponentMeasurementTemplateMeasurement

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oShortSideTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ShortSide, oShortSideTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oShortSideTemplateMeasurement)
        End If

        oHeadLengthTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.HeadLength, oHeadLengthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oHeadLengthTemplateMeasurement)
        End If

        oPitchAngleTemplateMeasurement = New ComponentPairAngleTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.PitchAngle, oPitchAngleTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oPitchAngleTemplateMeasurement)
        End If

        oRoofPitchRiseTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RoofPitchRise, oRoofPitchRiseTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRoofPitchRiseTemplateMeasurement)
        End If

        oRoofPitchRunTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RoofPitchRun, oRoofPitchRunTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRoofPitchRunTemplateMeasurement)
        End If

        oComponentHeightTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ComponentHeight, oComponentHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oComponentHeightTemplateMeasurement)
        End If

        oCompoundHeightTemplateMeasurement = New CompoundTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.CompoundHeight, oCompoundHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oCompoundHeightTemplateMeasurement)
        End If
        oCompoundHeightTemplateMeasurement.Measurements.Add(oShortSideTemplateMeasurement)
        oCompoundHeightTemplateMeasurement.Measurements.Add(oComponentHeightTemplateMeasurement)

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        'Configure
        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)

        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.LeftSide
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                Case ComponentLocations.LeftHead
                    oPitchAngleTemplateMeasurement.ComponentPairs.Add(New ComponentAnglePair(oPreviousComponent, oComponent, ComponentAnglePairAnchors.Primary))
                    oRoofPitchRiseTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    ' Run is anchored on the end point of the same LeftHead whose start point
                    ' anchors the rise, so both ends of that one component feed the rise and run
                    ' pair.
                    oRoofPitchRunTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
                    oComponentHeightTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                Case ComponentLocations.Head
                    ' Head length is anchored here on the Head end point; the double clipped
                    ' corner routine uses the Head start point instead.
                    oHeadLengthTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
            End Select
            oPreviousComponent = oComponent
        Next

        ' Locks follow the anchoring loop so GetValue sees the attached components. The
        ' EndCategory4 check below may undo both locks.
        LockMeasurement(oCompoundHeightTemplateMeasurement)
        LockMeasurement(oComponentHeightTemplateMeasurement)

        oDimension = Me.AssignedDimensions.FindByType(MeasurementTypes.EndCategory4)
        If (oDimension IsNot Nothing AndAlso _
            oDimension.CurrentAnswer IsNot Nothing AndAlso _
            oDimension.CurrentAnswer.BackendName = "Yes") Then
            LockMeasurement(oRoofPitchRiseTemplateMeasurement)
            UnlockMeasurement(oComponentHeightTemplateMeasurement)
            UnlockMeasurement(oCompoundHeightTemplateMeasurement)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for DoubleClippedCorner shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_DoubleClippedCorner(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Double clipped corner. Both sides and both head halves contribute. LeftHead and
        ' RightHead each form a pitch pair with their predecessor, with start points on the left
        ' and end points on the right as anchors, and head length comes from the Head start point.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oHeadLengthTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oComponentHeightTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oCompoundHeightTemplateMeasurement As CompoundTemplateMeasurement
        Dim oPitchAngleTemplateMeasurement As ComponentPairAngleTemplateMeasurement
        Dim oPreviousComponent As IComponent
        Dim oRoofPitchRiseTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oRoofPitchRunTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oDimension As Dimension
        Dim oShortSideTemplateMeasurement As ComponentMeasurementTemplateMeasurement

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oShortSideTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ShortSide, oShortSideTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oShortSideTemplateMeasurement)
        End If

        oHeadLengthTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.HeadLength, oHeadLengthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oHeadLengthTemplateMeasurement)
        End If

        oPitchAngleTemplateMeasurement = New ComponentPairAngleTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.PitchAngle, oPitchAngleTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oPitchAngleTemplateMeasurement)
        End If

        oRoofPitchRiseTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RoofPitchRise, oRoofPitchRiseTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRoofPitchRiseTemplateMeasurement)
        End If

        oRoofPitchRunTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RoofPitchRun, oRoofPitchRunTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRoofPitchRunTemplateMeasurement)
        End If

        oComponentHeightTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ComponentHeight, oComponentHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oComponentHeightTemplateMeasurement)
        End If

        oCompoundHeightTemplateMeasurement = New CompoundTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.CompoundHeight, oCompoundHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oCompoundHeightTemplateMeasurement)
        End If
        oCompoundHeightTemplateMeasurement.Measurements.Add(oShortSideTemplateMeasurement)
        oCompoundHeightTemplateMeasurement.Measurements.Add(oComponentHeightTemplateMeasurement)

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        'Configure
        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)

        ' Requires at least one component for the Item(Count - 1) seed above; components at
        ' locations without a Case only update oPreviousComponent.
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.LeftSide
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                Case ComponentLocations.RightSide
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
                Case ComponentLocations.LeftHead
                    oPitchAngleTemplateMeasurement.ComponentPairs.Add(New ComponentAnglePair(oPreviousComponent, oComponent, ComponentAnglePairAnchors.Primary))
                    oRoofPitchRiseTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oRoofPitchRunTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oComponentHeightTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                Case ComponentLocations.RightHead
                    ' Unlike the extended isosceles routine, RightHead here adds its own pitch
                    ' pair, so the angle list holds one pair per head half.
                    oPitchAngleTemplateMeasurement.ComponentPairs.Add(New ComponentAnglePair(oPreviousComponent, oComponent, ComponentAnglePairAnchors.Primary))
                    oRoofPitchRiseTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
                    oRoofPitchRunTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
                    oComponentHeightTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
                Case ComponentLocations.Head
                    oHeadLengthTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
            End Select
            oPreviousComponent = oComponent
        Next

        LockMeasurement(oCompoundHeightTemplateMeasurement)
        LockMeasurement(oComponentHeightTemplateMeasurement)

        ' A Yes answer locks the rise and unlocks both the component height and the compound
        ' height that were locked just above.
        oDimension = Me.AssignedDimensions.FindByType(MeasurementTypes.EndCategory4)
        If (oDimension IsNot Nothing AndAlso _
            oDimension.CurrentAnswer IsNot Nothing AndAlso _
            oDimension.CurrentAnswer.BackendName = "Yes") Then
            LockMeasurement(oRoofPitchRiseTemplateMeasurement)
            UnlockMeasurement(oComponentHeightTemplateMeasurement)
            UnlockMeasurement(oCompoundHeightTemplateMeasurement)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for Octagon shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_Octagon(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Octagon template: overall width and height over all components, with nothing anchored,
        ' locked or constrained.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for Hexagon shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_Hexagon(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Hexagon template: the same two overall measurements as the octagon and nothing more.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for HalfRound shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_HalfRound(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Half round. It has an overall width over all components, a radius measurement presented
        ' as overall height, a second radius measurement, and a half-circle radius constraint on
        ' the Head components.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oPreviousComponent As IComponent
        Dim oWhRadiusTypeTemplateConstraint As RadiusTypeTemplateConstraint
        Dim oRadiusRiseTemplateMeasurement As ComponentMeasurementTemplateMeasurement

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.Radius, oRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRadiusTemplateMeasurement)
        End If
        ' These two assignments must follow LoadTemplateMeasurement, which sets the name and type
        ' to Radius. In this order the measurement ends up named Overall Height with the
        ' OverallHeight type, while its component measurement type stays Radius.
        oRadiusTemplateMeasurement.Name = "Overall Height"
        oRadiusTemplateMeasurement.MeasurementType = MeasurementTypes.OverallHeight

        oRadiusRiseTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        ' Loaded with the same Radius settings as the first measurement, and given the same Head
        ' start-point anchor below. The template therefore holds a renamed radius and a plain
        ' Radius measurement on one anchor.
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.Radius, oRadiusRiseTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRadiusRiseTemplateMeasurement)
        End If

        ' The constraint's HalfCircle option is set before it is registered. It receives the Head
        ' components themselves rather than anchor wrappers.
        oWhRadiusTypeTemplateConstraint = New RadiusTypeTemplateConstraint
        oWhRadiusTypeTemplateConstraint.RadiusTypeConstraintOption = RadiusTypeConstraintOptions.HalfCircle
        SourceTemplate.TemplateContraints.Add(oWhRadiusTypeTemplateConstraint)

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)
        ' Each Head component feeds both radius measurements through its start point and joins the
        ' constraint's component list; other locations contribute nothing here.
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.Head
                    oRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oRadiusRiseTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oWhRadiusTypeTemplateConstraint.Components.Add(oComponent)
            End Select
            oPreviousComponent = oComponent
        Next

        'Since RadiusType Constraint is active we need to avoid validating measureents 
        'during updates to comonents
        SourceTemplate.ValidateAfterConstraints = False

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for ExtendedHalfRound shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_ExtendedHalfRound(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Extended half round. It has an overall width, a short side from the LeftSide start to
        ' the RightSide end, and a radius on the Head. Its compound height is built from the short
        ' side and a radius rise that is read-only and locked.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oCompoundHeightTemplateMeasurement As CompoundTemplateMeasurement
        Dim oPreviousComponent As IComponent
        Dim oWhRadiusTypeTemplateConstraint As RadiusTypeTemplateConstraint
        Dim oRadiusRiseTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oShortSideTemplateMeasurement As ComponentMeasurementTemplateMeasurement

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oShortSideTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ShortSide, oShortSideTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oShortSideTemplateMeasurement)
        End If

        oRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.Radius, oRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRadiusTemplateMeasurement)
        End If

        oCompoundHeightTemplateMeasurement = New CompoundTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.CompoundHeight, oCompoundHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oCompoundHeightTemplateMeasurement)
        End If
        ' The short side is added to the compound before the radius rise, which comes next, so the
        ' compound's parts are in the order short side, radius rise.
        oCompoundHeightTemplateMeasurement.Measurements.Add(oShortSideTemplateMeasurement)

        oRadiusRiseTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        ' The radius rise goes only into the compound, not into the template's own measurement
        ' list, and only when loading succeeds. It is made read-only on the next line either way.
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RadiusRise, oRadiusRiseTemplateMeasurement)) Then
            oCompoundHeightTemplateMeasurement.Measurements.Add(oRadiusRiseTemplateMeasurement)
        End If
        oRadiusRiseTemplateMeasurement.IsReadOnly = True

        oWhRadiusTypeTemplateConstraint = New RadiusTypeTemplateConstraint
        oWhRadiusTypeTemplateConstraint.RadiusTypeConstraintOption = RadiusTypeConstraintOptions.HalfCircle
        SourceTemplate.TemplateContraints.Add(oWhRadiusTypeTemplateConstraint)

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)
        ' Requires at least one component for the Item(Count - 1) seed. Side components feed the
        ' short side, and Head components feed the radius, the rise and the constraint.
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.LeftSide
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                Case ComponentLocations.RightSide
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
                Case ComponentLocations.Head
                    oRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oRadiusRiseTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oWhRadiusTypeTemplateConstraint.Components.Add(oComponent)
            End Select
            oPreviousComponent = oComponent
        Next

        ' Locking after the loop freezes the radius rise at the value GetValue returns with its
        ' Head anchor attached, so the rise part of the compound height stays fixed.
        LockMeasurement(oRadiusRiseTemplateMeasurement)

        'Since RadiusType Constraint is active we need to avoid validating measureents 
        'during updates to comonents
        SourceTemplate.ValidateAfterConstraints = False

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for Eyebrow shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_Eyebrow(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Eyebrow. It has overall width and height over all components and a dynamic radius
        ' anchored on the Head start point, with overall width locked at its current value.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement
        Dim oPreviousComponent As IComponent
        Dim oDynamicRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        ' DynamicRadius shares the display name Radius and the Radius measurement type with a
        ' plain radius. Only its component measurement type, DynamicRadius, tells the two apart.
        oDynamicRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.DynamicRadius, oDynamicRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oDynamicRadiusTemplateMeasurement)
        End If

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.Head
                    oDynamicRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
            End Select
            oPreviousComponent = oComponent
        Next

        ' Only width is locked; overall height and the dynamic radius remain free to change.
        LockMeasurement(oOverallWidthTemplateMeasurement)

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for ExtendedEyebrow shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    ''' <remarks>We need to get the template to be aligned so y values
    ''' are consistent.  This means that the bottom of the overall
    ''' height needs to be at y=0.0</remarks>
    Private Function UpdateDimensioningTemplate_ExtendedEyebrow(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Extended eyebrow. It has a short side across both sides, and a dynamic radius and a
        ' radius rise on the Head start point, linked to each other. Its compound height is made
        ' of the short side and the radius rise, and width and compound height are locked.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oCompoundHeightTemplateMeasurement As CompoundTemplateMeasurement
        Dim oPreviousComponent As IComponent
        Dim oDynamicRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oRadiusRiseTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oShortSideTemplateMeasurement As ComponentMeasurementTemplateMeasurement

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oShortSideTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ShortSide, oShortSideTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oShortSideTemplateMeasurement)
        End If

        oDynamicRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.DynamicRadius, oDynamicRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oDynamicRadiusTemplateMeasurement)
        End If

        oRadiusRiseTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RadiusRise, oRadiusRiseTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRadiusRiseTemplateMeasurement)
        End If

        oCompoundHeightTemplateMeasurement = New CompoundTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.CompoundHeight, oCompoundHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oCompoundHeightTemplateMeasurement)
        End If
        ' Short side and radius rise are added to the compound in that order, after both have been
        ' loaded and registered on their own.
        oCompoundHeightTemplateMeasurement.Measurements.Add(oShortSideTemplateMeasurement)
        oCompoundHeightTemplateMeasurement.Measurements.Add(oRadiusRiseTemplateMeasurement)

        ' The link is added in both directions, so each measurement lists the other; dropping one
        ' of the two lines would leave a one-way link.
        oDynamicRadiusTemplateMeasurement.LinkedMeasurements.Add(oRadiusRiseTemplateMeasurement)
        oRadiusRiseTemplateMeasurement.LinkedMeasurements.Add(oDynamicRadiusTemplateMeasurement)

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)
        ' Requires at least one component for the Item(Count - 1) seed. LeftSide start and
        ' RightSide end feed the short side, and Head feeds both linked radius measurements.
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.LeftSide
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                Case ComponentLocations.RightSide
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
                Case ComponentLocations.Head
                    oDynamicRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oRadiusRiseTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
            End Select
            oPreviousComponent = oComponent
        Next

        ' Both locks follow the loop, so the values they capture include the side and head anchors
        ' attached there; the dynamic radius and radius rise stay unlocked.
        LockMeasurement(oOverallWidthTemplateMeasurement)
        LockMeasurement(oCompoundHeightTemplateMeasurement)

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for ExtendedAsymmetricalEyebrow shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_ExtendedAsymmetricalEyebrow(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Asymmetrical extended eyebrow. It has separate short side and tall side measurements,
        ' taken from the LeftSide start and the RightSide end. Its compound height is made of
        ' short side, tall side and radius rise, in that order.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oShortSideTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oTallSideTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oDynamicRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oRadiusRiseTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oCompoundHeightTemplateMeasurement As CompoundTemplateMeasurement
        Dim oPreviousComponent As IComponent

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oShortSideTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ShortSide, oShortSideTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oShortSideTemplateMeasurement)
        End If

        oTallSideTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.TallSide, oTallSideTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oTallSideTemplateMeasurement)
        End If

        oDynamicRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.DynamicRadius, oDynamicRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oDynamicRadiusTemplateMeasurement)
        End If

        oRadiusRiseTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.RadiusRise, oRadiusRiseTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRadiusRiseTemplateMeasurement)
        End If

        oCompoundHeightTemplateMeasurement = New CompoundTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.CompoundHeight, oCompoundHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oCompoundHeightTemplateMeasurement)
        End If
        oCompoundHeightTemplateMeasurement.Measurements.Add(oShortSideTemplateMeasurement)
        oCompoundHeightTemplateMeasurement.Measurements.Add(oTallSideTemplateMeasurement)
        oCompoundHeightTemplateMeasurement.Measurements.Add(oRadiusRiseTemplateMeasurement)

        ' Same two-way link between dynamic radius and radius rise as in the symmetric extended
        ' eyebrow.
        oDynamicRadiusTemplateMeasurement.LinkedMeasurements.Add(oRadiusRiseTemplateMeasurement)
        oRadiusRiseTemplateMeasurement.LinkedMeasurements.Add(oDynamicRadiusTemplateMeasurement)

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.LeftSide
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                Case ComponentLocations.RightSide
                    ' RightSide feeds the tall side rather than the short side; this is where the
                    ' routine departs from the symmetric extended eyebrow.
                    oTallSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
                Case ComponentLocations.Head
                    oDynamicRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oRadiusRiseTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
            End Select
            oPreviousComponent = oComponent
        Next

        ' Width and compound height are locked after anchoring, the same locking as the symmetric
        ' extended eyebrow.
        LockMeasurement(oOverallWidthTemplateMeasurement)
        LockMeasurement(oCompoundHeightTemplateMeasurement)

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for QuarterRound shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_QuarterRound(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Quarter round. Three measurements are loaded with the same Radius settings and all
        ' anchored on the Head start point, plus a quarter-circle radius constraint. No overall
        ' size measurement is created, and nothing is renamed or locked.
        Dim oRadiusWidthTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oRadiusHeightTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oPreviousComponent As IComponent
        Dim oWhRadiusTypeTemplateConstraint As RadiusTypeTemplateConstraint
        Dim oRadiusRiseTemplateMeasurement As ComponentMeasurementTemplateMeasurement

        oRadiusWidthTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.Radius, oRadiusWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRadiusWidthTemplateMeasurement)
        End If

        oRadiusHeightTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.Radius, oRadiusHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRadiusHeightTemplateMeasurement)
        End If

        oRadiusRiseTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.Radius, oRadiusRiseTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRadiusRiseTemplateMeasurement)
        End If

        oWhRadiusTypeTemplateConstraint = New RadiusTypeTemplateConstraint
        oWhRadiusTypeTemplateConstraint.RadiusTypeConstraintOption = RadiusTypeConstraintOptions.QuarterCircle
        SourceTemplate.TemplateContraints.Add(oWhRadiusTypeTemplateConstraint)

        ' Requires at least one component for the Item(Count - 1) seed. Head components are shared
        ' by all three radius measurements and the constraint. ValidateAfterConstraints is not
        ' changed here, unlike in the two half-round routines.
        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.Head
                    oRadiusWidthTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oRadiusHeightTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oRadiusRiseTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oWhRadiusTypeTemplateConstraint.Components.Add(oComponent)
            End Select
            oPreviousComponent = oComponent
        Next

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for ExtendedQuarterRound shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    ''' <remarks></remarks>
    Private Function UpdateDimensioningTemplate_ExtendedQuarterRound(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Extended quarter round. It has overall width and height, a short side from the LeftSide
        ' start point, and a radius on the Head with a quarter-circle constraint; the radius is
        ' locked after anchoring.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement
        Dim oRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oPreviousComponent As IComponent
        Dim oWhRadiusTypeTemplateConstraint As RadiusTypeTemplateConstraint
        Dim oShortSideTemplateMeasurement As ComponentMeasurementTemplateMeasurement

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        oShortSideTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ShortSide, oShortSideTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oShortSideTemplateMeasurement)
        End If

        oRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.Radius, oRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oRadiusTemplateMeasurement)
        End If

        oWhRadiusTypeTemplateConstraint = New RadiusTypeTemplateConstraint
        oWhRadiusTypeTemplateConstraint.RadiusTypeConstraintOption = RadiusTypeConstraintOptions.QuarterCircle
        SourceTemplate.TemplateContraints.Add(oWhRadiusTypeTemplateConstraint)

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.LeftSide
                    ' There is no RightSide case, so the short side gets one start-point anchor
                    ' per LeftSide component and nothing from the right.
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                Case ComponentLocations.Head
                    oRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    oWhRadiusTypeTemplateConstraint.Components.Add(oComponent)
            End Select
            oPreviousComponent = oComponent
        Next

        ' The radius is locked while overall width and height stay free, the opposite of the
        ' quarter-eyebrow routines, which lock both overall measurements.
        LockMeasurement(oRadiusTemplateMeasurement)

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for QuarterEyebrow shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_QuarterEyebrow(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Quarter eyebrow. It has overall width and height and a dynamic radius on the Head start
        ' point. Both overall measurements are locked, leaving the dynamic radius as the free
        ' value.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement
        Dim oDynamicRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oPreviousComponent As IComponent

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        oDynamicRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.DynamicRadius, oDynamicRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oDynamicRadiusTemplateMeasurement)
        End If

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.Head
                    oDynamicRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
            End Select
            oPreviousComponent = oComponent
        Next

        ' Both locks come after the loop, although neither overall measurement gets anchors there;
        ' their components were attached by AddRange above.
        LockMeasurement(oOverallWidthTemplateMeasurement)
        LockMeasurement(oOverallHeightTemplateMeasurement)

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for ExtendedQuarterEyebrow shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_ExtendedQuarterEyebrow(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Extended quarter eyebrow: the quarter-eyebrow measurements plus a short side from the
        ' LeftSide start point. Overall width and height are locked; the short side and dynamic
        ' radius are not.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement
        Dim oDynamicRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oShortSideTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oPreviousComponent As IComponent

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        oShortSideTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ShortSide, oShortSideTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oShortSideTemplateMeasurement)
        End If

        oDynamicRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.DynamicRadius, oDynamicRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oDynamicRadiusTemplateMeasurement)
        End If

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.LeftSide
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                Case ComponentLocations.Head
                    oDynamicRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
            End Select
            oPreviousComponent = oComponent
        Next

        LockMeasurement(oOverallWidthTemplateMeasurement)
        LockMeasurement(oOverallHeightTemplateMeasurement)

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for GothicEyebrow shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_GothicEyebrow(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Gothic eyebrow: the same measurements as the plain eyebrow, but with no locks at all.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement
        Dim oDynamicRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oPreviousComponent As IComponent

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        oDynamicRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.DynamicRadius, oDynamicRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oDynamicRadiusTemplateMeasurement)
        End If

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.Head
                    oDynamicRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
            End Select
            oPreviousComponent = oComponent
        Next

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for ExtendedGothicEyebrow shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_ExtendedGothicEyebrow(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Extended gothic eyebrow. It has overall width and height, a short side from the LeftSide
        ' start to the RightSide end, and a dynamic radius on the Head start point. Nothing is
        ' locked and no compound height is built.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement
        Dim oDynamicRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oShortSideTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oPreviousComponent As IComponent

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        oShortSideTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ShortSide, oShortSideTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oShortSideTemplateMeasurement)
        End If

        oDynamicRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.DynamicRadius, oDynamicRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oDynamicRadiusTemplateMeasurement)
        End If

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.LeftSide
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                Case ComponentLocations.RightSide
                    oShortSideTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
                Case ComponentLocations.Head
                    oDynamicRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
            End Select
            oPreviousComponent = oComponent
        Next

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for FullCircle shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    Private Function UpdateDimensioningTemplate_FullCircle(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Full circle. Overall width and height are loaded with the WidthAndHeight overall type,
        ' and a dynamic radius is taken from the start point of the first component alone.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement
        Dim oDynamicRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        ' OverallSizeWidth differs from OverallWidth only in using the WidthAndHeight overall
        ' type; OverallSizeHeight below does the same for height.
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallSizeWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallSizeHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        oDynamicRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.DynamicRadius, oDynamicRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oDynamicRadiusTemplateMeasurement)
        End If

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        ' The anchor is taken from index 0 without any location check, so the template needs at
        ' least one component, and whichever component comes first sets the radius.
        oDynamicRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(SourceTemplate.Components.Item(0), ComponentMeasurementAnchors.StartPoint))

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for Ellipse shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    ''' <remarks></remarks>
    Private Function UpdateDimensioningTemplate_Ellipse(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Ellipse. It has overall width and height, plus read-only minor and major radius
        ' measurements chosen by each Head component's position in the list.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement
        Dim oMajorRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oMinorRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oPreviousComponent As IComponent

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        oMinorRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.MinorRadius, oMinorRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oMinorRadiusTemplateMeasurement)
        End If

        oMajorRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.MajorRadius, oMajorRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oMajorRadiusTemplateMeasurement)
        End If

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.Head
                    ' IndexOf returns the first matching position, so positions 0 and 2 feed the
                    ' minor radius and position 1 the major; a Head at index 3 or beyond gets no
                    ' radius anchor. With Head components at indices 0, 1 and 2, minor gets 0 and
                    ' 2 and major gets 1.
                    Dim iIndex As Integer = SourceTemplate.Components.IndexOf(oComponent)
                    Select Case iIndex
                        Case 0, 2 'Minor Radius
                            oMinorRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                        Case 1 'Major Radius
                            oMajorRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    End Select
            End Select
            oPreviousComponent = oComponent
        Next

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for FullOval shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    ''' <remarks></remarks>
    Private Function UpdateDimensioningTemplate_FullOval(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Full oval. It resembles the ellipse, but major and minor are chosen by comparing radii,
        ' so the oval's orientation decides which component pair feeds each measurement.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement
        Dim oMajorRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oMinorRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oLeftComponent As IComponent
        Dim oTopComponent As IComponent
        Dim blnIsWide As Boolean

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        oMinorRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.MinorRadius, oMinorRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oMinorRadiusTemplateMeasurement)
        End If

        oMajorRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.MajorRadius, oMajorRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oMajorRadiusTemplateMeasurement)
        End If

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        ' Components 0 to 3 are indexed directly, and 0 and 1 are cast to RadiusComponent, so this
        ' routine needs at least four components with the first two being RadiusComponent; no
        ' location check is made.
        oLeftComponent = SourceTemplate.Components.Item(0)
        oTopComponent = SourceTemplate.Components.Item(1)

        ' Wide when the top component's radius exceeds the left one's. With a top radius of 40 and
        ' a left radius of 25, blnIsWide is True, so 1 and 3 feed the major radius and 0 and 2 the
        ' minor. With equal radii it is False, and 0 and 2 become major.
        blnIsWide = (CType(oTopComponent, RadiusComponent).Radius > CType(oLeftComponent, RadiusComponent).Radius)

        If (blnIsWide) Then
            oMajorRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(SourceTemplate.Components.Item(1), ComponentMeasurementAnchors.StartPoint))
            oMajorRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(SourceTemplate.Components.Item(3), ComponentMeasurementAnchors.StartPoint))
            oMinorRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(SourceTemplate.Components.Item(0), ComponentMeasurementAnchors.StartPoint))
            oMinorRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(SourceTemplate.Components.Item(2), ComponentMeasurementAnchors.StartPoint))
        Else
            oMajorRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(SourceTemplate.Components.Item(0), ComponentMeasurementAnchors.StartPoint))
            oMajorRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(SourceTemplate.Components.Item(2), ComponentMeasurementAnchors.StartPoint))
            oMinorRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(SourceTemplate.Components.Item(1), ComponentMeasurementAnchors.StartPoint))
            oMinorRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(SourceTemplate.Components.Item(3), ComponentMeasurementAnchors.StartPoint))
        End If

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for ExtendedEllipse shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    ''' <remarks></remarks>
    Private Function UpdateDimensioningTemplate_ExtendedEllipse(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Extended ellipse: the ellipse measurements plus a short side from the LeftSide start to
        ' the RightSide end, with Head positions shifted by one compared with the plain ellipse.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement
        Dim oMajorRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oMinorRadiusTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oPreviousComponent As IComponent
        Dim oShortSideComponentMeasurementTemplateMeasurement As ComponentMeasurementTemplateMeasurement

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        oShortSideComponentMeasurementTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.ShortSide, oShortSideComponentMeasurementTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oShortSideComponentMeasurementTemplateMeasurement)
        End If

        oMinorRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.MinorRadius, oMinorRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oMinorRadiusTemplateMeasurement)
        End If

        oMajorRadiusTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.MajorRadius, oMajorRadiusTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oMajorRadiusTemplateMeasurement)
        End If

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        oPreviousComponent = SourceTemplate.Components.Item(SourceTemplate.Components.Count - 1)
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.Head
                    ' Here positions 1 and 3 feed the minor radius and position 2 the major; a
                    ' Head at index 0, or at index 4 or beyond, gets no radius anchor. Any change
                    ' in the order of generated components changes which radius each Head lands
                    ' in.
                    Dim iIndex As Integer = SourceTemplate.Components.IndexOf(oComponent)
                    Select Case iIndex
                        Case 1, 3 'Minor Radius
                            oMinorRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                        Case 2 'Major Radius
                            oMajorRadiusTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                    End Select
                Case ComponentLocations.LeftSide
                    oShortSideComponentMeasurementTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
                Case ComponentLocations.RightSide
                    oShortSideComponentMeasurementTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.EndPoint))
            End Select
            oPreviousComponent = oComponent
        Next

        Return True
    End Function

    ''' <summary>
    ''' Update dimensioating template for TruncatedHip shape
    ''' </summary>
    ''' <param name="SourceTemplate">Source dimensioning template</param>
    ''' <returns>True on success, False otherwise</returns>
    ''' <remarks></remarks>
    Private Function UpdateDimensioningTemplate_TruncatedHip(ByVal SourceTemplate As IDimensioningTemplate) As Boolean
        ' Truncated hip. It has overall width and height over all components and a head length
        ' anchored on the start point of each Head component. It keeps no previous-component state
        ' and sets no locks.
        Dim oOverallWidthTemplateMeasurement As OverallTemplateMeasurement
        Dim oHeadLengthComponentMeasurementTemplateMeasurement As ComponentMeasurementTemplateMeasurement
        Dim oOverallHeightTemplateMeasurement As OverallTemplateMeasurement

        oOverallWidthTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallWidth, oOverallWidthTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallWidthTemplateMeasurement)
        End If

        oHeadLengthComponentMeasurementTemplateMeasurement = New ComponentMeasurementTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.HeadLength, oHeadLengthComponentMeasurementTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oHeadLengthComponentMeasurementTemplateMeasurement)
        End If

        oOverallHeightTemplateMeasurement = New OverallTemplateMeasurement
        If (LoadTemplateMeasurement(SourceTemplate, StandardTemplateMeasurements.OverallHeight, oOverallHeightTemplateMeasurement)) Then
            SourceTemplate.TemplateMeasurements.Add(oOverallHeightTemplateMeasurement)
        End If

        oOverallWidthTemplateMeasurement.Components.AddRange(SourceTemplate.Components)
        oOverallHeightTemplateMeasurement.Components.AddRange(SourceTemplate.Components)

        ' Unlike the other looping routines, this loop never reads Item(Count - 1), so an empty
        ' component list simply leaves the head length without anchors.
        For Each oComponent In SourceTemplate.Components
            Select Case oComponent.ComponentLocation
                Case ComponentLocations.Head
                    oHeadLengthComponentMeasurementTemplateMeasurement.Components.Add(New ComponentMeasurementComponent(oComponent, ComponentMeasurementAnchors.StartPoint))
            End Select
        Next

        Return True
    End Function

    ''' <summary>
    ''' This method loads the Target template measurement from the source measurement type.
    ''' It returns true if successful.  At the moment this is NOT done with CopyTo so the
    ''' temmplate measurement objects need to exist before calling this method.
    ''' </summary>
    ''' <param name="SourceTemplate">Source Template.  Not used, but kept for future enhancement.</param>
    ''' <param name="SourceMeasurementType">Source measurement</param>
    ''' <param name="TargetTemplateMeasurement">Template measurement to be configured.</param>
    ''' <returns>True on success, False otherwise</returns>
    ''' <remarks>This method encapsulates all of the code to update template measurements.  If
    ''' a template measurement is changed, the only changes will have to be made here.  The 
    ''' return value can be used to find any issues due to changes between different
    ''' versions of our software.</remarks>
    Private Function LoadTemplateMeasurement(ByVal SourceTemplate As IDimensioningTemplate, _
                                             ByVal SourceMeasurementType As StandardTemplateMeasurements, _
                                             ByVal TargetTemplateMeasurement As ITemplateMeasurement) As Boolean
        ' Returns False for a Nothing target, for a kind with no Case, or when the target's
        ' TemplateMeasurementType does not fit the requested kind; in each of those cases the
        ' target is not changed.
        If (TargetTemplateMeasurement IsNot Nothing) Then
            Select Case SourceMeasurementType
                Case StandardTemplateMeasurements.OverallWidth
                    ' The type check guards the CType below. A ComponentMeasurement object passed
                    ' for OverallWidth is refused with False instead of raising an invalid-cast
                    ' exception.
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.OverallSize) Then
                        With CType(TargetTemplateMeasurement, OverallTemplateMeasurement)
                            .Name = "Overall Width"
                            .MeasurementType = MeasurementTypes.OverallWidth
                            .OverallMeasurementType = OverallTemplateMeasurementTypes.Width
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.OverallHeight
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.OverallSize) Then
                        With CType(TargetTemplateMeasurement, OverallTemplateMeasurement)
                            .Name = "Overall Height"
                            .MeasurementType = MeasurementTypes.OverallHeight
                            .OverallMeasurementType = OverallTemplateMeasurementTypes.Height
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, OverallTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.ShortSide
                    ' Short side and tall side below get identical settings apart from their
                    ' names: FullLength as the measurement type and Length as the component
                    ' measurement type.
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.ComponentMeasurement) Then
                        With CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                            .Name = "Short Side"
                            .MeasurementType = MeasurementTypes.FullLength
                            .ComponentMeasurementType = ComponentMeasurementTypes.Length
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.TallSide
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.ComponentMeasurement) Then
                        With CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                            .Name = "Tall Side"
                            .MeasurementType = MeasurementTypes.FullLength
                            .ComponentMeasurementType = ComponentMeasurementTypes.Length
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.HeadLength
                    ' Head length is a Length measurement like the sides, but carries its own
                    ' HeadLength measurement type.
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.ComponentMeasurement) Then
                        With CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                            .Name = "Head Length"
                            .MeasurementType = MeasurementTypes.HeadLength
                            .ComponentMeasurementType = ComponentMeasurementTypes.Length
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.PitchAngle
                    ' A pitch angle needs a ComponentPairAngle object; no component measurement
                    ' type is set, because this measurement is built from component pairs rather
                    ' than single anchors.
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.ComponentPairAngle) Then
                        With CType(TargetTemplateMeasurement, ComponentPairAngleTemplateMeasurement)
                            .Name = "Pitch Angle"
                            .MeasurementType = MeasurementTypes.PitchAngle
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, ComponentPairAngleTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.RoofPitchRise
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.ComponentMeasurement) Then
                        With CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                            .Name = "Roof Pitch Rise"
                            .MeasurementType = MeasurementTypes.RoofPitchRise
                            .ComponentMeasurementType = ComponentMeasurementTypes.Rise
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.RoofPitchRun
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.ComponentMeasurement) Then
                        With CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                            .Name = "Roof Pitch Run"
                            .MeasurementType = MeasurementTypes.RoofPitchRun
                            .ComponentMeasurementType = ComponentMeasurementTypes.Run
                            ' Run is made read-only here, so every routine that loads a roof pitch
                            ' run gets a run that cannot be edited, while the rise loaded just
                            ' above stays editable.
                            .IsReadOnly = True
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.Radius
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.ComponentMeasurement) Then
                        With CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                            .Name = "Radius"
                            .MeasurementType = MeasurementTypes.Radius
                            .ComponentMeasurementType = ComponentMeasurementTypes.Radius
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.DynamicRadius
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.ComponentMeasurement) Then
                        With CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                            ' Shares its name and MeasurementType with the Radius case; only the
                            ' DynamicRadius component measurement type differs.
                            .Name = "Radius"
                            .MeasurementType = MeasurementTypes.Radius
                            .ComponentMeasurementType = ComponentMeasurementTypes.DynamicRadius
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.MinorRadius
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.ComponentMeasurement) Then
                        With CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                            .Name = "Minor Radius"
                            .MeasurementType = MeasurementTypes.MinorRadius
                            .ComponentMeasurementType = ComponentMeasurementTypes.Radius
                            ' Minor and major radius are read-only for every shape that loads
                            ' them, which covers the ellipse, extended ellipse and full oval
                            ' routines.
                            .IsReadOnly = True
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.MajorRadius
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.ComponentMeasurement) Then
                        With CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                            .Name = "Major Radius"
                            .MeasurementType = MeasurementTypes.MajorRadius
                            .ComponentMeasurementType = ComponentMeasurementTypes.Radius
                            .IsReadOnly = True
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.RadiusRise
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.ComponentMeasurement) Then
                        With CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                            .Name = "Radius Rise"
                            .MeasurementType = MeasurementTypes.Width
                            ' Radius rise is a vertical distance with the Width measurement type.
                            ' Its read-only state is set by callers such as the extended half
                            ' round, not here.
                            .ComponentMeasurementType = ComponentMeasurementTypes.VerticalDistance
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.CompoundWidth
                    ' Compound kinds set only a name and a measurement type; the parts of a
                    ' compound are added by the caller afterwards.
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.Compound) Then
                        With CType(TargetTemplateMeasurement, CompoundTemplateMeasurement)
                            .Name = "Width"
                            .MeasurementType = MeasurementTypes.OverallWidth
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, CompoundTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.CompoundHeight
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.Compound) Then
                        With CType(TargetTemplateMeasurement, CompoundTemplateMeasurement)
                            .Name = "Height"
                            .MeasurementType = MeasurementTypes.OverallHeight
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, CompoundTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.OverallSizeWidth
                    ' The WidthAndHeight overall type is what separates these two cases from
                    ' OverallWidth and OverallHeight; the full circle routine loads them.
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.OverallSize) Then
                        With CType(TargetTemplateMeasurement, OverallTemplateMeasurement)
                            .Name = "Overall Width"
                            .MeasurementType = MeasurementTypes.OverallWidth
                            .OverallMeasurementType = OverallTemplateMeasurementTypes.WidthAndHeight
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.OverallSizeHeight
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.OverallSize) Then
                        With CType(TargetTemplateMeasurement, OverallTemplateMeasurement)
                            .Name = "Overall Height"
                            .MeasurementType = MeasurementTypes.OverallHeight
                            .OverallMeasurementType = OverallTemplateMeasurementTypes.WidthAndHeight
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.ComponentWidth
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.ComponentMeasurement) Then
                        With CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                            .Name = "Component Width"
                            .MeasurementType = MeasurementTypes.Width
                            .ComponentMeasurementType = ComponentMeasurementTypes.HorizontalDistance
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                        End With
                        Return True
                    End If
                Case StandardTemplateMeasurements.ComponentHeight
                    ' Component height is a vertical distance, the same component measurement type
                    ' as radius rise; the two differ in name only.
                    If (TargetTemplateMeasurement.TemplateMeasurementType = TemplateMeasurementTypes.ComponentMeasurement) Then
                        With CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                            .Name = "Component Height"
                            .MeasurementType = MeasurementTypes.Width
                            .ComponentMeasurementType = ComponentMeasurementTypes.VerticalDistance
                            TargetTemplateMeasurement = CType(TargetTemplateMeasurement, ComponentMeasurementTemplateMeasurement)
                        End With
                        Return True
                    End If
            End Select
        End If

        ' Reached by a Nothing target, by an unhandled kind, or by a failed type check, since each
        ' successful branch returns True inside its Case.
        Return False
    End Function

    ''' <summary>
    ''' Locks the measurement at tis current value
    ''' </summary>
    ''' <param name="SourceTemplateMeasurement"></param>
    ''' <remarks></remarks>
    Private Sub LockMeasurement(ByVal SourceTemplateMeasurement As ITemplateMeasurement)
        ' Locked is set first, then LockedValue is taken from GetValue at call time. The
        ' measurement must therefore already hold its components or parts, which is why the shape
        ' routines call this after their anchoring loops.
        SourceTemplateMeasurement.Locked = True
        SourceTemplateMeasurement.LockedValue = SourceTemplateMeasurement.GetValue()
    End Sub

    ''' <summary>
    ''' Unlock values
    ''' </summary>
    ''' <param name="SourceTemplateMeasurement">ITemplateMeasurement object to unlock</param>
    ''' <remarks></remarks>
    Private Sub UnlockMeasurement(ByVal SourceTemplateMeasurement As ITemplateMeasurement)
        ' Clearing Locked and setting LockedValue to NaN together marks the measurement as having
        ' no frozen value. Calling this on a measurement that was never locked still resets
        ' LockedValue to NaN.
        SourceTemplateMeasurement.Locked = False
        SourceTemplateMeasurement.LockedValue = Double.NaN
    End Sub
#End Region

#Region "Interface Virtual Methods"
    ''' <summary>
    ''' Overridable so a derived generator can react to property changes. An override that does not
    ''' call the base method stops PropertyChanged from being raised for every property.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub
#End Region

#Region "Interface Events"
    ''' <summary>
    ''' Subscribed in UpdateDimensioningTemplate for the lifetime of the temporary parametric and
    ''' detached before that object is disposed; the signature matches the parametric's
    ''' DefaultPropertyRequested event.
    ''' </summary>
    Private Sub oADP_DefaultPropertiesRequested(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.DefaultPropertyRequestedEventArgs)

    End Sub
#End Region
End Class
