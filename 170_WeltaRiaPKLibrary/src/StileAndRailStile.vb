' Represents a stile inside a stile-and-rail slab, linked upward through ParentSlab. A
' recalculation arriving from anywhere but the parent is passed up to the parent as a child
' request, while a call from the parent regenerates the stile's own geometry; OnRecalculated fires
' either way. Plain rectangle shapes are reported as vertical rectangles, and
' DrawComponentBreakout draws a moved copy so the stile itself stays in place.
#Region " Stile and Rail Stile "

Public Class StileAndRailStile
    Inherits AAdvacnedDrawingParametric

    Private oParentSlab As StileAndRailSlab = Nothing

    Public Sub New()
        MyBase.New()

        MyBase.DrawingSettings.LayerName = "Stile"
        MyBase.DrawingSettings.LayerDrawOrder = 100
        MyBase.DrawingSettings.SelectionOrder = 100

        MyBase.ShapeLookupList = TwoDimensionalShapeMetadataLists.RailList

        MyBase.GeneralOrientation = GeneralOrientations.Horizontal
    End Sub

    ''' <summary>
    ''' Drops the parent reference after base disposal; the parent slab itself is not disposed here.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()

        Me.oParentSlab = Nothing
    End Sub

    Public Property ParentSlab() As StileAndRailSlab
        Get
            Return Me.oParentSlab
        End Get
        Set(ByVal value As StileAndRailSlab)
            Me.oParentSlab = value

            MyBase.OnPropertyChanged("ParentSlab")
        End Set
    End Property

#Region " Overiden Properties "

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRStile
        End Get
    End Property

    Public Overrides ReadOnly Property SubUnitType() As WeltaRia.SubUnitTypes
        Get
            Return WeltaRia.SubUnitTypes.Stile
        End Get
    End Property

#End Region

    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' When both the parent and LastRecalculationSource are Nothing, the test is false, so the
        ' stile regenerates its own geometry instead of forwarding.
        If LastRecalculationSource IsNot Me.ParentSlab Then
            If Not IsNothing(Me.ParentSlab) Then
                ' Passes itself as the last source, so a parent that calls back into this stile
                ' lands in the regeneration branch rather than forwarding again.
                Me.ParentSlab.Recalculate(RecalculationSource, Me, RecalculationDirections.FromChild)
            End If
        Else
            If Me.Shape <> ExtendedShapes.NotSpecified Then
                Me.GenerateComponentsFromShape()
            Else
                Me.RecalcuatePropertiesFromComponents()
            End If
        End If

        MyBase.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub

    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As System.Collections.ArrayList
        Dim oALReturn As New ArrayList

        ' Works on a copy, so the breakout never moves the real stile.
        Dim oTempStileSlab As New StileAndRailStile
        oTempStileSlab.CopyFromExisting(Me)

        ' Moves the copy so that its start corner lands on (XLocation, YLocation); the ByRef
        ' location arguments are not changed here.
        oTempStileSlab.Translate(New PointD(oTempStileSlab.StartX, oTempStileSlab.StartY), New PointD(XLocation, YLocation))

        oALReturn.AddRange(oTempStileSlab.DrawMeLayers(Nothing))

        If DrawReporting Then
            oALReturn.AddRange(oTempStileSlab.DrawDimensionReports(ReportingSettings))
        End If

        Return oALReturn
    End Function

    ''' <summary>
    ''' Maps Rectangle, StandardRect and StandardHorizontalRect to StandardVerticalRect; every other
    ''' shape passes through unchanged.
    ''' </summary>
    Protected Overrides Function RecalculateShapeFromComponents() As ExtendedShapes
        Dim eShape As ExtendedShapes = MyBase.RecalculateShapeFromComponents

        Select Case eShape
            Case ExtendedShapes.Rectangle, ExtendedShapes.StandardRect, ExtendedShapes.StandardHorizontalRect
                eShape = ExtendedShapes.StandardVerticalRect
        End Select

        Return eShape
    End Function

#Region " Copy "

    Public Shadows Sub CopyFromExisting(ByVal SourceObject As StileAndRailStile)
        MyBase.CopyFromExisting(SourceObject)

        ' The parent is shared, not cloned, and setting the field directly raises no ParentSlab
        ' change notification.
        Me.oParentSlab = SourceObject.oParentSlab
    End Sub

    Public Shadows Function Clone() As StileAndRailStile
        Dim oSARS As New StileAndRailStile
        oSARS.CopyFromExisting(Me)
        Return oSARS
    End Function

#End Region

    ''' <summary>
    ''' Asks for the default face dimension when none is set (StileAndRailSlab calls it on its stiles and rails).
    ''' </summary>
    Public Sub RequestDefaultFaceDimensionIfNotSet()
        ' A face dimension of zero or less counts as unset and triggers the request; positive
        ' values are left alone.
        If FaceDimension <= 0 Then OnDefaultPropertyRequested(ExtendedMeasurementTypes.FaceDimension)
    End Sub
End Class

#End Region
