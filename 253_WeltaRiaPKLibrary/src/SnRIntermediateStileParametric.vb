''' <summary>
''' An intermediate stile panel inside a stile-and-rail configuration panel, holding a link to that
''' parent panel and passing its recalculations up to it. Recalculate derives this stile's own
''' geometry through the base class, then asks the parent panel to recalculate, and finally raises
''' the recalculated notification. Breakout drawing works on a detached copy rather than on this
''' instance. CopyFromExisting carries the parent link across, so a clone still points at the same
''' panel.
''' </summary>
Public Class SnRIntermediateStileParametric
    Inherits AStileAndRailPanelParametric

#Region "Member Variables"
    ''' <summary>
    ''' Reference to the containing panel; Dispose only clears this reference and never disposes the
    ''' panel itself.
    ''' </summary>
    Private oParentConfigurationPanel As SnRConfigurationPanelParametric = Nothing
#End Region

#Region "Constructor"

    Public Sub New()
        'Set the drawing setting for this component
        Me.DrawingSettings.LayerName = "Intermediate Stile"
        Me.DrawingSettings.LayerDrawOrder = 110
        Me.DrawingSettings.SelectionOrder = 110
        Me.ShapeLookupList = TwoDimensionalShapeMetadataLists.RailList
        Me.GeneralOrientation = GeneralOrientations.Horizontal

    End Sub

#End Region

#Region "IDisposable"
    ''' <summary>
    ''' Dispose of any child disposables and members
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        Me.oParentConfigurationPanel = Nothing
    End Sub
#End Region

#Region "Properties"

    Public Property ParentConfigurationPanel() As SnRConfigurationPanelParametric
        Get
            Return oParentConfigurationPanel
        End Get
        Set(value As SnRConfigurationPanelParametric)
            oParentConfigurationPanel = value
            Me.OnPropertyChanged("ParentConfigurationPanel")
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to the base value and adds no behaviour of its own.
    ''' </summary>
    Public Overrides Property StartX() As Double
        Get
            Return MyBase.StartX
        End Get
        Set(ByVal value As Double)
            MyBase.StartX = value
        End Set
    End Property

    Public Overrides ReadOnly Property StileAndRailPanelType() As StileAndRailPanelTypes
        Get
            Return AStileAndRailPanelParametric.StileAndRailPanelTypes.IntermediateStile
        End Get
    End Property

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRIntermediateStile
        End Get
    End Property

    Public Overrides ReadOnly Property SubUnitType() As SubUnitTypes
        Get
            Return SubUnitTypes.SRIntermediateStile
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' The parent is skipped when the call came FromParent, because the parent is then already
    ''' recalculating and calling it again would recurse back into this stile.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, _
                                     ByVal LastRecalculationSource As AAdvacnedDrawingParametric, _
                                     ByVal RecalculationDirection As RecalculationDirections)
        'Before we recalculate, reset the shape of ourselves in case we're horizontal
        If RecalculationDirection = RecalculationDirections.FromCurrent AndAlso Me.OriginalShape <> ExtendedShapes.NotSpecified Then
            ' Only a FromCurrent call restores the original shape, so recalculations arriving from
            ' any other direction keep the shape that is currently set.
            Me.Shape = Me.OriginalShape
        End If

        'Recalculate ourselves
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'Make sure we are in a calculation mode where we want to recalculate 
        'our parent and that everything is in place to support this
        If RecalculationDirection <> RecalculationDirections.FromParent AndAlso Not IsNothing(Me.ParentConfigurationPanel) Then
            'Recalculate our parent, which will then update each subsequent child
            Me.ParentConfigurationPanel.Recalculate()
        End If

        'Set the change of state to true
        Me.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    End Sub

    ''' <summary>
    ''' XLocation and YLocation are ByRef, but this method only reads them.
    ''' </summary>
    Public Overrides Function DrawComponentBreakout(ByRef XLocation As Double, _
                                                    ByRef YLocation As Double, _
                                                    ByVal DrawReporting As Boolean, _
                                                    ByVal ReportingSettings As StandardDimensionReportingLocations) As System.Collections.ArrayList

        Dim oDrawings As New ArrayList
        Dim oStile As SnRIntermediateStileParametric = Nothing

        'Create the stile
        oStile = New SnRIntermediateStileParametric
        ' The copy takes this stile's geometry and parent link, so moving it for the breakout
        ' leaves the live stile where it is.
        oStile.CopyFromExisting(Me)
        ' The copy starts with no adorners, so the breakout carries none of the source's adorners.
        oStile.Adorners.Clear()
        ' The copy's start point is mapped onto the requested location; a start of (10, 20) and a
        ' location of (100, 0) give the target point (100, 0).
        oStile.Translate(New PointD(oStile.StartX, oStile.StartY), New PointD(XLocation, YLocation))
        oDrawings.AddRange(oStile.DrawMeLayers())
        'If the DrawReporting flag is true, then draw the reporting dimensions
        If DrawReporting Then
            oDrawings.AddRange(oStile.DrawDimensionReports(ReportingSettings))
        End If

        Return oDrawings

    End Function

    ''' <summary>
    ''' Whatever the base class derives is narrowed to stile shapes. For example,
    ''' StandardHorizontalRect becomes StandardVerticalRect and TruncatedHip becomes
    ''' TruncatedHipStile.
    ''' </summary>
    Protected Overrides Function RecalculateShapeFromComponents() As ExtendedShapes
        Dim Shape As ExtendedShapes = MyBase.RecalculateShapeFromComponents()

        Select Case Shape
            Case ExtendedShapes.Rectangle, ExtendedShapes.StandardRect, ExtendedShapes.StandardHorizontalRect, ExtendedShapes.StandardVerticalRect
                Return ExtendedShapes.StandardVerticalRect
            Case ExtendedShapes.TruncatedHip, ExtendedShapes.TruncatedHipStile
                Return ExtendedShapes.TruncatedHipStile
            Case Else
                ' Any base shape outside the listed cases yields NotSpecified.
                Return ExtendedShapes.NotSpecified
        End Select

    End Function

    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)

        MyBase.CopyFromExisting(SourceObject)
        Dim oStile As SnRIntermediateStileParametric = TryCast(SourceObject, SnRIntermediateStileParametric)

        If oStile IsNot Nothing Then
            'Set the local values
            With oStile
                ' Assigns the field directly instead of going through the property, so copying
                ' raises no ParentConfigurationPanel change notification.
                Me.oParentConfigurationPanel = .oParentConfigurationPanel
            End With
        End If

    End Sub

    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New SnRIntermediateStileParametric
    End Function

#End Region

End Class
