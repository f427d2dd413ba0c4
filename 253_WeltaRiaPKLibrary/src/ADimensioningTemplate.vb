' Keeps a chain of line and arc components in step with named measurements: changing one
' measurement reshapes the components, realigns their neighbours and then checks that locked
' measurements kept their values. A caller enters through a Recalculate overload. It takes a
' snapshot of every component, dispatches to OnRecalculate by measurement type, applies template
' constraints and rejects any component shorter than 0.001, restoring the snapshot on any failure.
' OnRecalculate, RealignComponents and ValidateMeasurementChange call one another recursively and
' share the temporary-lock dictionary and the modified-measurement list; both are cleared at the
' start of each Recalculate. After a recalculation, the Update methods copy measurement values
' into the dimensions of a window, window group or windowset.
Imports WeltaRia
Imports System.Drawing

''' <summary>
''' Holds three lists (components, measurements and constraints), each created empty with the
''' instance and exposed through read-only properties, plus scratch state for each recalculation.
''' OnRecalculate is Overridable, so a derived template can change how a measurement type is applied
''' while Recalculate still wraps it with the snapshot, constraint and validation steps.
''' </summary>
Public MustInherit Class ADimensioningTemplate
    Implements IDimensioningTemplate

#Region "Events and Event Delegates"

#Region "Events"

    ''' <summary>
    ''' Raised through OnPropertyChanged; within this class only the ValidateAfterConstraints setter
    ''' raises it, and only when the value actually changes.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#End Region

#End Region

#Region "Member Variables"

    ' Contains the template dimensions for the dimensioning template including name, parameters, ...
    Private oTemplateComponents As New DimensioningTemplateComponentList

    ' Contains the template measurements for the dimensioning template including name, value, ...
    Private oTemplateMeasurements As New TemplateMeasurementList

    ' Contains the template constraints for the dimensioning template including measurement value, ...
    Private oTemplateConstraints As New TemplateConstraintList

    ' Intended to allow measurement constraints to be implemented as measurements are modified.
    Private oShadowComponents As New List(Of IComponent)
    ' Intended to allow measurement constraints to be implemented as measurements are modified.
    Private oComponentToShadowComponentBinding As New Dictionary(Of IComponent, IComponent)

    ' Used to temporarily lock/unlock measurements during recalculates.
    Private oComponentToTemporaryLock As New Dictionary(Of ITemplateMeasurement, Boolean)

    ' Used to track which measurements are modified in the template during recalculates.
    Private oModifiedMeasurements As New List(Of ITemplateMeasurement)

    ' Used to specify if the constrained measurement values should be validated against
    ' the measurement changes.
    Private bValidateAfterConstraints As Boolean = True

#End Region

#Region "Shared (Static) Functions"

    ''' <summary>
    ''' Reports whether a measurement type belongs to the fixed set of eleven extended types listed
    ''' in the Case below. It is Shared, so it needs no template instance and reads no template
    ''' state.
    ''' </summary>
    Public Shared Function IsTCDMeasurementType(ByVal SourceMeasurementType As ExtendedMeasurementTypes) As Boolean

        Select Case SourceMeasurementType
            Case ExtendedMeasurementTypes.Width, ExtendedMeasurementTypes.Height, ExtendedMeasurementTypes.Radius, _
                 ExtendedMeasurementTypes.ShortSide, ExtendedMeasurementTypes.HeadLength, ExtendedMeasurementTypes.MinorRadius, _
                 ExtendedMeasurementTypes.MajorRadius, ExtendedMeasurementTypes.RoofPitchRise, ExtendedMeasurementTypes.RoofPitchRun, _
                 ExtendedMeasurementTypes.PitchAngle, ExtendedMeasurementTypes.TallSide

                Return True

        End Select

        ' Any type outside the Case list, including a value not defined in the enumeration, falls
        ' through to False.
        Return False

    End Function

#End Region

#Region "Public CTor & DTor"

    ''' <summary>
    ''' Nothing is set up here; every list and dictionary is already created by its field
    ''' initializer, so a new template starts with no components, measurements or constraints, and
    ''' ValidateAfterConstraints is True.
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Returns the live list itself, not a copy, so changes a caller makes to it are seen by every
    ''' later recalculation.
    ''' </summary>
    Public ReadOnly Property TemplateComponents As IDimensioningTemplateComponentList Implements IDimensioningTemplate.TemplateComponents
        Get
            Return oTemplateComponents
        End Get
    End Property

    Public ReadOnly Property TemplateMeasurements As TemplateMeasurementList Implements IDimensioningTemplate.TemplateMeasurements
        Get
            Return oTemplateMeasurements
        End Get
    End Property

    Public ReadOnly Property TemplateContraints As TemplateConstraintList Implements IDimensioningTemplate.TemplateContraints
        Get
            Return oTemplateConstraints
        End Get
    End Property

    ''' <summary>
    ''' Obtained from GenerateComponentList on every read. Loops in this class read Components
    ''' several times within one operation and depend on it yielding the same components in the same
    ''' order. That order decides which components are neighbours in RealignComponents and which
    ''' ones wrap around from last to first.
    ''' </summary>
    Public ReadOnly Property Components As List(Of IComponent) Implements IDimensioningTemplate.Components
        Get
            Return TemplateComponents.GenerateComponentList
        End Get
    End Property

    ''' <summary>
    ''' Filled by UpdateShadowComponents at the start of each Recalculate with one new component per
    ''' line or radius component. In this class the copies are read back only through
    ''' ComponentToShadowComponentBinding, by RestoreFromShadowComponents.
    ''' </summary>
    Protected ReadOnly Property ShadowComponents As List(Of IComponent)
        Get
            Return oShadowComponents
        End Get
    End Property

    ''' <summary>
    ''' Maps each component object returned from Components to its snapshot. The map is cleared and
    ''' rebuilt before every recalculation, so it never mixes snapshots from two calls.
    ''' </summary>
    Protected ReadOnly Property ComponentToShadowComponentBinding As Dictionary(Of IComponent, IComponent)
        Get
            Return oComponentToShadowComponentBinding
        End Get
    End Property

    ''' <summary>
    ''' Holds every measurement that the recalculation locked on its own behalf. This class only
    ''' ever writes True as the value, and at the end of Recalculate every key is unlocked whatever
    ''' its value. A measurement that was already locked before the recalculation never enters this
    ''' map.
    ''' </summary>
    Protected ReadOnly Property ComponentToTemporaryLock As Dictionary(Of ITemplateMeasurement, Boolean)
        Get
            Return oComponentToTemporaryLock
        End Get
    End Property

    ''' <summary>
    ''' Collects, in call order, each measurement passed to ValidateMeasurementChange with a
    ''' non-null changed measurement during the current recalculation; the same measurement can be
    ''' added more than once. UpdateWindowset and GetModifiedMeasurements read it after Recalculate
    ''' returns.
    ''' </summary>
    Protected ReadOnly Property ModifiedMeasurements As List(Of ITemplateMeasurement)
        Get
            Return oModifiedMeasurements
        End Get
    End Property

    ''' <summary>
    ''' When True, ApplyConstraints runs a full check of locked measurements after enforcing
    ''' constraints; when False, the constraint results are accepted without that check.
    ''' </summary>
    Public Property ValidateAfterConstraints As Boolean Implements IDimensioningTemplate.ValidateAfterConstraints
        Get
            Return bValidateAfterConstraints
        End Get
        Set(ByVal value As Boolean)
            ' Returning early here keeps PropertyChanged from firing when the same value is
            ' assigned again.
            If bValidateAfterConstraints = value Then Exit Property
            bValidateAfterConstraints = value
            OnPropertyChanged("ValidateAfterConstraints")
        End Set
    End Property

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Looks the measurement up by name and delegates to the main overload. If no measurement has
    ''' that name, the function returns the Boolean default, False, without touching components or
    ''' locks and without adding an error. A False result with an empty error list can therefore
    ''' mean the name was not found.
    ''' </summary>
    Public Function Recalculate(ByVal ChangedMeasurementName As String, _
                                ByVal NewValue As Double, _
                                ByVal RecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean Implements IDimensioningTemplate.Recalculate

        Dim oChangedMeasurement As ITemplateMeasurement

        oChangedMeasurement = TemplateMeasurements.FindByName(ChangedMeasurementName)
        If oChangedMeasurement Is Nothing Then Exit Function

        Return Recalculate(oChangedMeasurement, NewValue, RecalculateErrors)

    End Function

    ''' <summary>
    ''' Same as the name overload, but finds the measurement by its WeltaRia.MeasurementTypes value
    ''' through FindByMeasurementType; an unmatched type likewise returns False and records no
    ''' error.
    ''' </summary>
    Public Function Recalculate(ByVal ChangedMeasurementType As WeltaRia.MeasurementTypes, _
                                ByVal NewValue As Double, _
                                ByVal RecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean Implements IDimensioningTemplate.Recalculate

        Dim oChangedMeasurement As ITemplateMeasurement

        oChangedMeasurement = TemplateMeasurements.FindByMeasurementType(ChangedMeasurementType)
        If oChangedMeasurement Is Nothing Then Exit Function

        Return Recalculate(oChangedMeasurement, NewValue, RecalculateErrors)

    End Function

    ''' <summary>
    ''' Runs one measurement change as a unit. It snapshots all components, applies the change
    ''' through OnRecalculate with validation on, enforces constraints and rejects any component
    ''' shorter than 0.001; on any failure it copies the snapshot back into the live components.
    ''' Temporary locks are released on both success and failure, while RecalculateErrors keeps
    ''' whatever messages the nested calls added. The result is True only if every step succeeded.
    ''' </summary>
    Public Function Recalculate(ByVal ChangedMeasurement As ITemplateMeasurement, _
                                ByVal NewValue As Double, _
                                ByVal RecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean Implements IDimensioningTemplate.Recalculate

        Dim bSuccess As Boolean = True

        ' Clear out the modified measurements list.
        ComponentToTemporaryLock.Clear()
        ' Both collections still hold state from the previous call, because
        ' GetModifiedMeasurements and UpdateWindowset read the list after a call. They must be
        ' emptied before this call records new locks and modifications.
        ModifiedMeasurements.Clear()

        ' Update shadow components.
        Call UpdateShadowComponents()

        ' If the measurement is locked, update its locked value.
        If ChangedMeasurement.Locked Then
            ' For a measurement the user has locked, the lock target becomes the new value;
            ' otherwise validation would treat the new value as drift from the old LockedValue and
            ' push it back. The snapshot above must be taken before this point, because
            ' OnRecalculate changes the components in place. On failure the new LockedValue is
            ' kept, since only the components are restored.
            ChangedMeasurement.LockedValue = NewValue
        End If

        ' Recalculate the measurement change.
        bSuccess = OnRecalculate(ChangedMeasurement, NewValue, True, RecalculateErrors)

        ' Check to see of template constraints (defaults) need to be applied.
        If bSuccess Then bSuccess = ApplyConstraints(RecalculateErrors)

        ' If successful, check to see if any components are less than zero (within
        ' a tolerance of course).
        If bSuccess Then
            ' Reached only when both the change and the constraints succeeded; any component that
            ' ends up collapsed or shorter than the tolerance marks the whole change as failed.
            For Each oComponent As IComponent In Components
                ' The tolerance is 0.001 in the components' own units: a line shortened to 0.0005
                ' fails and one at 0.002 passes. The loop stops at the first offender.
                If oComponent.Length < 0.001 Then
                    bSuccess = False
                    Exit For
                End If
            Next
        End If

        ' Since something went wrong with the shadow components, restore the
        ' original components from their respective shadow components.
        If Not bSuccess Then
            ' Copies each snapshot back over its live component, undoing the geometry changes made
            ' by OnRecalculate, RealignComponents and the constraints. Lock values and
            ' ModifiedMeasurements are not rolled back.
            RestoreFromShadowComponents()
        End If

        ' Restore any components' measurements that were temporary locked back 
        ' to their original state.
        For Each oMeasurement As ITemplateMeasurement In ComponentToTemporaryLock.Keys
            ' Releases only the locks taken during this call. Each key was unlocked before the
            ' recalculation started, so setting Locked to False returns it to its earlier state,
            ' and user locks stay in place.
            oMeasurement.Locked = False
            ' Clears the stored target along with the released lock.
            oMeasurement.LockedValue = Double.NaN
        Next

        Return bSuccess

    End Function

    ''' <summary>
    ''' Walks every template measurement, not just the modified ones, and writes its value into the
    ''' matching dimension of the window group. A measurement with no matching dimension is skipped
    ''' and leaves the result True. A match whose QuestionType is not Dimension is left unchanged
    ''' and makes the result False, while the loop still goes on through the remaining measurements.
    ''' </summary>
    Public Function UpdateWindowGroup(ByVal SourceWindowGroup As WeltaRia.AWindowGroup) As Boolean Implements IDimensioningTemplate.UpdateWindowGroup

        'Requires: Base measurement values must be set prior to calling this function
        'Modifies: SourceWindowGroup
        'Effects:  Sets the appropriate dimension properties in SourceWindowGroup with the corresponding 
        '          measurement values found in the dimensioning template.
        '          Modified dimensions have their answer flag set to aawDesigner.  Dimensions that are 
        '          not found in SourceWindowGroup are not added to SourceWindowGroup
        '  
        '          Returns True if all modified dimensions were found in SourceWindowGroup, or False if 
        '          one or more modified dimensions were not found.

        Dim bSuccess As Boolean = True

        For Each oTemplateMeasurement As ITemplateMeasurement In TemplateMeasurements

            ' Find the dimension in SourceWindowGroup
            Dim oDimension As Dimension = Nothing
            ' The name match is tried first, so a dimension named exactly like the measurement
            ' wins over one that only shares its measurement type.
            oDimension = SourceWindowGroup.Dimensions(oTemplateMeasurement.Name) 'Search by Name

            ' If not found, search by measurement type
            If oDimension Is Nothing Then
                oDimension = SourceWindowGroup.Dimensions.FindByType(oTemplateMeasurement.MeasurementType)
            End If

            If Not oDimension Is Nothing Then
                Select Case oDimension.QuestionType
                    Case QuestionTypes.Dimension
                        ' GetValue is narrowed to Single, so a value with more than about seven
                        ' significant digits is rounded when stored; the dimension is marked as
                        ' answered by the designer.
                        oDimension.SetValueAndAnsweredBy(Convert.ToSingle(oTemplateMeasurement.GetValue), AnsweredBy.Designer)
                    Case Else
                        'DO NOT UPDATE dimension unless QuestionType is Dimension; Set bSuccess = False to note that one or more dimesions were not updated
                        bSuccess = False
                End Select
            End If

        Next

        Return bSuccess

    End Function

    ''' <summary>
    ''' Uses the same matching and update rules as UpdateWindowGroup, but iterates
    ''' ModifiedMeasurements. It therefore writes only the measurements recorded during the last
    ''' Recalculate, and writes nothing if none were recorded. A measurement recorded twice is
    ''' written twice with the same value.
    ''' </summary>
    Public Function UpdateWindowset(ByVal SourceWindowset As WeltaRia.AWindowset) As Boolean Implements IDimensioningTemplate.UpdateWindowset

        'Requires: Base measurement values must be set prior to calling this function
        'Modifies: SourceWindowset
        'Effects:  Sets the appropriate dimension properties in SourceWindowset with the corresponding 
        '          measurement values found in the dimensioning template.
        '          Modified dimensions have their answer flag set to aawDesigner.  Dimensions that are 
        '          not found in SourceWindowset are not added to SourceWindowset
        '  
        '          Returns True if all modified dimensions were found in SourceWindowset, or False if 
        '          one or more modified dimensions were not found.

        Dim bSuccess As Boolean = True

        ' ModifiedMeasurements keeps its contents until the next Recalculate clears it. Call this
        ' after the recalculation whose changes are to be copied and before the next one.
        For Each oTemplateMeasurement As ITemplateMeasurement In ModifiedMeasurements

            ' Find the dimension in SourceWindowset
            Dim oDimension As Dimension = Nothing
            oDimension = SourceWindowset.Dimensions(oTemplateMeasurement.Name) 'Search by Name

            ' If not found, search by measurement type
            If oDimension Is Nothing Then
                oDimension = SourceWindowset.Dimensions.FindByType(oTemplateMeasurement.MeasurementType)
            End If

            If Not oDimension Is Nothing Then
                Select Case oDimension.QuestionType
                    Case QuestionTypes.Dimension
                        oDimension.SetValueAndAnsweredBy(Convert.ToSingle(oTemplateMeasurement.GetValue), AnsweredBy.Designer)
                    Case Else
                        'DO NOT UPDATE dimension unless QuestionType is Dimension; Set bSuccess = False to note that one or more dimesions were not updated
                        bSuccess = False
                End Select
            End If

        Next

        Return bSuccess

    End Function

    ''' <summary>
    ''' Uses the same matching and update rules as UpdateWindowGroup, applied to a single window. It
    ''' runs over every template measurement, so dimensions are overwritten even for measurements
    ''' the last recalculation did not touch.
    ''' </summary>
    Public Function UpdateWindow(ByVal SourceWindow As WeltaRia.AWindow) As Boolean Implements IDimensioningTemplate.UpdateWindow

        'Requires: Base measurement values must be set prior to calling this function
        'Modifies: SourceWindow
        'Effects:  Sets the appropriate dimension properties in SourceWindow with the corresponding 
        '          measurement values found in the dimensioning template.
        '          Modified dimensions have their answer flag set to aawDesigner.  Dimensions that are 
        '          not found in SourceWindow are not added to SourceWindow
        '  
        '          Returns True if all modified dimensions were found in SourceWindow, or False if 
        '          one or more modified dimensions were not found.

        Dim bSuccess As Boolean = True

        For Each oTemplateMeasurement As ITemplateMeasurement In TemplateMeasurements

            ' Find the dimension in SourceWindow
            Dim oDimension As Dimension = Nothing
            oDimension = SourceWindow.Dimensions(oTemplateMeasurement.Name) 'Search by name

            ' If not found, search by measurement type
            If oDimension Is Nothing Then
                oDimension = SourceWindow.Dimensions.FindByType(oTemplateMeasurement.MeasurementType)
            End If

            If Not oDimension Is Nothing Then
                Select Case oDimension.QuestionType
                    Case QuestionTypes.Dimension
                        oDimension.SetValueAndAnsweredBy(Convert.ToSingle(oTemplateMeasurement.GetValue), AnsweredBy.Designer)
                    Case Else
                        'DO NOT UPDATE dimension unless QuestionType is Dimension; Set bSuccess = False to note that one or more dimesions were not updated
                        bSuccess = False
                End Select
            End If

        Next

        Return bSuccess

    End Function

    ''' <summary>
    ''' Returns a new array holding the list's current entries, so the caller's result stays intact
    ''' after the next Recalculate clears ModifiedMeasurements; the measurement objects in it are
    ''' the same ones the template uses.
    ''' </summary>
    Public Function GetModifiedMeasurements() As ITemplateMeasurement() Implements IDimensioningTemplate.GetModifiedMeasurements

        ' Create a new measurement array and copy over the modified measurements.
        Return ModifiedMeasurements.ToArray()

    End Function

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Runs after a successful OnRecalculate. Every constraint whose IsConstrained is False is
    ''' enforced, and the loop keeps going after a failure so each such constraint gets its turn.
    ''' Validation then runs only if ValidateAfterConstraints is True and every enforcement
    ''' succeeded. It is called without a changed measurement, so nothing new is locked or recorded;
    ''' any locked measurement the constraints moved is either restored or reported.
    ''' </summary>
    Private Function ApplyConstraints(ByVal RecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean

        Dim bSuccess As Boolean = True

        For Each oConstraint As ITemplateConstraint In TemplateContraints
            If (Not oConstraint.IsConstrained) Then
                If (Not oConstraint.EnforceConstraint()) Then
                    bSuccess = False
                End If
            End If
        Next

        If ValidateAfterConstraints Then
            If bSuccess Then bSuccess = ValidateMeasurementChange(RecalculateErrors)
        End If

        Return bSuccess

    End Function

    ''' <summary>
    ''' Rebuilds the snapshot used to undo a failed recalculation. Both collections are cleared
    ''' first so that no entry from an earlier call survives. Each live component then gets a new
    ''' LineComponent or RadiusComponent constructed from it.
    ''' </summary>
    Private Sub UpdateShadowComponents()

        Dim oNewShadowComponent As IComponent

        ShadowComponents.Clear()
        ComponentToShadowComponentBinding.Clear()
        For Each oComponent As IComponent In Components
            oNewShadowComponent = Nothing
            ' Only Line and Radius components get a snapshot; a component of any other type is
            ' left out of both the list and the binding map.
            Select Case oComponent.ComponentType
                Case ComponentTypes.Line
                    oNewShadowComponent = New WeltaRia.PKLibrary.LineComponent(oComponent)
                Case ComponentTypes.Radius
                    oNewShadowComponent = New WeltaRia.PKLibrary.RadiusComponent(oComponent)
            End Select
            If Not oNewShadowComponent Is Nothing Then
                ShadowComponents.Add(oNewShadowComponent)
                ComponentToShadowComponentBinding.Add(oComponent, oNewShadowComponent)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Relies on UpdateShadowComponents having run earlier in the same Recalculate. It also relies
    ''' on Components returning the same objects as when the snapshot was taken, because the binding
    ''' dictionary is looked up with each current component before Copy overwrites it.
    ''' </summary>
    Private Sub RestoreFromShadowComponents()

        For Each oComponent As IComponent In Components
            oComponent.Copy(ComponentToShadowComponentBinding(oComponent))
        Next

    End Sub

    ''' <summary>
    ''' Keeps the components joined end to start as a closed chain after ModifiedComponent has
    ''' changed. Components after it are processed forward, each one's start pulled onto the
    ''' previous end; components before it are processed backward, each one's end pulled onto the
    ''' next start. A final step closes the loop between the last and the first component.
    ''' Components in LockedComponents are not moved in either pass. How each other component adapts
    ''' depends on its AlignmentOption and on whether it is a line or an arc.
    ''' </summary>
    Private Sub RealignComponents(ByVal ModifiedComponent As IComponent, ByVal LockedComponents As IList(Of IComponent))

        ' With zero or one component there is no neighbour to realign.
        If Components.Count <= 1 Then Exit Sub

        Dim oTemplateComponent As IDimensioningTemplateComponent

        ' If FindByComponent returns Nothing, the component is not part of this template and the
        ' method leaves everything as it is. The index i is the position that splits the forward
        ' and backward passes.
        Dim i As Integer = Components.IndexOf(ModifiedComponent)
        oTemplateComponent = TemplateComponents.FindByComponent(ModifiedComponent)
        If oTemplateComponent Is Nothing Then Exit Sub

        ' Realign the next segments.
        For j As Integer = i + 1 To Components.Count - 1

            Dim oNextTemplateComponent As IDimensioningTemplateComponent
            Dim eAlignmentOption As ComponentAlignmentOptions
            Dim bLocked As Boolean

            ' The template entry supplies the AlignmentOption for this neighbour. Components(j -
            ' 1) is either the modified component or one already realigned in this pass, so the
            ' change travels one step at a time toward the end of the list.
            oNextTemplateComponent = TemplateComponents.FindByComponent(Components(j))
            eAlignmentOption = oNextTemplateComponent.AlignmentOption
            bLocked = False

            ' LockedComponents holds the other components of the same measurement, which
            ' OnRecalculate has just set and which must not be dragged by their neighbours. A
            ' Nothing list, as passed for angle changes, locks none.
            If LockedComponents IsNot Nothing Then
                If LockedComponents.Contains(Components(j)) Then
                    bLocked = True
                End If
            End If

            If Not bLocked Then

                Select Case Components(j).ComponentType

                    Case ComponentTypes.Line

                        Select Case eAlignmentOption

                            Case ComponentAlignmentOptions.ModifyStartEnd

                                ' ModifyStartEnd moves only the start point, so the end stays
                                ' where it is and the line's length and direction change to bridge
                                ' the gap.
                                Components(j).StartPoint = Components(j - 1).EndPoint

                            Case ComponentAlignmentOptions.Transition

                                ' Transition shifts the whole line by the offset from its own
                                ' start to the previous end, keeping its length and direction; its
                                ' far end moves too, and the next iteration picks that up.
                                Components(j).Translate(Components(j).StartPoint, Components(j - 1).EndPoint)

                            Case ComponentAlignmentOptions.ModifyStartEndVector

                                ' ModifyStartEndVector keeps the line's heading while moving its
                                ' start onto the previous end, then places its new end where that
                                ' heading meets the following component's line. Both lines are
                                ' extended by 5000 units, so an intersection beyond either
                                ' segment's current ends can still be found.
                                Dim oVector, oSecondVector As VectorComponent
                                Dim oLine, oSecondLine As LineComponent
                                Dim oIntersectionPoints As List(Of PointD)

                                oVector = New VectorComponent
                                oVector.GenerateFromStartPointEndPoint(Components(j).StartPoint, Components(j).EndPoint)
                                ' The heading is captured before the start point moves, so it is
                                ' the line's original direction; 5000 sets how far along that
                                ' heading the intersection is searched.
                                oVector.Magnitude = 5000

                                Components(j).StartPoint = Components(j - 1).EndPoint

                                oLine = New LineComponent(Components(j).StartPoint, oVector.GetDestinationPoint(Components(j).StartPoint), False)

                                oSecondLine = Nothing
                                ' The following component is Components(j + 1), still in its
                                ' position before realignment because the forward pass has not
                                ' reached it; for the last component the chain wraps to
                                ' Components(0).
                                If j < Components.Count - 1 Then
                                    oSecondLine = New LineComponent(Components(j + 1).StartPoint, Components(j + 1).EndPoint, False)
                                Else
                                    oSecondLine = New LineComponent(Components(0).StartPoint, Components(0).EndPoint, False)
                                End If
                                ' This vector points from the second line's end back past its
                                ' start. Moving the start 5000 units along it stretches that line
                                ' backward, toward the component being realigned.
                                oVector.GenerateFromStartPointEndPoint(oSecondLine.EndPoint, oSecondLine.StartPoint)
                                oVector.Magnitude = 5000
                                oSecondLine.StartPoint = oVector.GetDestinationPoint(oSecondLine.StartPoint)

                                oIntersectionPoints = oLine.GetIntersectionPoints(oSecondLine)
                                If Not oIntersectionPoints Is Nothing Then
                                    If oIntersectionPoints.Count > 0 Then
                                        ' Only the first reported intersection is used. With no
                                        ' intersection, the end point keeps its old position while
                                        ' the start has already moved.
                                        Components(j).EndPoint = oIntersectionPoints(0)
                                    End If
                                End If

                        End Select

                    Case ComponentTypes.Radius

                        Select Case eAlignmentOption

                            Case ComponentAlignmentOptions.ModifyStartEnd

                                ' Arcs are moved through RadiusComponent's own SetStartPoint
                                ' rather than the StartPoint property, and ModifyStartEndVector is
                                ' handled the same way as ModifyStartEnd.
                                CType(Components(j), RadiusComponent).SetStartPoint(Components(j - 1).EndPoint)

                            Case ComponentAlignmentOptions.Transition

                                ' The cast selects RadiusComponent's Translate, moving the whole
                                ' arc so its start lands on the previous end.
                                CType(Components(j), RadiusComponent).Translate(Components(j).StartPoint, Components(j - 1).EndPoint)

                            Case ComponentAlignmentOptions.ModifyStartEndVector

                                CType(Components(j), RadiusComponent).SetStartPoint(Components(j - 1).EndPoint)

                        End Select

                End Select

            End If

        Next

        ' Realign the previous segments.
        For j As Integer = i - 1 To 0 Step -1

            Dim oNextTemplateComponent As IDimensioningTemplateComponent
            Dim eAlignmentOption As ComponentAlignmentOptions
            Dim bLocked As Boolean

            ' The backward pass mirrors the forward one: Components(j + 1) has just been
            ' realigned, or is the modified component, and each component's end is pulled onto
            ' that start.
            oNextTemplateComponent = TemplateComponents.FindByComponent(Components(j))
            eAlignmentOption = oNextTemplateComponent.AlignmentOption
            bLocked = False

            If LockedComponents IsNot Nothing Then
                If LockedComponents.Contains(Components(j)) Then
                    bLocked = True
                End If
            End If

            If Not bLocked Then

                Select Case Components(j).ComponentType

                    Case ComponentTypes.Line

                        Select Case eAlignmentOption

                            Case ComponentAlignmentOptions.ModifyStartEnd

                                ' Moves only the end point, so the line's start stays fixed.
                                Components(j).EndPoint = Components(j + 1).StartPoint

                            Case ComponentAlignmentOptions.Transition

                                ' Shifts the whole line by the offset from its end to the next
                                ' start, which also moves its start; the next iteration, at j - 1,
                                ' then aligns to that moved start.
                                Components(j).Translate(Components(j).EndPoint, Components(j + 1).StartPoint)

                            Case ComponentAlignmentOptions.ModifyStartEndVector

                                Dim oVector, oSecondVector As VectorComponent
                                Dim oLine, oSecondLine As LineComponent
                                Dim oIntersectionPoints As List(Of PointD)

                                oVector = New VectorComponent
                                ' The heading here runs from end toward start, so the 5000-unit
                                ' line built below runs backward from the new end point along the
                                ' line's original direction.
                                oVector.GenerateFromStartPointEndPoint(Components(j).EndPoint, Components(j).StartPoint)
                                oVector.Magnitude = 5000

                                Components(j).EndPoint = Components(j + 1).StartPoint

                                oLine = New LineComponent(Components(j).EndPoint, oVector.GetDestinationPoint(Components(j).EndPoint), False)

                                oSecondLine = Nothing
                                If j > 0 Then
                                    oSecondLine = New LineComponent(Components(j - 1).StartPoint, Components(j - 1).EndPoint, False)
                                Else
                                    ' Components(j - 1) has not been reached yet by this backward
                                    ' pass; for the first component the preceding neighbour wraps
                                    ' around to the last component in the list.
                                    oSecondLine = New LineComponent(Components(Components.Count() - 1).StartPoint, Components(Components.Count() - 1).EndPoint, False)
                                End If
                                ' The preceding component's line is stretched forward past its end
                                ' by 5000 units so that it can meet the backward-extended line
                                ' above.
                                oVector.GenerateFromStartPointEndPoint(oSecondLine.StartPoint, oSecondLine.EndPoint)
                                oVector.Magnitude = 5000
                                oSecondLine.EndPoint = oVector.GetDestinationPoint(oSecondLine.EndPoint)

                                oIntersectionPoints = oLine.GetIntersectionPoints(oSecondLine)
                                If Not oIntersectionPoints Is Nothing Then
                                    If oIntersectionPoints.Count > 0 Then
                                        ' When there is an intersection the start point moves
                                        ' there; otherwise it stays where it was, while the end
                                        ' has already been joined to the next component.
                                        Components(j).StartPoint = oIntersectionPoints(0)
                                    End If
                                End If

                        End Select

                    Case ComponentTypes.Radius

                        Select Case eAlignmentOption

                            Case ComponentAlignmentOptions.ModifyStartEnd

                                ' As in the forward pass, arcs are moved through SetEndPoint, and
                                ' ModifyStartEndVector is handled the same way as ModifyStartEnd.
                                CType(Components(j), RadiusComponent).SetEndPoint(Components(j + 1).StartPoint)

                            Case ComponentAlignmentOptions.Transition

                                CType(Components(j), RadiusComponent).Translate(Components(j).EndPoint, Components(j + 1).StartPoint)

                            Case ComponentAlignmentOptions.ModifyStartEndVector

                                CType(Components(j), RadiusComponent).SetEndPoint(Components(j + 1).StartPoint)

                        End Select

                End Select

            End If

        Next

        ' If the changed component is the first component, realign the last component to the first component.
        ' If the changed component is the last component, realign the first component to the last component.
        ' Otherwise, realign the end point of the last component to the start point of the first component.
        Select Case i

            ' Closes the loop after both passes. When the first component changed, the last
            ' component's end is joined to its start; the forward pass set only the last
            ' component's start.
            Case 0

                Select Case Components(Components.Count - 1).ComponentType

                    Case ComponentTypes.Line

                        Components(Components.Count - 1).EndPoint = ModifiedComponent.StartPoint

                    Case ComponentTypes.Radius

                        CType(Components(Components.Count - 1), RadiusComponent).SetEndPoint(ModifiedComponent.StartPoint)

                End Select

            ' When the last component changed, the first component's start is joined to its end;
            ' the backward pass set only the first component's end.
            Case Components.Count - 1

                Select Case Components.Item(0).ComponentType

                    Case ComponentTypes.Line

                        Components(0).StartPoint = ModifiedComponent.EndPoint

                    Case ComponentTypes.Radius

                        CType(Components(0), RadiusComponent).SetStartPoint(ModifiedComponent.EndPoint)

                End Select

            ' For a change in the middle, the two passes finish at opposite ends of the list, so
            ' the last component's end is pulled onto the first component's start.
            Case Else

                Select Case Components(Components.Count - 1).ComponentType

                    Case ComponentTypes.Line

                        Components(Components.Count - 1).EndPoint = Components(0).StartPoint

                    Case ComponentTypes.Radius

                        CType(Components(Components.Count - 1), RadiusComponent).SetEndPoint(Components(0).StartPoint)

                End Select

        End Select

    End Sub

    ''' <summary>
    ''' Adds the entry or overwrites it, so marking the same measurement twice still leaves one key;
    ''' Recalculate later unlocks every key whatever Boolean it holds.
    ''' </summary>
    Private Sub SetTemporaryLocked(ByVal SourceTemplateMeasurement As ITemplateMeasurement, ByVal Locked As Boolean)

        If ComponentToTemporaryLock.ContainsKey(SourceTemplateMeasurement) Then
            ComponentToTemporaryLock(SourceTemplateMeasurement) = Locked
        Else
            ComponentToTemporaryLock.Add(SourceTemplateMeasurement, Locked)
        End If

    End Sub

    ''' <summary>
    ''' Returns the recorded flag, or the Boolean default False, which is what Nothing converts to,
    ''' for a measurement never marked.
    ''' </summary>
    Private Function IsTemporaryLocked(ByVal SourceTemplateMeasurement As ITemplateMeasurement) As Boolean

        If ComponentToTemporaryLock.ContainsKey(SourceTemplateMeasurement) Then
            Return ComponentToTemporaryLock(SourceTemplateMeasurement)
        Else
            Return Nothing
        End If

    End Function

    Private Function ValidateMeasurementChange(ByVal RecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
        ' Validation with no changed measurement, as used after constraints: nothing is newly
        ' locked or recorded, and only the locked-value checks run.
        Return ValidateMeasurementChange(Nothing, RecalculateErrors)
    End Function

    ''' <summary>
    ''' Checks that every locked measurement still holds its locked value within 0.001. If a changed
    ''' measurement is given, it is first locked at its current value and recorded as modified, so
    ''' later steps that would move it are caught. Drift in a measurement already recorded as
    ''' modified is an error. Drift in any other locked measurement is corrected by recalculating it
    ''' back to its locked value. The loop stops at the first error, and the result is False only
    ''' when an error was logged.
    ''' </summary>
    Private Function ValidateMeasurementChange(ByVal ChangedMeasurement As ITemplateMeasurement, ByVal RecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean

        Dim bSuccess As Boolean = True

        If ChangedMeasurement IsNot Nothing Then

            ' If the measurement which was changed is unlocked, then temporary lock it now.
            If Not ChangedMeasurement.Locked Then
                ' Locking the changed measurement at the value it has just reached makes it a
                ' fixed point for the rest of the recalculation; the lock is recorded so
                ' Recalculate can release it.
                SetTemporaryLocked(ChangedMeasurement, True)
                ChangedMeasurement.Locked = True
                ChangedMeasurement.LockedValue = ChangedMeasurement.GetValue
            End If

            ' Add the measurement which was changed to the modified measurements list.
            ModifiedMeasurements.Add(ChangedMeasurement)

        End If

        ' Iterates the whole measurement list, not just the linked ones, so a locked measurement
        ' anywhere in the template is held to its value.
        For Each oMeasurement As ITemplateMeasurement In TemplateMeasurements

            ' Validate to make sure that locked measurements have remained at the
            ' same value that they were at when they were locked.
            If oMeasurement.Locked Then
                ' Example: locked at 36.000 and now 36.0008 gives a difference of 0.0008, which is
                ' accepted; now 36.002 gives 0.002, which is treated as moved.
                If (Math.Abs(oMeasurement.LockedValue - oMeasurement.GetValue) > 0.001) Then
                    ' Check if measurements which were originally defined as modified measurements
                    ' are now, as a result of a contraint, locked. If so, then log an error, as
                    ' parent dimensions should not modify child dimensions.
                    If ModifiedMeasurements.Contains(oMeasurement) Then
                        ' A modified measurement has already been set by this recalculation, so
                        ' pushing it back would undo the requested change; the conflict is
                        ' reported instead.
                        Dim oRecalculateError As New DimensioningTemplateRecalculateError
                        If ChangedMeasurement IsNot Nothing Then
                            oRecalculateError.Message = "The dimension change failed due to a locked measurement (" & oMeasurement.Name & ") being modified by the changed measurement (" & ChangedMeasurement.Name & ")."
                        Else
                            oRecalculateError.Message = "The dimension change failed due to a locked measurement (" & oMeasurement.Name & ") being modified)."
                        End If
                        RecalculateErrors.Add(oRecalculateError)
                        bSuccess = False
                        Exit For
                    Else
                        ' Try to reset the measurement back to its locked state.
                        If Not OnRecalculate(oMeasurement, oMeasurement.LockedValue, True, RecalculateErrors) Then
                            ' Restoring goes through OnRecalculate with validation on. That call
                            ' re-enters this method with the same measurement and records it as
                            ' modified, so a second drift of it is reported through the branch
                            ' above rather than retried.
                            Dim oRecalculateError As New DimensioningTemplateRecalculateError
                            If ChangedMeasurement IsNot Nothing Then
                                oRecalculateError.Message = "The dimension change failed due to a locked measurement (" & oMeasurement.Name & ") being modified by the changed measurement (" & ChangedMeasurement.Name & ")."
                            Else
                                oRecalculateError.Message = "The dimension change failed due to a locked measurement (" & oMeasurement.Name & ") being modified)."
                            End If
                            RecalculateErrors.Add(oRecalculateError)
                            bSuccess = False
                            Exit For
                        End If
                    End If
                End If
            End If

        Next

        Return bSuccess

    End Function

    ''' <summary>
    ''' Applies NewValue to one measurement by editing the components in place, then handles its
    ''' linked measurements and, when ValidateChanges is True, validates. The four handled types
    ''' share the same tail: a locked linked measurement that drifted is driven back to its locked
    ''' value, and an unlocked one is temporarily locked at its current value. Calls made here for
    ''' linked and compound members pass ValidateChanges as False. Errors are appended to
    ''' RecalculateErrors, and components already changed are not undone here.
    ''' </summary>
    Protected Overridable Function OnRecalculate(ByVal ChangedMeasurement As ITemplateMeasurement, _
                                                 ByVal NewValue As Double, _
                                                 ByVal ValidateChanges As Boolean, _
                                                 ByVal RecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean

        Dim bSuccess As Boolean = True

        Select Case ChangedMeasurement.TemplateMeasurementType

            Case TemplateMeasurementTypes.ComponentMeasurement

                ' Modify the measurement if it is not read only.
                If Not ChangedMeasurement.IsReadOnly Then

                    ' A read-only measurement skips this whole block, yet its linked measurements
                    ' and validation below are still processed. Each sub-type loops over the
                    ' measurement's components. After reshaping one component it realigns the
                    ' chain around it, treating the measurement's other components as locked so
                    ' they keep the shape this loop gives them.
                    Select Case CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).ComponentMeasurementType

                        Case ComponentMeasurementTypes.Length

                            ' Modify the component measurement lengths.
                            For Each oComponentMeasurementComponent As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components

                                Select Case oComponentMeasurementComponent.Component.ComponentType

                                    Case ComponentTypes.Line

                                        Select Case oComponentMeasurementComponent.Anchor

                                            Case ComponentMeasurementAnchors.StartPoint

                                                ' The line's vector keeps its direction and takes
                                                ' NewValue as its length; with the start anchored,
                                                ' the end is recomputed. Example: start (0,0), end
                                                ' (3,4) and NewValue 10 give end (6,8).
                                                Dim oVectorComponent As VectorComponent = CType(oComponentMeasurementComponent.Component, LineComponent).GetVector
                                                oVectorComponent.Magnitude = NewValue
                                                oComponentMeasurementComponent.Component.EndPoint = oVectorComponent.GetDestinationPoint(oComponentMeasurementComponent.Component.StartPoint)

                                            Case ComponentMeasurementAnchors.EndPoint

                                                Dim oVectorComponent As VectorComponent = CType(oComponentMeasurementComponent.Component, LineComponent).GetVector
                                                oVectorComponent.Magnitude = NewValue
                                                ' With the end anchored, the same vector is turned
                                                ' by half a turn and laid off from the end to place
                                                ' the start. Example: start (0,0), end (3,4) and
                                                ' NewValue 10 give start (-3,-4).
                                                oVectorComponent.Direction -= Math.PI
                                                oComponentMeasurementComponent.Component.StartPoint = oVectorComponent.GetDestinationPoint(oComponentMeasurementComponent.Component.EndPoint)

                                        End Select

                                        ' realign components
                                        Dim oLockedComponents As New List(Of IComponent)
                                        ' The locked list holds every component of this
                                        ' measurement except the current one; components are
                                        ' compared by reference.
                                        For Each oComponentMeasurementComponent1 As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components
                                            If oComponentMeasurementComponent1.Component Is oComponentMeasurementComponent.Component Then
                                                Continue For
                                            End If
                                            oLockedComponents.Add(oComponentMeasurementComponent1.Component)
                                        Next
                                        RealignComponents(oComponentMeasurementComponent.Component, oLockedComponents)

                                End Select

                            Next

                        Case ComponentMeasurementTypes.Radius

                            ' Modify the component measurement radii.
                            For Each oComponentMeasurementComponent As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components

                                Select Case oComponentMeasurementComponent.Component.ComponentType

                                    Case ComponentTypes.Radius

                                        ' The anchored point is saved here because the lines below
                                        ' read the ends again after Radius has been set, and use
                                        ' this saved point to place the center.
                                        Dim oPoint As PointD = PointD.Empty

                                        Select Case oComponentMeasurementComponent.Anchor

                                            Case ComponentMeasurementAnchors.StartPoint
                                                oPoint = oComponentMeasurementComponent.Component.StartPoint

                                            Case ComponentMeasurementAnchors.EndPoint
                                                oPoint = oComponentMeasurementComponent.Component.EndPoint

                                        End Select

                                        CType(oComponentMeasurementComponent.Component, RadiusComponent).Radius = NewValue

                                        Select Case oComponentMeasurementComponent.Anchor

                                            Case ComponentMeasurementAnchors.StartPoint

                                                Dim oVectorComponent As New VectorComponent
                                                ' The vector from the start read after the radius
                                                ' change to the center is laid off from the saved
                                                ' start. In effect the center shifts by the saved
                                                ' start point minus the new start point; the
                                                ' EndPoint branch does the same with the end.
                                                oVectorComponent.GenerateFromStartPointEndPoint(oComponentMeasurementComponent.Component.StartPoint, CType(oComponentMeasurementComponent.Component, RadiusComponent).CenterPoint)
                                                CType(oComponentMeasurementComponent.Component, RadiusComponent).CenterPoint = oVectorComponent.GetDestinationPoint(oPoint)

                                            Case ComponentMeasurementAnchors.EndPoint

                                                Dim oVectorComponent As New VectorComponent
                                                oVectorComponent.GenerateFromStartPointEndPoint(oComponentMeasurementComponent.Component.EndPoint, CType(oComponentMeasurementComponent.Component, RadiusComponent).CenterPoint)
                                                CType(oComponentMeasurementComponent.Component, RadiusComponent).CenterPoint = oVectorComponent.GetDestinationPoint(oPoint)

                                        End Select

                                        ' realign components
                                        Dim oLockedComponents As New List(Of IComponent)
                                        For Each oComponentMeasurementComponent1 As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components
                                            If oComponentMeasurementComponent1.Component Is oComponentMeasurementComponent.Component Then
                                                Continue For
                                            End If
                                            oLockedComponents.Add(oComponentMeasurementComponent1.Component)
                                        Next
                                        RealignComponents(oComponentMeasurementComponent.Component, oLockedComponents)

                                End Select

                            Next

                        Case ComponentMeasurementTypes.DynamicRadius

                            ' Modify the component measurement radii.
                            For Each oComponentMeasurementComponent As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components

                                Select Case oComponentMeasurementComponent.Component.ComponentType

                                    Case ComponentTypes.Radius

                                        ' Calculate the radius.
                                        If CType(oComponentMeasurementComponent.Component, RadiusComponent).SweepAngle > 0 Then
                                            ' With a positive sweep, the arc is rebuilt from its
                                            ' current start and end with NewValue as the radius,
                                            ' so both end points are passed as the points to keep.
                                            CType(oComponentMeasurementComponent.Component, RadiusComponent).CalculateFromStartPointEndPointRadius(oComponentMeasurementComponent.Component.StartPoint, _
                                                                                                                                                    oComponentMeasurementComponent.Component.EndPoint, _
                                                                                                                                                    NewValue)
                                        Else
                                            ' For a zero or negative sweep, the ends are passed in
                                            ' swapped order, and the result is then overwritten by
                                            ' its reversed form from GenerateReverseLine, so the
                                            ' arc is built one way round and then reversed.
                                            CType(oComponentMeasurementComponent.Component, RadiusComponent).CalculateFromStartPointEndPointRadius(oComponentMeasurementComponent.Component.EndPoint, _
                                                                                                                                                       oComponentMeasurementComponent.Component.StartPoint, _
                                                                                                                                                       NewValue)
                                            oComponentMeasurementComponent.Component.Copy(CType(oComponentMeasurementComponent.Component, RadiusComponent).GenerateReverseLine)
                                        End If

                                        ' realign components
                                        Dim oLockedComponents As New List(Of IComponent)
                                        For Each oComponentMeasurementComponent1 As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components
                                            If oComponentMeasurementComponent1.Component Is oComponentMeasurementComponent.Component Then
                                                Continue For
                                            End If
                                            oLockedComponents.Add(oComponentMeasurementComponent1.Component)
                                        Next
                                        RealignComponents(oComponentMeasurementComponent.Component, oLockedComponents)

                                End Select

                            Next

                        Case ComponentMeasurementTypes.VerticalDistance

                            ' Modify the component measurement vertical distances.
                            For Each oComponentMeasurementComponent As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components

                                ' Vertical distance is changed by scaling about the coordinate
                                ' origin and then translating back, because scaling about the
                                ' origin moves the anchored point. Example: a line (0,0)-(10,20)
                                ' anchored at its end with NewValue 30 has height 20, so the y
                                ' scale is 1.5. The line becomes (0,0)-(10,30), and a translation
                                ' by (0,-10) returns the end to (10,20), giving (0,-10)-(10,20).
                                Dim oScaleMatrix As New Drawing2D.Matrix
                                Dim oTranslateMatrix As New Drawing2D.Matrix
                                Dim oPoint As PointD = PointD.Empty

                                Select Case oComponentMeasurementComponent.Anchor
                                    Case ComponentMeasurementAnchors.StartPoint
                                        oPoint = oComponentMeasurementComponent.Component.StartPoint
                                    Case ComponentMeasurementAnchors.EndPoint
                                        oPoint = oComponentMeasurementComponent.Component.EndPoint
                                End Select

                                Dim oCurrentValue As Double = 0

                                ' Get origin height.
                                Select Case oComponentMeasurementComponent.Component.ComponentType

                                    Case ComponentTypes.Line
                                        ' For a line the current height is the absolute Y
                                        ' difference of its ends; for an arc it is the height of
                                        ' its radius box.
                                        oCurrentValue = Math.Abs(oComponentMeasurementComponent.Component.StartPoint.Y - oComponentMeasurementComponent.Component.EndPoint.Y)

                                    Case ComponentTypes.Radius
                                        Dim oRadiusBox As Drawing.RectangleF = CType(oComponentMeasurementComponent.Component, RadiusComponent).GetRadiusBox
                                        oCurrentValue = Math.Abs(oRadiusBox.Top - oRadiusBox.Bottom)

                                End Select

                                ' Scale.
                                oScaleMatrix.Scale(1, Convert.ToSingle(NewValue / oCurrentValue))

                                ' Transform.
                                Select Case oComponentMeasurementComponent.Component.ComponentType

                                    Case ComponentTypes.Line
                                        ' Arcs are transformed with the midpoint-based method and
                                        ' lines with the generic one. The result is copied back
                                        ' into the same component object, so references held in
                                        ' LockedComponents and the shadow binding still point at
                                        ' the changed component.
                                        oComponentMeasurementComponent.Component.Copy(oComponentMeasurementComponent.Component.GetTransformedComponent(oScaleMatrix))

                                    Case ComponentTypes.Radius
                                        oComponentMeasurementComponent.Component.Copy(CType(oComponentMeasurementComponent.Component, RadiusComponent).GetTransformedComponentUsingMidpointCalculation(oScaleMatrix))

                                End Select

                                ' Translate.
                                Select Case oComponentMeasurementComponent.Anchor
                                    Case ComponentMeasurementAnchors.StartPoint
                                        ' The offset is measured after scaling, as the saved
                                        ' anchor minus where the anchor is now; it is converted to
                                        ' Single because Drawing2D.Matrix works in Single
                                        ' precision.
                                        oTranslateMatrix.Translate(Convert.ToSingle(oPoint.X - oComponentMeasurementComponent.Component.StartPoint.X), Convert.ToSingle(oPoint.Y - oComponentMeasurementComponent.Component.StartPoint.Y))
                                    Case ComponentMeasurementAnchors.EndPoint
                                        oTranslateMatrix.Translate(Convert.ToSingle(oPoint.X - oComponentMeasurementComponent.Component.EndPoint.X), Convert.ToSingle(oPoint.Y - oComponentMeasurementComponent.Component.EndPoint.Y))
                                End Select

                                ' Transform.
                                Select Case oComponentMeasurementComponent.Component.ComponentType

                                    Case ComponentTypes.Line
                                        oComponentMeasurementComponent.Component.Copy(oComponentMeasurementComponent.Component.GetTransformedComponent(oTranslateMatrix))

                                    Case ComponentTypes.Radius
                                        oComponentMeasurementComponent.Component.Copy(CType(oComponentMeasurementComponent.Component, RadiusComponent).GetTransformedComponentUsingMidpointCalculation(oTranslateMatrix))

                                End Select
                                ' Matrix wraps an unmanaged GDI+ object, so both matrices are
                                ' disposed once per component.
                                oScaleMatrix.Dispose()
                                oTranslateMatrix.Dispose()

                                ' realign components
                                Dim oLockedComponents As New List(Of IComponent)
                                For Each oComponentMeasurementComponent1 As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components
                                    If oComponentMeasurementComponent1.Component Is oComponentMeasurementComponent.Component Then
                                        Continue For
                                    End If
                                    oLockedComponents.Add(oComponentMeasurementComponent1.Component)
                                Next
                                RealignComponents(oComponentMeasurementComponent.Component, oLockedComponents)

                            Next

                        Case ComponentMeasurementTypes.HorizontalDistance

                            ' Modify the component measurement horizontal distances.
                            For Each oComponentMeasurementComponent As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components

                                Dim oScaleMatrix As New Drawing2D.Matrix
                                Dim oTranslateMatrix As New Drawing2D.Matrix
                                Dim oPoint As PointD = PointD.Empty

                                Select Case oComponentMeasurementComponent.Anchor
                                    Case ComponentMeasurementAnchors.StartPoint
                                        oPoint = oComponentMeasurementComponent.Component.StartPoint
                                    Case ComponentMeasurementAnchors.EndPoint
                                        oPoint = oComponentMeasurementComponent.Component.EndPoint
                                End Select

                                Dim oCurrentValue As Double = 0

                                ' Get origin width.
                                Select Case oComponentMeasurementComponent.Component.ComponentType

                                    Case ComponentTypes.Line
                                        ' Horizontal distance mirrors the vertical case on the X
                                        ' axis: a line's width is its absolute X difference, an
                                        ' arc's is its radius box width, and the X scale is
                                        ' NewValue divided by that width.
                                        oCurrentValue = Math.Abs(oComponentMeasurementComponent.Component.StartPoint.X - oComponentMeasurementComponent.Component.EndPoint.X)

                                    Case ComponentTypes.Radius
                                        Dim oRadiusBox As Drawing.RectangleF = CType(oComponentMeasurementComponent.Component, RadiusComponent).GetRadiusBox
                                        oCurrentValue = Math.Abs(oRadiusBox.Right - oRadiusBox.Left)

                                End Select

                                ' Scale.
                                oScaleMatrix.Scale(Convert.ToSingle(NewValue / oCurrentValue), 1)

                                ' Transform.
                                Select Case oComponentMeasurementComponent.Component.ComponentType

                                    Case ComponentTypes.Line
                                        oComponentMeasurementComponent.Component.Copy(oComponentMeasurementComponent.Component.GetTransformedComponent(oScaleMatrix))

                                    Case ComponentTypes.Radius
                                        oComponentMeasurementComponent.Component.Copy(CType(oComponentMeasurementComponent.Component, RadiusComponent).GetTransformedComponentUsingMidpointCalculation(oScaleMatrix))

                                End Select

                                ' Translate.
                                Select Case oComponentMeasurementComponent.Anchor
                                    Case ComponentMeasurementAnchors.StartPoint
                                        oTranslateMatrix.Translate(Convert.ToSingle(oPoint.X - oComponentMeasurementComponent.Component.StartPoint.X), Convert.ToSingle(oPoint.Y - oComponentMeasurementComponent.Component.StartPoint.Y))
                                    Case ComponentMeasurementAnchors.EndPoint
                                        oTranslateMatrix.Translate(Convert.ToSingle(oPoint.X - oComponentMeasurementComponent.Component.EndPoint.X), Convert.ToSingle(oPoint.Y - oComponentMeasurementComponent.Component.EndPoint.Y))
                                End Select

                                ' Transform.
                                Select Case oComponentMeasurementComponent.Component.ComponentType

                                    Case ComponentTypes.Line
                                        oComponentMeasurementComponent.Component.Copy(oComponentMeasurementComponent.Component.GetTransformedComponent(oTranslateMatrix))

                                    Case ComponentTypes.Radius
                                        oComponentMeasurementComponent.Component.Copy(CType(oComponentMeasurementComponent.Component, RadiusComponent).GetTransformedComponentUsingMidpointCalculation(oTranslateMatrix))

                                End Select
                                oScaleMatrix.Dispose()
                                oTranslateMatrix.Dispose()

                                ' realign components
                                Dim oLockedComponents As New List(Of IComponent)
                                For Each oComponentMeasurementComponent1 As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components
                                    If oComponentMeasurementComponent1.Component Is oComponentMeasurementComponent.Component Then
                                        Continue For
                                    End If
                                    oLockedComponents.Add(oComponentMeasurementComponent1.Component)
                                Next
                                RealignComponents(oComponentMeasurementComponent.Component, oLockedComponents)

                            Next

                        Case ComponentMeasurementTypes.StartAngle

                            ' Modify the component measurement start angles.
                            For Each oComponentMeasurementComponent As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components

                                Select Case oComponentMeasurementComponent.Component.ComponentType

                                    Case ComponentTypes.Radius

                                        ' Setting StartAngle reshapes the arc directly; the chain
                                        ' is then realigned around it as in the other cases.
                                        CType(oComponentMeasurementComponent.Component, RadiusComponent).StartAngle = NewValue

                                        ' realign components
                                        Dim oLockedComponents As New List(Of IComponent)
                                        For Each oComponentMeasurementComponent1 As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components
                                            If oComponentMeasurementComponent1.Component Is oComponentMeasurementComponent.Component Then
                                                Continue For
                                            End If
                                            oLockedComponents.Add(oComponentMeasurementComponent1.Component)
                                        Next
                                        RealignComponents(oComponentMeasurementComponent.Component, oLockedComponents)

                                End Select

                            Next

                        Case ComponentMeasurementTypes.EndAngle

                            ' Modify the component measurement end angles.
                            For Each oComponentMeasurementComponent As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components

                                Select Case oComponentMeasurementComponent.Component.ComponentType

                                    Case ComponentTypes.Radius

                                        ' Same as the start-angle case, applied to the arc's
                                        ' EndAngle.
                                        CType(oComponentMeasurementComponent.Component, RadiusComponent).EndAngle = NewValue

                                        ' realign components
                                        Dim oLockedComponents As New List(Of IComponent)
                                        For Each oComponentMeasurementComponent1 As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components
                                            If oComponentMeasurementComponent1.Component Is oComponentMeasurementComponent.Component Then
                                                Continue For
                                            End If
                                            oLockedComponents.Add(oComponentMeasurementComponent1.Component)
                                        Next
                                        RealignComponents(oComponentMeasurementComponent.Component, oLockedComponents)

                                End Select

                            Next

                        Case ComponentMeasurementTypes.Rise

                            ' Modify the component measurement rises.
                            For Each oComponentMeasurementComponent As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components

                                Select Case oComponentMeasurementComponent.Component.ComponentType

                                    Case ComponentTypes.Line

                                        Dim oVectorComponent As VectorComponent = CType(oComponentMeasurementComponent.Component, LineComponent).GetVector
                                        ' Rise is applied per 12 units of run: the horizontal part
                                        ' of the line stays, and the vertical part becomes
                                        ' NewValue times the run divided by 12. Example: a run of
                                        ' 24 with NewValue 6 gives a vertical part of 12.
                                        oVectorComponent.YComponent = NewValue * (oVectorComponent.XComponent / 12)

                                        Select Case oComponentMeasurementComponent.Anchor

                                            Case ComponentMeasurementAnchors.StartPoint

                                                oComponentMeasurementComponent.Component.EndPoint = oVectorComponent.GetDestinationPoint(oComponentMeasurementComponent.Component.StartPoint)

                                            Case ComponentMeasurementAnchors.EndPoint

                                                ' With the end anchored, the vector is turned around
                                                ' and laid off from the end to place the start;
                                                ' adding half a turn here gives the same heading as
                                                ' subtracting it in the Length case.
                                                oVectorComponent.Direction += Math.PI
                                                oComponentMeasurementComponent.Component.StartPoint = oVectorComponent.GetDestinationPoint(oComponentMeasurementComponent.Component.EndPoint)

                                        End Select

                                        ' realign components
                                        Dim oLockedComponents As New List(Of IComponent)
                                        For Each oComponentMeasurementComponent1 As ComponentMeasurementComponent In CType(ChangedMeasurement, IComponentMeasurementTemplateMeasurement).Components
                                            If oComponentMeasurementComponent1.Component Is oComponentMeasurementComponent.Component Then
                                                Continue For
                                            End If
                                            oLockedComponents.Add(oComponentMeasurementComponent1.Component)
                                        Next
                                        RealignComponents(oComponentMeasurementComponent.Component, oLockedComponents)

                                End Select

                            Next

                        Case Else

                            ' Any other component measurement sub-type fails with this message.
                            ' The linked-measurement handling below still runs, but validation is
                            ' skipped because bSuccess is already False.
                            Dim oRecalculateError As New DimensioningTemplateRecalculateError
                            oRecalculateError.Message = "Currently only line components are supported by component measurements."
                            RecalculateErrors.Add(oRecalculateError)
                            bSuccess = False

                    End Select

                End If

                ' Process the linked measurements.
                For Each oLinkedMeasurement In ChangedMeasurement.LinkedMeasurements

                    ' If the measurement is locked, validate that the value has not changed.
                    If oLinkedMeasurement.Locked Then

                        ' Uses the same 0.001 tolerance as validation. A linked measurement that
                        ' moved is recalculated back with ValidateChanges False, and a failure
                        ' there fails this measurement.
                        If (Math.Abs(oLinkedMeasurement.LockedValue - oLinkedMeasurement.GetValue) > 0.001) Then

                            If Not OnRecalculate(oLinkedMeasurement, oLinkedMeasurement.LockedValue, False, RecalculateErrors) Then

                                bSuccess = False

                            End If

                        End If

                    Else

                        ' If the measurement is not locked, lock it and save the lock value.
                        SetTemporaryLocked(oLinkedMeasurement, True)
                        ' Freezing an unlocked linked measurement at its present value means a
                        ' later validation will restore or report it if another step moves it. The
                        ' entry in ComponentToTemporaryLock lets Recalculate unlock it afterwards.
                        oLinkedMeasurement.Locked = True
                        oLinkedMeasurement.LockedValue = oLinkedMeasurement.GetValue

                    End If

                Next

                ' Validate the change.
                If ValidateChanges Then

                    ' Validation runs only when the caller asked for it and the component edits
                    ' and linked handling all succeeded.
                    If bSuccess Then bSuccess = ValidateMeasurementChange(ChangedMeasurement, RecalculateErrors)

                End If

            ' Sets the angle between a pair of components. The anchor decides which component
            ' stays put and which one turns: with Primary the secondary line is rotated about its
            ' start, and with Secondary the primary line is rotated about its end. Only line pairs
            ' are handled; a pair containing an arc logs an error.
            Case TemplateMeasurementTypes.ComponentPairAngle

                ' Modify the measurement if it is not read only.
                If Not ChangedMeasurement.IsReadOnly Then

                    ' Modify the component pair angles.
                    For Each oComponentPair As ComponentAnglePair In CType(ChangedMeasurement, IComponentPairAngleTemplateMeasurement).ComponentPairs

                        Select Case oComponentPair.Anchor

                            Case ComponentAnglePairAnchors.Primary

                                Select Case oComponentPair.PrimaryComponent.ComponentType

                                    Case ComponentTypes.Line

                                        Select Case oComponentPair.Anchor

                                            Case ComponentAnglePairAnchors.Primary

                                                ' the primary component's start point is fixed
                                                Dim oPrimaryVector As VectorComponent = CType(oComponentPair.PrimaryComponent, LineComponent).GetVector
                                                ' Turning the primary vector around gives the
                                                ' heading from the primary's end back toward its
                                                ' start, and NewValue is added to it in the same
                                                ' radian units as Math.PI. Example: a primary
                                                ' heading of 0 becomes π, and NewValue π/2 sends the
                                                ' secondary along 3π/2.
                                                oPrimaryVector.Direction -= Math.PI

                                                Select Case oComponentPair.SecondaryComponent.ComponentType

                                                    Case ComponentTypes.Line

                                                        Dim oSecondaryVector As New VectorComponent
                                                        ' The secondary keeps its length and its start
                                                        ' point; only its end is recomputed, and the chain
                                                        ' is then realigned from the secondary with no
                                                        ' locked components.
                                                        oSecondaryVector.GenerateFromMagnitudeAndDirection(oComponentPair.SecondaryComponent.Length, _
                                                                                                           oPrimaryVector.Direction + NewValue)
                                                        oComponentPair.SecondaryComponent.EndPoint = oSecondaryVector.GetDestinationPoint(oComponentPair.SecondaryComponent.StartPoint)
                                                        RealignComponents(oComponentPair.SecondaryComponent, Nothing)

                                                    Case Else

                                                        Dim oRecalculateError As New DimensioningTemplateRecalculateError
                                                        oRecalculateError.Message = "Currently only line components are supported by component pair angle measurements."
                                                        RecalculateErrors.Add(oRecalculateError)
                                                        bSuccess = False

                                                End Select

                                            Case Else

                                                ' the secondary component's end point is fixed

                                        End Select

                                    Case Else

                                        Dim oRecalculateError As New DimensioningTemplateRecalculateError
                                        oRecalculateError.Message = "Currently only line components are supported by component pair angle measurements."
                                        RecalculateErrors.Add(oRecalculateError)
                                        bSuccess = False

                                End Select

                            Case ComponentAnglePairAnchors.Secondary

                                Select Case oComponentPair.SecondaryComponent.ComponentType

                                    Case ComponentTypes.Line

                                        Select Case oComponentPair.Anchor

                                            Case ComponentAnglePairAnchors.Secondary

                                                ' the primary component's end point is fixed
                                                Dim oSecondaryVector As VectorComponent = CType(oComponentPair.SecondaryComponent, LineComponent).GetVector

                                                Select Case oComponentPair.PrimaryComponent.ComponentType

                                                    Case ComponentTypes.Line

                                                        Dim oPrimaryVector As New VectorComponent
                                                        ' Mirror of the primary-anchored case: the primary
                                                        ' keeps its length and end point, and its start is
                                                        ' placed along the secondary's heading minus
                                                        ' NewValue, laid off from the primary's end.
                                                        oPrimaryVector.GenerateFromMagnitudeAndDirection(oComponentPair.PrimaryComponent.Length, _
                                                                                                           oSecondaryVector.Direction - NewValue)
                                                        oComponentPair.PrimaryComponent.StartPoint = oPrimaryVector.GetDestinationPoint(oComponentPair.PrimaryComponent.EndPoint)
                                                        RealignComponents(oComponentPair.PrimaryComponent, Nothing)

                                                    Case Else

                                                        Dim oRecalculateError As New DimensioningTemplateRecalculateError
                                                        oRecalculateError.Message = "Currently only line components are supported by component pair angle measurements."
                                                        RecalculateErrors.Add(oRecalculateError)
                                                        bSuccess = False

                                                End Select

                                            Case Else

                                                ' the secondary component's end point is fixed

                                        End Select

                                    Case Else

                                        Dim oRecalculateError As New DimensioningTemplateRecalculateError
                                        oRecalculateError.Message = "Currently only line components are supported by component pair angle measurements."
                                        RecalculateErrors.Add(oRecalculateError)
                                        bSuccess = False

                                End Select

                        End Select

                    Next

                End If

                ' Process the linked measurements.
                For Each oLinkedMeasurement In ChangedMeasurement.LinkedMeasurements

                    ' If the measurement is locked, validate that the value has not changed.
                    If oLinkedMeasurement.Locked Then

                        If (Math.Abs(oLinkedMeasurement.LockedValue - oLinkedMeasurement.GetValue) > 0.001) Then

                            If Not OnRecalculate(oLinkedMeasurement, oLinkedMeasurement.LockedValue, False, RecalculateErrors) Then

                                bSuccess = False

                            End If

                        End If

                    Else

                        ' If the measurement is not locked, lock it and save the lock value.
                        SetTemporaryLocked(oLinkedMeasurement, True)
                        oLinkedMeasurement.Locked = True
                        oLinkedMeasurement.LockedValue = oLinkedMeasurement.GetValue

                    End If

                Next

                ' Validate the change.
                If ValidateChanges Then

                    If bSuccess Then bSuccess = ValidateMeasurementChange(ChangedMeasurement, RecalculateErrors)

                End If

            ' Overall size scales every component by the ratio of NewValue to the current overall
            ' value, about the coordinate origin and with no translation afterwards. Example: a
            ' width of 40 changed to 50 gives an X scale of 1.25.
            Case TemplateMeasurementTypes.OverallSize

                ' Modify the measurement if it is not read only.
                If Not ChangedMeasurement.IsReadOnly Then

                    ' Initialize.
                    Dim oScaleMatrix As New Drawing2D.Matrix

                    ' Calculate the scale matrix.
                    Select Case CType(ChangedMeasurement, IOverallTemplateMeasurement).OverallMeasurementType

                        Case OverallTemplateMeasurementTypes.Width

                            oScaleMatrix.Scale(Convert.ToSingle(NewValue / ChangedMeasurement.GetValue), 1)

                        Case OverallTemplateMeasurementTypes.Height

                            oScaleMatrix.Scale(1, Convert.ToSingle(NewValue / ChangedMeasurement.GetValue))

                        Case OverallTemplateMeasurementTypes.WidthAndHeight

                            ' WidthAndHeight scales both axes by the same ratio, so the shape
                            ' keeps its proportions.
                            oScaleMatrix.Scale(Convert.ToSingle(NewValue / ChangedMeasurement.GetValue), Convert.ToSingle(NewValue / ChangedMeasurement.GetValue))

                    End Select

                    ' Modify the overall measurement width/height.
                    For Each oComponent As IComponent In Components

                        Select Case oComponent.ComponentType

                            Case ComponentTypes.Line
                                ' Each component is replaced in place by its transformed copy;
                                ' components of other types are left unscaled.
                                oComponent.Copy(oComponent.GetTransformedComponent(oScaleMatrix))

                            Case ComponentTypes.Radius
                                oComponent.Copy(CType(oComponent, RadiusComponent).GetTransformedComponentUsingMidpointCalculation(oScaleMatrix))

                        End Select

                    Next
                    oScaleMatrix.Dispose()

                End If

                ' Process the linked measurements.
                For Each oLinkedMeasurement In ChangedMeasurement.LinkedMeasurements

                    ' If the measurement is locked, validate that the value has not changed.
                    If oLinkedMeasurement.Locked Then

                        If (Math.Abs(oLinkedMeasurement.LockedValue - oLinkedMeasurement.GetValue) > 0.001) Then

                            If Not OnRecalculate(oLinkedMeasurement, oLinkedMeasurement.LockedValue, False, RecalculateErrors) Then

                                bSuccess = False

                            End If

                        End If

                    Else

                        ' If the measurement is not locked, lock it and save the lock value.
                        SetTemporaryLocked(oLinkedMeasurement, True)
                        oLinkedMeasurement.Locked = True
                        oLinkedMeasurement.LockedValue = oLinkedMeasurement.GetValue

                    End If

                Next

                ' Validate the change.
                If ValidateChanges Then

                    If bSuccess Then bSuccess = ValidateMeasurementChange(ChangedMeasurement, RecalculateErrors)

                End If

            Case TemplateMeasurementTypes.Compound

                ' Modify the measurement if it is not read only.
                If Not ChangedMeasurement.IsReadOnly Then

                    ' Initialize.
                    Dim oCurrentSum As Double = 0
                    ' oLockedValue sums the locked members, which keep their values; only the rest
                    ' of NewValue is shared out.
                    Dim oLockedValue As Double = 0
                    ' There is one slot per member; locked members leave their slot at 0, since
                    ' only unlocked values are stored.
                    Dim dOldMeasurementValue() As Double = New Double(CType(ChangedMeasurement, ICompoundTemplateMeasurement).Measurements.Count() - 1) {}
                    Dim oMeasurementValue As Double

                    ' Get the current sum of all the measurement values.
                    For i As Integer = 0 To CType(ChangedMeasurement, ICompoundTemplateMeasurement).Measurements.Count() - 1

                        ' Check the measurement for locked.
                        oMeasurementValue = CType(ChangedMeasurement, ICompoundTemplateMeasurement).Measurements.Item(i).GetValue()

                        ' If measurement is not locked add the values and save there values for future use.
                        If Not CType(ChangedMeasurement, ICompoundTemplateMeasurement).Measurements.Item(i).Locked Then
                            oCurrentSum += oMeasurementValue
                            dOldMeasurementValue(i) = oMeasurementValue
                        Else
                            ' Keep a sum of the locked values
                            oLockedValue += oMeasurementValue
                        End If
                    Next

                    ' Modify the compound measurements.
                    For i As Integer = 0 To CType(ChangedMeasurement, ICompoundTemplateMeasurement).Measurements.Count() - 1
                        Dim oMeasurement As ITemplateMeasurement = CType(ChangedMeasurement, ICompoundTemplateMeasurement).Measurements.Item(i)
                        ' Check the measurement for locked.
                        If Not oMeasurement.Locked Then
                            ' Each unlocked member gets a share of the remaining value in
                            ' proportion to its current value. Example: members 10 and 30 unlocked
                            ' and 20 locked, with NewValue 80, leave 60 to share, giving 60×10/40
                            ' = 15 and 60×30/40 = 45, so the total reads 15 + 45 + 20 = 80.
                            Dim oUnlockedMeasurementRatio As Double = (NewValue - oLockedValue) * (dOldMeasurementValue(i) / oCurrentSum)
                            ' Transfer to all child measurement recalculations.  
                            If Not OnRecalculate(oMeasurement, oUnlockedMeasurementRatio, False, RecalculateErrors) Then bSuccess = False
                        End If
                    Next

                    ' At this stage the unlocked measurements have all been modified and now need to be validated against locked measurements.
                    ' If the unlocked measurments change the current locked measurement value, then the value needs to be reset.
                    For Each oMeasurement As ITemplateMeasurement In CType(ChangedMeasurement, ICompoundTemplateMeasurement).Measurements
                        ' Members that were locked but moved as a side effect of their siblings
                        ' are driven back to their locked values; the Boolean this call returns is
                        ' not assigned to bSuccess.
                        If oMeasurement.Locked AndAlso _
                           Math.Abs(oMeasurement.LockedValue - oMeasurement.GetValue) > 0.001 Then
                            OnRecalculate(oMeasurement, oMeasurement.LockedValue, False, RecalculateErrors)
                        End If
                    Next

                End If

                ' Process the linked measurements.
                For Each oLinkedMeasurement In ChangedMeasurement.LinkedMeasurements

                    ' If the measurement is locked, validate that the value has not changed.
                    If oLinkedMeasurement.Locked Then

                        If (Math.Abs(oLinkedMeasurement.LockedValue - oLinkedMeasurement.GetValue) > 0.001) Then

                            If Not OnRecalculate(oLinkedMeasurement, oLinkedMeasurement.LockedValue, False, RecalculateErrors) Then

                                bSuccess = False

                            End If

                        End If

                    Else

                        ' If the measurement is not locked, lock it and save the lock value.
                        SetTemporaryLocked(oLinkedMeasurement, True)
                        oLinkedMeasurement.Locked = True
                        oLinkedMeasurement.LockedValue = oLinkedMeasurement.GetValue

                    End If

                Next

                ' Validate the change.
                If ValidateChanges Then

                    If bSuccess Then bSuccess = ValidateMeasurementChange(ChangedMeasurement, RecalculateErrors)

                End If

            ' Any other measurement type changes nothing and reports its type name as an error.
            Case Else

                Dim oRecalculateError As New DimensioningTemplateRecalculateError
                oRecalculateError.Message = "The template measurement type of """ & ChangedMeasurement.TemplateMeasurementType.ToString & """ is currently not supported."
                RecalculateErrors.Add(oRecalculateError)
                bSuccess = False

        End Select

        Return bSuccess

    End Function


    ''' <summary>
    ''' Raises a property broadcast throughout the design
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)
        ' The sender is always this template; an override that does not call this base method
        ' stops PropertyChanged from being raised.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub

#End Region

End Class
