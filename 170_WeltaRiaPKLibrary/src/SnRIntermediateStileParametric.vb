''' <summary>
''' Models an intermediate stile of a stile-and-rail panel as a parametric drawing part. It adds
''' fixed type identifiers, a vertical-rectangle shape rule and a link to a configuration panel on
''' top of the base stile-and-rail behaviour. Recalculation runs the base logic, passes the change
''' up to the parent and then raises the recalculated notification. A breakout drawing is made from
''' a moved copy, so the live stile keeps its position.
''' </summary>
Public Class SnRIntermediateStileParametric
    Inherits AStileAndRailPanelParametric

#Region "Properties"
    Private oParentConfigurationPanel As SnRConfigurationPanelParametric = Nothing
    Public Property ParentConfigurationPanel() As SnRConfigurationPanelParametric
        Get
            Return oParentConfigurationPanel
        End Get
        Set(ByVal value As SnRConfigurationPanelParametric)
            oParentConfigurationPanel = value
            ' Raised on every set, even when the same panel is assigned again.
            OnPropertyChanged("ParentConfigurationPanel")
        End Set
    End Property

    Public Overrides Property StartX() As Double
        Get
            Return MyBase.StartX
        End Get
        Set(ByVal value As Double)
            MyBase.StartX = value
        End Set
    End Property

#End Region

#Region "StileAndRailPanel Overrides"
    Public Overrides ReadOnly Property StileAndRailPanelType() As StileAndRailPanelTypes
        Get
            Return StileAndRailPanelTypes.IntermediateStile
        End Get
    End Property
#End Region

#Region "AAdvancedDrawingParametric Properties"
    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRIntermediateStile
        End Get
    End Property

    Public Overrides ReadOnly Property SubUnitType() As SubUnitTypes
        Get
            Return SubUnitTypes.SnRIntermediateStile
        End Get
    End Property
#End Region

#Region "AAdvancedDrawingParametric Recalculations"
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        ' Skipping the parent when the change came from it stops a parent-driven recalculation
        ' from bouncing back up and looping.
        If RecalculationDirection <> RecalculationDirections.FromParent AndAlso Not IsNothing(ParentParametric) Then
            ParentParametric.Recalculate()
        End If

        ' Raised last, so listeners see the state after both this stile and its parent have been
        ' updated.
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub

#End Region

#Region "AAdvancedDrawingParametric Drawing"
    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As System.Collections.ArrayList
        Dim alDrawingLayers As New ArrayList()

        ' The copy takes the translation, so this instance's coordinates stay as they are;
        ' XLocation and YLocation are read here but not changed.
        Dim tmpComponent As New SnRIntermediateStileParametric()
        tmpComponent.CopyFromExisting(Me)
        ' Moves the copy from its own start point to the requested location, so a start of (10,5)
        ' drawn at (0,0) shifts by (-10,-5).
        tmpComponent.Translate(New PointD(tmpComponent.StartX, tmpComponent.StartY), New PointD(XLocation, YLocation))
        alDrawingLayers.AddRange(tmpComponent.DrawMeLayers(Nothing))

        If DrawReporting Then
            alDrawingLayers.AddRange(tmpComponent.DrawDimensionReports(ReportingSettings))
        End If

        Return alDrawingLayers
    End Function

#End Region

#Region "StreamObjectParametric Recalculations"
    Protected Overrides Function RecalculateShapeFromComponents() As ExtendedShapes
        Dim retExtendedShape As ExtendedShapes = MyBase.RecalculateShapeFromComponents()

        ' Any rectangular result from the base becomes StandardVerticalRect, so a
        ' StandardHorizontalRect is reported as vertical; any other shape becomes NotSpecified.
        Select Case retExtendedShape
            Case ExtendedShapes.Rectangle, ExtendedShapes.StandardRect, ExtendedShapes.StandardHorizontalRect, ExtendedShapes.StandardVerticalRect
                retExtendedShape = ExtendedShapes.StandardVerticalRect
            Case Else
                retExtendedShape = ExtendedShapes.NotSpecified
        End Select

        Return retExtendedShape
    End Function

#End Region

#Region "Copy and Persistence"
    Public Overloads Sub CopyFromExisting(ByVal SourceObject As SnRIntermediateStileParametric)
        ' The cast selects the base overload, so the base fields are copied before the panel link.
        MyBase.CopyFromExisting(DirectCast(SourceObject, AStileAndRailPanelParametric))
        ' Both objects now point to the same panel object. Writing the field directly skips the
        ' PropertyChanged notification.
        Me.oParentConfigurationPanel = SourceObject.oParentConfigurationPanel

    End Sub

    Public Overloads Function Clone() As SnRIntermediateStileParametric
        Dim oClonedObject As New SnRIntermediateStileParametric
        oClonedObject.CopyFromExisting(Me)

        Return oClonedObject
    End Function

#End Region

#Region "Constructors"

    Public Sub New()
        Me.DrawingSettings.LayerName = "Intermediate Stile"
        Me.DrawingSettings.LayerDrawOrder = 110
        Me.DrawingSettings.SelectionOrder = 110
        Me.ShapeLookupList = TwoDimensionalShapeMetadataLists.RailList
        Me.GeneralOrientation = GeneralOrientations.Horizontal
    End Sub
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        ' Cleared after the base dispose, so a disposed stile no longer holds on to its
        ' configuration panel.
        oParentConfigurationPanel = Nothing
    End Sub
#End Region

End Class
