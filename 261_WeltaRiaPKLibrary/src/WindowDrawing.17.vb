' Helpers and shared types for window drawings: a Hashtable property-bag upsert and lookup,
' structures and enumerations carrying segment geometry, component construction choices, grille
' settings and bill-of-material rows, and dimension-drawing options. Two overrides also adjust the
' base drawing setup for certain windows. GetParametricName picks the parametric name.
' GetGenericDimensionalParameters then reads that name to choose extra parameters, so it relies on
' the name being set first on the same DrawingInfo.
Imports WeltaRia

Partial Public Class WindowDrawing
    Inherits GeneratedScript_Drawing

    ''' <summary>
    ''' Inserts or overwrites. Hashtable.Add throws ArgumentException on a key already present, so
    ''' an existing key is assigned through Item instead. A Nothing key makes Contains throw
    ''' ArgumentNullException.
    ''' </summary>
    Public Sub AddToPropertyBag(ByVal APropertyBag As Hashtable, ByVal Key As Object, ByVal Value As Object)
        If APropertyBag.Contains(Key) Then
            'The property exists already
            APropertyBag.Item(Key) = Value
        Else
            'Add the property
            APropertyBag.Add(Key, Value)
        End If
    End Sub
    ''' <summary>
    ''' Returns Nothing when the bag itself is Nothing, because the function ends without a Return.
    ''' Hashtable.Item also returns Nothing for a missing key, so callers cannot tell a missing key
    ''' from a stored Nothing.
    ''' </summary>
    Public Function FindProperty(ByVal APropertyBag As Hashtable, ByVal FindKey As Object) As Object
        If Not IsNothing(APropertyBag) Then
            Return APropertyBag.Item(FindKey)
        End If
    End Function

    ''' <summary>
    ''' Geometry for one component segment, with both line and radius fields so either kind of
    ''' segment fits in the same value.
    ''' </summary>
    Structure CompSegment
        Dim SegList As SegmentList
        Dim Seg As ISegment
        Dim Orientation As CSOrientation
        Dim LineSeg As LineSegment
        Dim RadSeg As RadiusSegment
        Dim JoineryStartAngle As Double    'BaseAngle
        Dim JoineryEndAngle As Double      'EndBaseAngle
        Dim StartCutAngle As Double
        Dim EndCutAngle As Double
        Dim StartPoint As Point            'For cutting into next segment
        Dim EndPoint As Point
        Dim CompLength As Double
        Dim OSRadius As Single
        Dim ISRadius As Single
        Dim RadiusStartAngle As Double
        Dim RadiusEndAngle As Double
        Dim RadiusSweepAngle As Double
        Dim OAWidth As Single
        Dim OAHeight As Single
        Dim OAStartX As Single
        Dim OAStartY As Single
        Dim RadiusBox As RadiusBox
    End Structure

    ''' <summary>
    ''' Both fields start at their defaults, False and Nothing, until a caller assigns them.
    ''' </summary>
    Structure GrilleDrawingSettingsStructure
        Dim DrawGrilleDimensions As Boolean
        Dim LayerName As String
    End Structure


#Region "HorizVert structures and enumerations"
    Public Enum DimOrient
        Horizontal
        Vertical
        Aligned
    End Enum
    Public Enum HorizontalDimLocations
        Below
        Above
    End Enum
    Public Enum VerticalDimLocations
        Left
        Right
    End Enum
#End Region


#Region "Component Segment structures and Enumerations"
    ' 3409 octagon 
    Public Enum CSOrientation
        None
        Sill
        LeftSide
        Head
        RightSide
        LeftStepHead
        RightStepHead
        OctagonHead
    End Enum

    Public Enum ConstructionType
        Miter
        LapSillThrough
        LapHeadThrough
        LapSideThrough
    End Enum

    ''' <summary>
    ''' A new instance has every Single at 0 and every ConstructionType at Miter, the first enum
    ''' member, until a caller fills it in.
    ''' </summary>
    Public Structure CompSettings
        Dim SillO As Single
        Dim SideO As Single
        Dim LeftSideO As Single
        Dim RightSideO As Single
        Dim HeadO As Single
        Dim SillT As Single
        Dim SideT As Single
        Dim LeftSideT As Single
        Dim RightSideT As Single
        Dim HeadT As Single

        Dim RectSill As ConstructionType
        Dim RectHead As ConstructionType
        Dim PolyPointHead As ConstructionType
        Dim PolyPointSill As ConstructionType
        Dim PolyTrapSSide As ConstructionType
        Dim PolyTrapTSide As ConstructionType
        Dim PolyClipHead As ConstructionType
        Dim PolyParaSill As ConstructionType
        Dim PolyParaHead As ConstructionType
        Dim RadSill As ConstructionType
        Dim RadEyeSill As ConstructionType
        Dim RadQEyeTSide As ConstructionType
        Dim RadExtEyeSide As ConstructionType
        Dim RadGothicHead As ConstructionType
    End Structure
#End Region


    Public Enum GATypes
        Interior
        Internal
        Exterior
    End Enum

#Region "Grille structures and enumerations"
    Public Enum RadiusGrilleBarBOMType
        NA
        Radius
        Scallop
    End Enum
    Public Enum NotchTypes
        FullNotch
        HalfNotchLeft
        HalfNotchRight
    End Enum
    Public Enum GrilleBOMTypes
        RunGrilleBOMs
        RunGrilleDimensionDrawing
        RunGrilleLimitations
        RunGrilleQAFiltering
    End Enum
    Public Structure EndWorkTypes
        Dim StartW As String
        Dim EndW As String
    End Structure

    'Moved from the grille CopyDrawingFromWindow method. 
    Public Structure NumberOfNotches
        ''' <summary>
        ''' Per-bar notch counts grouped by the kinds of bars that meet. They start at 0 and are
        ''' only meaningful once a caller tallies them.
        ''' </summary>
        Dim StraightStraight90 As Integer
        Dim StraightStraightNon90 As Integer
        Dim StraightRadius As Integer
        Dim RadiusRadius As Integer

        'sometimes, one of the bars does not have a notch
        Dim StraightStraight90ButtJoint As Integer
        ''' <summary>
        ''' The ButtJoint counts cover joints where one of the bars gets no notch, as the comment
        ''' above says.
        ''' </summary>
        Dim StraightStraightNon90ButtJoint As Integer
        Dim StraightRadiusButtJoint As Integer
    End Structure


    Public Structure OffsetOrientation
        Dim Sill As Single
        Dim LeftSide As Single
        Dim RightSide As Single
        Dim Head As Single

        ''' <summary>
        ''' End-work codes are plain strings with no validation here; they are left as Nothing until
        ''' assigned.
        ''' </summary>
        Dim SillEndWorkType As String
        Dim LeftSideEndWorkType As String
        Dim RightSideEndWorkType As String
        Dim HeadEndWorkType As String
    End Structure

    ''' <summary>
    ''' GrilleDrawingSettings is a class reference inside a structure. Copying a GrilleSettings
    ''' copies that reference, so both copies share and can change the same collection.
    ''' </summary>
    Public Structure GrilleSettings
        Dim Coping_Offset_4_Sides As Single
        Dim Coping_Offset As OffsetOrientation
        Dim [Glass_Based] As Boolean

        Dim Stem_Thickness_X_Intersection As Single
        Dim Stem_Thickness_X_Intersection_WideCR As Single
        Dim Stem_Thickness_T_Intersection As Single
        Dim Radius_Stem_Thickness As Single

        Dim Bar_Width_4_Length_Calc As Single
        Dim Bar_Width_4_Length_Calc_at_T_Intersection As Single
        Dim BarThickness As Single

        Dim HasGrilles As Boolean

        Dim SplitBarAtWideCheckRail As Boolean

        Dim GrilleDrawingSettings As DrawingDimensionPropertiesCollection
    End Structure


    '******************************************************************************************
    ' Taken from RunGrillesDrawing
    '******************************************************************************************
    Public Structure UnitsGrillesSettings
        ''' <summary>
        ''' One GrilleSettings per placement, matching the three GATypes members.
        ''' </summary>
        Dim InteriorGrilles As GrilleSettings
        Dim InternalGrilles As GrilleSettings
        Dim ExteriorGrilles As GrilleSettings
    End Structure

    Public Structure RadiusBox
        Dim StartPoint As Point
        Dim EndPoint As Point
    End Structure


    Public Structure NotchLocation
        Dim x As Single
        Dim y As Single
        Dim Length As Single
        Dim CutAngle As Single
        Dim NotchType As NotchTypes

        Dim NotchCenterP As Point
        Dim NotchWidth As Single
        Dim NotchBarThickness As Single

        ''' <summary>
        ''' GrilleBar is held as a reference, so copies of this structure point to the same bar
        ''' object.
        ''' </summary>
        Dim GrilleBar As GrilleBar
        Dim BarIsWideCheckrail As Boolean
    End Structure

    Public Structure GrilleBarBom
        Dim BarAngle As Double
        Dim Quantity As Integer
        ''' <summary>
        ''' Array fields start as Nothing and must be sized with ReDim before elements are written.
        ''' </summary>
        Dim BarCutAngle() As Single
        Dim OSRadius As Single
        Dim ISRadius As Single
        Dim Notches() As NotchLocation
        Dim NumberOfNotches As NumberOfNotches

        Dim Length As Single
        Dim StartX As Double
        Dim StartY As Double
        Dim EndX As Double
        Dim EndY As Double
        Dim CenterX As Double
        Dim CenterY As Double

        Dim [BarType] As GrilleBarTypes
        Dim BarType_Radius As RadiusGrilleBarBOMType

        Dim BarThickness As Single
        Dim EndWorkType As EndWorkTypes

        Dim GrilleBar As GrilleBar

        Dim BarIsWideCheckrail As Boolean

        ''' <summary>
        ''' These flags start False.
        ''' </summary>
        Dim bStartSplit As Boolean
        Dim bEndSplit As Boolean

    End Structure
#End Region


#Region "DrawingDimension Structures and Enumerations"
    ''' <summary>
    ''' Typed wrapper over CollectionBase, so Add takes only DrawingDimensionProperties. The indexer
    ''' casts back to that type.
    ''' </summary>
    Public Class DrawingDimensionPropertiesCollection
        Inherits System.Collections.CollectionBase
        Public Sub Add(ByVal mulladj As DrawingDimensionProperties)
            List.Add(mulladj)
        End Sub
        ''' <summary>
        ''' Read-only, so elements cannot be replaced through the index. An index outside 0 to Count
        ''' - 1 throws ArgumentOutOfRangeException from the inner list.
        ''' </summary>
        Default Overridable ReadOnly Property Item(ByVal index As Integer) As DrawingDimensionProperties
            Get
                Return CType(List.Item(index), DrawingDimensionProperties)
            End Get
        End Property

    End Class

    Public Class DrawingDimensionProperties
        Public Enum DimensionStartPointEnum
            Glass
            Daylight_Opening
            End_Of_Bar
        End Enum
        Public Enum RadiusDimensionLocationEnum
            None
            Outside_Radius
            Center
            Inside_Radius
        End Enum

        Public Enum NotchLocationEnum
            Center_Of_Bar
            Notch_Reported_In_BOM
        End Enum
        Public Enum GrilleDimensionTypes
            Continuous_And_Baseline
            Continuous_Only
            Baseline_Only
        End Enum

        ''' <summary>
        ''' Enum fields default to their first members: Glass, None, Center_Of_Bar and
        ''' Continuous_And_Baseline. Booleans start False and LayerName starts as Nothing, since the
        ''' constructor sets nothing.
        ''' </summary>
        Public DimensionStartPoint As DimensionStartPointEnum
        Public RadiusDimensionLocation As RadiusDimensionLocationEnum
        Public NotchLocation As NotchLocationEnum
        Public DrawCutAngles As Boolean
        Public LayerName As String
        Public DrawSpokeLengths As Boolean
        Public DrawGrilleDimensions As Boolean
        Public GrilleDimensionType As GrilleDimensionTypes

        Public Sub New()

        End Sub
    End Class
#End Region

    Public Overrides Sub GetParametricName(ByVal SourceWindow As WeltaRia.AWindow, ByRef DrawingInfo As PKLibrary.DrawingInformation)

        ' The base name is computed first, so the checks below only override it for matching
        ' windows and leave every other case as the base set it.
        MyBase.GetParametricName(SourceWindow, DrawingInfo)


        'Added 20140625 Tracker#21026
        If SourceWindow.ProductType = ProductTypes.QuadSlider Then
            ' The ElseIf chain sets at most one name, in this order: QuadSlider, then EntryDoor,
            ' then series 20, then ConfiguredPart.
            DrawingInfo.ParametricName = "QuadSlider"
        ElseIf SourceWindow.ProductType = ProductTypes.EntryDoor Then
            DrawingInfo.ParametricName = "EntryDoor"
        ElseIf SourceWindow.SeriesID = 20 Then
            DrawingInfo.ParametricName = "Thermo"
        ElseIf SourceWindow.ProductType = WeltaRia.ProductTypes.ConfiguredPart Then
            DrawingInfo.ParametricName = "ConfiguredPart"
        End If
        ' Runs after the product checks, so the shape wins. For example, a QuadSlider whose Shape
        ' is TruncatedHip ends up named "TruncatedHip", not "QuadSlider".
        Select Case DrawingInfo.Shape
            Case WindowTypes.TruncatedHip
                DrawingInfo.ParametricName = "TruncatedHip"
        End Select

    End Sub


    Public Overrides Sub GetGenericDimensionalParameters(ByVal window As WeltaRia.AWindow, ByRef DrawingInfo As PKLibrary.DrawingInformation)

        ' The base fills Parameters first, and the removals below act on what it added.
        MyBase.GetGenericDimensionalParameters(window, DrawingInfo)

        'Added                20141201
        'Line Item Number     #39200
        'Task/Tracker Number  38938
        If window.ProductType = ProductTypes.ConfiguredPart Then
            ' Any exception from either Remove is swallowed, so the method still goes on to the
            ' name check below.
            Try
                DrawingInfo.Parameters.Remove("Frame Width")
                DrawingInfo.Parameters.Remove("Frame Height")
            Catch ex As Exception

            End Try

        End If

        ' Matches on the name chosen by GetParametricName, so that method must have run on this
        ' DrawingInfo for the truncated-hip head length to be added.
        Select Case DrawingInfo.ParametricName
            Case "TruncatedHip"
                DrawingInfo.Parameters.Add("Frame Head Length", window.Dimensions.GetDimensionValue("Frame Head Length"))
        End Select


    End Sub

End Class
