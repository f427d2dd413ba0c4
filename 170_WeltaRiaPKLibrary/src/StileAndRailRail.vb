Imports WeltaRia.ClassLibrary.Common
Imports WeltaRia.CommonLibrary
Imports WeltaRia.RenderControl

''' <summary>
''' Horizontal rail of a stile-and-rail slab. Changes made to the rail are sent up to its parent
''' slab, and the slab then recalculates the rail.
''' </summary>
Public Class StileAndRailRail
    Inherits AAdvacnedDrawingParametric

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''' Properties
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private oParentSlab As StileAndRailSlab = Nothing
    Public Property ParentSlab() As StileAndRailSlab
        Get
            Return oParentSlab
        End Get
        Set(ByVal value As StileAndRailSlab)
            oParentSlab = value
            OnPropertyChanged("ParentSlab")
        End Set
    End Property


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''' Read-only Overrides
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRRail
        End Get
    End Property

    Public Overrides ReadOnly Property SubUnitType() As WeltaRia.SubUnitTypes
        Get
            Return SubUnitTypes.StileAndRailRail
        End Get
    End Property

    ' Constructor
    Sub New()
        oParentSlab = Nothing
        DrawingSettings.LayerName = "Rail"
        DrawingSettings.LayerDrawOrder = 100
        DrawingSettings.SelectionOrder = 100
        ShapeLookupList = TwoDimensionalShapeMetadataLists.RailList
    End Sub

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        ' Cleared after the base dispose so the rail no longer holds its slab.
        oParentSlab = Nothing
    End Sub

    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        ' Recalculate depending on how we got here
        If Not LastRecalculationSource Is ParentSlab Then
            ' This recalculation request did not come from our parent slab
            ' Propogate the Recalculate to our parent slab.  When the Parent Slab
            ' has finished recalculating, it will recalculate this rail.
            If Not IsNothing(ParentSlab) Then
                ' Passing Me as the last source lets the slab tell which child asked. With no
                ' ParentSlab the request stops here and only OnRecalculated fires.
                ParentSlab.Recalculate(RecalculationSource, Me, RecalculationDirections.FromChild)
            End If

        Else
            ' This recalculation must have come from our parent slab

            ' If we have a shape type, recalculate our features to match that shape type
            If Shape <> ExtendedShapes.NotSpecified Then
                ' A set shape wins over the components; components drive the properties only
                ' when Shape is NotSpecified.
                GenerateComponentsFromShape()
            Else
                ' Recalculate properties from components
                Me.RecalcuatePropertiesFromComponents()
            End If

        End If
        ' Fire the On Recalculated event
        Me.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub

    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As ArrayList
        Dim oReturnArray As New ArrayList
        Dim oTrimCopy As New StileAndRailRail
        oTrimCopy.CopyFromExisting(Me)
        ' Moves the copy so its start point lands on XLocation, YLocation; this rail itself is
        ' not translated.
        oTrimCopy.Translate(New PointD(oTrimCopy.StartX, oTrimCopy.StartY), New PointD(XLocation, YLocation))

        ' Draw any layers for the object
        oReturnArray.AddRange(oTrimCopy.DrawMeLayers)

        If DrawReporting Then
            oReturnArray.AddRange(oTrimCopy.DrawDimensionReports(ReportingSettings))
        End If

        Return oReturnArray
    End Function

    Protected Overrides Function RecalculateShapeFromComponents() As ExtendedShapes
        Dim eReturnShape As ExtendedShapes = MyBase.RecalculateShapeFromComponents
        Select Case eReturnShape
            ' A rail always reports a plain, standard or vertical rectangle as a horizontal
            ' one. Other shapes pass through unchanged.
            Case ExtendedShapes.Rectangle, ExtendedShapes.StandardRect, ExtendedShapes.StandardVerticalRect
                Return ExtendedShapes.StandardHorizontalRect
            Case Else
                Return eReturnShape
        End Select
    End Function

    ''' <summary>
    ''' Shadows, not Overrides: a call through a base-type reference runs the base copy only, so
    ''' ParentSlab is not copied.
    ''' </summary>
    Public Shadows Sub CopyFromExisting(ByVal SourceObject As StileAndRailRail)
        MyBase.CopyFromExisting(SourceObject)
        ' The copy shares the same slab reference, so its Recalculate forwards to that slab
        ' too.
        oParentSlab = SourceObject.oParentSlab
    End Sub

    Public Shadows Function Clone() As StileAndRailRail
        Dim NewObj As New StileAndRailRail
        NewObj.CopyFromExisting(Me)
        Return NewObj
    End Function

    ''' <summary>
    ''' Asks for the default face dimension when none is set (StileAndRailSlab calls it on its stiles and rails).
    ''' </summary>
    Public Sub RequestDefaultFaceDimensionIfNotSet()
        If FaceDimension <= 0 Then OnDefaultPropertyRequested(ExtendedMeasurementTypes.FaceDimension)
    End Sub
End Class
