' Splits a parent panel into four clipped corner pieces and the inside panel left between them.
' Recalculate copies the parent's geometry and builds one corner template at the bottom-left
' origin in the style chosen by ClippedCornersType, falling back to sizes derived from the panel
' when CornerWidth, CornerHeight or CornerRadius are unset. It then copies that template to each
' corner with mirroring and translation. The inside panel is the filled region around the panel
' centre bounded by the panel outline and the corners, and all five pieces become the child
' parametrics. Setting ClippedCornersType clears the three sizes so the next Recalculate chooses
' them afresh.
Imports WeltaRia.SharedLibrary

Public Class ClippedCornersConfigurationParametric
    Inherits SpecialConfigurationParametric

    ''' <summary>
    ''' NotSpecified and Custom have no branch in Recalculate, so with them the corner template
    ''' keeps whatever components it already had.
    ''' </summary>
    Public Enum ClippedCornersTypes
        NotSpecified
        Rectangular
        Radius
        Scalloped
        Custom
    End Enum

    Private oClippedCornersType As ClippedCornersTypes = ClippedCornersTypes.NotSpecified

    Private oInsidePanel As AAdvacnedDrawingParametric = Nothing
    Private oTopLeftCorner As AAdvacnedDrawingParametric = Nothing
    Private oTopRightCorner As AAdvacnedDrawingParametric = Nothing
    Private oBottomLeftCorner As AAdvacnedDrawingParametric = Nothing
    Private oBottomRightCorner As AAdvacnedDrawingParametric = Nothing

    ''' <summary>
    ''' A single corner shape built at the panel's bottom-left origin (StartX, StartY); Recalculate
    ''' copies it into all four corner pieces, mirroring where needed.
    ''' </summary>
    Private oCornerTemplate As New GeneralShapeParametric

    ''' <summary>
    ''' Zero or less counts as unset: Recalculate then asks for a default through
    ''' OnDefaultPropertyRequested and otherwise falls back to sizes derived from Width and Height.
    ''' </summary>
    Private dCornerWidth As Double = 0
    Private dCornerHeight As Double = 0
    Private dCornerRadius As Double = 0

    Public Overrides ReadOnly Property StandardSpecialPanelType() As StandardSpecialTypes
        Get
            Return SpecialConfigurationParametric.StandardSpecialTypes.ClippedCorners
        End Get
    End Property

    Public Sub New()
        ' Installs specifications of the typed class, so the CalculationSpecifications property
        ' below can cast the base value.
        CalculationSpecifications = New ClippedCornerConfigurationCalculationSpecifications(Me)
    End Sub

    Public Overrides Sub Dispose()
        ' Base cleanup runs first; each piece is then disposed and cleared through its property
        ' setter, which raises PropertyChanged for it.
        MyBase.Dispose()

        If Not IsNothing(InsidePanel) Then
            InsidePanel.Dispose()
            InsidePanel = Nothing
        End If

        If Not IsNothing(TopLeftCorner) Then
            TopLeftCorner.Dispose()
            TopLeftCorner = Nothing
        End If

        If Not IsNothing(TopRightCorner) Then
            TopRightCorner.Dispose()
            TopRightCorner = Nothing
        End If

        If Not IsNothing(BottomLeftCorner) Then
            BottomLeftCorner.Dispose()
            BottomLeftCorner = Nothing
        End If

        If Not IsNothing(BottomRightCorner) Then
            BottomRightCorner.Dispose()
            BottomRightCorner = Nothing
        End If

        If Not IsNothing(oCornerTemplate) Then
            oCornerTemplate.Dispose()
            oCornerTemplate = Nothing
        End If

    End Sub

    Public Property ClippedCornersType() As ClippedCornersTypes
        Get
            Return oClippedCornersType
        End Get
        Set(ByVal value As ClippedCornersTypes)
            ' Changing the type zeroes all three sizes, so the next Recalculate treats them as
            ' unset and requests defaults again; each reset raises its own change notification
            ' before the one for ClippedCornersType.
            oClippedCornersType = value

            CornerWidth = 0
            CornerHeight = 0
            CornerRadius = 0

            OnPropertyChanged("ClippedCornersType")
        End Set
    End Property


    Public Property InsidePanel() As AAdvacnedDrawingParametric
        Get
            Return oInsidePanel
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            oInsidePanel = value
            OnPropertyChanged("InsidePanel")
        End Set
    End Property

    Public Property TopLeftCorner() As AAdvacnedDrawingParametric
        Get
            Return oTopLeftCorner
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            oTopLeftCorner = value
            OnPropertyChanged("TopLeftCorner")
        End Set
    End Property

    Public Property TopRightCorner() As AAdvacnedDrawingParametric
        Get
            Return oTopRightCorner
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            oTopRightCorner = value
            OnPropertyChanged("TopRightCorner")
        End Set
    End Property

    Public Property BottomLeftCorner() As AAdvacnedDrawingParametric
        Get
            Return oBottomLeftCorner
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            oBottomLeftCorner = value
            OnPropertyChanged("BottomLeftCorner")
        End Set
    End Property

    Public Property BottomRightCorner() As AAdvacnedDrawingParametric
        Get
            Return oBottomRightCorner
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            oBottomRightCorner = value
            OnPropertyChanged("BottomRightCorner")
        End Set
    End Property

    Property CornerWidth() As Double
        Get
            Return dCornerWidth
        End Get
        Set(ByVal value As Double)
            dCornerWidth = value
            OnPropertyChanged("CornerWidth")
        End Set
    End Property

    Property CornerHeight() As Double
        Get
            Return dCornerHeight
        End Get
        Set(ByVal value As Double)
            dCornerHeight = value
            OnPropertyChanged("CornerHeight")
        End Set
    End Property

    Property CornerRadius() As Double
        Get
            Return dCornerRadius
        End Get
        Set(ByVal value As Double)
            dCornerRadius = value
            OnPropertyChanged("CornerRadius")
        End Set
    End Property


    Public Property CalculationSpecifications As ClippedCornerConfigurationCalculationSpecifications
        Get
            ' CType throws InvalidCastException if the base holds specifications of another class;
            ' Nothing passes through.
            Return CType(MyBase.CalculationSpecifications, ClippedCornerConfigurationCalculationSpecifications)
        End Get
        Set(ByVal value As ClippedCornerConfigurationCalculationSpecifications)
            MyBase.CalculationSpecifications = value
        End Set
    End Property


    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)


        ' Takes the parent's geometry first, so the StartX, StartY, Width and Height read below
        ' describe the panel being split.
        SimpleCopyFromExisting(ParentParametric)

        Select Case ClippedCornersType

            Case ClippedCornersTypes.Rectangular
                ' Any missing size is reported by name, with an empty array of measurement types,
                ' so a handler can fill it in before the size check further down.
                If CornerWidth <= 0 Or CornerHeight <= 0 Then

                    ' An upper bound of -1 declares a zero-length array.
                    Dim toProperties(-1) As ExtendedMeasurementTypes
                    Dim sProperties As New List(Of String)

                    If CornerWidth <= 0 Then
                        sProperties.Add("CornerWidth")
                    End If

                    If CornerHeight <= 0 Then
                        sProperties.Add("CornerHeight")
                    End If

                    OnDefaultPropertyRequested(toProperties, sProperties.ToArray)

                End If

                oCornerTemplate.StartX = StartX
                oCornerTemplate.StartY = StartY

                ' Both sizes must be positive to be used; otherwise the corner is a square an
                ' eighth of the shorter side, e.g. Width 800 and Height 400 give 50 by 50, and
                ' equal sides fall to the Width branch.
                If CornerWidth > 0 And CornerHeight > 0 Then
                    oCornerTemplate.Width = CornerWidth
                    oCornerTemplate.Height = CornerHeight
                Else
                    If Width > Height Then
                        oCornerTemplate.Width = Height / 8
                        oCornerTemplate.Height = Height / 8

                    Else
                        oCornerTemplate.Width = Width / 8
                        oCornerTemplate.Height = Width / 8

                    End If
                End If

                oCornerTemplate.Shape = ExtendedShapes.Rectangle

                oCornerTemplate.Recalculate()

            Case ClippedCornersTypes.Radius
                If CornerWidth <= 0 Or CornerHeight <= 0 Or CornerRadius <= 0 Then

                    Dim toProperties(-1) As ExtendedMeasurementTypes
                    Dim sProperties As New List(Of String)

                    If CornerWidth <= 0 Then
                        sProperties.Add("CornerWidth")
                    End If

                    If CornerHeight <= 0 Then
                        sProperties.Add("CornerHeight")
                    End If


                    If CornerRadius <= 0 Then
                        sProperties.Add("CornerRadius")
                    End If

                    OnDefaultPropertyRequested(toProperties, sProperties.ToArray)

                End If

                oCornerTemplate.StartX = StartX
                oCornerTemplate.StartY = StartY

                ' All three must be positive; otherwise width, height and radius all take an
                ' eighth of the shorter side, so a 400 by 800 panel gives 50 for each.
                If CornerWidth > 0 And CornerHeight > 0 And CornerRadius > 0 Then
                    oCornerTemplate.Width = CornerWidth
                    oCornerTemplate.Height = CornerHeight
                    oCornerTemplate.Radius = CornerRadius
                Else
                    If Width > Height Then
                        oCornerTemplate.Width = Height / 8
                        oCornerTemplate.Height = Height / 8
                        oCornerTemplate.Radius = Height / 8

                    Else
                        oCornerTemplate.Width = Width / 8
                        oCornerTemplate.Height = Width / 8
                        oCornerTemplate.Radius = Width / 8

                    End If

                End If

                ' The template stays at the bottom-left origin; the copies made below are mirrored
                ' to orient the other three corners.
                oCornerTemplate.Facing = FacingTypes.Nw
                oCornerTemplate.Shape = ExtendedShapes.QuarterRound

                oCornerTemplate.Recalculate()

            Case ClippedCornersTypes.Scalloped

                If CornerWidth <= 0 Or CornerHeight <= 0 Or CornerRadius <= 0 Then

                    Dim toProperties(-1) As ExtendedMeasurementTypes
                    Dim sProperties As New List(Of String)

                    If CornerWidth <= 0 Then
                        sProperties.Add("CornerWidth")
                    End If

                    If CornerHeight <= 0 Then
                        sProperties.Add("CornerHeight")
                    End If


                    If CornerRadius <= 0 Then
                        sProperties.Add("CornerRadius")
                    End If

                    OnDefaultPropertyRequested(toProperties, sProperties.ToArray)

                End If

                ' Here And applies defaults only when all three sizes are unset, and unlike the
                ' other styles they are written back to the properties, raising change
                ' notifications; 800 by 400 gives 200, 100 and radius 50, while 400 by 800 gives
                ' 50, 100 and 50. If only some are unset, those stay at zero or below.
                If CornerWidth <= 0 And CornerHeight <= 0 And CornerRadius <= 0 Then
                    If Width > Height Then
                        CornerWidth = Width / 4
                        CornerHeight = Height / 4
                        CornerRadius = 50
                    Else
                        CornerWidth = Width / 8
                        CornerHeight = Height / 8
                        CornerRadius = 50
                    End If

                End If


                oCornerTemplate.Shape = ExtendedShapes.NotSpecified

                ' The cut runs from (StartX, StartY+CornerHeight) to (StartX+CornerWidth, StartY);
                ' with sizes 200 by 100 the diagonal is about 223.6 long and becomes the curve's
                ' width.
                Dim ptControlPoint As New PointD(StartX, StartY + CornerHeight)

                Dim oPerimeterLine As New LineComponent(ptControlPoint, New PointD(StartX + CornerWidth, StartY), ComponentLocations.Head, False)

                Dim vVector = oPerimeterLine.GetVector

                Dim oRegionComponents As New List(Of IComponent)

                Dim oCornerCurve As GeneralShapeParametric

                oCornerCurve = New GeneralShapeParametric
                oCornerCurve.Shape = ExtendedShapes.FrenchOgeeOutRectIn


                oCornerCurve.StartX = StartX
                oCornerCurve.StartY = StartY

                oCornerCurve.Width = oPerimeterLine.Length
                oCornerCurve.FaceDimension = CornerHeight
                oCornerCurve.Radius = CornerRadius
                oCornerCurve.Facing = FacingTypes.Nw
                oCornerCurve.Recalculate()

                ' Only the curve's head pieces are kept, each rotated about the cut's start point
                ' by the cut's direction, so the curve lies along the diagonal.
                For Each oComponent In oCornerCurve.Components

                    Select Case oComponent.ComponentLocation
                        Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
                            oComponent.Rotate(New PointD(StartX, StartY + CornerHeight), vVector.Direction)
                            oRegionComponents.Add(oComponent)
                    End Select

                Next


                ' The template is rebuilt as a left side from the origin up to the cut start, then
                ' the rotated curve pieces, then a sill from the cut end back to the origin.
                oCornerTemplate.Components.Clear()

                oCornerTemplate.Components.Add(New LineComponent(New PointD(StartX, StartY), oPerimeterLine.StartPoint, ComponentLocations.LeftSide, False))

                oCornerTemplate.Components.AddRange(oRegionComponents)

                oCornerTemplate.Components.Add(New LineComponent(oPerimeterLine.EndPoint, New PointD(StartX, StartY), ComponentLocations.Sill, False))

                oCornerTemplate.Recalculate()

        End Select

        ' Pieces are created only on the first run and reused afterwards, being overwritten by
        ' copies of the template, so the same instances go back into ChildParametrics each time.
        If IsNothing(oTopLeftCorner) Then
            oTopLeftCorner = New GeneralShapeParametric
        End If

        If IsNothing(oTopRightCorner) Then
            oTopRightCorner = New GeneralShapeParametric
        End If

        If IsNothing(oBottomLeftCorner) Then
            oBottomLeftCorner = New GeneralShapeParametric
        End If

        If IsNothing(oBottomRightCorner) Then
            oBottomRightCorner = New GeneralShapeParametric
        End If

        If IsNothing(oInsidePanel) Then
            oInsidePanel = New GeneralShapeParametric
        End If

        Dim oTempComponents() As IComponent = Nothing

        ' The template already sits at the bottom-left corner, so this copy needs no transform.
        oBottomLeftCorner.SimpleCopyFromExisting(oCornerTemplate)
        DrawingHelpers.AssignGenericComponentLocations(CType(oBottomLeftCorner.Components.ToArray, Global.System.Collections.Generic.IList(Of WeltaRia.PKLibrary.IComponent)))
        oBottomLeftCorner.RecalcuatePropertiesFromComponents()

        oBottomRightCorner.SimpleCopyFromExisting(oCornerTemplate)
        ' Each component is mirrored about the origin and shifted by Width along X, so a point 50
        ' right of the origin ends 50 left of the right edge.
        For Each oComponent In oBottomRightCorner.Components
            oComponent.FlipHorizontally(New PointD(StartX, StartY))
            oComponent.Translate(New PointD(StartX, StartY), New PointD(StartX + Width, StartY))
        Next
        ' A single mirror reverses the outline's direction, so the component order is reversed to
        ' run the same way as the unmirrored template.
        oTempComponents = oBottomRightCorner.GetReversedComponents
        oBottomRightCorner.Components.Clear()
        oBottomRightCorner.Components.AddRange(oTempComponents)
        DrawingHelpers.AssignGenericComponentLocations(CType(oBottomRightCorner.Components.ToArray, Global.System.Collections.Generic.IList(Of WeltaRia.PKLibrary.IComponent)))
        oBottomRightCorner.RecalcuatePropertiesFromComponents()

        oTopLeftCorner.SimpleCopyFromExisting(oCornerTemplate)
        For Each oComponent In oTopLeftCorner.Components
            oComponent.FlipVertically(New PointD(StartX, StartY))
            oComponent.Translate(New PointD(StartX, StartY), New PointD(StartX, StartY + Height))
        Next
        oTempComponents = oTopLeftCorner.GetReversedComponents
        oTopLeftCorner.Components.Clear()
        oTopLeftCorner.Components.AddRange(oTempComponents)
        DrawingHelpers.AssignGenericComponentLocations(CType(oTopLeftCorner.Components.ToArray, Global.System.Collections.Generic.IList(Of WeltaRia.PKLibrary.IComponent)))
        oTopLeftCorner.RecalcuatePropertiesFromComponents()

        oTopRightCorner.SimpleCopyFromExisting(oCornerTemplate)

        ' Mirroring on both axes keeps the traversal direction, so this piece alone is not
        ' reversed; it is shifted to (StartX+Width, StartY+Height).
        For Each oComponent In oTopRightCorner.Components
            oComponent.FlipVertically(New PointD(StartX, StartY))
            oComponent.FlipHorizontally(New PointD(StartX, StartY))
            oComponent.Translate(New PointD(StartX, StartY), New PointD(StartX + Width, StartY + Height))
        Next

        DrawingHelpers.AssignGenericComponentLocations(CType(oTopRightCorner.Components.ToArray, Global.System.Collections.Generic.IList(Of WeltaRia.PKLibrary.IComponent)))
        oTopRightCorner.RecalcuatePropertiesFromComponents()

        'Get parts of panel included in this corners
        Dim oOuterScreenBoundery As New List(Of IComponent)

        ' The panel's own reversed outline plus every corner piece bounds the area;
        ' GetFilledObject takes the region around the panel centre, e.g. (400,200) for an 800 by
        ' 400 panel at the origin.
        oOuterScreenBoundery.AddRange(GetReversedComponents)
        oOuterScreenBoundery.AddRange(oBottomLeftCorner.Components.ToArray)
        oOuterScreenBoundery.AddRange(oBottomRightCorner.Components.ToArray)
        oOuterScreenBoundery.AddRange(oTopLeftCorner.Components.ToArray)
        oOuterScreenBoundery.AddRange(oTopRightCorner.Components.ToArray)

        InsidePanel.SimpleCopyFromExisting(GetFilledObject(oOuterScreenBoundery.ToArray, New PointD(StartX + Width / 2, StartY + Height / 2)))
        InsidePanel.Recalculate()

        DrawingHelpers.AssignGenericComponentLocations(CType(InsidePanel.Components.ToArray, Global.System.Collections.Generic.IList(Of WeltaRia.PKLibrary.IComponent)), True)

        ' Cleared first so repeated recalculations never pile up duplicates; the order is
        ' bottom-left, bottom-right, top-left, top-right, then the inside panel.
        ChildParametrics.Clear()
        ChildParametrics.Add(BottomLeftCorner)
        ChildParametrics.Add(BottomRightCorner)
        ChildParametrics.Add(TopLeftCorner)
        ChildParametrics.Add(TopRightCorner)
        ChildParametrics.Add(InsidePanel)

        ' Runs last, once every piece and the child list are up to date.
        RecalculateAdorners()


    End Sub
End Class
