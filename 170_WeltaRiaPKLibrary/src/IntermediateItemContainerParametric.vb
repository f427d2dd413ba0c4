' Arranges a row of child shapes inside a rectangular container. One list holds the main
' parametrics and a second holds the intermediate parametrics placed between them.
' SetParametricCount grows or shrinks both lists together: grown from empty there is one fewer
' intermediate than main items, and later resizes add or remove one of each per step. Recalculate
' first rebuilds the container's own geometry, then builds a configuration line from
' ConfigurationOrientationType, projects each intermediate onto that line, and spaces the
' intermediates that do not hold their location evenly between those that do. DrawMeLayers,
' CopyFromExisting and Dispose walk both lists.
Imports DorroTo.RenderControl

#Region " Intermediate Item Container "

Public Class IntermediateItemContainerParametric
    Inherits AAdvacnedDrawingParametric

#Region " Declarations "

    ''' <summary>
    ''' Chooses which line Recalculate builds as the configuration component; it defaults to
    ''' Horizontal, so a new container lays its intermediates out along a horizontal line through
    ''' its middle.
    ''' </summary>
    Private oConfigurationOrientationType As StandardConfigurationOrientationTypes = StandardConfigurationOrientationTypes.Horizontal
    ''' <summary>
    ''' Line along which intermediates are placed. Recalculate overwrites it for every orientation
    ''' except Custom, so for Custom it must be set beforehand and must be a LineComponent for the
    ''' cast in Recalculate to succeed.
    ''' </summary>
    Private oConfigurationOrientationComponent As IComponent = Nothing

    ''' <summary>
    ''' Items placed along the configuration line and moved by Recalculate.
    ''' </summary>
    Private oIntermediateParametrics As List(Of AAdvacnedDrawingParametric) = New List(Of AAdvacnedDrawingParametric)
    ''' <summary>
    ''' Main child items; they are drawn, copied and disposed, but Recalculate does not position
    ''' them.
    ''' </summary>
    Private oParametrics As List(Of AAdvacnedDrawingParametric) = New List(Of AAdvacnedDrawingParametric)

#End Region

    ''' <summary>
    ''' Disposes the base first, then every child in both lists, and empties the lists so the
    ''' children are not reached again through this container.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()

        If Not oIntermediateParametrics Is Nothing Then
            For Each oObj As AAdvacnedDrawingParametric In oIntermediateParametrics
                oObj.Dispose()
            Next
            oIntermediateParametrics.Clear()
        End If

        If Not oParametrics Is Nothing Then
            For Each oObj As AAdvacnedDrawingParametric In oParametrics
                oObj.Dispose()
            Next
            oParametrics.Clear()
        End If
    End Sub

    Public ReadOnly Property IntermediateParametricCount() As Integer
        Get
            Return oIntermediateParametrics.Count
        End Get
    End Property

    Public ReadOnly Property ParametricCount() As Integer
        Get
            Return oParametrics.Count
        End Get
    End Property

    Public Property IntermediateParametrics() As List(Of AAdvacnedDrawingParametric)
        Get
            Return Me.oIntermediateParametrics
        End Get
        Set(ByVal value As List(Of AAdvacnedDrawingParametric))
            ' Replacing the list raises a change notification but does not dispose items in the
            ' old list.
            Me.oIntermediateParametrics = value

            MyBase.OnPropertyChanged("IntermediateParametrics")
        End Set
    End Property

    Public Property Parametrics() As List(Of AAdvacnedDrawingParametric)
        Get
            Return Me.oParametrics
        End Get
        Set(ByVal value As List(Of AAdvacnedDrawingParametric))
            Me.oParametrics = value

            MyBase.OnPropertyChanged("Parametrics")
        End Set
    End Property

    ''' <summary>
    ''' Each standard value picks an edge or centre line of the container in Recalculate; Custom
    ''' matches no case there and keeps whatever ConfigurationOrientationComponent already holds.
    ''' </summary>
    Public Enum StandardConfigurationOrientationTypes
        Vertical 'verticals to intermediate vertical
        Horizontal 'horizontals to intermediate horizontals
        VerticalOnLeft
        VerticalOnRight
        HorizontalOnBottom
        HorizontalOnTop
        Custom
    End Enum

    Public Property ConfigurationOrientationType() As StandardConfigurationOrientationTypes
        Get
            Return oConfigurationOrientationType
        End Get
        Set(ByVal value As StandardConfigurationOrientationTypes)
            oConfigurationOrientationType = value

            MyBase.OnPropertyChanged("ConfigurationOrientationType")
        End Set
    End Property

    Public Property ConfigurationOrientationComponent() As IComponent
        Get
            Return oConfigurationOrientationComponent
        End Get
        Set(ByVal value As IComponent)
            oConfigurationOrientationComponent = value

            MyBase.OnPropertyChanged("ConfigurationOrientationComponent")
        End Set
    End Property

    Public Sub SetParametricCount(ByVal NewCount As Integer)
        ' Zero or negative counts are ignored, so the container can't be emptied through this
        ' method.
        If NewCount <= 0 Then Exit Sub
        If ParametricCount = NewCount Then Exit Sub

        ' Number of items to add or remove, e.g. going from 5 to 3 gives 2.
        Dim intCountDif As Integer = Math.Abs(ParametricCount - NewCount)

        If ParametricCount < NewCount Then
            ' From empty, the first main item gets no intermediate and each later one is paired
            ' with one, so NewCount 3 gives 3 main items and 2 intermediates.
            If ParametricCount = 0 Then
                Dim oGSP As New GeneralShapeParametric
                oGSP.Shape = ExtendedShapes.Rectangle
                Me.AddParametric(oGSP)

                For intCount As Integer = 1 To intCountDif - 1
                    Dim oIIGSP As New GeneralShapeParametric
                    Dim oGSP1 As New GeneralShapeParametric

                    oIIGSP.Shape = ExtendedShapes.Rectangle
                    oGSP1.Shape = ExtendedShapes.Rectangle

                    Me.AddItermediateParametric(oIIGSP)
                    Me.AddParametric(oGSP1)
                Next
            Else
                ' When not empty, each step adds one intermediate and one main item, so the gap
                ' between the two counts stays the same.
                For intCount As Integer = 1 To intCountDif
                    Dim oIIGSP As New GeneralShapeParametric
                    Dim oGSP1 As New GeneralShapeParametric

                    oIIGSP.Shape = ExtendedShapes.Rectangle
                    oGSP1.Shape = ExtendedShapes.Rectangle

                    Me.AddItermediateParametric(oIIGSP)
                    Me.AddParametric(oGSP1)
                Next
            End If
        ElseIf ParametricCount > NewCount Then
            ' The loop bounds are evaluated once before the first pass, so removals inside the
            ' loop don't move them. Each step removes the last main item and the intermediate one
            ' index before it: with 5 main and 4 intermediates going to 3, pass 4 removes main 4
            ' and intermediate 3, and pass 3 removes main 3 and intermediate 2, leaving 3 and 2.
            For intCount As Integer = ParametricCount - 1 To ParametricCount - intCountDif Step -1
                Me.RemoveParametric(intCount)
                Me.RemoveItermediateParametric(intCount - 1)
            Next
        End If
    End Sub

    Private Sub AddItermediateParametric(ByVal SourceParametric As AAdvacnedDrawingParametric)
        oIntermediateParametrics.Add(SourceParametric)
        ' Adding raises the sub-parametric notification; the remove methods below raise none.
        OnSubParametricAdded(Me, SourceParametric)
    End Sub

    Private Sub RemoveItermediateParametric(ByVal SourceParametric As AAdvacnedDrawingParametric)
        oIntermediateParametrics.Remove(SourceParametric)
    End Sub

    Private Sub RemoveItermediateParametric(ByVal SourceParametricIndex As Integer)
        oIntermediateParametrics.RemoveAt(SourceParametricIndex)
    End Sub

    Private Sub AddParametric(ByVal SourceParametric As AAdvacnedDrawingParametric)
        oParametrics.Add(SourceParametric)
        OnSubParametricAdded(Me, SourceParametric)
    End Sub

    Private Sub RemoveParametric(ByVal SourceParametric As AAdvacnedDrawingParametric)
        oParametrics.Remove(SourceParametric)
    End Sub

    Private Sub RemoveParametric(ByVal SourceParametricIndex As Integer)
        oParametrics.RemoveAt(SourceParametricIndex)
    End Sub

    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' With a known shape, a temporary GeneralShapeParametric copies this object and
        ' regenerates the outline; its components replace this container's only when generation
        ' succeeds. With no shape, the existing components are kept and only the derived
        ' properties are refreshed.
        If Me.Shape <> ExtendedShapes.NotSpecified Then
            Dim oGSP As New GeneralShapeParametric
            oGSP.CopyFromExisting(Me)

            If oGSP.GenerateComponentsFromShape() Then
                Me.Components.Clear()
                Me.Components.AddRange(oGSP.Components)

                Me.RecalcuatePropertiesFromComponents()
            Else
                'Just leave as is
            End If
        Else
            Me.RecalcuatePropertiesFromComponents()
        End If

        'Now, determine our parametric configuration
        Dim intSubCount As Integer
        Dim bolHasLoc, bolHadLocOnConfigObject As Boolean
        Dim oTParametricForDealing As AAdvacnedDrawingParametric
        ' Builds the configuration line from StartX, StartY, Width and Height; e.g. Horizontal
        ' with StartX 0, StartY 0, Width 100 and Height 40 gives a line from (0,20) to (100,20).
        ' HorizontalOnBottom uses StartY, and HorizontalOnTop uses StartY + Height.
        Select Case Me.ConfigurationOrientationType
            Case StandardConfigurationOrientationTypes.Vertical
                Me.ConfigurationOrientationComponent = New LineComponent(New PointD(Me.StartX + (Me.Width / 2), Me.StartY), New PointD(Me.StartX + (Me.Width / 2), Me.StartY + Me.Height))
            Case StandardConfigurationOrientationTypes.Horizontal
                Me.ConfigurationOrientationComponent = New LineComponent(New PointD(Me.StartX, Me.StartY + (Me.Height / 2)), New PointD(Me.StartX + Me.Width, Me.StartY + (Me.Height / 2)))
            Case StandardConfigurationOrientationTypes.VerticalOnLeft
                Me.ConfigurationOrientationComponent = New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, Me.StartY + Me.Height))
            Case StandardConfigurationOrientationTypes.VerticalOnRight
                Me.ConfigurationOrientationComponent = New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY), New PointD(Me.StartX + Me.Width, Me.StartY + Me.Height))
            Case StandardConfigurationOrientationTypes.HorizontalOnBottom
                Me.ConfigurationOrientationComponent = New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX + Me.Width, Me.StartY))
            Case StandardConfigurationOrientationTypes.HorizontalOnTop
                Me.ConfigurationOrientationComponent = New LineComponent(New PointD(Me.StartX, Me.StartY + Me.Height), New PointD(Me.StartX + Me.Width, Me.StartY + Me.Height))
        End Select

        ' This vector's direction sets the spacing direction and, turned a quarter turn either
        ' way, the direction of the perpendicular projection rays.
        Dim oConfigVector As VectorComponent = CType(Me.ConfigurationOrientationComponent, LineComponent).GetVector

        Dim tLines As LineComponent
        Dim tIntersectionPoints As List(Of PointD)
        Dim ptTIntersectionPoint As PointD
        Dim tVectors(1) As VectorComponent

        ' Maps each intermediate to its point on the configuration line or on its extension; the
        ' spacing pass reads start, end and source points from it.
        Dim oFaceLocationDictionary As New Dictionary(Of AAdvacnedDrawingParametric, PointD)

        ' First pass: find each intermediate's point on the configuration line.
        For intSubCount = 0 To Me.IntermediateParametrics.Count - 1
            oTParametricForDealing = Me.IntermediateParametrics.Item(intSubCount)
            bolHadLocOnConfigObject = False
            bolHasLoc = False

            ' A held item keeps its location only if its reference point lies on the line or
            ' projects perpendicularly onto the finite line; otherwise HoldLocation is cleared
            ' further down.
            If oTParametricForDealing.HoldLocation Then
                If Me.ConfigurationOrientationComponent.IsPointOnLine(oTParametricForDealing.FaceLocationReferencePoint) Then
                    bolHadLocOnConfigObject = True

                    ptTIntersectionPoint = oTParametricForDealing.FaceLocationReferencePoint
                    bolHasLoc = True

                    'We have a point that falls on the configuration line, and 
                    'hence, that point's current location does not need to change

                    GoTo SkipResetOfComponent
                Else
                    Select Case Me.ConfigurationOrientationComponent.ComponentType
                        Case ComponentTypes.Line
                            'allow to proceed
                        Case Else
                            'do not consider at this time
                            GoTo SkipResetOfComponent
                    End Select

                    tVectors(0) = New VectorComponent
                    tVectors(1) = New VectorComponent

                    ' Rays of length 99999 at right angles to the line, one on each side, serve as
                    ' perpendiculars; a reference point farther than that from the line finds no
                    ' intersection.
                    tVectors(0).GenerateFromMagnitudeAndDirection(99999, oConfigVector.Direction + (Math.PI / 2))
                    tVectors(1).GenerateFromMagnitudeAndDirection(99999, oConfigVector.Direction - (Math.PI / 2))

                    'Determine where the current face location reference component projects onto the configuration orientation component
                    tLines = New LineComponent(oTParametricForDealing.FaceLocationReferencePoint, tVectors(0).GetDestinationPoint(oTParametricForDealing.FaceLocationReferencePoint))

                    tIntersectionPoints = tLines.GetIntersectionPoints(Me.ConfigurationOrientationComponent)

                    If tIntersectionPoints.Count > 0 Then
                        bolHadLocOnConfigObject = True

                        ptTIntersectionPoint = tIntersectionPoints.Item(0)

                        bolHasLoc = True

                        GoTo SkipResetOfComponent
                    End If

                    ' Tries the opposite side when the first ray misses.
                    tLines = New LineComponent(oTParametricForDealing.FaceLocationReferencePoint, tVectors(1).GetDestinationPoint(oTParametricForDealing.FaceLocationReferencePoint))

                    tIntersectionPoints = tLines.GetIntersectionPoints(Me.ConfigurationOrientationComponent)

                    If tIntersectionPoints.Count > 0 Then
                        bolHadLocOnConfigObject = True

                        ptTIntersectionPoint = tIntersectionPoints.Item(0)

                        bolHasLoc = True

                        GoTo SkipResetOfComponent
                    End If
                End If
            End If

' Reached by items that don't hold a location and by held ones that missed the finite line. These
' lose HoldLocation and are projected onto the line extended by 99999 at each end, so a point
' beside the line but past its ends still gets a location.
SkipResetOfComponent: If Not bolHadLocOnConfigObject Then
                oTParametricForDealing.HoldLocation = False

                'Let's find a normal projection of the point to the configuration component
                Select Case Me.ConfigurationOrientationComponent.ComponentType
                    Case ComponentTypes.Line
                        'allow to proceed
                    Case Else
                        'do not consider at this time
                        GoTo SkipResetOfVLine
                End Select

                Dim tVectorID As New VectorComponent
                Dim tLineID As New LineComponent
                Dim tVectorsA(1) As VectorComponent

                tVectorID.GenerateFromMagnitudeAndDirection(99999, oConfigVector.Direction)
                ' Extends the end forward and the start backward along the line's own direction.
                tLineID.EndPoint = tVectorID.GetDestinationPoint(Me.ConfigurationOrientationComponent.EndPoint)

                tVectorID.GenerateFromMagnitudeAndDirection(99999, oConfigVector.Direction - (Math.PI))
                tLineID.StartPoint = tVectorID.GetDestinationPoint(Me.ConfigurationOrientationComponent.StartPoint)

                tVectorsA(0) = New VectorComponent
                tVectorsA(1) = New VectorComponent
                tVectorsA(0).GenerateFromMagnitudeAndDirection(99999, oConfigVector.Direction + (Math.PI / 2))
                tVectorsA(1).GenerateFromMagnitudeAndDirection(99999, oConfigVector.Direction - (Math.PI / 2))

                'Determine where the current face location reference component projects onto the configuration orientation component
                tLines = New LineComponent(oTParametricForDealing.FaceLocationReferencePoint, tVectorsA(0).GetDestinationPoint(oTParametricForDealing.FaceLocationReferencePoint))

                tIntersectionPoints = tLines.GetIntersectionPoints(tLineID)

                If tIntersectionPoints.Count > 0 Then
                    ptTIntersectionPoint = tIntersectionPoints.Item(0)
                    bolHasLoc = True

                    GoTo SkipResetOfVLine
                End If

                tLines = New LineComponent(oTParametricForDealing.FaceLocationReferencePoint, tVectorsA(1).GetDestinationPoint(oTParametricForDealing.FaceLocationReferencePoint))

                tIntersectionPoints = tLines.GetIntersectionPoints(tLineID)

                If tIntersectionPoints.Count > 0 Then
                    ptTIntersectionPoint = tIntersectionPoints.Item(0)
                    bolHasLoc = True

                    GoTo SkipResetOfVLine
                End If
            End If
SkipResetOfVLine:

            ' Items that found no projection get no entry. After this pass, every item still
            ' marked HoldLocation has an entry, which the spacing pass relies on when it looks up
            ' held neighbours.
            If bolHasLoc Then oFaceLocationDictionary.Add(oTParametricForDealing, ptTIntersectionPoint)
        Next

        Dim dblDistToConfigObjectStart As Double
        Dim dblConfigObjectMainLength As Double
        Dim intConfigObjectFirstIndex As Integer
        Dim intConfigObjectLastIndex As Integer
        Dim intObjectsBetween As Integer

        ' Second pass: size each intermediate to the container across the line, then space the
        ' ones that do not hold a location.
        For intSubCount = 0 To Me.IntermediateParametrics.Count - 1
            oTParametricForDealing = Me.IntermediateParametrics.Item(intSubCount)

            Select Case Me.ConfigurationOrientationType
                ' Vertical copies the container's X span onto each item and Horizontal its Y span,
                ' before the item recalculates as a child; other orientations leave the item's
                ' size alone.
                Case StandardConfigurationOrientationTypes.Vertical
                    oTParametricForDealing.StartX = Me.StartX
                    oTParametricForDealing.Width = Me.Width

                    oTParametricForDealing.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                Case StandardConfigurationOrientationTypes.Horizontal
                    oTParametricForDealing.StartY = Me.StartY
                    oTParametricForDealing.Height = Me.Height

                    oTParametricForDealing.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            End Select

            'Now, determine if current parametric holds it's location
            If Not oTParametricForDealing.HoldLocation Then
                'We'll need to "loft" the location of the parametric to be 
                'uniform with other elements that do not "hold their location"

                'Find the Distance between the starting point of the configuration 
                'object and the current Parametric
                dblDistToConfigObjectStart = 0

                ' The defaults describe the whole line: start distance 0 and end distance equal to
                ' the line length, with virtual neighbours at index -1 and at Count, used when no
                ' held item lies on that side.
                dblConfigObjectMainLength = Me.ConfigurationOrientationComponent.Length
                intConfigObjectFirstIndex = -1
                intConfigObjectLastIndex = Me.IntermediateParametrics.Count
                intObjectsBetween = 0

                Dim ptElementLocation As PointD
                Dim vTempVector As VectorComponent

                'Find the first parametric before the current one which has a "holding location" (or the 
                'beginning) and determin it's location and length along the configuration object
                For intCounter As Integer = intSubCount To 0 Step -1
                    ' Searching back from the current index finds the nearest held item before it,
                    ' and its distance from the line start becomes the start of the span; for a
                    ' Radius line the default start is kept.
                    If Me.IntermediateParametrics.Item(intCounter).HoldLocation Then
                        intConfigObjectFirstIndex = intCounter

                        Select Case Me.ConfigurationOrientationComponent.ComponentType
                            Case ComponentTypes.Line
                                Dim vID As New VectorComponent
                                vID.GenerateFromStartPointEndPoint(Me.ConfigurationOrientationComponent.StartPoint, oFaceLocationDictionary.Item(Me.IntermediateParametrics.Item(intCounter)))

                                dblDistToConfigObjectStart = vID.Magnitude
                            Case ComponentTypes.Radius

                            Case Else
                                'We can't handle this, yet

                                'Prepare Distance to the current point which we desire to point via 0 difference
                                '(i.e., we will make this parametric have the same length as the holder just found)
                                dblDistToConfigObjectStart = 0
                        End Select

                        Exit For
                    End If
                Next

                'Find the first parametric after the current one which has a "holding location" (or the 
                'end) and determin it's location and length along the configuration object
                For intCounter As Integer = intSubCount To Me.IntermediateParametrics.Count - 1
                    ' The nearest held item after the current one bounds the span, and its
                    ' distance from the line start becomes the end; with none, the line length and
                    ' index Count are kept.
                    If Me.IntermediateParametrics.Item(intCounter).HoldLocation Then
                        intConfigObjectLastIndex = intCounter

                        Select Case Me.ConfigurationOrientationComponent.ComponentType
                            Case ComponentTypes.Line
                                Dim vID As New VectorComponent
                                vID.GenerateFromStartPointEndPoint(Me.ConfigurationOrientationComponent.StartPoint, oFaceLocationDictionary.Item(Me.IntermediateParametrics.Item(intCounter)))

                                dblConfigObjectMainLength = vID.Magnitude
                            Case ComponentTypes.Radius

                            Case Else
                                'We can't handle this, yet
                        End Select

                        Exit For
                    End If
                Next

                ' Items between the two bounds share the span in equal steps. With line length 100
                ' and no held items among 3, the bounds -1 and 3 give 3 between and a step of 100
                ' / 4 = 25, placing items at 25, 50 and 75. With item 1 held at 40 among 4 items,
                ' item 0 gets step 40 / 2 = 20 and lands at 20, while items 2 and 3 get step 60 /
                ' 3 = 20 and land at 60 and 80.
                intObjectsBetween = intConfigObjectLastIndex - (intConfigObjectFirstIndex + 1)
                Dim dblSubDistance As Double = (dblConfigObjectMainLength - dblDistToConfigObjectStart) / (intObjectsBetween + 1)

                vTempVector = New VectorComponent
                vTempVector.GenerateFromMagnitudeAndDirection(dblDistToConfigObjectStart + (dblSubDistance * (intSubCount - intConfigObjectFirstIndex)), oConfigVector.Direction)

                ' The target point lies that distance from the line start along the line's
                ' direction.
                ptElementLocation = vTempVector.GetDestinationPoint(Me.ConfigurationOrientationComponent.StartPoint)

                'Now that we have the point at which we would like to have the element, let's translate it
                For Each oCompent As IComponent In oTParametricForDealing.Components
                    ' Each component is translated from the item's projected point to the target
                    ' point, and the item's properties are then re-derived from the moved
                    ' components.
                    oCompent.Translate(oFaceLocationDictionary.Item(oTParametricForDealing), ptElementLocation)
                Next

                oTParametricForDealing.RecalcuatePropertiesFromComponents()
            End If
        Next
    End Sub

#Region " Drawing "

    ''' <summary>
    ''' Returns the container's own drawing first, then each drawable main item, then each drawable
    ''' intermediate, so the intermediates come last in the list.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oDrawingComponents As New ArrayList
        oDrawingComponents.AddRange(MyBase.DrawMeLayers(oALLayers))

        For Each oGSP As AAdvacnedDrawingParametric In Me.Parametrics
            If oGSP.ValidForDrawing Then
                oDrawingComponents.AddRange(oGSP.DrawMeLayers(oALLayers))
            End If
        Next

        For Each oGSP As AAdvacnedDrawingParametric In Me.IntermediateParametrics
            If oGSP.ValidForDrawing Then
                oDrawingComponents.AddRange(oGSP.DrawMeLayers(oALLayers))
            End If
        Next

        Return oDrawingComponents
    End Function

#End Region

#Region " Copy "

    ''' <summary>
    ''' Copies base properties and orientation settings through the property setters, which raise
    ''' change notifications, then empties both child lists and refills them with clones of the
    ''' source's children; the cleared items are not disposed here.
    ''' </summary>
    Public Sub CopyFromExisting(ByVal SourceObject As IntermediateItemContainerParametric)
        MyBase.CopyFromExisting(SourceObject)

        Me.ConfigurationOrientationType = SourceObject.ConfigurationOrientationType
        Me.ConfigurationOrientationComponent = SourceObject.ConfigurationOrientationComponent

        Me.IntermediateParametrics.Clear()
        For Each oParam As AAdvacnedDrawingParametric In SourceObject.IntermediateParametrics
            Me.IntermediateParametrics.Add(oParam.Clone)
        Next

        Me.Parametrics.Clear()
        For Each oParam As AAdvacnedDrawingParametric In SourceObject.Parametrics
            Me.Parametrics.Add(oParam.Clone)
        Next
    End Sub

    ''' <summary>
    ''' Shadows the base Clone, so callers holding this type get a new container whose child lists
    ''' are cloned.
    ''' </summary>
    Public Shadows Function Clone() As IntermediateItemContainerParametric
        Dim oIICP As New IntermediateItemContainerParametric
        oIICP.CopyFromExisting(Me)
        Return oIICP
    End Function

#End Region

End Class

#End Region
